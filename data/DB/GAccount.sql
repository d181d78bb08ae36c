-- GAccount database (GPath\DB\GAccount.MDB, DSN GAccount): the sales of the cash desks, one row
-- per sale operation, which the invoicing library (lib/GInvoicing) and part 004 invoice.
-- A sale to a contract customer names it (ContractCustomerCode); the ticket is valid from
-- StartValidityDate for TicketUsage units of its Unit; Amount 0 is a sale given free at the cash
-- desk (a bed-day contract bills those beyond its number a day).
CREATE TABLE SaleOperation (
    CompanyCode TEXT,
    OperationDate DATETIME,
    ContractCustomerCode TEXT,
    TicketCompanyCode TEXT,
    TicketCode TEXT,
    TicketMinUnit INTEGER,
    TicketUsage INTEGER,
    TicketQuantity INTEGER,
    StartValidityDate DATETIME,
    Amount DOUBLE,
    InternalRef DOUBLE,
    MSaleOperation_InternalRef DOUBLE,
    CashState_InternalRef TEXT,
    TransactionCode INTEGER,
    OperationType INTEGER,
    PriceGroupCode TEXT,
    MainCurrencyCode TEXT,
    TicketPrice DOUBLE,
    Difference DOUBLE,
    CurrencyCode TEXT,
    CurrencyAmount DOUBLE,
    ContractCustomerCompanyCode TEXT,
    Voucher TEXT,
    OrderCompanyCode TEXT,
    OrderCode TEXT,
    ClientCompanyCode TEXT,
    ClientCode TEXT
);

-- The orders and the payments of the cash states, beside their sales (the operation analyser of
-- the admin component reads the three).
CREATE TABLE OrderOperation (
    InternalRef DOUBLE,
    MOrderOperation_InternalRef DOUBLE,
    CashState_InternalRef TEXT,
    TransactionCode INTEGER,
    CompanyCode TEXT,
    OperationType INTEGER,
    OperationDate DATETIME,
    TicketCompanyCode TEXT,
    TicketCode TEXT,
    TicketMinUnit INTEGER,
    TicketUsage INTEGER,
    PriceGroupCode TEXT,
    MainCurrencyCode TEXT,
    TicketPrice DOUBLE,
    Amount DOUBLE,
    TicketQuantity INTEGER,
    Difference DOUBLE,
    CurrencyCode TEXT,
    CurrencyAmount DOUBLE,
    ContractCustomerCompanyCode TEXT,
    ContractCustomerCode TEXT,
    Voucher TEXT,
    OrderCompanyCode TEXT,
    OrderCode TEXT,
    ClientCompanyCode TEXT,
    ClientCode TEXT
);
CREATE TABLE PaymentOperation (
    InternalRef DOUBLE,
    CashState_InternalRef TEXT,
    TransactionCode INTEGER,
    CompanyCode TEXT,
    OperationType INTEGER,
    OperationDate DATETIME,
    PaymentTypeCode TEXT,
    MainCurrencyCode TEXT,
    Amount DOUBLE,
    Difference DOUBLE,
    CurrencyCode TEXT,
    CurrencyAmount DOUBLE,
    ContractCustomerCompanyCode TEXT,
    ContractCustomerCode TEXT,
    Voucher TEXT,
    ClientCompanyCode TEXT,
    ClientCode TEXT
);

-- The cash states taken into the accounts, and the locks that the accounting jobs leave on them.
CREATE TABLE CashState (
    CompanyCode TEXT,
    InternalRef TEXT,
    AccountingDate DATETIME,
    UserCode TEXT,
    CashDeskModelCode TEXT,
    CashDeskCode TEXT,
    PositionNumber INTEGER,
    Status INTEGER
);
CREATE TABLE AccountLock (
    CompanyCode TEXT,
    InternalRef TEXT,
    LockDate DATETIME
);
