-- The suite's database (PostgreSQL stands in for SQL Server): every table and column that the
-- code in the build reads or writes. Flags are smallint -1/0. Load after stubs/sqlserver.sql.

CREATE TABLE Company (CoName varchar(100), CoAddress varchar(100), CoCity varchar(50), CoState varchar(50),
  CoZip varchar(20), CoPhone varchar(30), CoFax varchar(30), Lickey varchar(100));
CREATE TABLE BQSTable (ParamName varchar(50), ParamValue varchar(255));
CREATE TABLE BQLicense (ProductCode varchar(20), LicKey varchar(100), NumofUsers varchar(10));
CREATE TABLE Miscellaneous (VersionNum varchar(10), LastInvNum varchar(50));
CREATE TABLE CustomLabel (cTableName varchar(50), cFieldName varchar(50), cFieldCaption varchar(100),
  cFieldMask varchar(50), cFieldType varchar(20));
CREATE TABLE Employee (EmployeeID varchar(50) PRIMARY KEY, EmpFName varchar(50), EmpLName varchar(50),
  EmpMI varchar(5), EmpTitle varchar(50), Status varchar(10) DEFAULT 'Active', EmpManager varchar(50),
  IsSub smallint DEFAULT 0, EmpBillRate numeric DEFAULT 0, BQUser smallint DEFAULT 0,
  EmpCostRate numeric DEFAULT 0, EmpOTBillRate numeric DEFAULT 0, EmpOTCostRate numeric DEFAULT 0,
  AutoOTCheck smallint DEFAULT 0, StandardHours numeric, StandardDayHours numeric, CompTimeHours numeric,
  CompTimeFreq integer);
-- One row per employee and product module that may use it (Misc1 = the module's code).
CREATE TABLE WebUsers (EmployeeID varchar(50), Misc1 varchar(20));
-- Who is logged on: Misc1 = product code, Misc2 = the client's address.
CREATE TABLE BQUsers (UserID varchar(50), EmployeeID varchar(50), LoginTime timestamp, Misc1 varchar(20),
  Misc2 varchar(100));
-- gf_GetSettings / gf_WriteSettings: EmployeeID '' holds the global value of a setting.
CREATE TABLE WebSettings (EmployeeID varchar(50) NOT NULL DEFAULT '', SettingName varchar(100) NOT NULL,
  SettingValue varchar(2000), PRIMARY KEY (EmployeeID, SettingName));
-- gf_GetSecuritySettings: the "|"-separated flags of one security module for one user
-- (module 0 holds the password first; SUPERVISOR's module 0 starts with 1 when security is on).
CREATE TABLE WebSecurity (EmployeeID varchar(50) NOT NULL, SecModule integer NOT NULL,
  SecString varchar(2000), PRIMARY KEY (EmployeeID, SecModule));
CREATE TABLE Project (ProjectID varchar(100) PRIMARY KEY, ProjectCode varchar(50), ProjectPhase varchar(50),
  ProjectName varchar(200), ClientID varchar(50), EmployeeID varchar(50), ProjectStatus varchar(20),
  AutoApproveTE smallint DEFAULT 0, AutoApproveEL smallint DEFAULT 0, BudgetID varchar(50),
  PreventTEEL smallint DEFAULT 0, Use_EmpfromBudgetOnly smallint DEFAULT 0,
  Use_ACfromBudgetOnly smallint DEFAULT 0, Use_ECfromBudgetOnly smallint DEFAULT 0,
  ProjectStreet varchar(100), ProjectStreet2 varchar(100), ProjectCity varchar(50), ProjectState varchar(50),
  ProjectZip varchar(20), ProjectCountry varchar(50), ProjectOther1 varchar(100), ProjectOther2 varchar(100),
  ProjectOther3 varchar(100), ProjectOther4 varchar(100), ProjectOther5 varchar(100),
  ProjectOther6 varchar(100), ProjectOther7 varchar(100), ProjectMemo text, ProjectConType varchar(30),
  ProjectPONum varchar(50), ProjectInvoiceType varchar(50), ProjectInvoiceFile varchar(255),
  ProjectJointInvType varchar(50), ProjectJointInvFile varchar(255), ProjectStatementType varchar(50),
  ProjectStatementFile varchar(255), ProjectMIType varchar(50), ProjectMIFile varchar(255),
  ProjectBillSchedFreq varchar(30), FSID varchar(50), FSExpID varchar(50), FSID2 varchar(50),
  ProfileCode varchar(50), CliConID varchar(50), ParentProjectID varchar(100), PhaseDescription varchar(255),
  ProjectStartDate timestamp, DueDate timestamp, LastUpdated timestamp, TermID uuid, CurrencyID uuid,
  ProjectConAmt numeric, ProjectConSettlementPercent numeric, ContractLaborAmount numeric,
  ContractExpAmount numeric, PercentComplete numeric, ProjectBillSchedRecurrAmt numeric,
  ProjectConRetainer numeric, PhasePercent numeric, ProjectIRateDays numeric, ProjectIRate numeric,
  MainServiceTax numeric, MainExpenseTax numeric, SeparatePhaseInvoice numeric, SendInvToContact numeric,
  ProjectCost numeric, calc_TotLaborCostWOExtra numeric, calc_TotLaborCostExtra numeric,
  calc_TotalLaborCostAmt numeric, calc_TotalLaborBillAmtWOExtra numeric, calc_TotalExtraLaborBillAmt numeric,
  calc_TotalLaborBillAmt numeric, calc_TotNonReimbExpCost numeric, calc_TotReimbExpCost numeric,
  calc_TotalExpCostAmt numeric, calc_TotalExpBillAmt numeric, calc_TotalAmtBillable numeric,
  calc_TotalAmtBilled numeric, calc_TotalAmtPaid numeric, calc_TotalAmtOwed numeric,
  calc_RetainerPaid numeric, calc_Total_bHours numeric, calc_Total_aHours numeric,
  ProjectIsPhase smallint DEFAULT 0, SkipTEEval smallint DEFAULT 0, SkipELEval smallint DEFAULT 0,
  StopatLimit smallint DEFAULT 0, UseProjectMemoOnInv smallint DEFAULT 0, AlwaysInBR smallint DEFAULT 0,
  ACRateSwitch smallint DEFAULT 0, Email_Invoice smallint DEFAULT 0, Joint_Invoice smallint DEFAULT 0,
  NoTax smallint DEFAULT 0, StopatCtrlHrs smallint DEFAULT 0, StopatCtrlExp smallint DEFAULT 0);
-- Groups of employees, activities, expenses, projects and clients; a client or project is put into
-- group 'ALL' when it is added.
CREATE TABLE EmployeeGroup (EGID varchar(50) PRIMARY KEY, EGName varchar(100));
CREATE TABLE EmployeeGroupDetail (EGID varchar(50), EmployeeID varchar(50));
CREATE TABLE Client (ClientID varchar(50) PRIMARY KEY, ClientCompany varchar(100), ClientLName varchar(50),
  ClientFName varchar(50), EmployeeID varchar(50), Status varchar(10) DEFAULT 'Active',
  ClientStreet varchar(100), ClientStreet2 varchar(100), ClientCity varchar(50), ClientState varchar(50),
  ClientZip varchar(20), ClientCountry varchar(50), ClientSince timestamp, LastUpdated timestamp,
  MainExpenseTax numeric DEFAULT 0, MainServiceTax numeric DEFAULT 0, Joint_Invoice smallint DEFAULT 0,
  Email_Invoice smallint DEFAULT 0, NoTax smallint DEFAULT 0, TermID uuid, CurrencyID uuid);
CREATE TABLE Activity (ActivityID varchar(50) PRIMARY KEY, ActivityDescription varchar(100),
  ActivityBillable smallint DEFAULT -1, AC_MinHours numeric DEFAULT 0, AC_BillRate numeric DEFAULT 0,
  IsInActive smallint DEFAULT 0, Tax1_Rate numeric DEFAULT 0, Tax2_Rate numeric DEFAULT 0,
  Tax3_Rate numeric DEFAULT 0);
CREATE TABLE Expense (ExpID varchar(50) PRIMARY KEY, ExpDescription varchar(100),
  ExpBillable smallint DEFAULT -1, ExpCost numeric DEFAULT 0, ExpMarkUp numeric DEFAULT 0,
  Reimbursable smallint DEFAULT 0, IsInActive smallint DEFAULT 0, Tax1_Rate numeric DEFAULT 0,
  Tax2_Rate numeric DEFAULT 0, Tax3_Rate numeric DEFAULT 0, Exp_Memo text);
CREATE TABLE ActivityGroup (AGID varchar(50) PRIMARY KEY, AGDesc varchar(100));
CREATE TABLE ActivityGroupDetail (AGID varchar(50), ActivityID varchar(50));
CREATE TABLE ExpenseGroup (XGID varchar(50) PRIMARY KEY, XGName varchar(100));
CREATE TABLE ExpenseGroupDetail (XGID varchar(50), ExpID varchar(50));
CREATE TABLE ProjectGroup (PGID varchar(50) PRIMARY KEY, PGName varchar(100));
CREATE TABLE ProjectGroupDetail (PGID varchar(50), ProjectID varchar(100));
CREATE TABLE ClientGroup (CGID varchar(50) PRIMARY KEY, CGName varchar(100));
CREATE TABLE ClientGroupDetail (CGDetailID varchar(50), ClientID varchar(50), CGID varchar(50));
-- Project control: the employees (ControlType 1), activities (2) and expenses (3) a project allows.
CREATE TABLE ProjectControl (ProjectControlID varchar(50), ProjectID varchar(100), ControlType integer,
  ControlID varchar(50), LastUpdated timestamp);
CREATE TABLE BudgetActivity (BAID uuid PRIMARY KEY, BudgetID varchar(50), EmployeeID varchar(50),
  EGID varchar(50), AGID varchar(50), ActivityID varchar(50), BADescription varchar(255),
  BAHours numeric DEFAULT 0, BARate numeric DEFAULT 0);
CREATE TABLE BudgetExpense (BEID uuid PRIMARY KEY, BudgetID varchar(50), EmployeeID varchar(50),
  EGID varchar(50), XGID varchar(50), ExpID varchar(50), BEDescription varchar(255),
  BEUnits numeric DEFAULT 0, BECost numeric DEFAULT 0, BEMarkup numeric DEFAULT 0, BETax1 numeric DEFAULT 0,
  BETax2 numeric DEFAULT 0, BETax3 numeric DEFAULT 0, BEDone numeric DEFAULT 0);
-- Invoices (a number per invoice, isDraft for drafts), payments applied to them and retainers.
CREATE TABLE TransactionTable (TransactionInvNum varchar(50), isDraft smallint, ProjectID varchar(100),
  ClientID varchar(50), TransactionID uuid, EmployeeID varchar(50), TransactionDate timestamp,
  InvoiceDate timestamp, PayID uuid, TransactionPayAmtApplied numeric DEFAULT 0,
  TransactionInvBillAmt numeric DEFAULT 0, MainServiceTaxAmt numeric DEFAULT 0,
  MainExpenseTaxAmt numeric DEFAULT 0, ServiceAmt numeric DEFAULT 0, ExpAmt numeric DEFAULT 0,
  InvRetainerAmtApplied numeric DEFAULT 0, CRA numeric DEFAULT 0,
  TransactionPayLateFeeRecd numeric DEFAULT 0, LateFeeAmt numeric DEFAULT 0,
  TransactionInvSendBillFlag varchar(1) DEFAULT 'Y', QBLinkID varchar(50),
  TransactionJointInv smallint DEFAULT 0, TransactionManInv smallint DEFAULT 0, LateFeeDate timestamp);
CREATE TABLE ClientContact (CliConID varchar(50), CliConLName varchar(50), CliConFName varchar(50),
  ClientID varchar(50));
CREATE TABLE TermsTable (TermID uuid PRIMARY KEY, Name varchar(50), GraceDays integer);
CREATE TABLE CurrencyMultiplier (CurrencyID uuid PRIMARY KEY, Country varchar(50));
-- Fee schedules (Project.FSID, FSExpID): their lines are FeeScheduleDetail(Exp) below.
CREATE TABLE FeeSchedule (FSID varchar(50) PRIMARY KEY, FSName varchar(100), status varchar(10));
CREATE TABLE FeeScheduleExp (FSExpID varchar(50) PRIMARY KEY, FSName varchar(100), status varchar(10));
CREATE TABLE Budget (BudgetID varchar(50) PRIMARY KEY, BudgetGroupDesc varchar(100),
  IsEstimate smallint DEFAULT 0, status varchar(10), CreatedBy varchar(50));
-- time cards (TimeExpense/TC2.aspx, TimeExpense/SimpleTE.aspx, TimeExpense/SubmitForm.aspx; GALNOREX_TimeEntry)
-- TEBill/TEPosted(approved)/TEOT/TEXtraWork/TEComp/TEFlag1-3 are flags; ApprovalStatus 1 = submitted;
-- TEBillStatus N = not billed; aHours = actual hours, TEHours = billable hours.
CREATE TABLE TimeEntry (ProjectID varchar(100), ActivityID varchar(50), TEHours numeric DEFAULT 0,
  aHours numeric DEFAULT 0, TECostRate numeric DEFAULT 0, TEBillRate numeric DEFAULT 0,
  TETax1 numeric DEFAULT 0, TETax2 numeric DEFAULT 0, TETax3 numeric DEFAULT 0,
  TEXtraWork smallint DEFAULT 0, TEBill smallint DEFAULT 0, TEID uuid PRIMARY KEY DEFAULT gen_random_uuid(), TEDate timestamp,
  EmployeeID varchar(50), ProjectName varchar(200), TEDescription varchar(50), TEMemo text,
  TEStartTime timestamp, TEStopTime timestamp, TEPosted smallint DEFAULT 0, TEOT smallint DEFAULT 0,
  TEComp smallint DEFAULT 0, ApprovalStatus smallint DEFAULT 0, ApprovedBy varchar(50),
  TEFlag1 smallint DEFAULT 0, TEFlag2 smallint DEFAULT 0, TEFlag3 smallint DEFAULT 0, TEOther1 varchar(255),
  TEBillStatus varchar(5) DEFAULT 'N', TransactionID uuid, LastUpdated timestamp);
-- expense log (TimeExpense/EL1.aspx): the page reads "SELECT Project.ProjectName, *" by position,
-- so ELID, EmployeeID, ProjectID, ExpID, ELDescription and ELCost come first and ELDate is 12th.
CREATE TABLE ExpenseLog (ELID uuid PRIMARY KEY DEFAULT gen_random_uuid(), EmployeeID varchar(50),
  ProjectID varchar(100), ExpID varchar(50), ELDescription varchar(50), ELCost numeric DEFAULT 0,
  ELUnits numeric DEFAULT 0, ELMarkup numeric DEFAULT 0, ELChgAmt numeric DEFAULT 0, ApprovedBy varchar(50),
  LastUpdated timestamp, ELDate timestamp, ELTax1 numeric DEFAULT 0, ELTax2 numeric DEFAULT 0, ELTax3 numeric DEFAULT 0,
  ELTaxFlag smallint DEFAULT 0, ELBillable smallint DEFAULT 0, ELPosted smallint DEFAULT 0,
  ELBilled varchar(1) DEFAULT 'N', ELMemo text, ELMemoFlag smallint DEFAULT 0, Reimbursable smallint DEFAULT 0,
  ELPaid smallint DEFAULT 0, ApprovalStatus smallint DEFAULT 0, TransactionID uuid);
-- PayMethod: the hex digit of DORVEDOR_PayMethod (1 Cash … 9 Other, A Use Retainer).
CREATE TABLE Payment (PayID uuid PRIMARY KEY, ClientID varchar(50), PayAmt numeric DEFAULT 0,
  PayRetainer smallint DEFAULT 0, PayMethod varchar(10), PayDate timestamp, PayRef varchar(100),
  PayMemo varchar(255), PayRemainder numeric DEFAULT 0, PayModifiedBy varchar(50));
CREATE TABLE FeeScheduleDetail (FSID varchar(50), ActivityID varchar(50), EmployeeID varchar(50),
  EGID varchar(50), AGID varchar(50), FSBillRate numeric, FSMinHours numeric);
CREATE TABLE FeeScheduleDetailExp (FSExpID varchar(50), ExpID varchar(50), EmployeeID varchar(50),
  EGID varchar(50), XGID varchar(50), ExpCost numeric, Amount numeric, FSExpMarkup numeric,
  Tax1_Rate numeric, Tax2_Rate numeric, Tax3_Rate numeric, Reimbursable smallint);
-- The control hours (of an activity) or units (of an expense) of one employee on one project.
CREATE TABLE EmployeeProjectData (LineID uuid PRIMARY KEY, ProjectID varchar(100), EmployeeID varchar(50),
  ActivityID varchar(50), ExpID varchar(50), ControlHours numeric DEFAULT 0, ControlUnits numeric DEFAULT 0,
  LastUpdated timestamp);
CREATE TABLE BillingScheduleDetail (TransactionID uuid, BSDStatus varchar(10));
