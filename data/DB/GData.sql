-- GData database (GPath\DB\GData.MDB, DSN GData): the sale data that lib/GData and lib/GDCBedDay read.
-- Booleans are 1/0, dates 'yyyy-MM-dd HH:mm:ss'; an empty code stands for "none" or "all".

-- The season and the sale settings: one row.
CREATE TABLE Config (
    StartDate DATETIME,
    EndDate DATETIME,
    UseControlTicketNumber BOOLEAN,
    FrenchFiscalRule BOOLEAN,
    CashPayment_Code TEXT,
    TermPayment_Code TEXT,
    MainCurrency_CompanyCode TEXT,
    MainCurrency_Code TEXT,
    SecondCurrency_Code TEXT,
    EuroCurrency_Code TEXT,
    ReservedPriceGroup TEXT
);

-- Companies; those with the same ConfigCode share their configuration.
CREATE TABLE Company (
    Code TEXT PRIMARY KEY,
    Name TEXT,
    Address1 TEXT,
    Address2 TEXT,
    Address3 TEXT,
    PostCode TEXT,
    Town TEXT,
    Country TEXT,
    TelephonNumber TEXT,
    FaxNumber TEXT,
    ExternRef TEXT,
    Capital TEXT,
    ActivityCode TEXT,
    LegalStatus TEXT,
    UseTax BOOLEAN,
    WithDongle BOOLEAN,
    AutomaticMoreInfoCancel BOOLEAN,
    B2BOrderBy INTEGER,
    PriceGroup_Code TEXT,
    DuplicateSupport_Code TEXT,
    CDuplicateSupport_Code TEXT,
    ReceiptSupport_Code TEXT,
    ConfigCode TEXT
);

-- The printing formats of a company's receipts (Kind R) and duplicates (Kind D) per printer type.
CREATE TABLE CompanyPrintingFormat (
    CompanyCode TEXT,
    Kind TEXT,
    PFType INTEGER,
    PrinterTypeCode INTEGER,
    PrintingFormat_Code TEXT
);

-- Cash desks; LockKey is the key of the computer (GBasic.INI [Station] LockKey).
CREATE TABLE CashDesk (
    CompanyCode TEXT,
    Code TEXT,
    Label TEXT,
    LockKey TEXT,
    TypeCode INTEGER,
    Sale BOOLEAN,
    "Order" BOOLEAN,
    AutoSendShift BOOLEAN,
    KeepPermissionData BOOLEAN,
    Authorization INTEGER,
    MasterAccounting_Code TEXT
);

CREATE TABLE CashDeskSaleProfile (
    CompanyCode TEXT,
    CashDesk_Code TEXT,
    CashDeskModel_CompanyCode TEXT,
    CashDeskModel_Code TEXT
);

-- The cash desks connected to sell (GCashDesk.Connect).
CREATE TABLE CashDeskConnection (
    CompanyCode TEXT,
    CashDesk_Code TEXT,
    ConnectionMode INTEGER,
    CashDeskModel_CompanyCode TEXT,
    CashDeskModel_Code TEXT,
    Cashier_Code TEXT,
    ConnectionDate DATETIME
);

CREATE TABLE SiteProfile (
    CompanyCode TEXT,
    CashDesk_Code TEXT,
    Code TEXT
);

CREATE TABLE CashDeskModel (
    CompanyCode TEXT,
    Code TEXT,
    Label TEXT,
    Password TEXT,
    Geographic BOOLEAN,
    LockContractCustomer BOOLEAN,
    Account_CompanyCode TEXT,
    Account_Code TEXT
);

CREATE TABLE CashDeskModelPaper (
    CompanyCode TEXT,
    CashDeskModel_Code TEXT,
    Paper_Code TEXT,
    StartNum INTEGER,
    EndNum INTEGER,
    Quantity INTEGER
);

CREATE TABLE Cashier (
    CompanyCode TEXT,
    Code TEXT,
    Name TEXT,
    Surname TEXT,
    Password TEXT,
    IsAdmin BOOLEAN
);

CREATE TABLE CashierRight (
    CompanyCode TEXT,
    Cashier_Code TEXT,
    RightCode TEXT
);

CREATE TABLE TCurrency (
    CompanyCode TEXT,
    Code TEXT,
    Label TEXT,
    CodeAlpha TEXT,
    CFormat TEXT,
    CurrencyType INTEGER,
    CurrencyPrecision DOUBLE,
    BusinessRound DOUBLE,
    CashPrecision DOUBLE,
    CashRoundRule INTEGER,
    SymbolFirst BOOLEAN,
    WithBlank BOOLEAN
);

-- One TCurrency_Code1 is worth Rate TCurrency_Code2.
CREATE TABLE ExchangeRate (
    TCurrency_Code1 TEXT,
    TCurrency_Code2 TEXT,
    Rate DOUBLE
);

-- The rates (percentages) of the tax codes, each in force from its StartDate.
CREATE TABLE TaxRate (
    CompanyCode TEXT,
    Code TEXT,
    StartDate DATETIME,
    Rate DOUBLE
);

CREATE TABLE Unit (
    CompanyCode TEXT,
    Code TEXT,
    Label TEXT,
    RefUnit INTEGER,
    NumberOfRefUnit DOUBLE
);

CREATE TABLE Ticket (
    CompanyCode TEXT,
    Code TEXT,
    MinUnit INTEGER,
    MaxUnit INTEGER,
    Label TEXT,
    Unit_Code TEXT,
    TaxCode TEXT,
    PriceMode INTEGER,
    Printable BOOLEAN,
    CRetraining BOOLEAN,
    CRetrainingType INTEGER,
    Duplicate BOOLEAN,
    CDuplicate BOOLEAN,
    Support_CompanyCode TEXT,
    Support_Code TEXT,
    CSupport_CompanyCode TEXT,
    CSupport_Code TEXT,
    VariableSupport BOOLEAN,
    CVariableSupport BOOLEAN,
    DuplicatePrintingFormat_CompanyCode TEXT,
    DuplicatePrintingFormat_Code TEXT,
    RefundTicket_CompanyCode TEXT,
    RefundTicket_Code TEXT,
    RefundTicket_MinUnit INTEGER,
    PermissionType INTEGER,
    PermissionNumberOfUnits INTEGER,
    SaleValidityRule INTEGER,
    SaleCalendar_Code TEXT
);

-- The code of each kind of ticket group (GGData.GetGroupTypeCode).
CREATE TABLE GroupType (
    Code TEXT,
    GType INTEGER
);

CREATE TABLE GroupTicket (
    CompanyCode TEXT,
    Group_CompanyCode TEXT,
    Group_Type TEXT,
    Group_Code TEXT,
    Ticket_CompanyCode TEXT,
    Ticket_Code TEXT,
    Ticket_MinUnit INTEGER
);

CREATE TABLE LinkTicket (
    CompanyCode TEXT,
    Ticket_Code TEXT,
    Ticket_MinUnit INTEGER,
    PriceGroup_Code TEXT,
    Num INTEGER,
    LinkTicket_CompanyCode TEXT,
    LinkTicket_Code TEXT,
    LinkTicket_MinUnit INTEGER,
    LinkType INTEGER,
    GreatGood BOOLEAN,
    Quantity INTEGER,
    PrintedApart BOOLEAN,
    MoreInfo BOOLEAN
);

CREATE TABLE LinkMoreInfo (
    CompanyCode TEXT,
    Ticket_Code TEXT,
    Ticket_MinUnit INTEGER,
    PriceGroup_Code TEXT,
    Num INTEGER,
    MoreInfo_CompanyCode TEXT,
    MoreInfo_Code TEXT,
    Store BOOLEAN,
    Obligatory BOOLEAN,
    StartDate DATETIME,
    EndDate DATETIME,
    UsageMin INTEGER,
    UsageMax INTEGER,
    Always BOOLEAN
);

CREATE TABLE TicketPrintingFormat (
    CompanyCode TEXT,
    Ticket_Code TEXT,
    Ticket_MinUnit INTEGER,
    PriceGroup_Code TEXT,
    Support_Code TEXT,
    PrinterTypeCode INTEGER,
    PFType INTEGER,
    PrintingFormat_CompanyCode TEXT,
    PrintingFormat_Code TEXT
);

CREATE TABLE TicketSupport (
    CompanyCode TEXT,
    Ticket_Code TEXT,
    Ticket_MinUnit INTEGER,
    PriceGroup_Code TEXT,
    SupportType INTEGER,
    Support_CompanyCode TEXT,
    Support_Code TEXT
);

CREATE TABLE PriceGroup (
    CompanyCode TEXT,
    Code TEXT,
    Label TEXT,
    PGType INTEGER,
    Sale BOOLEAN,
    Loyalty BOOLEAN,
    Group_Type TEXT,
    Group_Code TEXT,
    Calendar_CompanyCode TEXT,
    Calendar_Code TEXT
);

-- Prices; Ticket_Usage 0 serves every usage, DiscountPrice (a percentage) is NULL when none.
CREATE TABLE Price (
    CompanyCode TEXT,
    PriceGroup_Code TEXT,
    Ticket_CompanyCode TEXT,
    Ticket_Code TEXT,
    Ticket_MinUnit INTEGER,
    Ticket_Usage INTEGER,
    PeriodType_CompanyCode TEXT,
    Calendar_Type INTEGER,
    Calendar_Code TEXT,
    PeriodType_Code TEXT,
    Currency_CompanyCode TEXT,
    Currency_Code TEXT,
    Price DOUBLE,
    DiscountPrice DOUBLE
);

CREATE TABLE Calendar (
    CompanyCode TEXT,
    CType INTEGER,
    Code TEXT,
    PeriodType_Code TEXT
);

CREATE TABLE PeriodType (
    CompanyCode TEXT,
    Calendar_Type INTEGER,
    Calendar_Code TEXT,
    Code TEXT,
    Label TEXT
);

CREATE TABLE Period (
    CompanyCode TEXT,
    Calendar_Type INTEGER,
    Calendar_Code TEXT,
    PeriodType_Code TEXT,
    StartDate DATETIME,
    EndDate DATETIME
);

CREATE TABLE CustomerType (
    CompanyCode TEXT,
    Code TEXT,
    Label TEXT
);

CREATE TABLE ContractCustomer (
    CompanyCode TEXT,
    Code TEXT,
    Name TEXT,
    Address1 TEXT,
    Address2 TEXT,
    Address3 TEXT,
    PostCode TEXT,
    Town TEXT,
    Comment TEXT,
    CustomerType TEXT,
    CashDeskPayment BOOLEAN,
    NumberOfVoucher BOOLEAN,
    OrderEntry BOOLEAN,
    InvoicingWithGroup BOOLEAN,
    PaymentGroup_CompanyCode TEXT,
    PaymentGroup_Type TEXT,
    PaymentGroup_Code TEXT,
    ContractType INTEGER,
    Contract_CompanyCode TEXT,
    Contract_Code TEXT,
    SaleCalendar_Code TEXT
);

-- Loyalty card contracts: the price group a card privileges, the ticket a new card carries; the
-- price groups a card opens to the sale are its rows in ContractPriceGroup.
CREATE TABLE Contract (
    CompanyCode TEXT,
    Code TEXT,
    Label TEXT,
    PrivilegedPriceGroup TEXT,
    CardTicket_Code TEXT
);

CREATE TABLE ContractPriceGroup (
    CompanyCode TEXT,
    Contract_Code TEXT,
    PriceGroup_Code TEXT,
    PGType INTEGER
);

-- Commercial, flight-ticket and ride contracts (GDCComm), flight-reservation contracts (GDCReservation).
CREATE TABLE ContractComm (CompanyCode TEXT, Code TEXT, PrivilegedPriceGroup TEXT);
CREATE TABLE ContractFlightTicket (CompanyCode TEXT, Code TEXT, PrivilegedPriceGroup TEXT);
CREATE TABLE ContractRide (CompanyCode TEXT, Code TEXT, PrivilegedPriceGroup TEXT);
CREATE TABLE ContractReservation (CompanyCode TEXT, Code TEXT, PriceGroup_Code TEXT);

-- Bed-day contracts (GDCBedDay).
CREATE TABLE ContractBedDay (
    CompanyCode TEXT,
    Code TEXT,
    PriceGroup_Code TEXT,
    Ticket_Code TEXT,
    Ticket_MinUnit INTEGER,
    NumberOfDay INTEGER,
    SixDays BOOLEAN
);

CREATE TABLE MoreInfo (
    CompanyCode TEXT,
    Code TEXT,
    Label TEXT,
    MIType INTEGER,
    Format TEXT,
    DefaultValue TEXT,
    FreeEdit BOOLEAN,
    InfoList_CompanyCode TEXT,
    InfoList_Code TEXT,
    InfoSys BOOLEAN,
    MinLength INTEGER,
    MaxLength INTEGER,
    MultiLine BOOLEAN,
    ProcessType INTEGER,
    Visible BOOLEAN
);

CREATE TABLE InfoListItem (
    CompanyCode TEXT,
    InfoList_Code TEXT,
    Code TEXT,
    Label TEXT
);

CREATE TABLE PaymentType (
    CompanyCode TEXT,
    Code TEXT,
    Label TEXT,
    Cash BOOLEAN,
    PrincipalCurrency BOOLEAN,
    SelectCurrency BOOLEAN,
    DefaultCurrency_CompanyCode TEXT,
    DefaultCurrency TEXT,
    Tape INTEGER,
    Sale BOOLEAN,
    DisplayOrder INTEGER
);

CREATE TABLE PaymentTypeMoreInfo (
    CompanyCode TEXT,
    PaymentType_Code TEXT,
    Num INTEGER,
    MoreInfo_CompanyCode TEXT,
    MoreInfo_Code TEXT,
    Obligatory BOOLEAN
);

CREATE TABLE Paper (
    CompanyCode TEXT,
    Code TEXT,
    Label TEXT,
    CashDeskStock BOOLEAN,
    SequentialPaper BOOLEAN
);

CREATE TABLE Support (
    CompanyCode TEXT,
    Code TEXT,
    Label TEXT,
    Duplicate BOOLEAN,
    Ticket_CompanyCode TEXT,
    Ticket_Code TEXT,
    Ticket_MinUnit INTEGER
);

-- The supports loaded in the printers of each computer (by its lock key).
CREATE TABLE PrintSupport (
    LockKey TEXT,
    Support_CompanyCode TEXT,
    Support_Code TEXT,
    SupportType INTEGER,
    LocalPrinterCode INTEGER,
    PaperSource INTEGER,
    Paper_CompanyCode TEXT,
    Paper_Code TEXT
);

-- The supports that the readers of each computer read permissions from.
CREATE TABLE ViewSupport (
    LockKey TEXT,
    Support_CompanyCode TEXT,
    Support_Code TEXT,
    ReaderSource INTEGER,
    ReaderCode TEXT
);

CREATE TABLE PrintingFormat (
    CompanyCode TEXT,
    Code TEXT
);

-- The lines of a printing format; {Name} prints a value of the engine (GPrintingFormat).
CREATE TABLE PrintingFormatLine (
    CompanyCode TEXT,
    PrintingFormat_Code TEXT,
    Num INTEGER,
    Line TEXT
);

CREATE TABLE Account (
    CompanyCode TEXT,
    Code TEXT,
    Num TEXT,
    Label TEXT
);

-- The lists of tickets (one row per usage) of a company (TmpAllTicket) and of what each cash
-- desk model sells (TmpCDM*), made by GGData.ExtractAllTicket and GCashDesk.Connect.
CREATE TABLE TmpAllTicket (
    Ticket_CompanyCode TEXT,
    Ticket_Code TEXT,
    Ticket_MinUnit INTEGER,
    Ticket_Usage INTEGER,
    Ticket_Label TEXT
);

CREATE TABLE TmpCDMTicket (
    Ticket_CompanyCode TEXT,
    Ticket_Code TEXT,
    Ticket_MinUnit INTEGER,
    Ticket_Usage INTEGER,
    Ticket_Label TEXT,
    CashDeskModel_CompanyCode TEXT,
    CashDeskModel_Code TEXT
);

CREATE TABLE TmpCDMCompany (
    Company_Code TEXT,
    Company_Name TEXT,
    CashDeskModel_CompanyCode TEXT,
    CashDeskModel_Code TEXT
);

CREATE TABLE TmpCDMPriceGroup (
    PriceGroup_CompanyCode TEXT,
    PriceGroup_Code TEXT,
    PriceGroup_Label TEXT,
    PriceGroup_Sale BOOLEAN,
    PriceGroup_Loyalty BOOLEAN,
    CashDeskModel_CompanyCode TEXT,
    CashDeskModel_Code TEXT
);

CREATE TABLE TmpCDMContractCustomer (
    ContractCustomer_CompanyCode TEXT,
    ContractCustomer_Code TEXT,
    ContractCustomer_Name TEXT,
    CashDeskModel_CompanyCode TEXT,
    CashDeskModel_Code TEXT
);
