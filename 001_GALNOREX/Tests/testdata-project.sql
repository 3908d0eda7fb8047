-- Projects page and quick-client popup (ProjectTests): rows whose IDs start with P4.
INSERT INTO Employee (EmployeeID, EmpFName, EmpLName, Status, IsSub) VALUES ('P4MGR', 'Pam', 'Manager', 'Active', 0);
INSERT INTO Client (ClientID, ClientCompany, EmployeeID, Status, ClientCity) VALUES
  ('P4CLI', 'P4 Builders', 'P4MGR', 'Active', 'Rockford'), ('P4CLI2', 'P4 Movers', 'P4MGR', 'Active', 'Peoria');
INSERT INTO TermsTable (TermID, Name, GraceDays) VALUES ('6f1c2d3e-0000-4000-8000-000000000041', 'P4 Net 30', 30);
INSERT INTO CurrencyMultiplier (CurrencyID, Country) VALUES ('6f1c2d3e-0000-4000-8000-000000000042', 'P4 Land');
INSERT INTO Activity (ActivityID, ActivityBillable) VALUES ('P4BILL', -1), ('P4FREE', 0);
-- A dozen plain projects, so the list has more than one page.
INSERT INTO Project (ProjectID, ProjectCode, ProjectPhase, ProjectName, ClientID, EmployeeID, ProjectStatus, ProjectConType, LastUpdated)
  SELECT 'P4-L' || lpad(i::text, 2, '0') || ':1', 'P4-L' || lpad(i::text, 2, '0'), '1', 'List project ' || i, 'P4CLI', 'P4MGR', 'Active', 'Hourly', '2026-01-01'
  FROM generate_series(1, 12) i;
INSERT INTO Project (ProjectID, ProjectCode, ProjectPhase, ProjectName, ClientID, EmployeeID, ProjectStatus, ProjectConType,
    ProjectConAmt, ProjectStartDate, TermID, CurrencyID, ProjectCity, LastUpdated) VALUES
  ('P4-OPEN:1', 'P4-OPEN', '1', 'Open me', 'P4CLI', 'P4MGR', 'Active', 'Fixed', 10000, '2025-03-04',
   '6f1c2d3e-0000-4000-8000-000000000041', '6f1c2d3e-0000-4000-8000-000000000042', 'Springfield', '2026-01-01'),
  ('P4-MKT:1', 'P4-MKT', '1', 'Marketing push', 'P4CLI', 'P4MGR', 'Active', 'Marketing', 0, '2025-03-04', NULL, NULL, '', '2026-01-01'),
  ('P4-MOVE:1', 'P4-MOVE', '1', 'Changes client', 'P4CLI', 'P4MGR', 'Active', 'Hourly', 0, '2025-03-04', NULL, NULL, '', '2026-01-01'),
  ('P4-UPD:1', 'P4-UPD', '1', 'Update me', 'P4CLI', 'P4MGR', 'Active', 'Hourly', 0, '2025-03-04', NULL, NULL, '', '2026-01-01'),
  ('P4-DEL:1', 'P4-DEL', '1', 'Delete me', 'P4CLI', 'P4MGR', 'Active', 'Hourly', 0, '2025-03-04', NULL, NULL, '', '2026-01-01'),
  ('P4-BUSY:1', 'P4-BUSY', '1', 'Has time', 'P4CLI', 'P4MGR', 'Active', 'Hourly', 0, '2025-03-04', NULL, NULL, '', '2026-01-01'),
  ('P4-MAIN:1', 'P4-MAIN', '1', 'Has a phase', 'P4CLI', 'P4MGR', 'Main', 'Hourly', 0, '2025-03-04', NULL, NULL, '', '2026-01-01'),
  ('P4-MAIN:2', 'P4-MAIN', '2', 'The phase', 'P4CLI', 'P4MGR', 'Active', 'Hourly', 0, '2025-03-04', NULL, NULL, '', '2026-01-01');
UPDATE Project SET ParentProjectID = 'P4-MAIN:1', ProjectIsPhase = -1 WHERE ProjectID = 'P4-MAIN:2';
-- A due date beyond the due-date year list.
UPDATE Project SET DueDate = '2060-06-30' WHERE ProjectID = 'P4-OPEN:1';
-- A phase of P4-MAIN with a contract amount of 1000.
INSERT INTO Project (ProjectID, ProjectCode, ProjectPhase, ProjectName, ClientID, EmployeeID, ProjectStatus, ProjectConType, ProjectConAmt,
    ProjectStartDate, ParentProjectID, ProjectIsPhase, LastUpdated) VALUES
  ('P4-PHS:2', 'P4-PHS', '2', 'Part phase', 'P4CLI', 'P4MGR', 'Active', 'Hourly', 1000, '2025-03-04', 'P4-MAIN:1', -1, '2026-01-01');
INSERT INTO ProjectGroupDetail (PGID, ProjectID) VALUES ('ALL', 'P4-DEL:1');
-- P4-OPEN: regular 10 h at cost 20 / bill 50 (+10 % tax1), extra 2 h at cost 30 / bill 60; expenses 3 x 10
-- reimbursable (charged 40) and 2 x 5 not; an invoice of 1000 with 400 paid.
INSERT INTO TimeEntry (TEID, ProjectID, ActivityID, TEHours, aHours, TECostRate, TEBillRate, TETax1, TEXtraWork, TEBill) VALUES
  (gen_random_uuid(), 'P4-OPEN:1', 'P4BILL', 10, 10, 20, 50, 10, 0, -1), (gen_random_uuid(), 'P4-OPEN:1', 'P4BILL', 2, 2, 30, 60, 0, -1, -1),
  (gen_random_uuid(), 'P4-BUSY:1', 'P4BILL', 1, 1, 0, 0, 0, 0, -1),
  (gen_random_uuid(), 'P4-MKT:1', 'P4BILL', 3, 3, 0, 0, 0, 0, 0), (gen_random_uuid(), 'P4-MKT:1', 'P4FREE', 4, 4, 0, 0, 0, 0, 0);
INSERT INTO ExpenseLog (ELID, ProjectID, ELCost, ELUnits, ELChgAmt, ELBillable) VALUES (gen_random_uuid(), 'P4-OPEN:1', 10, 3, 40, -1),
  (gen_random_uuid(), 'P4-OPEN:1', 5, 2, 0, 0);
INSERT INTO Payment (PayID, ClientID, PayAmt, PayRetainer, PayMethod) VALUES ('6f1c2d3e-0000-4000-8000-000000000043', 'P4CLI', 400, 0, '1'),
  ('6f1c2d3e-0000-4000-8000-000000000044', 'P4CLI', 50, 0, '1');
INSERT INTO TransactionTable (ProjectID, ClientID, TransactionInvNum, TransactionInvBillAmt, TransactionPayAmtApplied, ServiceAmt, ExpAmt, PayID, InvoiceDate) VALUES
  ('P4-OPEN:1', 'P4CLI', 'P4INV1', 1000, 400, 900, 100, '6f1c2d3e-0000-4000-8000-000000000043', '2026-03-01'),
  ('P4-MOVE:1', 'P4CLI', 'P4INV2', 50, 50, 50, 0, '6f1c2d3e-0000-4000-8000-000000000044', '2026-03-01');
-- P4AUTO numbers new project codes automatically; the last code handed out is PROJ1001.
INSERT INTO WebSettings (EmployeeID, SettingName, SettingValue) VALUES ('P4AUTO', 'AUTO_INCR_PROJ_CODE', '-1'), ('', 'MODULE_LAST_PROJECTID', '{PROJ1001}');
-- P4-CON's saved contact is the second of its client's two; P4BUD is a budget the lists offer.
INSERT INTO ClientContact (CliConID, CliConLName, CliConFName, ClientID) VALUES ('P4CON1', 'First', 'Ann', 'P4CLI2'), ('P4CON2', 'Second', 'Bob', 'P4CLI2');
INSERT INTO Project (ProjectID, ProjectCode, ProjectPhase, ProjectName, ClientID, EmployeeID, ProjectStatus, ProjectConType, CliConID, LastUpdated)
  VALUES ('P4-CON:1', 'P4-CON', '1', 'Has a contact', 'P4CLI2', 'P4MGR', 'Active', 'Hourly', 'P4CON2', '2026-01-01');
INSERT INTO Budget (BudgetID, BudgetGroupDesc, IsEstimate, status) VALUES ('P4BUD', 'P4 budget', 0, 'Active');
