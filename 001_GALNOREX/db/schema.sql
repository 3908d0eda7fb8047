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

-- payments (DORVEDOR_Payments/Payment.aspx: BL_Payments, DL_Payments)
CREATE TABLE Client (ClientID varchar(50) PRIMARY KEY, ClientCompany varchar(100), Status varchar(10) DEFAULT 'Active');
-- Invoice lines (TransactionInvNum other than '0'), payment lines (PayID, the invoice's number) and
-- retainer lines (TransactionInvNum '0'; ProjectID '{CLIENT RETAINER}' for a client's retainer).
CREATE TABLE TransactionTable (TransactionID uuid PRIMARY KEY, ProjectID varchar(100), ClientID varchar(50),
  TransactionInvNum varchar(50) DEFAULT '0', IsDraft smallint, InvoiceDate timestamp, PayID uuid,
  TransactionInvBillAmt numeric DEFAULT 0, TransactionPayAmtApplied numeric DEFAULT 0, TransactionPayLateFeeRecd numeric DEFAULT 0,
  LateFeeAmt numeric DEFAULT 0, InvRetainerAmtApplied numeric DEFAULT 0, CRA numeric DEFAULT 0);
-- PayMethod: the hex digit of DORVEDOR_PayMethod (1 Cash … 9 Other, A Use Retainer).
CREATE TABLE Payment (PayID uuid PRIMARY KEY, ClientID varchar(50), PayDate timestamp, PayAmt numeric DEFAULT 0,
  PayMethod varchar(1), PayRef varchar(100), PayMemo varchar(255), PayRetainer smallint DEFAULT 0,
  PayRemainder numeric DEFAULT 0, PayModifiedBy varchar(50));
