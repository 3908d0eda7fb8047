-- Test data for the reports tests: 25 projects (more than one page of the viewer) and one invoice of two rows.
INSERT INTO Project (ProjectID, ProjectName, ClientID, EmployeeID, ProjectStatus)
  SELECT 'R10-P' || lpad(n::text, 2, '0'), 'Report project ' || n, 'R10-C1', 'ADMIN', 'Active' FROM generate_series(1, 25) n;
INSERT INTO TransactionTable (TransactionID, TransactionInvNum, ProjectID, ClientID, EmployeeID, TransactionDate, InvoiceDate) VALUES
  ('a1000000-0000-0000-0000-000000000001', 'R10-INV1', 'R10-P01', 'R10-C1', 'ADMIN', '2026-11-30', '2026-11-30'),
  ('a1000000-0000-0000-0000-000000000002', 'R10-INV1', 'R10-P02', 'R10-C1', 'ADMIN', '2026-11-30', '2026-11-30'),
  ('a1000000-0000-0000-0000-000000000003', 'R10-INV2', 'R10-P03', 'R10-C1', 'ADMIN', '2026-11-30', '2026-11-30');
