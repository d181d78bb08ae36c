-- Transmission database of a station (LocalDB\GTransmission.MDB, copied per season into
-- LocalDB\<season>\ by the transmission program): what was sent to the head office.
-- The cash states sent (read by lib/GTransmission).
CREATE TABLE AccountState (
    CompanyCode TEXT,
    InternalRef TEXT,
    PositionNumber INTEGER,
    AccountingDate DATETIME
);
-- The sessions sent and their state (4: transmitted).
CREATE TABLE SCTransmissionState (
    CompanyCode TEXT,
    SCashState_InternalRef TEXT,
    Status INTEGER,
    TransmissionDate DATETIME
);
-- The transmissions made and their state.
CREATE TABLE TransmissionState (
    Code TEXT,
    Status INTEGER,
    TransmissionDate DATETIME
);
