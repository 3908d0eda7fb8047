-- Test data for the web suite's tests.
INSERT INTO Company (CoName, CoAddress, CoCity, CoState, CoZip, CoPhone, CoFax) VALUES ('Test Company', '1 Main St', 'Springfield', 'IL', '62701', '555-0100', '555-0101');
INSERT INTO Miscellaneous (VersionNum, LastInvNum) VALUES ('6.00', '{1000}');
INSERT INTO Employee (EmployeeID, EmpFName, EmpLName, Status) VALUES ('ADMIN', 'Ada', 'Admin', 'Active'), ('JDOE', 'John', 'Doe', 'Active');
INSERT INTO WebUsers (EmployeeID, Misc1) VALUES ('ADMIN', 'WS'), ('JDOE', 'WS');
