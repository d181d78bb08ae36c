-- GTempo database (GPath\DB\GTempo.MDB, DSN GTempo): the ski-time (Tempo-ski) application that
-- lib/GTempo works on. Booleans are 1/0, dates 'yyyy-MM-dd HH:mm:ss'.

-- The contracts of the ski-time card program of a company (one IsDefault): the ticket a payment
-- with the card's credit is booked on, the part of the unused value of a ticket that becomes credit
-- (CreditRate, in percent) and the minutes to wait after a ticket's last use before it is credited.
CREATE TABLE TempoManagementModel (
    CompanyCode TEXT NOT NULL,
    Code TEXT NOT NULL,
    Label TEXT,
    IsDefault BOOLEAN,
    DebitTicket_Code TEXT,
    DebitTicket_Usage INTEGER,
    CreditRate DOUBLE,
    WaitTime INTEGER,
    PRIMARY KEY (CompanyCode, Code)
);

-- The ski-time tickets, by the barcode printed on them: the price paid for Minutes of skiing, the
-- minutes used so far and when they were last used; once credited, when and to which card.
CREATE TABLE TempoTicket (
    CompanyCode TEXT NOT NULL,
    BarCode TEXT NOT NULL,
    Price DOUBLE NOT NULL,
    Minutes INTEGER NOT NULL,
    UsedMinutes INTEGER NOT NULL DEFAULT 0,
    LastUseDate DATETIME,
    CreditDate DATETIME,
    CardNumber TEXT,
    PRIMARY KEY (CompanyCode, BarCode)
);
