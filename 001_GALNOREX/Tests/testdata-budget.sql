-- Test data for the budget page's tests (IDs start with B9).
INSERT INTO Employee (EmployeeID, EmpFName, EmpLName, Status, EmpBillRate) VALUES ('B9EMP', 'Bea', 'Nine', 'Active', 80), ('B9EMP2', 'Ben', 'Nine', 'Active', 60);
INSERT INTO EmployeeGroup (EGID, EGName) VALUES ('B9EG', 'Drafters');
INSERT INTO EmployeeGroupDetail (EGID, EmployeeID) VALUES ('B9EG', 'B9EMP2');
INSERT INTO Activity (ActivityID, ActivityDescription, AC_MinHours, AC_BillRate) VALUES ('B9DES', 'Design', 2, 100), ('B9DRF', 'Drafting', 1, 0);
INSERT INTO ActivityGroup (AGID, AGDesc) VALUES ('B9AG', 'Design work');
INSERT INTO ActivityGroupDetail (AGID, ActivityID) VALUES ('B9AG', 'B9DES'), ('B9AG', 'B9DRF');
INSERT INTO Expense (ExpID, ExpDescription, ExpCost, ExpMarkUp, Tax1_Rate) VALUES ('B9MIL', 'Mileage', 0.5, 10, 5), ('B9PRT', 'Printing', 20, 0, 0);
INSERT INTO ExpenseGroup (XGID, XGName) VALUES ('B9XG', 'Travel');
INSERT INTO ExpenseGroupDetail (XGID, ExpID) VALUES ('B9XG', 'B9MIL');
INSERT INTO FeeSchedule (FSID, FSName, status) VALUES ('B9SFS', 'Standard', 'Active');
INSERT INTO FeeScheduleDetail (FSID, ActivityID, EmployeeID, EGID, AGID, FSBillRate, FSMinHours) VALUES
  ('B9SFS', 'B9DES', 'B9EMP', NULL, NULL, 120, 3), ('B9SFS', 'B9DRF', NULL, 'B9EG', NULL, 70, NULL), ('B9SFS', NULL, NULL, 'B9EG', 'B9AG', 90, NULL);
INSERT INTO FeeScheduleExp (FSExpID, FSName, status) VALUES ('B9EFS', 'Standard expenses', 'Active');
INSERT INTO FeeScheduleDetailExp (FSExpID, ExpID, EmployeeID, EGID, XGID, ExpCost, Amount, FSExpMarkup, Tax1_Rate, Tax2_Rate, Tax3_Rate) VALUES
  ('B9EFS', 'B9MIL', 'B9EMP', NULL, NULL, 0.6, 0, 15, 8, 0, 0), ('B9EFS', NULL, NULL, 'B9EG', 'B9XG', 1, 0, 5, 0, 0, 0);
INSERT INTO Budget (BudgetID, BudgetGroupDesc, CreatedBy, IsEstimate, status) VALUES
  ('B9-A', 'Office fit-out', 'ADMIN', 0, 'Active'), ('B9-DEL', 'Old budget', 'ADMIN', 0, 'Active'),
  ('B9-LINE', 'Lines to delete', 'ADMIN', 0, 'Active'), ('B9-NEW', 'New lines', 'ADMIN', 0, 'Active'),
  ('B9-UPD', 'Lines to update', 'ADMIN', 0, 'Active'), ('B9-EST', 'An estimate', 'ADMIN', -1, 'Active');
INSERT INTO BudgetActivity (BAID, BudgetID, EmployeeID, ActivityID, BADescription, BAHours, BARate) VALUES
  ('9a000000-0000-0000-0000-000000000001', 'B9-A', 'B9EMP', 'B9DES', 'Design', 10, 120),
  ('9a000000-0000-0000-0000-000000000002', 'B9-DEL', 'B9EMP', 'B9DES', 'Design', 1, 100),
  ('9a000000-0000-0000-0000-000000000003', 'B9-UPD', 'B9EMP', 'B9DES', 'Design', 4, 100),
  ('9a000000-0000-0000-0000-000000000004', 'B9-LINE', 'B9EMP', 'B9DES', 'Design', 4, 100);
INSERT INTO BudgetExpense (BEID, BudgetID, EmployeeID, ExpID, BEDescription, BEUnits, BECost, BEMarkup, BETax1, BETax2, BETax3, BEDone) VALUES
  ('9e000000-0000-0000-0000-000000000001', 'B9-A', 'B9EMP', 'B9MIL', 'Mileage', 100, 0.5, 10, 5, 0, 0, 0),
  ('9e000000-0000-0000-0000-000000000002', 'B9-DEL', 'B9EMP', 'B9MIL', 'Mileage', 1, 0.5, 0, 0, 0, 0, 0),
  ('9e000000-0000-0000-0000-000000000003', 'B9-LINE', 'B9EMP', 'B9MIL', 'Mileage', 1, 0.5, 0, 0, 0, 0, 0);
