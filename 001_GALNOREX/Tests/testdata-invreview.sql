-- Test data for the invoice review (Billing/InvReview.aspx): IDs start with IR (GUIDs with f7).
INSERT INTO Employee (EmployeeID, EmpFName, EmpLName) VALUES ('IRPM', 'Pat', 'Manager');
INSERT INTO TermsTable (TermID, GraceDays) VALUES ('f7000000-0000-0000-0000-0000000000f1', 15);
INSERT INTO Client (ClientID, ClientCompany, TermID) VALUES ('IRC1', 'Acme Co', 'f7000000-0000-0000-0000-0000000000f1'), ('IRC2', 'Beta Inc', NULL), ('IRC3', 'Gamma LLC', NULL);
INSERT INTO Project (ProjectID, ProjectName, ClientID, EmployeeID, ProjectIRateDays, ProjectIRate, ProjectConType, TermID) VALUES
  ('IR-P1', 'Main Street', 'IRC1', 'IRPM', 30, 1.5, 'Hourly', 'f7000000-0000-0000-0000-0000000000f1'),
  ('IR-P2', 'Harbour Bridge', 'IRC2', 'ADMIN', 30, 1.5, 'Fixed', NULL), ('IR-P3', 'Town Hall', 'IRC3', 'ADMIN', 30, 1.5, 'Fixed', NULL);
INSERT INTO ProjectGroup (PGID, PGName) VALUES ('IRPG1', 'Downtown'); INSERT INTO ProjectGroupDetail (PGID, ProjectID) VALUES ('IRPG1', 'IR-P1');
INSERT INTO ClientGroup (CGID, CGName) VALUES ('IRCG1', 'Harbour clients'); INSERT INTO ClientGroupDetail (CGID, ClientID) VALUES ('IRCG1', 'IRC2');
INSERT INTO Payment (PayID) VALUES ('f7000000-0000-0000-0000-0000000000e1'), ('f7000000-0000-0000-0000-0000000000e2');
INSERT INTO TransactionTable (TransactionID, TransactionInvNum, IsDraft, TransactionInvSendBillFlag, PayID, ProjectID, EmployeeID,
  InvoiceDate, TransactionInvBillAmt, ServiceAmt, ExpAmt, TransactionPayAmtApplied, TransactionJointInv) VALUES
  ('f7000000-0000-0000-0000-000000000001', '1000', 0, 'Y', NULL, 'IR-P1', 'ADMIN', '2026-01-10', 1000, 900, 100, NULL, 0),
  ('f7000000-0000-0000-0000-000000000002', 'IR900', 0, 'B', NULL, 'IR-P2', 'ADMIN', '2026-02-01', 500, 500, 0, NULL, 0),
  ('f7000000-0000-0000-0000-000000000012', 'IR900', 0, 'B', 'f7000000-0000-0000-0000-0000000000e1', 'IR-P2', 'ADMIN', '2026-02-01', 0, 0, 0, 200, 0),
  ('f7000000-0000-0000-0000-000000000003', 'IR901', 0, 'Y', NULL, 'IR-P2', 'ADMIN', '2026-03-01', 300, 300, 0, NULL, -1),
  ('f7000000-0000-0000-0000-000000000004', 'IR901', 0, 'Y', NULL, 'IR-P3', 'ADMIN', '2026-03-01', 200, 200, 0, NULL, -1),
  ('f7000000-0000-0000-0000-000000000005', 'IR902', NULL, 'Y', NULL, 'IR-P1', 'ADMIN', '2026-04-01', 400, 400, 0, NULL, 0),
  ('f7000000-0000-0000-0000-000000000006', 'IR903', 0, 'Y', NULL, 'IR-P1', 'ADMIN', '2026-04-02', 100, 100, 0, NULL, 0),
  ('f7000000-0000-0000-0000-000000000007', 'IR904', 0, 'Y', NULL, 'IR-P2', 'ADMIN', '2025-01-15', 1000, 1000, 0, NULL, 0),
  ('f7000000-0000-0000-0000-000000000008', 'IR905', 0, 'B', NULL, 'IR-P2', 'ADMIN', '2026-05-01', 100, 100, 0, NULL, 0),
  ('f7000000-0000-0000-0000-000000000018', 'IR905', 0, 'B', 'f7000000-0000-0000-0000-0000000000e2', 'IR-P2', 'ADMIN', '2026-05-01', 0, 0, 0, 100, 0),
  ('f7000000-0000-0000-0000-000000000009', '<IR6>', -1, 'Y', NULL, 'IR-P1', 'ADMIN', '2026-05-02', 50, 50, 0, NULL, 0),
  ('f7000000-0000-0000-0000-000000000010', '<IR5>', -1, 'Y', NULL, 'IR-P1', 'ADMIN', '2026-05-02', 60, 60, 0, NULL, 0);
-- IR906 is a manual invoice on the hourly project IR-P1, which has no invoice file of its own.
INSERT INTO TransactionTable (TransactionID, TransactionInvNum, IsDraft, TransactionInvSendBillFlag, ProjectID, EmployeeID, InvoiceDate,
  TransactionInvBillAmt, ServiceAmt, TransactionManInv) VALUES ('f7000000-0000-0000-0000-000000000011', 'IR906', 0, 'Y', 'IR-P1', 'ADMIN', '2026-05-03', 70, 70, -1);
-- IR907 is on the recurring project IR-P4; recurring invoices have a template setting of their own.
INSERT INTO Project (ProjectID, ProjectName, ClientID, EmployeeID, ProjectConType) VALUES ('IR-P4', 'Monthly Care', 'IRC3', 'ADMIN', 'Recurring');
INSERT INTO TransactionTable (TransactionID, TransactionInvNum, IsDraft, TransactionInvSendBillFlag, ProjectID, EmployeeID, InvoiceDate,
  TransactionInvBillAmt, ServiceAmt) VALUES ('f7000000-0000-0000-0000-000000000013', 'IR907', 0, 'Y', 'IR-P4', 'ADMIN', '2026-05-04', 80, 80);
INSERT INTO WebSettings (EmployeeID, SettingName, SettingValue) VALUES ('', 'MODULE_REPORTS_RECURRINGINV', 'Recurring Inv.rpc');
-- IR908's joint flag is blank (NULL), which is read as not joint.
INSERT INTO TransactionTable (TransactionID, TransactionInvNum, IsDraft, TransactionInvSendBillFlag, ProjectID, EmployeeID, InvoiceDate,
  TransactionInvBillAmt, ServiceAmt, TransactionJointInv) VALUES ('f7000000-0000-0000-0000-000000000014', 'IR908', 0, 'Y', 'IR-P2', 'ADMIN', '2026-05-05', 90, 90, NULL);
-- Payments are rows of their own under the invoice's number (IR900 part paid, IR905 paid).
-- Time, expenses and billing schedule posted on invoice 1000.
INSERT INTO TimeEntry (TEID, TEBillStatus, TransactionID) VALUES ('f7000000-0000-0000-0000-000000000101', 'B', 'f7000000-0000-0000-0000-000000000001'),
  ('f7000000-0000-0000-0000-000000000102', 'B', 'f7000000-0000-0000-0000-000000000001');
INSERT INTO ExpenseLog (ELID, ELBilled, TransactionID) VALUES ('f7000000-0000-0000-0000-000000000103', 'B', 'f7000000-0000-0000-0000-000000000001');
INSERT INTO BillingScheduleDetail (TransactionID, BSDStatus) VALUES ('f7000000-0000-0000-0000-000000000001', 'B');
-- IRPM left the page with the project filter ticked (fields 2-3: -1 and list index 0).
INSERT INTO WebSettings (EmployeeID, SettingName, SettingValue) VALUES ('IRPM', 'IR_DisplaySettings', '0,N,-1,0,0,N,0,N,0,N,0,N,0,0,0,0,0,0,0,0,0,0,0,0,0,0,0,0,0');
