-- Payments (DORVEDOR_Payments/Payment.aspx): clients PAYC1–PAYC7, their projects and invoices,
-- earlier payments and retainers. One client per test that writes, so the tests stay apart.
INSERT INTO Client (ClientID, ClientCompany, Status) VALUES ('PAYC1', 'Pay One', 'Active'), ('PAYC2', 'Pay Two', 'Active'),
  ('PAYC3', 'Pay Three', 'Active'), ('PAYC4', 'Pay Four', 'Active'), ('PAYC5', 'Pay Five', 'Active'),
  ('PAYC6', 'Pay Six', 'Active'), ('PAYC7', 'Pay Seven', 'InActive');
INSERT INTO Project (ProjectID, ProjectName, ClientID, EmployeeID, ProjectStatus) VALUES ('PAYP1', 'Pay project 1', 'PAYC1', 'ADMIN', 'Active'),
  ('PAYP2', 'Pay project 2', 'PAYC2', 'ADMIN', 'Active'), ('PAYP3', 'Pay project 3', 'PAYC3', 'ADMIN', 'Active'),
  ('PAYP4', 'Pay project 4', 'PAYC4', 'ADMIN', 'Active'), ('PAYP5', 'Pay project 5', 'PAYC5', 'ADMIN', 'Active'),
  ('PAYP6', 'Pay project 6', 'PAYC6', 'ADMIN', 'Active'), ('PAYP7', 'Pay project 7', 'PAYC7', 'ADMIN', 'Active');
-- Invoices: PAYC1 has P1001 (1000, unpaid), P1002 (500, 200 paid by check) and a draft; the others one invoice each.
INSERT INTO TransactionTable (TransactionID, ProjectID, ClientID, TransactionInvNum, IsDraft, InvoiceDate, TransactionInvBillAmt) VALUES
  ('a1000000-0000-0000-0000-000000000001', 'PAYP1', 'PAYC1', 'P1001', 0, '2026-01-15', 1000),
  ('a1000000-0000-0000-0000-000000000002', 'PAYP1', 'PAYC1', 'P1002', 0, '2026-02-15', 500),
  ('a1000000-0000-0000-0000-000000000003', 'PAYP1', 'PAYC1', 'P1003', -1, '2026-03-15', 700),
  ('a2000000-0000-0000-0000-000000000001', 'PAYP2', 'PAYC2', 'P2001', 0, '2026-01-20', 600),
  ('a3000000-0000-0000-0000-000000000001', 'PAYP3', 'PAYC3', 'P3001', 0, '2026-01-20', 300),
  ('a4000000-0000-0000-0000-000000000001', 'PAYP4', 'PAYC4', 'P4001', 0, '2026-01-20', 400),
  ('a6000000-0000-0000-0000-000000000001', 'PAYP6', 'PAYC6', 'P6001', 0, '2026-01-20', 400),
  ('a7000000-0000-0000-0000-000000000001', 'PAYP7', 'PAYC7', 'P7001', 0, '2026-01-20', 100);
-- Payments: 200 on P1002 and 100 on P6001 (by check); retainers: PAYC3 client 100; PAYC4 project 150 and
-- client 100; PAYC7 client 100, of which P7001 took 60.
INSERT INTO Payment (PayID, ClientID, PayDate, PayAmt, PayMethod, PayRef, PayMemo, PayRetainer) VALUES
  ('b1000000-0000-0000-0000-000000000001', 'PAYC1', '2026-03-01', 200, '2', 'CHK-7', 'first part', 0),
  ('b6000000-0000-0000-0000-000000000001', 'PAYC6', '2026-03-01', 100, '2', 'CHK-8', '', 0),
  ('b3000000-0000-0000-0000-000000000001', 'PAYC3', '2026-03-01', 100, '1', '', '', -1),
  ('b4000000-0000-0000-0000-000000000001', 'PAYC4', '2026-03-01', 150, '1', '', '', -1),
  ('b4000000-0000-0000-0000-000000000002', 'PAYC4', '2026-03-01', 100, '1', '', '', -1),
  ('b7000000-0000-0000-0000-000000000001', 'PAYC7', '2026-03-01', 100, '1', '', '', -1),
  ('b7000000-0000-0000-0000-000000000002', 'PAYC7', '2026-03-02', 60, 'A', '', '', 0);
INSERT INTO TransactionTable (TransactionID, ProjectID, ClientID, TransactionInvNum, InvoiceDate, PayID, TransactionPayAmtApplied, InvRetainerAmtApplied, CRA) VALUES
  ('c1000000-0000-0000-0000-000000000001', 'PAYP1', 'PAYC1', 'P1002', '2026-02-15', 'b1000000-0000-0000-0000-000000000001', 200, 0, 0),
  ('c6000000-0000-0000-0000-000000000001', 'PAYP6', 'PAYC6', 'P6001', '2026-01-20', 'b6000000-0000-0000-0000-000000000001', 100, 0, 0),
  ('c3000000-0000-0000-0000-000000000001', '{CLIENT RETAINER}', 'PAYC3', '0', '2026-03-01', 'b3000000-0000-0000-0000-000000000001', 0, 0, 0),
  ('c4000000-0000-0000-0000-000000000001', 'PAYP4', 'PAYC4', '0', '2026-03-01', 'b4000000-0000-0000-0000-000000000001', 0, 0, 0),
  ('c4000000-0000-0000-0000-000000000002', '{CLIENT RETAINER}', 'PAYC4', '0', '2026-03-01', 'b4000000-0000-0000-0000-000000000002', 0, 0, 0),
  ('c7000000-0000-0000-0000-000000000001', '{CLIENT RETAINER}', 'PAYC7', '0', '2026-03-01', 'b7000000-0000-0000-0000-000000000001', 0, 0, 0),
  ('c7000000-0000-0000-0000-000000000002', 'PAYP7', 'PAYC7', 'P7001', '2026-01-20', 'b7000000-0000-0000-0000-000000000002', 60, 60, 60);
