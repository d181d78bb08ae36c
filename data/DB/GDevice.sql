-- GDevice database (GPath\DB\GDevice.MDB): the printers and the last ticket numbers.
CREATE TABLE Printer (
    LocalPrinterCode INTEGER PRIMARY KEY,
    DistantPrinterCode INTEGER NOT NULL DEFAULT 0,
    PrinterName TEXT NOT NULL,
    PrinterTypeCode INTEGER NOT NULL,
    Param TEXT NOT NULL DEFAULT '',
    IsLocal INTEGER NOT NULL DEFAULT 1
);
CREATE TABLE LastTicketNumber (
    CompanyCode TEXT NOT NULL,
    CashDeskCode TEXT NOT NULL,
    TicketNumber INTEGER NOT NULL,
    PRIMARY KEY (CompanyCode, CashDeskCode)
);
INSERT INTO Printer VALUES (1, 0, 'Ticket printer', 1, 'DISC,PRINTER1', 1);
INSERT INTO Printer VALUES (2, 0, 'Document printer', 2, 'DISC,PRINTER2', 1);
INSERT INTO Printer VALUES (3, 0, 'Payment terminal', 4, 'DISC,TERMINAL', 1);
-- The devices of the sale screen: DeviceType is DISPLAY, CAMERA or PT (payment terminal).
CREATE TABLE Device (
    DeviceType TEXT NOT NULL,
    Code TEXT NOT NULL,
    Name TEXT NOT NULL,
    Param TEXT NOT NULL DEFAULT '',
    IsLocal INTEGER NOT NULL DEFAULT 1,
    Automatic INTEGER NOT NULL DEFAULT 1,
    PRIMARY KEY (DeviceType, Code)
);
INSERT INTO Device VALUES ('DISPLAY', '1', 'Customer display', 'DISC,DISPLAY', 1, 1);
INSERT INTO Device VALUES ('PT', '1', 'Payment terminal', 'DISC,PT', 1, 1);
