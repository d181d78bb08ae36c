-- GSDControl database (GPath\DB\GSDControl.MDB): the local stand-in of the access-control server.
-- Booleans are 1/0, dates 'yyyy-MM-dd HH:mm:ss'; an empty code stands for "none" or "all".

-- The access control of the installation: the first row by Code, none when the table is empty.
-- ControlType is a GAccessControl.AccessControlTypeEnum value; Features lists the names of the
-- supported GAccessControl.AccessControlFeaturesEnum members, separated by commas; ServerOnline 0
-- stands for a server under maintenance; MoreInfoPhotoControl is the extra information whose
-- photo is filed as the control photo ('' takes any photo).
CREATE TABLE AccessControl (
    Code TEXT PRIMARY KEY,
    Label TEXT,
    ControlType INTEGER,
    Features TEXT,
    ServerOnline BOOLEAN,
    MoreInfoPhotoControl TEXT
);

-- The companies whose sales the server knows; Connect fails for any other.
CREATE TABLE AccessControlCompany (
    CompanyCode TEXT PRIMARY KEY
);

-- The tickets under access control; Usage 0 stands for every usage.
CREATE TABLE ControlledTicket (
    CompanyCode TEXT,
    TicketCode TEXT,
    Usage INTEGER
);

-- The permissions the server holds, each on a data carrier (chip type and id). Status 0 is
-- valid, 1 cancelled (CancelledUntil: the date until which the server refuses it).
CREATE TABLE Permission (
    Id TEXT PRIMARY KEY,
    CompanyCode TEXT,
    ChipType INTEGER,
    ChipId TEXT,
    OrderItemId TEXT,
    Label TEXT,
    CashDeskCode TEXT,
    TicketCompanyCode TEXT,
    TicketCode TEXT,
    TicketUsage INTEGER,
    TicketNumber INTEGER,
    TicketPrice DOUBLE,
    PriceGroupCompanyCode TEXT,
    PriceGroupCode TEXT,
    Voucher TEXT,
    B2CCustomerCompanyCode TEXT,
    B2CCustomerCode TEXT,
    B2BCustomerCompanyCode TEXT,
    B2BCustomerCode TEXT,
    StartValidityDate DATETIME,
    EndValidityDate DATETIME,
    AccessControlType INTEGER,
    RemainingCredit INTEGER,
    Status INTEGER,
    CancelledUntil DATETIME
);

-- The tickets that a company sells to reload a permission's ticket, by price group ('' for every
-- cash-desk model, every contract customer).
CREATE TABLE ReloadTicket (
    CompanyCode TEXT,
    TicketCompanyCode TEXT,
    TicketCode TEXT,
    PriceGroupCompanyCode TEXT,
    PriceGroupCode TEXT,
    CashDeskModelCode TEXT,
    ContractCustomerCode TEXT,
    ReloadTicketCompanyCode TEXT,
    ReloadTicketCode TEXT,
    ReloadTicketUsage INTEGER
);

-- The passages the gates recorded for each chip.
CREATE TABLE Passage (
    CompanyCode TEXT,
    ChipId TEXT,
    PassageDate DATETIME,
    Gate TEXT,
    PermissionId TEXT
);

-- The data carriers the gates refuse.
CREATE TABLE BlockedDataCarrier (
    CompanyCode TEXT,
    ChipType INTEGER,
    ChipId TEXT,
    BlockedDate DATETIME,
    Reason TEXT
);
