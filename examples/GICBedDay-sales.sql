-- Sales of the bed-day contract example, for a fresh accounting database:
--   cat data/DB/GAccount.sql examples/GICBedDay-sales.sql | sqlite3 "$G7ROOT/DB/GAccount.MDB"
-- Day passes given to the guests of HOTEL (amount 0), each valid from its StartValidityDate for
-- TicketUsage days, and one pass that HOTEL paid for (50.00).
INSERT INTO SaleOperation (CompanyCode, OperationDate, ContractCustomerCode, TicketCompanyCode, TicketCode, TicketMinUnit, TicketUsage, TicketQuantity, StartValidityDate, Amount) VALUES
    ('1', '2026-02-04 17:00:00', 'HOTEL', '1', 'DAY', 1, 3, 3, '2026-02-05 00:00:00', 0),
    ('1', '2026-02-05 18:00:00', 'HOTEL', '1', 'DAY', 1, 1, 2, '2026-02-06 00:00:00', 0),
    ('1', '2026-02-08 17:30:00', 'HOTEL', '1', 'DAY', 1, 1, 4, '2026-02-09 00:00:00', 0),
    ('1', '2026-02-10 09:00:00', 'HOTEL', '1', 'DAY', 1, 1, 1, '2026-02-10 00:00:00', 50),
    ('1', '2026-02-11 17:00:00', 'HOTEL', '1', 'DAY', 1, 1, 2, '2026-02-12 00:00:00', 0),
    ('1', '2026-02-19 17:00:00', 'HOTEL', '1', 'DAY', 1, 1, 5, '2026-02-20 00:00:00', 0);
