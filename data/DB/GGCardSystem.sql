-- GGCardSystem database (GPath\DB\GGCardSystem.MDB): the card systems of each company, the kinds
-- of card medium that the sale reads and writes. Booleans are 1/0.

-- Code is a GGCardSystem.GDeclaration.ECardSystem value; Usage tells what the cards are for
-- (1 the private cards of the card engine, 2 the client badges); ReaderName names the folder of
-- the card system's reader under GLocalPath\DEVICE ('' for none); WriteClientId 1 writes the
-- client's personalisation on the card.
CREATE TABLE CardSystem (
    CompanyCode TEXT,
    Code INTEGER,
    Label TEXT,
    Usage INTEGER,
    ViewSupportCode TEXT,
    PrintingFormatCode TEXT,
    WriteClientId BOOLEAN,
    ReaderName TEXT,
    PRIMARY KEY (CompanyCode, Code)
);
