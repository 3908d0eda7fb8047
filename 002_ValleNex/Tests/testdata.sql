-- Test data for ValleNex.Tests (loaded before each test into database vallenex_test).
TRUNCATE Employee, WebUsers, BQLicense, EmployeeGroup, EmployeeGroupDetail;
INSERT INTO Employee (EmployeeID, EmpFName, EmpLName, Status, IsSub, BQUser) VALUES
  ('E01', 'Anna', 'Adams', 'Active', 0, -1),
  ('E02', 'Ben', 'Brown', 'Active', 0, 0),
  ('E03', 'Carl', 'Clark', 'Inactive', 0, 0),
  ('V01', 'Vera', 'Vance', 'Active', -1, 0),
  ('V02', 'Walt', 'Wong', 'Inactive', -1, 0);
INSERT INTO WebUsers (EmployeeID, Misc1) VALUES
  ('E01', 'WS07E'), ('E01', 'AS07E'), ('E03', 'ET07E'), ('V01', 'WS07E');
-- Seats per module (no licence key): WS is full with E01 and V01.
INSERT INTO BQLicense (ProductCode, NumofUsers) VALUES
  ('AG07E', '5'), ('AS07E', '5'), ('BQ07E', '3'), ('CE07E', '5'), ('ET07E', '5'), ('PM07E', '5'), ('WS07E', '2');
INSERT INTO EmployeeGroup (EGID, EGName) VALUES ('G1', 'Field staff');
INSERT INTO EmployeeGroupDetail (EGID, EmployeeID) VALUES ('G1', 'E02'), ('G1', 'V01');
