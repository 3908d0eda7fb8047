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
  IsSub smallint DEFAULT 0, EmpBillRate numeric DEFAULT 0, BQUser smallint DEFAULT 0);
-- One row per employee and product module that may use it (Misc1 = the module's code).
CREATE TABLE WebUsers (EmployeeID varchar(50), Misc1 varchar(20));
-- Who is logged on: Misc1 = product code, Misc2 = the client's address.
CREATE TABLE BQUsers (UserID varchar(50), EmployeeID varchar(50), LoginTime timestamp, Misc1 varchar(20), Misc2 varchar(100));
-- gf_GetSettings / gf_WriteSettings: EmployeeID '' holds the global value of a setting.
CREATE TABLE WebSettings (EmployeeID varchar(50) NOT NULL DEFAULT '', SettingName varchar(100) NOT NULL,
  SettingValue varchar(2000), PRIMARY KEY (EmployeeID, SettingName));
-- gf_GetSecuritySettings: the "|"-separated flags of one security module for one user
-- (module 0 holds the password first; SUPERVISOR's module 0 starts with 1 when security is on).
CREATE TABLE WebSecurity (EmployeeID varchar(50) NOT NULL, SecModule integer NOT NULL, SecString varchar(2000),
  PRIMARY KEY (EmployeeID, SecModule));
CREATE TABLE Project (ProjectID varchar(100) PRIMARY KEY, ProjectCode varchar(50), ProjectPhase varchar(50),
  ProjectName varchar(200), ClientID varchar(50), EmployeeID varchar(50), ProjectStatus varchar(20),
  AutoApproveTE smallint DEFAULT 0, AutoApproveEL smallint DEFAULT 0);

-- user management (002_ValleNex)
-- Employee groups, for the "Employee Groups" / "Vendor Groups" views of frmUserManagment.
CREATE TABLE IF NOT EXISTS EmployeeGroup (EGID varchar(50) PRIMARY KEY, EGName varchar(100));
CREATE TABLE IF NOT EXISTS EmployeeGroupDetail (EGID varchar(50), EmployeeID varchar(50));

-- Projects page and its quick-client popup (Project/Project.aspx, Project/ProjectAddNewClient.aspx).
-- Tables other pages share are created only where missing, and columns added only where missing,
-- so this part loads after theirs whatever they hold.
ALTER TABLE Project ADD COLUMN IF NOT EXISTS ProjectStreet varchar(100), ADD COLUMN IF NOT EXISTS ProjectStreet2 varchar(100),
  ADD COLUMN IF NOT EXISTS ProjectCity varchar(50), ADD COLUMN IF NOT EXISTS ProjectState varchar(50),
  ADD COLUMN IF NOT EXISTS ProjectZip varchar(20), ADD COLUMN IF NOT EXISTS ProjectCountry varchar(50),
  ADD COLUMN IF NOT EXISTS ProjectOther1 varchar(100), ADD COLUMN IF NOT EXISTS ProjectOther2 varchar(100),
  ADD COLUMN IF NOT EXISTS ProjectOther3 varchar(100), ADD COLUMN IF NOT EXISTS ProjectOther4 varchar(100),
  ADD COLUMN IF NOT EXISTS ProjectOther5 varchar(100), ADD COLUMN IF NOT EXISTS ProjectOther6 varchar(100),
  ADD COLUMN IF NOT EXISTS ProjectOther7 varchar(100), ADD COLUMN IF NOT EXISTS ProjectMemo text,
  ADD COLUMN IF NOT EXISTS ProjectConType varchar(30), ADD COLUMN IF NOT EXISTS ProjectPONum varchar(50),
  ADD COLUMN IF NOT EXISTS ProjectInvoiceType varchar(50), ADD COLUMN IF NOT EXISTS ProjectInvoiceFile varchar(255),
  ADD COLUMN IF NOT EXISTS ProjectJointInvType varchar(50), ADD COLUMN IF NOT EXISTS ProjectJointInvFile varchar(255),
  ADD COLUMN IF NOT EXISTS ProjectStatementType varchar(50), ADD COLUMN IF NOT EXISTS ProjectStatementFile varchar(255),
  ADD COLUMN IF NOT EXISTS ProjectMIType varchar(50), ADD COLUMN IF NOT EXISTS ProjectMIFile varchar(255),
  ADD COLUMN IF NOT EXISTS ProjectBillSchedFreq varchar(30), ADD COLUMN IF NOT EXISTS BudgetID varchar(50),
  ADD COLUMN IF NOT EXISTS FSID varchar(50), ADD COLUMN IF NOT EXISTS FSExpID varchar(50), ADD COLUMN IF NOT EXISTS FSID2 varchar(50),
  ADD COLUMN IF NOT EXISTS ProfileCode varchar(50), ADD COLUMN IF NOT EXISTS CliConID varchar(50),
  ADD COLUMN IF NOT EXISTS ParentProjectID varchar(100), ADD COLUMN IF NOT EXISTS PhaseDescription varchar(255),
  ADD COLUMN IF NOT EXISTS ProjectStartDate timestamp, ADD COLUMN IF NOT EXISTS DueDate timestamp,
  ADD COLUMN IF NOT EXISTS LastUpdated timestamp, ADD COLUMN IF NOT EXISTS TermID uuid, ADD COLUMN IF NOT EXISTS CurrencyID uuid,
  ADD COLUMN IF NOT EXISTS ProjectConAmt numeric, ADD COLUMN IF NOT EXISTS ProjectConSettlementPercent numeric,
  ADD COLUMN IF NOT EXISTS ContractLaborAmount numeric, ADD COLUMN IF NOT EXISTS ContractExpAmount numeric,
  ADD COLUMN IF NOT EXISTS PercentComplete numeric, ADD COLUMN IF NOT EXISTS ProjectBillSchedRecurrAmt numeric,
  ADD COLUMN IF NOT EXISTS ProjectConRetainer numeric, ADD COLUMN IF NOT EXISTS PhasePercent numeric,
  ADD COLUMN IF NOT EXISTS ProjectIRateDays numeric, ADD COLUMN IF NOT EXISTS ProjectIRate numeric,
  ADD COLUMN IF NOT EXISTS MainServiceTax numeric, ADD COLUMN IF NOT EXISTS MainExpenseTax numeric,
  ADD COLUMN IF NOT EXISTS SeparatePhaseInvoice numeric, ADD COLUMN IF NOT EXISTS SendInvToContact numeric,
  ADD COLUMN IF NOT EXISTS ProjectCost numeric, ADD COLUMN IF NOT EXISTS calc_TotLaborCostWOExtra numeric,
  ADD COLUMN IF NOT EXISTS calc_TotLaborCostExtra numeric, ADD COLUMN IF NOT EXISTS calc_TotalLaborCostAmt numeric,
  ADD COLUMN IF NOT EXISTS calc_TotalLaborBillAmtWOExtra numeric, ADD COLUMN IF NOT EXISTS calc_TotalExtraLaborBillAmt numeric,
  ADD COLUMN IF NOT EXISTS calc_TotalLaborBillAmt numeric, ADD COLUMN IF NOT EXISTS calc_TotNonReimbExpCost numeric,
  ADD COLUMN IF NOT EXISTS calc_TotReimbExpCost numeric, ADD COLUMN IF NOT EXISTS calc_TotalExpCostAmt numeric,
  ADD COLUMN IF NOT EXISTS calc_TotalExpBillAmt numeric, ADD COLUMN IF NOT EXISTS calc_TotalAmtBillable numeric,
  ADD COLUMN IF NOT EXISTS calc_TotalAmtBilled numeric, ADD COLUMN IF NOT EXISTS calc_TotalAmtPaid numeric,
  ADD COLUMN IF NOT EXISTS calc_TotalAmtOwed numeric, ADD COLUMN IF NOT EXISTS calc_RetainerPaid numeric,
  ADD COLUMN IF NOT EXISTS calc_Total_bHours numeric, ADD COLUMN IF NOT EXISTS calc_Total_aHours numeric,
  ADD COLUMN IF NOT EXISTS ProjectIsPhase smallint DEFAULT 0, ADD COLUMN IF NOT EXISTS SkipTEEval smallint DEFAULT 0,
  ADD COLUMN IF NOT EXISTS SkipELEval smallint DEFAULT 0, ADD COLUMN IF NOT EXISTS StopatLimit smallint DEFAULT 0,
  ADD COLUMN IF NOT EXISTS PreventTEEL smallint DEFAULT 0, ADD COLUMN IF NOT EXISTS UseProjectMemoOnInv smallint DEFAULT 0,
  ADD COLUMN IF NOT EXISTS AlwaysInBR smallint DEFAULT 0, ADD COLUMN IF NOT EXISTS ACRateSwitch smallint DEFAULT 0,
  ADD COLUMN IF NOT EXISTS Use_ACfromBudgetOnly smallint DEFAULT 0, ADD COLUMN IF NOT EXISTS Use_ECfromBudgetOnly smallint DEFAULT 0,
  ADD COLUMN IF NOT EXISTS Use_EmpfromBudgetOnly smallint DEFAULT 0, ADD COLUMN IF NOT EXISTS Email_Invoice smallint DEFAULT 0,
  ADD COLUMN IF NOT EXISTS Joint_Invoice smallint DEFAULT 0, ADD COLUMN IF NOT EXISTS NoTax smallint DEFAULT 0,
  ADD COLUMN IF NOT EXISTS StopatCtrlHrs smallint DEFAULT 0, ADD COLUMN IF NOT EXISTS StopatCtrlExp smallint DEFAULT 0;
CREATE TABLE IF NOT EXISTS Client (ClientID varchar(50) PRIMARY KEY);
ALTER TABLE Client ADD COLUMN IF NOT EXISTS ClientCompany varchar(100), ADD COLUMN IF NOT EXISTS ClientLName varchar(50),
  ADD COLUMN IF NOT EXISTS ClientFName varchar(50), ADD COLUMN IF NOT EXISTS EmployeeID varchar(50),
  ADD COLUMN IF NOT EXISTS Status varchar(10) DEFAULT 'Active', ADD COLUMN IF NOT EXISTS ClientStreet varchar(100),
  ADD COLUMN IF NOT EXISTS ClientStreet2 varchar(100), ADD COLUMN IF NOT EXISTS ClientCity varchar(50),
  ADD COLUMN IF NOT EXISTS ClientState varchar(50), ADD COLUMN IF NOT EXISTS ClientZip varchar(20),
  ADD COLUMN IF NOT EXISTS ClientCountry varchar(50), ADD COLUMN IF NOT EXISTS ClientSince timestamp,
  ADD COLUMN IF NOT EXISTS LastUpdated timestamp, ADD COLUMN IF NOT EXISTS MainExpenseTax numeric DEFAULT 0,
  ADD COLUMN IF NOT EXISTS MainServiceTax numeric DEFAULT 0, ADD COLUMN IF NOT EXISTS Joint_Invoice smallint DEFAULT 0,
  ADD COLUMN IF NOT EXISTS Email_Invoice smallint DEFAULT 0, ADD COLUMN IF NOT EXISTS NoTax smallint DEFAULT 0,
  ADD COLUMN IF NOT EXISTS TermID uuid, ADD COLUMN IF NOT EXISTS CurrencyID uuid;
CREATE TABLE IF NOT EXISTS ClientContact (CliConID varchar(50), CliConLName varchar(50), CliConFName varchar(50), ClientID varchar(50));
CREATE TABLE IF NOT EXISTS ClientGroup (CGID varchar(50) PRIMARY KEY, CGName varchar(100));
CREATE TABLE IF NOT EXISTS ClientGroupDetail (CGDetailID varchar(50), ClientID varchar(50), CGID varchar(50));
CREATE TABLE IF NOT EXISTS ProjectGroup (PGID varchar(50) PRIMARY KEY, PGName varchar(100));
CREATE TABLE IF NOT EXISTS ProjectGroupDetail (PGID varchar(50), ProjectID varchar(100));
CREATE TABLE IF NOT EXISTS TermsTable (TermID uuid PRIMARY KEY, Name varchar(50));
CREATE TABLE IF NOT EXISTS CurrencyMultiplier (CurrencyID uuid PRIMARY KEY, Country varchar(50));
CREATE TABLE IF NOT EXISTS FeeSchedule (FSID varchar(50) PRIMARY KEY, FSName varchar(100), status varchar(10));
CREATE TABLE IF NOT EXISTS FeeScheduleExp (FSExpID varchar(50) PRIMARY KEY, FSName varchar(100), status varchar(10));
CREATE TABLE IF NOT EXISTS Budget (BudgetID varchar(50) PRIMARY KEY);
ALTER TABLE Budget ADD COLUMN IF NOT EXISTS BudgetGroupDesc varchar(100), ADD COLUMN IF NOT EXISTS IsEstimate smallint DEFAULT 0,
  ADD COLUMN IF NOT EXISTS status varchar(10);
CREATE TABLE IF NOT EXISTS Activity (ActivityID varchar(50) PRIMARY KEY);
ALTER TABLE Activity ADD COLUMN IF NOT EXISTS ActivityBillable smallint DEFAULT -1;
CREATE TABLE IF NOT EXISTS TimeEntry (ProjectID varchar(100));
ALTER TABLE TimeEntry ADD COLUMN IF NOT EXISTS ProjectID varchar(100), ADD COLUMN IF NOT EXISTS ActivityID varchar(50),
  ADD COLUMN IF NOT EXISTS TEHours numeric DEFAULT 0, ADD COLUMN IF NOT EXISTS aHours numeric DEFAULT 0,
  ADD COLUMN IF NOT EXISTS TECostRate numeric DEFAULT 0, ADD COLUMN IF NOT EXISTS TEBillRate numeric DEFAULT 0,
  ADD COLUMN IF NOT EXISTS TETax1 numeric DEFAULT 0, ADD COLUMN IF NOT EXISTS TETax2 numeric DEFAULT 0,
  ADD COLUMN IF NOT EXISTS TETax3 numeric DEFAULT 0, ADD COLUMN IF NOT EXISTS TEXtraWork smallint DEFAULT 0,
  ADD COLUMN IF NOT EXISTS TEBill smallint DEFAULT 0;
CREATE TABLE IF NOT EXISTS ExpenseLog (ProjectID varchar(100));
ALTER TABLE ExpenseLog ADD COLUMN IF NOT EXISTS ProjectID varchar(100), ADD COLUMN IF NOT EXISTS ELCost numeric DEFAULT 0,
  ADD COLUMN IF NOT EXISTS ELUnits numeric DEFAULT 0, ADD COLUMN IF NOT EXISTS ELChgAmt numeric DEFAULT 0,
  ADD COLUMN IF NOT EXISTS ELBillable smallint DEFAULT 0;
CREATE TABLE IF NOT EXISTS TransactionTable (ProjectID varchar(100));
ALTER TABLE TransactionTable ADD COLUMN IF NOT EXISTS ProjectID varchar(100), ADD COLUMN IF NOT EXISTS ClientID varchar(50),
  ADD COLUMN IF NOT EXISTS TransactionInvNum varchar(50), ADD COLUMN IF NOT EXISTS PayID uuid,
  ADD COLUMN IF NOT EXISTS TransactionPayAmtApplied numeric DEFAULT 0, ADD COLUMN IF NOT EXISTS TransactionInvBillAmt numeric DEFAULT 0,
  ADD COLUMN IF NOT EXISTS MainServiceTaxAmt numeric DEFAULT 0, ADD COLUMN IF NOT EXISTS MainExpenseTaxAmt numeric DEFAULT 0,
  ADD COLUMN IF NOT EXISTS ServiceAmt numeric DEFAULT 0, ADD COLUMN IF NOT EXISTS ExpAmt numeric DEFAULT 0,
  ADD COLUMN IF NOT EXISTS InvRetainerAmtApplied numeric DEFAULT 0, ADD COLUMN IF NOT EXISTS CRA numeric DEFAULT 0;
CREATE TABLE IF NOT EXISTS Payment (PayID uuid PRIMARY KEY);
ALTER TABLE Payment ADD COLUMN IF NOT EXISTS ClientID varchar(50), ADD COLUMN IF NOT EXISTS PayAmt numeric DEFAULT 0,
  ADD COLUMN IF NOT EXISTS PayRetainer smallint DEFAULT 0, ADD COLUMN IF NOT EXISTS PayMethod varchar(10);
