-- Model of the till's local database (GLocalPath\LocalDB\GUISale.MDB); each season works on its
-- own copy, LocalDB\<season>\GUISale.MDB.
CREATE TABLE TapeOther (KeyCode INTEGER, Shift INTEGER, Letter TEXT);
CREATE TABLE SCashDesk (CompanyCode TEXT, CashDeskCode TEXT, NumTicket INTEGER, NumInvoice INTEGER);
CREATE TABLE SLastPaperNumber (PaperCompanyCode TEXT, PaperCode TEXT, LNumber INTEGER);
CREATE TABLE SPaperOperation (PaperCompanyCode TEXT, PaperCode TEXT, InternalRef TEXT, StartNum INTEGER, EndNum INTEGER, Quantity INTEGER, SCashStateInternalRef TEXT);
CREATE TABLE SCashStateControl (
    CompanyCode TEXT, InternalRef TEXT, UserCode TEXT, CashDeskCode TEXT, CashDeskModelCode TEXT,
    CreationDate DATETIME, PositionNumber INTEGER, AccountingDate DATETIME, NumFirstTicket INTEGER,
    NumLastTicket INTEGER, Status INTEGER, TurnOver DOUBLE
);
