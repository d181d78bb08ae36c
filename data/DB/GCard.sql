-- GCard database (GPath\DB\GCard.MDB): the card engine's settings. Booleans are 1/0.

-- A company whose card service is locked may not read cards.
CREATE TABLE CardService (
    CompanyCode TEXT PRIMARY KEY,
    Locked BOOLEAN
);

-- The component of each card application: CardType is a GData.GDeclaration.ECardType value,
-- ProgId the full name of the component's class (such as GTempo.GGTEMPO).
CREATE TABLE CardComponent (
    CardType INTEGER PRIMARY KEY,
    ProgId TEXT
);

-- The extra information of a sale that keeps each card value (Name: OwnerCompanyCode, CardType,
-- CardNumber).
CREATE TABLE CardMoreInfo (
    CompanyCode TEXT,
    Name TEXT,
    MoreInfoCode TEXT,
    PRIMARY KEY (CompanyCode, Name)
);
