-- Model of the admin component's control database (G7Path\ModelLocalDB\GControlSale.mdb, named by
-- GAdmin.ini [Database] GControlSale); each season works on its own copy,
-- GLocalPath\LocalDB\<season>\GControlSale.mdb: the cash states of the desks and how far each got.
CREATE TABLE CCashState (
    CompanyCode TEXT, InternalRef TEXT, UserCode TEXT, CashDeskCode TEXT, CashDeskModelCode TEXT,
    CreationDate DATETIME, PositionNumber INTEGER, AccountingDate DATETIME, NumFirstTicket INTEGER,
    NumLastTicket INTEGER, Status INTEGER, TurnOver DOUBLE, IsAjusted BOOLEAN, ControlState INTEGER,
    Comment TEXT
);
