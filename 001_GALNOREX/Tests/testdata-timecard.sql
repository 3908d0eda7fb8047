-- Test data for the time cards (TimeCardTests): IDs start with T5.
-- T5EMP works a standard 8-hour day and 40-hour week with automatic overtime; T5CMP earns comp
-- time over 40 hours a week; T5VEN is a vendor; T5LIM may record time only within the allowed dates.
INSERT INTO Employee (EmployeeID, EmpFName, EmpLName, Status, IsSub, EmpBillRate, EmpCostRate, EmpOTBillRate, EmpOTCostRate,
  AutoOTCheck, StandardHours, StandardDayHours, CompTimeHours, CompTimeFreq) VALUES
  ('T5EMP', 'Tess', 'Card', 'Active', 0, 100, 40, 150, 60, -1, 40, 8, NULL, 1),
  ('T5CMP', 'Carl', 'Comp', 'Active', 0, 90, 35, 0, 0, 0, 40, 8, 40, 1),
  ('T5VEN', 'Vera', 'Vendor', 'Active', -1, 80, 30, 0, 0, 0, NULL, NULL, NULL, 1),
  ('T5LIM', 'Lim', 'Ited', 'Active', 0, 70, 30, 0, 0, 0, NULL, NULL, NULL, 1);
INSERT INTO Project (ProjectID, ProjectName, ProjectStatus, FSID) VALUES
  ('T5P1', 'Card Project One', 'Active', 'T5FS'), ('T5P2', 'Card Project Two', 'Active', NULL);
-- T5P3's budget lets only its employee group, which holds T5CMP, record time.
INSERT INTO Project (ProjectID, ProjectName, ProjectStatus, BudgetID, Use_EmpfromBudgetOnly) VALUES ('T5P3', 'Card Project Three', 'Active', 'T5BUD', -1);
INSERT INTO Budget (BudgetID, BudgetGroupDesc) VALUES ('T5BUD', 'Card budget');
INSERT INTO BudgetActivity (BAID, BudgetID, EGID) VALUES ('a5000000-0000-0000-0000-000000000200', 'T5BUD', 'T5EG');
INSERT INTO EmployeeGroupDetail (EGID, EmployeeID) VALUES ('T5EG', 'T5CMP');
INSERT INTO Activity (ActivityID, ActivityDescription, ActivityBillable, AC_BillRate) VALUES
  ('T5DES', 'Design', -1, 0), ('T5MTG', 'Meeting', -1, 75);
INSERT INTO FeeSchedule (FSID, FSName, Status) VALUES ('T5FS', 'Card fees', 'Active');
INSERT INTO FeeScheduleDetail (FSID, EmployeeID, ActivityID, FSBillRate) VALUES ('T5FS', 'T5EMP', 'T5DES', 120), ('T5FS', NULL, 'T5DES', 110);
-- T5LIM: time-card security (module 8) with every right but 12, recording outside the allowed dates.
INSERT INTO WebSecurity (EmployeeID, SecModule, SecString) VALUES ('T5LIM', 8, '1|1|1|1|1|1|1|1|1|1|1|1|0|1|1|1|1|1|1|1'),
  ('T5LIM', 10, '1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1'), ('T5LIM', 13, '1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1|1'),
  ('T5LIM', 17, '1|1|1|1|1|1|1|1|1|1|1|1|1'), ('T5LIM', 20, '1|1'), ('T5LIM', 23, '1|1|1');
INSERT INTO WebSettings (EmployeeID, SettingName, SettingValue) VALUES ('', 'DATE_ENT_OLDER', '7'), ('', 'DATE_ENT_GREATER', '7');
-- The week of Sunday 2026-06-07: project one on Monday and Tuesday, project two on Monday.
INSERT INTO TimeEntry (TEID, TEDate, EmployeeID, ProjectID, ProjectName, ActivityID, aHours, TEHours, TEDescription, TEBill) VALUES
  ('a5000000-0000-0000-0000-000000000001', '2026-06-08', 'T5EMP', 'T5P1', 'Card Project One', 'T5DES', 8, 8, 'Design', -1),
  ('a5000000-0000-0000-0000-000000000002', '2026-06-09', 'T5EMP', 'T5P1', 'Card Project One', 'T5DES', 8, 8, 'Design', -1),
  ('a5000000-0000-0000-0000-000000000003', '2026-06-08', 'T5EMP', 'T5P2', 'Card Project Two', 'T5MTG', 1, 1, 'Meeting', -1),
  ('a5000000-0000-0000-0000-000000000004', '2026-06-10', 'T5VEN', 'T5P2', 'Card Project Two', 'T5MTG', 2, 2, 'Meeting', -1),
  ('a5000000-0000-0000-0000-000000000005', '2026-06-11', 'T5VEN', 'T5P2', 'Card Project Two', 'T5MTG', 3, 3, 'Meeting', -1);
-- Weeks the tests change, one each: a day already over (6/29), a full 40-hour week (7/6-7/10),
-- T5CMP's 36 hours (6/8-6/11) and 44 hours (6/15-6/18), an entry to update (8/4), one to delete (8/12), one to submit (10/5).
INSERT INTO TimeEntry (TEID, TEDate, EmployeeID, ProjectID, ProjectName, ActivityID, aHours, TEHours, TEDescription, TEBill)
  SELECT ('a5000000-0000-0000-0000-0000000001' || lpad(n::text, 2, '0'))::uuid, d, e, 'T5P2', 'Card Project Two', 'T5MTG', h, h, 'Meeting', -1
  FROM (VALUES (10, timestamp '2026-06-29', 'T5EMP', 9), (11, '2026-07-06', 'T5EMP', 8), (12, '2026-07-07', 'T5EMP', 8),
    (13, '2026-07-08', 'T5EMP', 8), (14, '2026-07-09', 'T5EMP', 8), (15, '2026-07-10', 'T5EMP', 8),
    (16, '2026-06-08', 'T5CMP', 9), (17, '2026-06-09', 'T5CMP', 9), (18, '2026-06-10', 'T5CMP', 9), (19, '2026-06-11', 'T5CMP', 9),
    (23, '2026-06-15', 'T5CMP', 11), (24, '2026-06-16', 'T5CMP', 11), (25, '2026-06-17', 'T5CMP', 11), (26, '2026-06-18', 'T5CMP', 11),
    (20, '2026-08-04', 'T5EMP', 5), (21, '2026-08-12', 'T5EMP', 2), (22, '2026-10-05', 'T5EMP', 4)) AS v(n, d, e, h);
