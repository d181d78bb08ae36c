-- The shift of examples/GAdmin-shift.sql taken into the accounting of company 1 (received by the
-- central desk and accounted: status 1 + 4 + 8 + 16), with its sale and its payment:
--   sqlite3 "$G7ROOT/DB/GAccount.MDB" < examples/GAdmin-account.sql
--   sqlite3 "$G7ROOT/DB/1/20260115/1-AA-PV-C1-1.mdb" "UPDATE SCashState SET Status = 29"
INSERT INTO CashState VALUES ('1', 'S20260115C1', '2026-01-15 00:00:00', 'AA', 'PV', 'C1', 1, 29);
INSERT INTO SaleOperation (CompanyCode, OperationDate, ContractCustomerCode, TicketCompanyCode, TicketCode, TicketMinUnit, TicketUsage, TicketQuantity, Amount,
    InternalRef, MSaleOperation_InternalRef, CashState_InternalRef, TransactionCode, OperationType, PriceGroupCode, MainCurrencyCode, TicketPrice, Difference,
    CurrencyCode, CurrencyAmount, ContractCustomerCompanyCode, Voucher, OrderCompanyCode, OrderCode, ClientCompanyCode, ClientCode)
    VALUES ('1', '2026-01-15 09:00:10', '', '1', 'DAY', 1, 1, 1, 45, 2, 0, 'S20260115C1', 1, 0, 'PUB', 'EUR', 45, 0, 'EUR', 45, '', '', '', '', '', '');
INSERT INTO PaymentOperation VALUES (3, 'S20260115C1', 1, '1', 2, '2026-01-15 09:00:20', 'CASH', 'EUR', 45, 0, 'EUR', 45, '', '', '', '', '');
