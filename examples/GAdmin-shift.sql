-- A shift of desk C1 (cashier AA, model PV) of company 1, stopped on 2026-01-15 as its first
-- position and sent to the central desk (status 1 + 4), for a copy of the model of a shift file:
--   mkdir -p "$G7ROOT/DB/1/20260115"
--   cp "$G7ROOT/DB/GSaleCashState.MDB" "$G7ROOT/DB/1/20260115/1-AA-PV-C1-1.mdb"
--   sqlite3 "$G7ROOT/DB/1/20260115/1-AA-PV-C1-1.mdb" < examples/GAdmin-shift.sql
-- One transaction (its start, a day pass, its cash payment) and the start of the next one, left
-- open when the desk stopped.
INSERT INTO SCashState (CompanyCode, InternalRef, UserCode, CashDeskCode, CashDeskModelCode, AccountingDate, CreationDate, PositionNumber, Status)
    VALUES ('1', 'S20260115C1', 'AA', 'C1', 'PV', '2026-01-15 00:00:00', '2026-01-15 08:00:00', 1, 5);
INSERT INTO SOperation (CompanyCode, SCashState_InternalRef, InternalRef, TransactionCode, OperationType, OperationDate, CashDeskCode, CashDeskModelCode, UserCode,
    TicketCompanyCode, TicketCode, TicketMinUnit, Usage, TicketLabel, PriceGroupCode, Quantity, PaymentTypeCode, CurrencyCode, MainCurrencyCode, TicketPrice, Amount) VALUES
    ('1', 'S20260115C1', 1, 1, 6, '2026-01-15 09:00:00', 'C1', 'PV', 'AA', '', '', 0, 0, '', '', 0, '', '', '', 0, 0),
    ('1', 'S20260115C1', 2, 1, 0, '2026-01-15 09:00:10', 'C1', 'PV', 'AA', '1', 'DAY', 1, 1, 'Day pass', 'PUB', 1, '', 'EUR', 'EUR', 45, 45),
    ('1', 'S20260115C1', 3, 1, 2, '2026-01-15 09:00:20', 'C1', 'PV', 'AA', '', '', 0, 0, '', '', 0, 'CASH', 'EUR', 'EUR', 0, 45),
    ('1', 'S20260115C1', 4, 2, 6, '2026-01-15 09:00:30', 'C1', 'PV', 'AA', '', '', 0, 0, '', '', 0, '', '', '', 0, 0);
