-- Data of the bed-day contract example (part 004), for a fresh data database:
--   cat data/DB/GData.sql examples/GICBedDay-data.sql | sqlite3 "$G7ROOT/DB/GData.MDB"
-- Company 1 (season 2025-12-01 to 2026-04-30, currency EUR) sells the day pass DAY (a unit of one
-- day, sold for 1 to 7 days) at its dated price in its price group PUB: 40.00 until 2026-02-06,
-- 50.00 from 2026-02-07; its tax T1 is 20 %, 10 % from 2026-02-09. The bed-day contract BD2 covers
-- 2 day passes a day. Its contract customers: HOTEL, and CLUB, invoiced by group.
INSERT INTO Config VALUES ('2025-12-01 00:00:00', '2026-04-30 23:59:59', 0, 0, 'CASH', 'TERM', '1', 'EUR', '', '', '');
INSERT INTO Company (Code, Name, UseTax, WithDongle, AutomaticMoreInfoCancel, B2BOrderBy, PriceGroup_Code, ConfigCode)
    VALUES ('1', 'Snow valley lifts', 1, 0, 0, 0, 'PUB', '1');
INSERT INTO TCurrency VALUES ('1', 'EUR', 'Euro', 'EUR', '#,##0.00', 0, 0.01, 0.01, 0.05, 0, 0, 1);
INSERT INTO TaxRate VALUES ('1', 'T1', '2000-01-01 00:00:00', 20), ('1', 'T1', '2026-02-09 00:00:00', 10);
INSERT INTO Unit VALUES ('1', 'DAY', 'Day', 2, 1);
INSERT INTO Ticket (CompanyCode, Code, MinUnit, MaxUnit, Label, Unit_Code, TaxCode, PriceMode) VALUES ('1', 'DAY', 1, 7, 'Day pass', 'DAY', 'T1', 0);
INSERT INTO PriceGroup VALUES ('1', 'PUB', 'Public', 0, 1, 0, '', '', '1', 'SEASON');
INSERT INTO PeriodType VALUES ('1', 0, 'SEASON', 'LOW', 'Low season'), ('1', 0, 'SEASON', 'HIGH', 'High season');
INSERT INTO Period VALUES ('1', 0, 'SEASON', 'LOW', '2025-12-01 00:00:00', '2026-02-06 23:59:59'),
    ('1', 0, 'SEASON', 'HIGH', '2026-02-07 00:00:00', '2026-04-30 23:59:59');
INSERT INTO Price VALUES ('1', 'PUB', '1', 'DAY', 1, 0, '1', 0, 'SEASON', 'LOW', '1', 'EUR', 40, NULL),
    ('1', 'PUB', '1', 'DAY', 1, 0, '1', 0, 'SEASON', 'HIGH', '1', 'EUR', 50, NULL);
INSERT INTO ContractBedDay VALUES ('1', 'BD2', 'PUB', 'DAY', 1, 2, 0);
INSERT INTO ContractCustomer (CompanyCode, Code, Name, InvoicingWithGroup, ContractType, Contract_CompanyCode, Contract_Code)
    VALUES ('1', 'HOTEL', 'Hotel des Alpes', 0, 2, '1', 'BD2'), ('1', 'CLUB', 'Ski club', 1, 2, '1', 'BD2');
