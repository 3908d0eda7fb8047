-- Test data for the web suite's tests.
INSERT INTO Company (CoName, CoAddress, CoCity, CoState, CoZip, CoPhone, CoFax) VALUES ('Test Company', '1 Main St', 'Springfield', 'IL', '62701', '555-0100', '555-0101');
INSERT INTO Miscellaneous (VersionNum, LastInvNum) VALUES ('6.00', '{1000}');
INSERT INTO Employee (EmployeeID, EmpFName, EmpLName, Status) VALUES ('ADMIN', 'Ada', 'Admin', 'Active'), ('JDOE', 'John', 'Doe', 'Active');
INSERT INTO WebUsers (EmployeeID, Misc1) VALUES ('ADMIN', 'WS'), ('JDOE', 'WS');
-- Lists (frmList) and preferences.
INSERT INTO Employee (EmployeeID, EmpFName, EmpLName, Status, IsSub)
  SELECT 'EMP' || lpad(i::text, 2, '0'), 'First' || i, 'Last' || i, 'Active', 0 FROM generate_series(1, 11) i;
INSERT INTO Employee (EmployeeID, EmpFName, EmpLName, Status, IsSub) VALUES ('VEN01', 'Vera', 'Vendor', 'Active', -1);
INSERT INTO Client (ClientID, ClientCompany) VALUES ('CLI01', 'Acme'), ('O''NEIL', 'O''Neil Bros');
INSERT INTO Project (ProjectID, ProjectName, ClientID, ProjectStatus, PreventTEEL) VALUES
  ('P-100', 'Bridge', 'CLI01', 'Active', 0), ('P-200', 'Tunnel', 'O''NEIL', 'Active', 0);
INSERT INTO Activity (ActivityID, ActivityDescription, ActivityBillable, AC_MinHours) VALUES ('DESIGN', 'Design work', -1, 0.25);
INSERT INTO Expense (ExpID, ExpDescription, ExpCost, ExpMarkUp, Reimbursable) VALUES ('MILES', 'Mileage', 0.5, 10, -1);
INSERT INTO EmployeeGroup VALUES ('ENG', 'Engineers');
INSERT INTO ActivityGroup VALUES ('FIELD', 'Field work');
INSERT INTO ExpenseGroup VALUES ('TRAVEL', 'Travel');
INSERT INTO ProjectGroup VALUES ('CIVIL', 'Civil');
INSERT INTO ClientGroup VALUES ('ALL', 'All clients');
-- JDOE: security on, preferences (module 15) not readable.
INSERT INTO WebSecurity (EmployeeID, SecModule, SecString) VALUES
  ('JDOE', 0, 'pw|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1'), ('JDOE', 8, '1'), ('JDOE', 10, '1'),
  ('JDOE', 13, '1'), ('JDOE', 15, '|0|1|'), ('JDOE', 17, '|1|1|1|1|1|1|1|1|1|1|1|1|'), ('JDOE', 20, '1|1'), ('JDOE', 23, '1|1|1');
