-- Test data for the expense log (ExpenseLogTests): IDs start with E6 (GUIDs with a6).
-- E6EMP records expenses; E6ADJ may record them outside the allowed dates (expense-log right 13).
INSERT INTO Employee (EmployeeID, EmpFName, EmpLName, Status) VALUES ('E6EMP', 'Emma', 'Spender', 'Active'),
  ('E6ADJ', 'Adam', 'Adjust', 'Active');
-- E6P1 prices expenses by the fee schedule E6FSX; E6LOCK stops at its contract amount of 100, which
-- its billable expenses have reached; E6CTL stops at the control units that project control gives.
INSERT INTO Project (ProjectID, ProjectName, ProjectStatus, FSExpID, StopatLimit, ProjectConAmt, StopatCtrlExp) VALUES
  ('E6P1', 'Expense Project One', 'Active', 'E6FSX', 0, NULL, 0), ('E6P2', 'Expense Project Two', 'Active', NULL, 0, NULL, 0),
  ('E6LOCK', 'Locked Contract', 'Active', NULL, -1, 100, 0), ('E6CTL', 'Controlled Units', 'Active', NULL, 0, NULL, -1);
INSERT INTO Expense (ExpID, ExpDescription, ExpBillable, ExpCost, ExpMarkUp, Tax1_Rate, Exp_Memo) VALUES
  ('E6MIL', 'Mileage', -1, 0.5, 0, 0, NULL), ('E6HOT', 'Hotel', -1, 100, 10, 5, 'Receipt kept'),
  ('E6MEA', 'Meals', -1, 20, 0, 0, NULL);
INSERT INTO FeeScheduleExp (FSExpID, FSName, status) VALUES ('E6FSX', 'Expense fees', 'Active');
INSERT INTO FeeScheduleDetailExp (FSExpID, ExpID, EmployeeID, ExpCost, FSExpMarkup, Tax1_Rate, Tax2_Rate, Tax3_Rate, Reimbursable) VALUES
  ('E6FSX', 'E6MIL', 'E6EMP', 0.6, 10, 0, 0, 0, -1);
INSERT INTO EmployeeProjectData (LineID, ProjectID, EmployeeID, ExpID, ControlUnits) VALUES
  ('a6000000-0000-0000-0000-000000000900', 'E6CTL', 'E6EMP', 'E6MEA', 5);
INSERT INTO WebSecurity (EmployeeID, SecModule, SecString) VALUES ('E6ADJ', 10, '1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1'),
  ('E6ADJ', 8, '1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1'), ('E6ADJ', 13, '1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1'),
  ('E6ADJ', 17, '1|1|1|1|1|1|1|1|1|1|1|1|1'), ('E6ADJ', 20, '1|1'), ('E6ADJ', 23, '1|1|1');
-- June 2026: eleven meals on project two, one a day (a list of two pages of ten); one entry each
-- in July (to open), August (to update), September (to delete); two in October (to submit); the
-- contract reached on E6LOCK and four of the five control units used on E6CTL in May.
INSERT INTO ExpenseLog (ELID, ELDate, EmployeeID, ProjectID, ExpID, ELDescription, ELUnits, ELCost, ELMarkup, ELChgAmt, ELBillable)
  SELECT ('a6000000-0000-0000-0000-0000000000' || lpad(n::text, 2, '0'))::uuid, timestamp '2026-05-31' + n * interval '1 day',
    'E6EMP', 'E6P2', CASE WHEN n = 4 THEN 'E6HOT' ELSE 'E6MEA' END, 'Meal ' || n, 1, 20, 0, 20, CASE WHEN n = 2 THEN 0 ELSE -1 END
  FROM generate_series(1, 11) AS n;
INSERT INTO ExpenseLog (ELID, ELDate, EmployeeID, ProjectID, ExpID, ELDescription, ELUnits, ELCost, ELMarkup, ELChgAmt, ELTax1,
  ELBillable, ELMemo, ELMemoFlag, Reimbursable, ELPaid) VALUES
  ('a6000000-0000-0000-0000-000000000101', '2026-07-14', 'E6EMP', 'E6P2', 'E6HOT', 'Hotel night', 2, 100, 10, 231, 5, -1, 'Two nights', -1, -1, 0),
  ('a6000000-0000-0000-0000-000000000102', '2026-08-18', 'E6EMP', 'E6P2', 'E6MEA', 'Lunch', 1, 20, 0, 20, 0, -1, NULL, 0, 0, 0),
  ('a6000000-0000-0000-0000-000000000103', '2026-09-08', 'E6EMP', 'E6P2', 'E6MEA', 'Dinner', 1, 30, 0, 30, 0, -1, NULL, 0, 0, 0),
  ('a6000000-0000-0000-0000-000000000104', '2026-10-06', 'E6EMP', 'E6P2', 'E6MEA', 'Breakfast', 1, 10, 0, 10, 0, -1, NULL, 0, 0, 0),
  ('a6000000-0000-0000-0000-000000000105', '2026-10-07', 'E6EMP', 'E6P2', 'E6MIL', 'Drive', 40, 0.5, 0, 20, 0, -1, NULL, 0, 0, 0),
  ('a6000000-0000-0000-0000-000000000106', '2026-05-05', 'E6EMP', 'E6LOCK', 'E6MEA', 'Dinners', 5, 20, 0, 100, 0, -1, NULL, 0, 0, 0),
  ('a6000000-0000-0000-0000-000000000107', '2026-05-06', 'E6EMP', 'E6CTL', 'E6MEA', 'Lunches', 4, 20, 0, 80, 0, -1, NULL, 0, 0, 0);
