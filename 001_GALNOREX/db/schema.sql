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
  EmpCostRate numeric DEFAULT 0, EmpOTBillRate numeric DEFAULT 0, EmpOTCostRate numeric DEFAULT 0, AutoOTCheck smallint DEFAULT 0,
  StandardHours numeric, StandardDayHours numeric, CompTimeHours numeric, CompTimeFreq integer);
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
  AutoApproveTE smallint DEFAULT 0, AutoApproveEL smallint DEFAULT 0,
  BudgetID varchar(50), Use_EmpfromBudgetOnly smallint DEFAULT 0, Use_ACfromBudgetOnly smallint DEFAULT 0,
  Use_ECfromBudgetOnly smallint DEFAULT 0, PreventTEEL smallint DEFAULT 0, FSID varchar(50));

-- user management (002_ValleNex)
-- Employee groups, for the "Employee Groups" / "Vendor Groups" views of frmUserManagment.
CREATE TABLE IF NOT EXISTS EmployeeGroup (EGID varchar(50) PRIMARY KEY, EGName varchar(100));
CREATE TABLE IF NOT EXISTS EmployeeGroupDetail (EGID varchar(50), EmployeeID varchar(50));

-- time cards (TimeExpense/TC2.aspx, TimeExpense/SimpleTE.aspx, TimeExpense/SubmitForm.aspx; GALNOREX_TimeEntry)
-- TEBill/TEPosted(approved)/TEOT/TEXtraWork/TEComp/TEFlag1-3 are flags; ApprovalStatus 1 = submitted;
-- TEBillStatus N = not billed; aHours = actual hours, TEHours = billable hours.
CREATE TABLE TimeEntry (TEID uuid PRIMARY KEY, TEDate timestamp, EmployeeID varchar(50), ProjectID varchar(100),
  ProjectName varchar(200), ActivityID varchar(50), aHours numeric DEFAULT 0, TEHours numeric DEFAULT 0,
  TEDescription varchar(50), TEMemo text, TEStartTime timestamp, TEStopTime timestamp, TEBillRate numeric DEFAULT 0,
  TECostRate numeric DEFAULT 0, TETax1 numeric DEFAULT 0, TETax2 numeric DEFAULT 0, TETax3 numeric DEFAULT 0,
  TEBill smallint DEFAULT 0, TEPosted smallint DEFAULT 0, TEOT smallint DEFAULT 0, TEXtraWork smallint DEFAULT 0,
  TEComp smallint DEFAULT 0, ApprovalStatus smallint DEFAULT 0, ApprovedBy varchar(50), TEFlag1 smallint DEFAULT 0,
  TEFlag2 smallint DEFAULT 0, TEFlag3 smallint DEFAULT 0, TEOther1 varchar(255), TEBillStatus varchar(5) DEFAULT 'N',
  TransactionID uuid, LastUpdated timestamp);
CREATE TABLE IF NOT EXISTS Activity (ActivityID varchar(50) PRIMARY KEY, ActivityDescription varchar(100), ActivityBillable smallint DEFAULT -1,
  AC_BillRate numeric DEFAULT 0, AC_MinHours numeric DEFAULT 0, Tax1_Rate numeric DEFAULT 0, Tax2_Rate numeric DEFAULT 0,
  Tax3_Rate numeric DEFAULT 0, IsInActive smallint DEFAULT 0);
CREATE TABLE IF NOT EXISTS ActivityGroupDetail (AGID varchar(50), ActivityID varchar(50));
CREATE TABLE IF NOT EXISTS BudgetActivity (BudgetID varchar(50), EmployeeID varchar(50), EGID varchar(50), ActivityID varchar(50), AGID varchar(50));
CREATE TABLE IF NOT EXISTS ProjectControl (ProjectID varchar(100), ControlType integer, ControlID varchar(50));
-- Service fee schedules (Project.FSID): a line for an employee and/or activity (empty = any).
CREATE TABLE IF NOT EXISTS FeeSchedule (FSID varchar(50) PRIMARY KEY, FSName varchar(100), Status varchar(20));
CREATE TABLE IF NOT EXISTS FeeScheduleDetail (FSID varchar(50), ActivityID varchar(50), EmployeeID varchar(50), EGID varchar(50),
  AGID varchar(50), FSBillRate numeric DEFAULT 0, FSMinHours numeric);
