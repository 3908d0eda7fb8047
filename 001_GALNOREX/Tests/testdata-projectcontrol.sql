-- Test data for the project-control tests (IDs start with P11).
INSERT INTO Employee (EmployeeID, EmpFName, EmpLName, Status) VALUES ('P11E1', 'Pia', 'One', 'Active'), ('P11E2', 'Per', 'Two', 'Active');
INSERT INTO EmployeeGroup (EGID, EGName) VALUES ('P11EG', 'Site crew');
INSERT INTO EmployeeGroupDetail (EGID, EmployeeID) VALUES ('P11EG', 'P11E2');
INSERT INTO Activity (ActivityID, ActivityDescription) VALUES ('P11ACT1', 'Survey'), ('P11ACT2', 'Report');
INSERT INTO Expense (ExpID, ExpDescription, ExpCost) VALUES ('P11EXP1', 'Fuel', 2), ('P11EXP2', 'Hotel', 90);
INSERT INTO Budget (BudgetID, BudgetGroupDesc, IsEstimate, status) VALUES ('P11-BUD', 'Survey budget', 0, 'Active');
INSERT INTO BudgetActivity (BAID, BudgetID, EmployeeID, EGID, ActivityID) VALUES
  ('11a00000-0000-0000-0000-000000000001', 'P11-BUD', 'P11E1', NULL, 'P11ACT1'),
  ('11a00000-0000-0000-0000-000000000002', 'P11-BUD', NULL, 'P11EG', 'P11ACT1');
INSERT INTO BudgetExpense (BEID, BudgetID, EmployeeID, ExpID) VALUES ('11e00000-0000-0000-0000-000000000001', 'P11-BUD', 'P11E1', 'P11EXP1');
INSERT INTO Project (ProjectID, ProjectName, ProjectStatus, BudgetID) VALUES
  ('P11-A', 'Control rows', 'Active', NULL), ('P11-B', 'Assignments', 'Active', NULL), ('P11-BUDP', 'From budget', 'Active', 'P11-BUD'),
  ('P11-SRC', 'Clone source', 'Active', NULL), ('P11-C', 'Clone target 1', 'Active', NULL), ('P11-D', 'Clone target 2', 'Active', NULL),
  ('P11-TC', 'Time card', 'Active', NULL);
INSERT INTO ProjectControl (ProjectControlID, ProjectID, ControlType, ControlID, LastUpdated) VALUES
  ('11c00000-0000-0000-0000-000000000001', 'P11-B', 1, 'P11E1', now()),
  ('11c00000-0000-0000-0000-000000000002', 'P11-SRC', 1, 'P11E1', now()),
  ('11c00000-0000-0000-0000-000000000003', 'P11-SRC', 2, 'P11ACT1', now()),
  ('11c00000-0000-0000-0000-000000000004', 'P11-SRC', 3, 'P11EXP1', now()),
  ('11c00000-0000-0000-0000-000000000005', 'P11-TC', 1, 'P11E2', now()),
  ('11c00000-0000-0000-0000-000000000006', 'P11-TC', 2, 'P11ACT2', now());
INSERT INTO ProjectGroup (PGID, PGName) VALUES ('P11PG', 'Clone targets');
-- P11-C stands in the group twice.
INSERT INTO ProjectGroupDetail (PGID, ProjectID) VALUES ('P11PG', 'P11-C'), ('P11PG', 'P11-D'), ('P11PG', 'P11-C');
INSERT INTO EmployeeProjectData (LineID, ProjectID, EmployeeID, ActivityID, ExpID, ControlHours, ControlUnits) VALUES
  ('11d00000-0000-0000-0000-000000000001', 'P11-A', 'P11E1', 'P11ACT1', NULL, 40, 0),
  ('11d00000-0000-0000-0000-000000000002', 'P11-A', 'P11E2', NULL, 'P11EXP1', 0, 12),
  ('11d00000-0000-0000-0000-000000000003', 'P11-U', 'P11E1', 'P11ACT1', NULL, 10, 0),
  ('11d00000-0000-0000-0000-000000000004', 'P11-X', 'P11E1', 'P11ACT1', NULL, 10, 0);
-- A user whose project-control security (module 31) allows use and add new but not update.
INSERT INTO WebSecurity (EmployeeID, SecModule, SecString) VALUES ('P11SEC', 8, '1|1'), ('P11SEC', 10, '1|1'),
  ('P11SEC', 13, '1|1'), ('P11SEC', 20, '1|1'), ('P11SEC', 23, '1|1|1'), ('P11SEC', 31, '|1|0|1|');
-- A user whose project-control rights a test takes away while the page is open.
INSERT INTO WebSecurity (EmployeeID, SecModule, SecString) VALUES ('P11OFF', 31, '|1|1|1|');
