-- Sale data for the till (part 005): run it against the data database of a run folder,
--   sqlite3 "$G7ROOT/DB/GData.MDB" < examples/GUISale-data.sql
-- One company 1 with its season (2000 to 2099), its currency EUR, the cash desk C1 of the
-- station STATION1 (data/LocalIni/GBasic.INI), the point of sale PV and the cashier AA (both
-- without password, as the testperf mode types them), one price group PUB with a day ticket DAY
-- at 45.00 EUR printed on the ticket support TKT by printer 1 of the station (table Printer of
-- DB/GDevice.MDB) with the printing format DAYPASS, and the cash and term payment types.
INSERT INTO Config VALUES ('2000-01-01 00:00:00', '2099-12-31 23:59:59', 0, 0, 'CASH', 'TERM', '1', 'EUR', '', '', '');
INSERT INTO Company (Code, Name, UseTax, WithDongle, AutomaticMoreInfoCancel, B2BOrderBy, PriceGroup_Code, ConfigCode)
    VALUES ('1', 'Ski area', 1, 0, 0, 0, 'PUB', '1');
INSERT INTO TCurrency VALUES ('1', 'EUR', 'Euro', 'EUR', '#,##0.00', 0, 0.01, 0.01, 0.05, 0, 0, 1);
INSERT INTO CashDesk (CompanyCode, Code, Label, LockKey, TypeCode, Sale, "Order") VALUES ('1', 'C1', 'Desk 1', 'STATION1', 0, 1, 0);
INSERT INTO CashDeskModel (CompanyCode, Code, Label, Password, Geographic, LockContractCustomer) VALUES ('1', 'PV', 'Main till', '', 0, 0);
INSERT INTO CashDeskSaleProfile VALUES ('1', 'C1', '1', 'PV');
INSERT INTO Cashier VALUES ('1', 'AA', 'Cashier', 'A', '', 0);
INSERT INTO CashierRight (CompanyCode, Cashier_Code, RightCode)
    SELECT '1', 'AA', column1 FROM (VALUES ('SSale'), ('SAdjustment'), ('SAdjUpdateDate'), ('SSCancel'), ('SSSaleConfiguration'),
        ('SSCashDeskModelConfigurationUpd'), ('SSCashDeskConfigurationUpd'), ('SSUserConfigurationUpd'), ('SSChangeAccountDate'),
        ('SSRBalance'), ('SSRHistoryBook'), ('SGDStock'), ('SSPriceGroup'), ('SSSaleToContractCustomer'));
INSERT INTO TaxRate VALUES ('1', 'T1', '2000-01-01 00:00:00', 20);
INSERT INTO Unit VALUES ('1', 'DAY', 'Day', 2, 1);
INSERT INTO Ticket (CompanyCode, Code, MinUnit, MaxUnit, Label, Unit_Code, TaxCode, PriceMode, Printable, Duplicate, CDuplicate,
    Support_CompanyCode, Support_Code, CSupport_CompanyCode, CSupport_Code)
    VALUES ('1', 'DAY', 1, 1, 'Day pass', 'DAY', 'T1', 0, 1, 0, 0, '1', 'TKT', '1', 'TKT');
INSERT INTO Support (CompanyCode, Code, Label, Duplicate) VALUES ('1', 'TKT', 'Ticket', 0);
INSERT INTO PrintSupport (LockKey, Support_CompanyCode, Support_Code, SupportType, LocalPrinterCode, PaperSource)
    VALUES ('STATION1', '1', 'TKT', 0, 1, 0);
INSERT INTO TicketSupport VALUES ('1', 'DAY', 1, '', 0, '1', 'TKT'), ('1', 'DAY', 1, '', 1, '1', 'TKT');
INSERT INTO PrintingFormat VALUES ('1', 'DAYPASS');
INSERT INTO PrintingFormatLine VALUES ('1', 'DAYPASS', 1, '{Ticket}'), ('1', 'DAYPASS', 2, 'Valid {StartValidityDate} to {StopValidityDate}');
INSERT INTO TicketPrintingFormat VALUES ('1', 'DAY', 1, '', '', 0, 0, '1', 'DAYPASS');
INSERT INTO PriceGroup VALUES ('1', 'PUB', 'Public', 0, 1, 0, '', '', '1', 'SEASON');
INSERT INTO PeriodType VALUES ('1', 0, 'SEASON', 'ALL', 'Whole season');
INSERT INTO Period VALUES ('1', 0, 'SEASON', 'ALL', '2000-01-01 00:00:00', '2099-12-31 23:59:59');
INSERT INTO Price VALUES ('1', 'PUB', '1', 'DAY', 1, 0, '1', 0, 'SEASON', 'ALL', '1', 'EUR', 45, NULL);
INSERT INTO PaymentType (CompanyCode, Code, Label, Cash, PrincipalCurrency, SelectCurrency, Tape, Sale, DisplayOrder)
    VALUES ('1', 'CASH', 'Cash', 1, 1, 0, 0, 1, 1), ('1', 'TERM', 'On account', 0, 1, 0, 0, 1, 2);
