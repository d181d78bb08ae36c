-- GInvoicing database (GPath\DB\GInvoicing.MDB, DSN GInvoicing): the invoices of the contract
-- customers, which lib/GInvoicing and the invoicing plug-ins (part 004) make.
-- Dates are 'yyyy-MM-dd HH:mm:ss'; the kinds (IType, Status, IDType) are those of GInvoicing.GDeclaration.

-- The invoicing settings: one row, or none for all 0. NullInvoice: the ENullInvoice flags of the
-- invoices of amount 0 still made; PaymentDelay: days from an invoice's date to its payment date.
CREATE TABLE Config (
    NullInvoice INTEGER,
    PaymentDelay INTEGER
);

-- An invoice in progress (Status 0) or validated (1); Code is its number in its company.
CREATE TABLE Invoice (
    CompanyCode TEXT,
    Code TEXT,
    IType INTEGER,
    Status INTEGER,
    StartDate DATETIME,
    EndDate DATETIME,
    InvoiceDate DATETIME,
    PaymentDate DATETIME,
    CurrencyCode TEXT,
    Group_CompanyCode TEXT,
    Group_Type TEXT,
    Group_Code TEXT,
    ContractCustomer_CompanyCode TEXT,
    ContractCustomer_Code TEXT,
    MoreInfo BOOLEAN,
    DetailAmount DOUBLE,
    SaleAmount DOUBLE,
    TaxAmount DOUBLE,
    ExtraDiscount DOUBLE,
    PartialPayment DOUBLE,
    InvoiceAmount DOUBLE
);

-- Its lines: billed (IDType 0), payments (1, 2), information (3); Amount includes the tax at TaxRate %.
CREATE TABLE InvoiceDetail (
    CompanyCode TEXT,
    Invoice_Code TEXT,
    Num INTEGER,
    IDType INTEGER,
    OperationDate DATETIME,
    AccountingDate DATETIME,
    Reference TEXT,
    Label TEXT,
    Quantity DOUBLE,
    UnitPrice DOUBLE,
    Amount DOUBLE,
    TaxRate DOUBLE
);

-- The last moment invoiced for a contract customer and a type of invoice.
CREATE TABLE CCFollowUp (
    CompanyCode TEXT,
    ContractCustomerCompanyCode TEXT,
    ContractCustomerCode TEXT,
    IType INTEGER,
    LastInvoiceDate DATETIME
);

-- The settings that a reset of the sales data keeps (the admin component copies them, whole rows,
-- into a new database made from the model): the adjustment accounts, the settings of the groups
-- of customers, the rules of the payment dates and their starts, and the letters.
CREATE TABLE AdjAccount (
    CompanyCode TEXT,
    Code TEXT,
    Label TEXT,
    Account TEXT
);
CREATE TABLE GroupConfig (
    CompanyCode TEXT,
    Group_Type TEXT,
    Group_Code TEXT,
    IType INTEGER
);
CREATE TABLE PaymentDateCalculation (
    CompanyCode TEXT,
    Code TEXT,
    Days INTEGER
);
CREATE TABLE StartPaymentDateCalculation (
    CompanyCode TEXT,
    Code TEXT,
    Label TEXT
);
CREATE TABLE LetterConfig (
    CompanyCode TEXT,
    Code TEXT,
    Text TEXT
);
