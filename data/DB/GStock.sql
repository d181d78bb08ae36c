-- GStock database (GPath\DB\GStock.MDB, DSN GStock): the stock server that lib/GStock reaches.
-- Booleans are 1/0, dates 'yyyy-MM-dd HH:mm:ss'; an empty code stands for "any".

-- The stocks: the articles of one kind kept in one place; Quantity is the sum of the flows.
CREATE TABLE Stock (
    CompanyCode TEXT NOT NULL,
    Code TEXT NOT NULL,
    Label TEXT,
    Article_CompanyCode TEXT NOT NULL,
    Article_Code TEXT NOT NULL,
    Quantity INTEGER NOT NULL DEFAULT 0,
    PRIMARY KEY (CompanyCode, Code)
);

-- The articles a ticket (code and minimum unit) of a company takes out of a stock, per ticket sold.
CREATE TABLE ArticleTicket (
    CompanyCode TEXT NOT NULL,
    Ticket_Code TEXT NOT NULL,
    Ticket_MinUnit INTEGER NOT NULL,
    Article_Code TEXT NOT NULL,
    Quantity DOUBLE NOT NULL DEFAULT 1,
    PRIMARY KEY (CompanyCode, Ticket_Code, Ticket_MinUnit, Article_Code)
);

-- The stocks that a company's points of sale, cash desks and cashiers sell from.
CREATE TABLE PreferedStock (
    Stock_CompanyCode TEXT NOT NULL,
    Stock_Code TEXT NOT NULL,
    CompanyCode TEXT NOT NULL,
    CashDeskModel_CompanyCode TEXT NOT NULL DEFAULT '',
    CashDeskModel_Code TEXT NOT NULL DEFAULT '',
    CashDesk_CompanyCode TEXT NOT NULL DEFAULT '',
    CashDesk_Code TEXT NOT NULL DEFAULT '',
    User_Code TEXT NOT NULL DEFAULT ''
);

-- The flows in and out of the stocks (Type 1: out, the quantity signed), and who made them.
CREATE TABLE Flow (
    InternalRef TEXT PRIMARY KEY,
    CompanyCode TEXT NOT NULL,
    Stock_CompanyCode TEXT NOT NULL,
    Stock_Code TEXT NOT NULL,
    Type INTEGER NOT NULL,
    Quantity INTEGER NOT NULL,
    InsertDate DATETIME NOT NULL,
    InsertUserCode TEXT,
    InsertCashDeskCompanyCode TEXT,
    InsertCashDeskCode TEXT,
    InsertCashDeskModelCompanyCode TEXT,
    InsertCashDeskModelCode TEXT,
    InsertCompanyCode TEXT
);
