-- GFreeTime database (GPath\DB\GFreeTime.MDB, DSN GFreeTime): the free-time card application that
-- lib/GFreeTime works on. Ticket codes are written with their usage (code followed by the usage).

-- The contracts of the free-time card program of a company: the ski pass ticket whose cards they
-- are, the tickets sold for a day, half-day or night add-on, the insurance, the guarantee, the
-- credit put on a card (add-on) and the credit given back (repayment), and the price group that
-- prices an expired card.
CREATE TABLE FreeTimeManagementModel (
    CompanyCode TEXT NOT NULL,
    Code TEXT NOT NULL,
    Label TEXT,
    SkiPassTicket TEXT,
    DayTicketCode TEXT,
    HalfDayTicketCode TEXT,
    NightTicketCode TEXT,
    InsuranceTicketCode TEXT,
    GuaranteeTicketCode TEXT,
    AddOnTicketCode TEXT,
    RepaymentTicketCode TEXT,
    LastYearPriceGroupCode TEXT,
    PRIMARY KEY (CompanyCode, Code)
);
