-- GGRental database (GPath\DB\GGRental.MDB, DSN GGRental): the rental server that lib/GGRental reaches.
-- Booleans are 1/0, dates 'yyyy-MM-dd HH:mm:ss'; an empty exchange code is Null.

-- The rentals of articles to clients, out (State 0, on the badge BadgeNumber) or given back and not
-- paid yet (State 1 given back, 2 exchanged for the article NewExchangeCode).
CREATE TABLE Rental (
    InternalRef TEXT PRIMARY KEY,
    CompanyCode TEXT NOT NULL,
    ClientCode TEXT NOT NULL,
    BadgeNumber TEXT,
    ArticleCode TEXT NOT NULL,
    TicketCode TEXT NOT NULL,
    TicketMinUnit INTEGER,
    TicketLabel TEXT,
    PackagePriceGroup TEXT,
    StartDate DATETIME,
    EstimateEndDate DATETIME,
    RealEndDate DATETIME,
    EstimatePrice DOUBLE,
    RealPrice DOUBLE,
    EstimatePayed BOOLEAN,
    RealPayed BOOLEAN,
    Calculate BOOLEAN,
    State INTEGER,
    OldExchangeCode TEXT,
    NewExchangeCode TEXT,
    CashDeskCode TEXT,
    CashDeskModelCode TEXT,
    UserCode TEXT
);

-- The rentals closed and paid: the same columns, in the same order.
CREATE TABLE RentalHisto (
    InternalRef TEXT PRIMARY KEY,
    CompanyCode TEXT NOT NULL,
    ClientCode TEXT NOT NULL,
    BadgeNumber TEXT,
    ArticleCode TEXT NOT NULL,
    TicketCode TEXT NOT NULL,
    TicketMinUnit INTEGER,
    TicketLabel TEXT,
    PackagePriceGroup TEXT,
    StartDate DATETIME,
    EstimateEndDate DATETIME,
    RealEndDate DATETIME,
    EstimatePrice DOUBLE,
    RealPrice DOUBLE,
    EstimatePayed BOOLEAN,
    RealPayed BOOLEAN,
    Calculate BOOLEAN,
    State INTEGER,
    OldExchangeCode TEXT,
    NewExchangeCode TEXT,
    CashDeskCode TEXT,
    CashDeskModelCode TEXT,
    UserCode TEXT
);

-- The guarantees the clients leave with their rentals (a payment of a type, for an amount).
CREATE TABLE Guarantee (
    CompanyCode TEXT NOT NULL,
    ClientCode TEXT NOT NULL,
    PaymentTypeCode TEXT NOT NULL,
    Amount DOUBLE NOT NULL,
    GuaranteeDate DATETIME NOT NULL
);
