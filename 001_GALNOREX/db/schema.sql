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
  AutoApproveTE smallint DEFAULT 0, AutoApproveEL smallint DEFAULT 0, BudgetID varchar(50), PreventTEEL smallint DEFAULT 0,
  Use_EmpfromBudgetOnly smallint DEFAULT 0, Use_ACfromBudgetOnly smallint DEFAULT 0, Use_ECfromBudgetOnly smallint DEFAULT 0);

-- user management (002_ValleNex)
-- Employee groups, for the "Employee Groups" / "Vendor Groups" views of frmUserManagment.
CREATE TABLE IF NOT EXISTS EmployeeGroup (EGID varchar(50) PRIMARY KEY, EGName varchar(100));
CREATE TABLE IF NOT EXISTS EmployeeGroupDetail (EGID varchar(50), EmployeeID varchar(50));

-- budget (Budget page): budgets, their activity and expense lines, the groups and fee schedules
-- that fill a line's rates.
CREATE TABLE IF NOT EXISTS Budget (BudgetID varchar(50) PRIMARY KEY, BudgetGroupDesc varchar(200),
  CreatedBy varchar(50), IsEstimate smallint DEFAULT 0, status varchar(20));
CREATE TABLE IF NOT EXISTS BudgetActivity (BAID uuid PRIMARY KEY, BudgetID varchar(50), EmployeeID varchar(50),
  EGID varchar(50), ActivityID varchar(50), AGID varchar(50), BADescription varchar(255),
  BAHours numeric DEFAULT 0, BARate numeric DEFAULT 0);
CREATE TABLE IF NOT EXISTS BudgetExpense (BEID uuid PRIMARY KEY, BudgetID varchar(50), EmployeeID varchar(50),
  EGID varchar(50), ExpID varchar(50), XGID varchar(50), BEDescription varchar(255), BEUnits numeric DEFAULT 0,
  BECost numeric DEFAULT 0, BEMarkup numeric DEFAULT 0, BETax1 numeric DEFAULT 0, BETax2 numeric DEFAULT 0,
  BETax3 numeric DEFAULT 0, BEDone numeric DEFAULT 0);
CREATE TABLE IF NOT EXISTS Activity (ActivityID varchar(50) PRIMARY KEY, ActivityDescription varchar(255),
  ActivityBillable smallint DEFAULT -1, AC_MinHours numeric DEFAULT 0, AC_BillRate numeric DEFAULT 0,
  IsInActive smallint DEFAULT 0);
CREATE TABLE IF NOT EXISTS Expense (ExpID varchar(50) PRIMARY KEY, ExpDescription varchar(255),
  ExpBillable smallint DEFAULT -1, ExpCost numeric DEFAULT 0, ExpMarkUp numeric DEFAULT 0,
  Reimbursable smallint DEFAULT 0, IsInActive smallint DEFAULT 0, Tax1_Rate numeric DEFAULT 0,
  Tax2_Rate numeric DEFAULT 0, Tax3_Rate numeric DEFAULT 0);
CREATE TABLE IF NOT EXISTS ActivityGroup (AGID varchar(50) PRIMARY KEY, AGDesc varchar(200));
CREATE TABLE IF NOT EXISTS ActivityGroupDetail (AGID varchar(50), ActivityID varchar(50));
CREATE TABLE IF NOT EXISTS ExpenseGroup (XGID varchar(50) PRIMARY KEY, XGName varchar(200));
CREATE TABLE IF NOT EXISTS ExpenseGroupDetail (XGID varchar(50), ExpID varchar(50));
CREATE TABLE IF NOT EXISTS FeeSchedule (FSID varchar(50) PRIMARY KEY, FSName varchar(200), status varchar(20));
CREATE TABLE IF NOT EXISTS FeeScheduleExp (FSExpID varchar(50) PRIMARY KEY, FSName varchar(200), status varchar(20));
CREATE TABLE IF NOT EXISTS FeeScheduleDetail (FSID varchar(50), ActivityID varchar(50), EmployeeID varchar(50),
  EGID varchar(50), AGID varchar(50), FSBillRate numeric, FSMinHours numeric);
CREATE TABLE IF NOT EXISTS FeeScheduleDetailExp (FSExpID varchar(50), ExpID varchar(50), EmployeeID varchar(50),
  EGID varchar(50), XGID varchar(50), ExpCost numeric, Amount numeric, FSExpMarkup numeric,
  Tax1_Rate numeric, Tax2_Rate numeric, Tax3_Rate numeric);

-- project control (ProjectControl2, projectcontrol.aspx, Project/ProjectClone.aspx): the employees
-- (ControlType 1), activities (2) and expenses (3) a project allows, one row each; project groups
-- that a project's control rows are cloned onto.
CREATE TABLE IF NOT EXISTS ProjectControl (ProjectControlID uuid PRIMARY KEY, ProjectID varchar(100),
  ControlType numeric, ControlID varchar(50), LastUpdated timestamp);
CREATE TABLE IF NOT EXISTS ProjectGroup (PGID varchar(50) PRIMARY KEY, PGName varchar(100));
CREATE TABLE IF NOT EXISTS ProjectGroupDetail (PGID varchar(50), ProjectID varchar(100));
-- The control hours (of an activity) or units (of an expense) of one employee on one project.
CREATE TABLE IF NOT EXISTS EmployeeProjectData (LineID uuid PRIMARY KEY, ProjectID varchar(100), EmployeeID varchar(50),
  ActivityID varchar(50), ExpID varchar(50), ControlHours numeric DEFAULT 0, ControlUnits numeric DEFAULT 0,
  LastUpdated timestamp);
