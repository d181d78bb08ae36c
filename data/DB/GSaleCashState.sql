-- Model of a cash session database (GPath\DB\GSaleCashState.MDB). Each session of a till is
-- a copy of it: GPath\DB\<company>\<company>-<user>-<model>-<desk>.MDB while open, then
-- GPath\DB\<company>\<yyyymmdd>\<company>-<user>-<model>-<desk>-<position>.MDB once stopped.
CREATE TABLE SCashState (
    CompanyCode TEXT NOT NULL,
    InternalRef TEXT NOT NULL,
    UserCode TEXT NOT NULL,
    CashDeskCode TEXT NOT NULL,
    CashDeskModelCode TEXT NOT NULL,
    AccountingDate DATETIME,
    CreationDate DATETIME,
    PositionNumber INTEGER NOT NULL DEFAULT 0,
    Status INTEGER NOT NULL DEFAULT 0,
    NumFirstTicket INTEGER NOT NULL DEFAULT 0,
    NumLastTicket INTEGER NOT NULL DEFAULT 0,
    PRIMARY KEY (CompanyCode, InternalRef)
);
CREATE TABLE SOperation (
    CompanyCode TEXT NOT NULL,
    SCashState_InternalRef TEXT NOT NULL,
    InternalRef DOUBLE NOT NULL,
    TransactionCode INTEGER NOT NULL DEFAULT 0,
    OperationType INTEGER NOT NULL DEFAULT 0,
    OperationDate DATETIME,
    CashDeskCode TEXT NOT NULL DEFAULT '',
    CashDeskModelCode TEXT NOT NULL DEFAULT '',
    UserCode TEXT NOT NULL DEFAULT '',
    TicketCompanyCode TEXT NOT NULL DEFAULT '',
    TicketCode TEXT NOT NULL DEFAULT '',
    TicketMinUnit INTEGER NOT NULL DEFAULT 0,
    Usage INTEGER NOT NULL DEFAULT 0,
    TicketLabel TEXT NOT NULL DEFAULT '',
    ContractCustomerCode TEXT NOT NULL DEFAULT '',
    Voucher TEXT NOT NULL DEFAULT '',
    PriceGroupCode TEXT NOT NULL DEFAULT '',
    Quantity INTEGER NOT NULL DEFAULT 0,
    LinkQuantity INTEGER NOT NULL DEFAULT 0,
    NumberOfUnit INTEGER NOT NULL DEFAULT 0,
    MainInternalRef DOUBLE NOT NULL DEFAULT 0,
    CautionInternalRef DOUBLE NOT NULL DEFAULT 0,
    PaymentInternalRef DOUBLE NOT NULL DEFAULT 0,
    NumFirstTicket INTEGER NOT NULL DEFAULT 0,
    NumControlTicket INTEGER NOT NULL DEFAULT 0,
    NumberOfPrinted INTEGER NOT NULL DEFAULT 0,
    NumberOfDuplicate INTEGER NOT NULL DEFAULT 0,
    RealNumberOfPrinted INTEGER NOT NULL DEFAULT 0,
    RealNumberOfDuplicate INTEGER NOT NULL DEFAULT 0,
    Label TEXT NOT NULL DEFAULT '',
    AmountLabel TEXT NOT NULL DEFAULT '',
    StartValidityDate DATETIME,
    EndValidityDate DATETIME,
    PaymentTypeCode TEXT NOT NULL DEFAULT '',
    CurrencyCode TEXT NOT NULL DEFAULT '',
    MainCurrencyCode TEXT NOT NULL DEFAULT '',
    TicketPrice DOUBLE NOT NULL DEFAULT 0,
    CurrencyTicketPrice DOUBLE NOT NULL DEFAULT 0,
    Amount DOUBLE NOT NULL DEFAULT 0,
    CurrencyAmount DOUBLE NOT NULL DEFAULT 0,
    Difference DOUBLE NOT NULL DEFAULT 0,
    TaxRate DOUBLE NOT NULL DEFAULT 0,
    DiscountRate DOUBLE NOT NULL DEFAULT 0,
    Deposit BOOLEAN NOT NULL DEFAULT 0,
    ClientCompanyCode TEXT NOT NULL DEFAULT '',
    ClientCode TEXT NOT NULL DEFAULT '',
    OrderCompanyCode TEXT NOT NULL DEFAULT '',
    OrderCode TEXT NOT NULL DEFAULT '',
    ExternalRef TEXT NOT NULL DEFAULT '',
    IsAlreadyStored BOOLEAN NOT NULL DEFAULT 0,
    PRIMARY KEY (CompanyCode, SCashState_InternalRef, InternalRef)
);
CREATE TABLE SSaleSupport (
    CompanyCode TEXT NOT NULL,
    SCashState_InternalRef TEXT NOT NULL,
    SOperation_InternalRef DOUBLE NOT NULL,
    NumOrder INTEGER NOT NULL DEFAULT 1,
    Quantity INTEGER NOT NULL DEFAULT 1,
    SupportCode TEXT NOT NULL DEFAULT '',
    LocalPrinterCode INTEGER NOT NULL DEFAULT 0,
    DistantPrinterCode INTEGER NOT NULL DEFAULT 0,
    PrinterTypeCode INTEGER NOT NULL DEFAULT 0,
    PaperSource INTEGER NOT NULL DEFAULT 0,
    PaperCode TEXT NOT NULL DEFAULT '',
    Duplicate BOOLEAN NOT NULL DEFAULT 0,
    RealQuantityUsed INTEGER NOT NULL DEFAULT 0
);
CREATE TABLE SSaleMoreInfo (
    CompanyCode TEXT NOT NULL,
    SCashState_InternalRef TEXT NOT NULL,
    SOperation_InternalRef DOUBLE NOT NULL,
    InternalRef DOUBLE NOT NULL,
    Code TEXT NOT NULL,
    NumOrder INTEGER NOT NULL DEFAULT 1,
    Quantity INTEGER NOT NULL DEFAULT 1,
    Info TEXT NOT NULL DEFAULT '',
    Store BOOLEAN NOT NULL DEFAULT 0,
    PRIMARY KEY (SCashState_InternalRef, SOperation_InternalRef, InternalRef)
);
CREATE TABLE SPaymentMoreInfo (
    CompanyCode TEXT NOT NULL,
    SCashState_InternalRef TEXT NOT NULL,
    SOperation_InternalRef DOUBLE NOT NULL,
    InternalRef DOUBLE NOT NULL,
    Code TEXT NOT NULL,
    Info TEXT NOT NULL DEFAULT '',
    PRIMARY KEY (SCashState_InternalRef, SOperation_InternalRef, InternalRef)
);
CREATE TABLE SError (
    CompanyCode TEXT NOT NULL,
    SCashState_InternalRef TEXT NOT NULL,
    SOperation_InternalRef DOUBLE NOT NULL,
    TransactionCode INTEGER NOT NULL DEFAULT 0,
    ErrorInternalRef INTEGER NOT NULL DEFAULT 0,
    ErrorDate DATETIME,
    ErrorCode INTEGER NOT NULL DEFAULT 0,
    PrinterCode INTEGER NOT NULL DEFAULT 0,
    PrinterLabel TEXT NOT NULL DEFAULT '',
    PrinterTypeCode INTEGER NOT NULL DEFAULT 0,
    TicketNumber INTEGER NOT NULL DEFAULT 0,
    Source INTEGER NOT NULL DEFAULT 0,
    Label TEXT NOT NULL DEFAULT ''
);
CREATE TABLE SStock (
    InternalRef INTEGER PRIMARY KEY,
    PaperCompanyCode TEXT NOT NULL,
    PaperCode TEXT NOT NULL,
    StartNum INTEGER NOT NULL DEFAULT 0,
    EndNum INTEGER NOT NULL DEFAULT 0,
    Quantity INTEGER NOT NULL DEFAULT 0,
    NoPrintedPaperQty INTEGER NOT NULL DEFAULT 0,
    NPPQRemark TEXT NOT NULL DEFAULT ''
);
CREATE TABLE SPaperManagement (
    InternalRef INTEGER PRIMARY KEY,
    PaperCompanyCode TEXT NOT NULL,
    PaperCode TEXT NOT NULL,
    StartNum INTEGER NOT NULL DEFAULT 0,
    EndNum INTEGER NOT NULL DEFAULT 0,
    Quantity INTEGER NOT NULL DEFAULT 0
);
CREATE TABLE SRecycledKeycard (
    CompanyCode TEXT NOT NULL,
    SCashState_InternalRef TEXT NOT NULL,
    SerialNumber TEXT NOT NULL,
    RecycledDate DATETIME
);
-- The stations that hold the session for an adjustment.
CREATE TABLE SLock (
    Station TEXT PRIMARY KEY,
    UserCode TEXT NOT NULL DEFAULT '',
    LockDate DATETIME
);
