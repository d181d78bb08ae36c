-- GGCLient database (GPath\DB\GGCLient.MDB, DSN GGCLient): the state of the client/order/loyalty
-- server that lib/GGCLient stands in for. Booleans are 1/0, dates 'yyyy-MM-dd HH:mm:ss'; an empty
-- code stands for "none".

-- The settings of the server for each company (GCConfig). OrderInvoice: 0 no invoice, 1 after a
-- question, 2 without question.
CREATE TABLE Config (
    CompanyCode TEXT PRIMARY KEY,
    CardSystemCode TEXT,
    WarnIfNotValid BOOLEAN,
    NVCClientSelection BOOLEAN,
    CautionTicketCode TEXT,
    OrderPrintingSupport TEXT,
    OrderInvoice INTEGER,
    OrderEndPaymentType TEXT,
    OCreditPayment_CompanyCode TEXT,
    OrderCreditPaymentType TEXT
);

-- The clients.
CREATE TABLE Client (
    CompanyCode TEXT,
    Code TEXT,
    Name TEXT,
    SurName TEXT,
    ClientType TEXT,
    Address1 TEXT,
    Address2 TEXT,
    Address3 TEXT,
    PostCode TEXT,
    Town TEXT,
    BirthDate DATETIME,
    Comment TEXT,
    CExternalRef TEXT,
    ContractCustomer_CompanyCode TEXT,
    ContractCustomer_Code TEXT,
    NPAI BOOLEAN,
    Valid BOOLEAN,
    Family_Code TEXT,
    PRIMARY KEY (CompanyCode, Code)
);

-- The families of clients.
CREATE TABLE Family (
    CompanyCode TEXT,
    Code TEXT,
    Label TEXT,
    FExternalRef TEXT,
    PRIMARY KEY (CompanyCode, Code)
);

-- The cards handed to the clients; a number handed out again makes a new row.
CREATE TABLE BadgeHisto (
    CompanyCode TEXT,
    NumBadge TEXT,
    Client_Code TEXT,
    CardSystemCode INTEGER,
    CardType INTEGER,
    ContractCode TEXT,
    CreationDate DATETIME,
    DeliveryDate DATETIME,
    EndValidityDate DATETIME,
    Valid BOOLEAN,
    UnpaidCard BOOLEAN,
    PRIMARY KEY (CompanyCode, NumBadge, Client_Code)
);

-- The number of the last client made at each cash desk.
CREATE TABLE ClientCounter (
    CompanyCode TEXT,
    CashDeskCode TEXT,
    LastClientCode INTEGER,
    PRIMARY KEY (CompanyCode, CashDeskCode)
);

-- The extra information of the sale (GData more infos) filled from a field of the client
-- (InfoClient: 0 Name, 1 SurName, 2-4 Address1-3, 5 PostCode, 6 Town, 7 BirthDate, 8 Comment,
-- 9 external reference, 10 photo).
CREATE TABLE MoreInfoAutorised (
    CompanyCode TEXT,
    MoreInfo_Code TEXT,
    InfoClient INTEGER,
    PRIMARY KEY (CompanyCode, MoreInfo_Code)
);

-- The items of the info lists of those extra information, copied from GData for the client forms.
CREATE TABLE InfoListItem (
    CompanyCode TEXT,
    InfoClient INTEGER,
    Code TEXT,
    Label TEXT
);

-- The orders. WorkTable: 0 waiting to be printed, 1 printed, 2 cancelled.
CREATE TABLE ClientOrder (
    CompanyCode TEXT,
    Code TEXT,
    WorkTable INTEGER,
    Client_Code TEXT,
    ContractCustomer_CompanyCode TEXT,
    ContractCustomer_Code TEXT,
    Voucher TEXT,
    OrderDate DATETIME,
    TotalAmount DOUBLE,
    PRIMARY KEY (CompanyCode, Code)
);

-- The lines of the orders, as the sale lines they become.
CREATE TABLE SOOrder (
    WorkTable INTEGER,
    CompanyCode TEXT,
    OrderCompanyCode TEXT,
    Order_Code TEXT,
    InternalRef DOUBLE,
    MainInternalRef DOUBLE,
    InsertNum INTEGER,
    SCashState_InternalRef TEXT,
    TicketCompanyCode TEXT,
    TicketCode TEXT,
    TicketMinUnit INTEGER,
    TicketUsage INTEGER,
    TicketLabel TEXT,
    Quantity INTEGER,
    LinkQuantity INTEGER,
    NumberOfUnit INTEGER,
    MainCurrencyCode TEXT,
    TicketPrice DOUBLE,
    Amount DOUBLE,
    TaxRate DOUBLE,
    PriceGroupCode TEXT,
    ClientCompanyCode TEXT,
    Client_Code TEXT,
    StartValidityDate DATETIME,
    EndValidityDate DATETIME,
    NumFirstTicket INTEGER,
    NumControlTicket INTEGER,
    RealNumberOfPrinted INTEGER,
    Deposit BOOLEAN
);

-- The extra information of the order lines.
CREATE TABLE SMIOrder (
    WorkTable INTEGER,
    CompanyCode TEXT,
    Order_Code TEXT,
    SOOrder_InternalRef DOUBLE,
    InternalRef DOUBLE,
    MoreInfoCompanyCode TEXT,
    MoreInfoCode TEXT,
    Info TEXT,
    NumOrder INTEGER
);

-- The payment orders. WorkTable: 0 waiting to be encashed, 1 encashed, 2 encashment cancelled.
CREATE TABLE PaymentOrder (
    CompanyCode TEXT,
    Code TEXT,
    WorkTable INTEGER,
    Client_Code TEXT,
    ContractCustomer_Code TEXT,
    Payment_CompanyCode TEXT,
    PaymentTypeCode TEXT,
    Currency_CompanyCode TEXT,
    CurrencyCode TEXT,
    Amount DOUBLE,
    CurrencyAmount DOUBLE,
    Difference DOUBLE,
    PaymentDate DATETIME,
    PRIMARY KEY (CompanyCode, Code)
);
