-- Test data for the manager's tests (loaded into galnorex_mgr_test after the schema).
INSERT INTO Company (CoName) VALUES ('Manager Test Co');
INSERT INTO Employee (EmployeeID, EmpFName, EmpLName) VALUES ('E1', 'Ann', 'Lee'), ('E2', 'Bob', 'Ray');
INSERT INTO Project (ProjectID, ProjectName, AutoApproveTE, AutoApproveEL) VALUES ('P1', 'One', 0, -1), ('P2', 'Two', 0, -1);
INSERT INTO WebUsers (EmployeeID, Misc1) VALUES ('E1', 'WS07E');
