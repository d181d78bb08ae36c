-- GAction database (GPath\DB\GAction.MDB, DSN GAction): the contracts of the discount card
-- program (debit and credit cards) that lib/GAction works on.

-- A card's contract (line ContractCode= of the card): MaxQuantity, the most units a card sells in a
-- transaction (NULL or -1 for no limit), MinQuantity the least (0 for the sale's own); a credit
-- card's discount (DiscountRate, in percent) on DiscountTickets (ticket code followed by its minimum
-- unit, separated by commas, such as DAY1) up to MaxDiscountAmount in all; a debit card pays on the
-- ticket DebitTicket_Code/Usage and is reloaded on CreditTicket (ticket code followed by its usage).
CREATE TABLE ActionManagementModel (
    CompanyCode TEXT NOT NULL,
    Code TEXT NOT NULL,
    Label TEXT,
    MaxQuantity INTEGER,
    MinQuantity INTEGER,
    DiscountRate DOUBLE,
    DiscountTickets TEXT,
    MaxDiscountAmount DOUBLE,
    DebitTicket_Code TEXT,
    DebitTicket_Usage INTEGER,
    CreditTicket TEXT,
    PRIMARY KEY (CompanyCode, Code)
);
