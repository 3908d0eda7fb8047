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
  AutoApproveTE smallint DEFAULT 0, AutoApproveEL smallint DEFAULT 0, TermID uuid, ProjectInvoiceType varchar(50),
  ProjectInvoiceFile varchar(255), ProjectMIType varchar(50), ProjectMIFile varchar(255), ProjectStatementType varchar(50),
  ProjectStatementFile varchar(255), ProjectJointInvType varchar(50), ProjectJointInvFile varchar(255),
  ProjectIRateDays numeric, ProjectIRate numeric, ProjectConType varchar(50), Email_Invoice smallint DEFAULT 0);

-- user management (002_ValleNex)
-- Employee groups, for the "Employee Groups" / "Vendor Groups" views of frmUserManagment.
CREATE TABLE IF NOT EXISTS EmployeeGroup (EGID varchar(50) PRIMARY KEY, EGName varchar(100));
CREATE TABLE IF NOT EXISTS EmployeeGroupDetail (EGID varchar(50), EmployeeID varchar(50));

-- invoice review (Billing/InvReview.aspx)
CREATE TABLE IF NOT EXISTS Client (ClientID varchar(50) PRIMARY KEY, ClientCompany varchar(100), TermID uuid);
CREATE TABLE IF NOT EXISTS ClientGroup (CGID varchar(50) PRIMARY KEY, CGName varchar(100));
CREATE TABLE IF NOT EXISTS ClientGroupDetail (CGID varchar(50), ClientID varchar(50));
CREATE TABLE IF NOT EXISTS ProjectGroup (PGID varchar(50) PRIMARY KEY, PGName varchar(100));
CREATE TABLE IF NOT EXISTS ProjectGroupDetail (PGID varchar(50), ProjectID varchar(100));
CREATE TABLE IF NOT EXISTS TermsTable (TermID uuid PRIMARY KEY, GraceDays integer);
CREATE TABLE IF NOT EXISTS Payment (PayID uuid PRIMARY KEY);
-- One row per project billed on an invoice (a joint invoice has several under one number); a draft's
-- number is in <>, '0' means none. Send/bill flag 'Y' = not printed, 'B' = printed.
CREATE TABLE IF NOT EXISTS TransactionTable (TransactionID uuid PRIMARY KEY, TransactionInvNum varchar(50),
  IsDraft smallint DEFAULT 0, TransactionInvSendBillFlag varchar(1) DEFAULT 'Y', PayID uuid, ProjectID varchar(100),
  EmployeeID varchar(50), InvoiceDate timestamp, TransactionInvBillAmt numeric, QBLinkID varchar(50),
  TransactionJointInv smallint DEFAULT 0, TransactionManInv smallint DEFAULT 0, LateFeeAmt numeric, LateFeeDate timestamp,
  TransactionPayLateFeeRecd numeric, TransactionPayAmtApplied numeric, ServiceAmt numeric, ExpAmt numeric,
  MainServiceTaxAmt numeric, MainExpenseTaxAmt numeric);
CREATE TABLE IF NOT EXISTS BillingScheduleDetail (TransactionID uuid, BSDStatus varchar(10));
CREATE TABLE IF NOT EXISTS TimeEntry (TEID uuid PRIMARY KEY, TEBillStatus varchar(1) DEFAULT 'N', TransactionID uuid);
CREATE TABLE IF NOT EXISTS ExpenseLog (ELID uuid PRIMARY KEY, ELBilled varchar(1) DEFAULT 'N', TransactionID uuid);
