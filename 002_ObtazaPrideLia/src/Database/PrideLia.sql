-- The PrideLia database: every table and column that the Persistent* classes and the raw SQL of
-- the add-on use. Jet types mapped plainly (COUNTER -> INTEGER PRIMARY KEY AUTOINCREMENT, YESNO -> BIT,
-- DATETIME, TEXT(n), DOUBLE, DECIMAL); the shell creates the database file from this script.

CREATE TABLE FCParameter (
    ParameterID INTEGER PRIMARY KEY AUTOINCREMENT,
    ImportPath TEXT(255) COLLATE NOCASE,
    ExportPath TEXT(255) COLLATE NOCASE,
    ArchivePath TEXT(255) COLLATE NOCASE,
    LogPath TEXT(255) COLLATE NOCASE,
    CentralBillingSupplierCode TEXT(8) COLLATE NOCASE,
    NarrativePrefix TEXT(20) COLLATE NOCASE,
    LoginName TEXT(30) COLLATE NOCASE,
    RecordTimeStamp DATETIME
);

CREATE TABLE FCPendInvoiceCredit (
    InvoiceCreditID INTEGER PRIMARY KEY AUTOINCREMENT,
    SupplierInvoiceID INTEGER,
    ShopID INTEGER,
    SupplierCode TEXT(255) COLLATE NOCASE,
    DocumentTypeID SMALLINT,
    DocumentNumber TEXT(255) COLLATE NOCASE,
    DocumentDate DATETIME,
    TotalNetValue DOUBLE,
    TotalTaxValue DOUBLE,
    TotalDiscount DOUBLE,
    SysNotes TEXT(255) COLLATE NOCASE,
    LoginName TEXT(255) COLLATE NOCASE,
    RecordTimeStamp DATETIME
);

CREATE TABLE FCPendInvoiceCreditLine (
    InvoiceCreditLineID INTEGER PRIMARY KEY AUTOINCREMENT,
    InvoiceCreditID INTEGER,
    LineNumber SMALLINT,
    ProductMappingID INTEGER,
    ProductCode TEXT(20) COLLATE NOCASE,
    ProductDescription TEXT(60) COLLATE NOCASE,
    LineQuantity DOUBLE,
    UnitPrice DOUBLE,
    LineNetValue DOUBLE,
    LineDiscountValue DOUBLE,
    TaxRate DOUBLE,
    LineTaxValue DOUBLE,
    SageTaxCode TEXT(3) COLLATE NOCASE,
    SageNominalCode TEXT(8) COLLATE NOCASE,
    SageNominalDescr TEXT(60) COLLATE NOCASE,
    SageDepartment TEXT(3) COLLATE NOCASE,
    LoginName TEXT(30) COLLATE NOCASE,
    RecordTimeStamp DATETIME,
    TaxMappingID INTEGER,
    OriginalSageNominalCode TEXT(8) COLLATE NOCASE
);

CREATE TABLE FCPostInvoiceCredit (
    InvoiceCreditID INTEGER PRIMARY KEY AUTOINCREMENT,
    SupplierInvoiceID INTEGER,
    ShopID INTEGER,
    SupplierCode TEXT(8) COLLATE NOCASE,
    DocumentTypeID SMALLINT,
    DocumentNumber TEXT(20) COLLATE NOCASE,
    DocumentDate DATETIME,
    TotalNetValue DOUBLE,
    TotalTaxValue DOUBLE,
    TotalDiscount DOUBLE,
    SysNotes TEXT(255) COLLATE NOCASE,
    LoginName TEXT(30) COLLATE NOCASE,
    RecordTimeStamp DATETIME,
    SupplierInvoicePostingID INTEGER
);

CREATE TABLE FCPostInvoiceCreditLine (
    InvoiceCreditLineID INTEGER PRIMARY KEY AUTOINCREMENT,
    InvoiceCreditID INTEGER,
    LineNumber SMALLINT,
    ProductMappingID INTEGER,
    ProductCode TEXT(20) COLLATE NOCASE,
    ProductDescription TEXT(60) COLLATE NOCASE,
    LineQuantity DOUBLE,
    UnitPrice DOUBLE,
    LineNetValue DOUBLE,
    LineDiscountValue DOUBLE,
    TaxRate DOUBLE,
    LineTaxValue DOUBLE,
    SageTaxCode TEXT(3) COLLATE NOCASE,
    SageNominalCode TEXT(8) COLLATE NOCASE,
    SageNominalDescr TEXT(60) COLLATE NOCASE,
    SageDepartment TEXT(3) COLLATE NOCASE,
    LoginName TEXT(30) COLLATE NOCASE,
    RecordTimeStamp DATETIME,
    TaxMappingID INTEGER,
    OriginalSageNominalCode TEXT(8) COLLATE NOCASE
);

CREATE TABLE FCProduct (
    ProductID INTEGER PRIMARY KEY AUTOINCREMENT,
    ProductCategoryID INTEGER,
    ProductCode TEXT(60) COLLATE NOCASE,
    ProductName TEXT(100) COLLATE NOCASE,
    SageNominalCode TEXT(8) COLLATE NOCASE,
    SageNominalDescr TEXT(60) COLLATE NOCASE,
    LoginName TEXT(30) COLLATE NOCASE,
    RecordTimeStamp DATETIME
);

CREATE TABLE FCProductCategory (
    ProductCategoryID INTEGER PRIMARY KEY AUTOINCREMENT,
    CategoryCode TEXT(100) COLLATE NOCASE,
    CategoryName TEXT(100) COLLATE NOCASE,
    SageNominalCode TEXT(8) COLLATE NOCASE,
    SageNominalDescr TEXT(60) COLLATE NOCASE,
    LoginName TEXT(30) COLLATE NOCASE,
    RecordTimeStamp DATETIME
);

CREATE TABLE FCQueryTransaction (
    QueryTransactionID INTEGER PRIMARY KEY AUTOINCREMENT,
    SupplierInvoiceID INTEGER,
    ShopID INTEGER,
    SupplierCode TEXT(8) COLLATE NOCASE,
    DocumentTypeID INTEGER,
    DocumentNumber TEXT(20) COLLATE NOCASE,
    QueryNotes TEXT(255) COLLATE NOCASE,
    IsLogged BIT,
    LoggedDate DATETIME,
    LoggedBy TEXT(30) COLLATE NOCASE,
    IsClosed BIT,
    ClosedNotes TEXT(255) COLLATE NOCASE,
    ClosedDate DATETIME,
    ClosedBy TEXT(30) COLLATE NOCASE,
    LoginName TEXT(30) COLLATE NOCASE,
    RecordTimeStamp DATETIME
);

CREATE TABLE FCQueryTransactionLine (
    QueryTransactionLineID INTEGER PRIMARY KEY AUTOINCREMENT,
    QueryTransactionID INTEGER,
    LineNumber INTEGER,
    ProductCode TEXT(20) COLLATE NOCASE,
    QueryTypeID INTEGER,
    QueryNotes TEXT(255) COLLATE NOCASE
);

CREATE TABLE FCSupplierInvoice (
    SupplierInvoiceID INTEGER PRIMARY KEY AUTOINCREMENT,
    SupplierCode TEXT(8) COLLATE NOCASE,
    DocumentNumber TEXT(20) COLLATE NOCASE,
    DocumentDate DATETIME,
    TotalNetValue DOUBLE,
    TotalTaxValue DOUBLE,
    TotalDiscount DOUBLE,
    FileName TEXT(100) COLLATE NOCASE,
    SysNotes TEXT(255) COLLATE NOCASE,
    LoginName TEXT(30) COLLATE NOCASE,
    RecordTimeStamp DATETIME,
    PostedStatusID INTEGER
);

CREATE TABLE FCSupplierInvoicePosting (
    SupplierInvoicePostingID INTEGER PRIMARY KEY AUTOINCREMENT,
    SupplierInvoiceID INTEGER,
    DocumentTypeID INTEGER,
    DocumentDate DATETIME,
    PostedNetValue DOUBLE,
    PostedTaxValue DOUBLE,
    PostedBy TEXT(30) COLLATE NOCASE,
    PostedOn DATETIME,
    PostedURN INTEGER,
    PostingError TEXT(255) COLLATE NOCASE
);

CREATE TABLE FCSupplierInvoiceQuery (
    SupplierInvoiceQuerytID INTEGER PRIMARY KEY AUTOINCREMENT,
    SupplierInvoiceID INTEGER,
    QueryNotes TEXT(255) COLLATE NOCASE,
    IsLogged BIT,
    LoggedDate DATETIME,
    LoggedBy TEXT(30) COLLATE NOCASE,
    IsClosed BIT,
    ClosedNotes TEXT(255) COLLATE NOCASE,
    ClosedDate DATETIME,
    ClosedBy TEXT(30) COLLATE NOCASE,
    LoginName TEXT(30) COLLATE NOCASE,
    RecordTimeStamp DATETIME
);

CREATE TABLE FCTaxCode (
    TaxCodeID INTEGER PRIMARY KEY AUTOINCREMENT,
    TaxCode TEXT(3) COLLATE NOCASE,
    TaxCodeName TEXT(100) COLLATE NOCASE,
    TaxRate DOUBLE,
    SageTaxCode INTEGER,
    SageTaxCodeName TEXT(60) COLLATE NOCASE,
    LoginName TEXT(30) COLLATE NOCASE,
    RecordTimeStamp DATETIME
);

CREATE TABLE NLBudgetInfo (
    BudgetInfoID INTEGER PRIMARY KEY AUTOINCREMENT,
    BudgetTypeID INTEGER,
    NominalCode INTEGER,
    NominalCodeName TEXT(60) COLLATE NOCASE,
    Department TEXT(3) COLLATE NOCASE,
    DepartmentName TEXT(60) COLLATE NOCASE,
    Period INTEGER,
    Year INTEGER,
    YearPeriod INTEGER,
    Balance DECIMAL,
    CurrentActual DECIMAL,
    CurrentBudget DECIMAL,
    PreviousActual DECIMAL,
    PreviousBudget DECIMAL,
    TranNumber INTEGER,
    TranDate DATETIME,
    TranType TEXT(2) COLLATE NOCASE,
    TranReference TEXT(20) COLLATE NOCASE,
    SyncDate DATETIME,
    SyncBy TEXT(30) COLLATE NOCASE
);

CREATE TABLE NLReport (
    ReportID INTEGER PRIMARY KEY AUTOINCREMENT,
    Name TEXT(60) COLLATE NOCASE,
    Description TEXT(255) COLLATE NOCASE,
    ReportTypeID INTEGER,
    PLReportID INTEGER,
    LoginName TEXT(30) COLLATE NOCASE,
    RecordTimeStamp DATETIME,
    IsMcStandard BIT
);

CREATE TABLE NLReportColumn (
    ReportColumnID INTEGER PRIMARY KEY AUTOINCREMENT,
    ReportID INTEGER,
    Title TEXT(50) COLLATE NOCASE,
    PeriodTypeID INTEGER,
    PeriodNo INTEGER,
    ValueTypeID INTEGER,
    ValueYearID INTEGER,
    SortIndex INTEGER,
    LoginName TEXT(30) COLLATE NOCASE,
    RecordTimeStamp DATETIME
);

CREATE TABLE NLReportGroup (
    ReportGroupID INTEGER PRIMARY KEY AUTOINCREMENT,
    ReportID INTEGER,
    GroupName TEXT(60) COLLATE NOCASE,
    AddSubTotal BIT,
    IsGrandTotal BIT,
    SortIndex INTEGER,
    LoginName TEXT(30) COLLATE NOCASE,
    RecordTimeStamp DATETIME,
    GroupTypeID INTEGER
);

CREATE TABLE NLReportGroupItem (
    ReportGroupItemID INTEGER PRIMARY KEY AUTOINCREMENT,
    ReportGroupID INTEGER,
    ItemName TEXT(60) COLLATE NOCASE,
    ItemTypeID INTEGER,
    NominalCodeLow TEXT(8) COLLATE NOCASE,
    NominalCodeHigh TEXT(8) COLLATE NOCASE,
    SortIndex INTEGER,
    LoginName TEXT(30) COLLATE NOCASE,
    RecordTimeStamp DATETIME
);

CREATE TABLE NLReportGroupItemRange (
    ReportGroupItemRangeID INTEGER PRIMARY KEY AUTOINCREMENT,
    ReportGroupItemID INTEGER,
    NominalCodeLow TEXT(8) COLLATE NOCASE,
    NominalCodeHigh TEXT(8) COLLATE NOCASE
);

CREATE TABLE RCAutoImportLog (
    AutoImportID INTEGER PRIMARY KEY AUTOINCREMENT,
    RunDate DATETIME,
    RunBy TEXT(30) COLLATE NOCASE,
    StatusID SMALLINT,
    ResponseMessage TEXT(255) COLLATE NOCASE,
    ConnectionStarted DATETIME,
    ConnectionEnded DATETIME
);

CREATE TABLE RCAutoImportLogShop (
    AutoImportLogShopID INTEGER PRIMARY KEY AUTOINCREMENT,
    AutoImportID INTEGER,
    ShopID INTEGER,
    SalesFilePath TEXT(255) COLLATE NOCASE,
    CashFilePath TEXT(255) COLLATE NOCASE,
    StatusID SMALLINT,
    ResponseMessage TEXT(255) COLLATE NOCASE,
    HelpMessage TEXT(255) COLLATE NOCASE,
    ConnectionStarted DATETIME,
    ConnectionEnded DATETIME
);

CREATE TABLE RCAutoImportLogShopDay (
    AutoImportLogShopDayID INTEGER PRIMARY KEY AUTOINCREMENT,
    AutoImportLogShopID INTEGER,
    LogTypeID SMALLINT,
    ResponseMessage TEXT(255) COLLATE NOCASE
);

CREATE TABLE RCParameter (
    ParameterID INTEGER PRIMARY KEY AUTOINCREMENT,
    ImportPath TEXT(255) COLLATE NOCASE,
    ExportPath TEXT(255) COLLATE NOCASE,
    ArchivePath TEXT(255) COLLATE NOCASE,
    LogPath TEXT(255) COLLATE NOCASE,
    CustomerAccountNumber TEXT(8) COLLATE NOCASE,
    TillDifferenceNominal TEXT(8) COLLATE NOCASE,
    NarrativePrefix TEXT(20) COLLATE NOCASE,
    SplitCashLodgement BIT,
    CashIntegrationCode TEXT(10) COLLATE NOCASE,
    CashIntegrationCurrency TEXT(3) COLLATE NOCASE,
    McDVPNEnabled BIT,
    McDVPNUseDiscovery BIT,
    McDVPNIPAddress TEXT(60) COLLATE NOCASE,
    McDVPNUserDomain TEXT(60) COLLATE NOCASE,
    McDVPNUserName TEXT(60) COLLATE NOCASE,
    McDVPNUserPassword TEXT(60) COLLATE NOCASE,
    LoginName TEXT(30) COLLATE NOCASE,
    RecordTimeStamp DATETIME,
    StartDate DATETIME
);

CREATE TABLE RCPendingLodegmentSplit (
    PendingLodgementSplitID INTEGER PRIMARY KEY AUTOINCREMENT,
    ShopID INTEGER,
    TransactionDate DATETIME,
    TransactionTypeLinkID INTEGER,
    ReceiptValue DOUBLE,
    ReceiptReference TEXT(20) COLLATE NOCASE,
    IsValueModified BIT,
    ModifiedBy TEXT(30) COLLATE NOCASE,
    LoginName TEXT(30) COLLATE NOCASE,
    RecordTimeStamp DATETIME
);

CREATE TABLE RCPendingTransaction (
    PendingTransactionID INTEGER PRIMARY KEY AUTOINCREMENT,
    ShopID INTEGER,
    TransactionTypeLinkID INTEGER,
    TransactionDate DATETIME,
    IntegrationValue DOUBLE,
    IntegrationTaxValue DOUBLE,
    SalesNetValue DOUBLE,
    SalesTaxValue DOUBLE,
    ReceiptValue DOUBLE,
    SageTaxCode TEXT(3) COLLATE NOCASE,
    SageNominalCode TEXT(8) COLLATE NOCASE,
    SageNominalDescr TEXT(60) COLLATE NOCASE,
    SageDepartment TEXT(3) COLLATE NOCASE,
    SageBankAccountNumber TEXT(8) COLLATE NOCASE,
    IsValueModified BIT,
    ModifiedBy TEXT(30) COLLATE NOCASE,
    LoginName TEXT(30) COLLATE NOCASE,
    RecordTimeStamp DATETIME
);

CREATE TABLE RCPostedLodegmentSplit (
    PostedLodgementSplitID INTEGER PRIMARY KEY AUTOINCREMENT,
    ShopID INTEGER,
    TransactionDate DATETIME,
    IntegrationCode TEXT(10) COLLATE NOCASE,
    ReceiptValue DOUBLE,
    ReceiptReference TEXT(20) COLLATE NOCASE,
    IsValueModified BIT,
    ModifiedBy TEXT(30) COLLATE NOCASE,
    LoginName TEXT(30) COLLATE NOCASE,
    RecordTimeStamp DATETIME
);

CREATE TABLE RCPostedTransaction (
    PostedTransactionID INTEGER PRIMARY KEY AUTOINCREMENT,
    ShopID INTEGER,
    TransactionDate DATETIME,
    TransactionTypeID INTEGER,
    IntegrationValue DOUBLE,
    IntegrationTaxValue DOUBLE,
    IntegrationCode TEXT(255) COLLATE NOCASE,
    IntegrationCodeTax TEXT(255) COLLATE NOCASE,
    IntegartionDescription TEXT(255) COLLATE NOCASE,
    SalesNetValue DOUBLE,
    SalesTaxValue DOUBLE,
    ReceiptValue DOUBLE,
    SageTaxCode TEXT(255) COLLATE NOCASE,
    SageNominalCode TEXT(255) COLLATE NOCASE,
    SageNominalDescr TEXT(255) COLLATE NOCASE,
    SageDepartment TEXT(255) COLLATE NOCASE,
    SageBankAccountNumber TEXT(255) COLLATE NOCASE,
    PostedBy TEXT(255) COLLATE NOCASE,
    PostedOn DATETIME,
    PostedURN INTEGER,
    IsValueModified BIT,
    ModifiedBy TEXT(255) COLLATE NOCASE,
    LoginName TEXT(255) COLLATE NOCASE,
    RecordTimeStamp DATETIME
);

CREATE TABLE RCTransactionType (
    TransactionTypeID INTEGER PRIMARY KEY AUTOINCREMENT,
    TransactionName TEXT(255) COLLATE NOCASE
);

CREATE TABLE RCTransactionTypeLink (
    TransactionTypeLinkID INTEGER PRIMARY KEY AUTOINCREMENT,
    TransactionTypeID INTEGER,
    IntegrationCode TEXT(10) COLLATE NOCASE,
    IntegrationCodeTax TEXT(10) COLLATE NOCASE,
    Description TEXT(60) COLLATE NOCASE,
    BankAccountNumber TEXT(8) COLLATE NOCASE,
    BankAccountName TEXT(60) COLLATE NOCASE,
    SageNominalCode TEXT(8) COLLATE NOCASE,
    SageNominalDescr TEXT(60) COLLATE NOCASE,
    SageTaxCode TEXT(3) COLLATE NOCASE,
    SageTaxRate DOUBLE,
    AllowEdit BIT,
    LoginName TEXT(30) COLLATE NOCASE,
    RecordTimeStamp DATETIME,
    IsGrossValue BIT
);

CREATE TABLE RCTransactionTypeLinkShop (
    TransactionTypeLinkShopID INTEGER PRIMARY KEY AUTOINCREMENT,
    TransactionTypeLinkID INTEGER,
    ShopID INTEGER,
    BankAccountNumber TEXT(8) COLLATE NOCASE,
    SageNominalCode TEXT(8) COLLATE NOCASE,
    SageNominalDescr TEXT(60) COLLATE NOCASE,
    LoginName TEXT(30) COLLATE NOCASE,
    RecordTimeStamp DATETIME
);

CREATE TABLE SysLogin (
    LoginID INTEGER PRIMARY KEY AUTOINCREMENT,
    UserName TEXT(255) COLLATE NOCASE,
    LoginDate DATETIME,
    LoginHost TEXT(255) COLLATE NOCASE
);

CREATE TABLE SysParameter (
    ParameterID INTEGER PRIMARY KEY AUTOINCREMENT,
    DefaultEnquiryShowMonths INTEGER,
    DeleteArchivedFilesOlderThanDays INTEGER,
    PurgeTransactionsOlderThanMonths INTEGER,
    EnableMailIntegration BIT,
    ReportingODBCUserName TEXT(30) COLLATE NOCASE,
    ReportingODBCUserPassword TEXT(60) COLLATE NOCASE,
    ReportingDataSourceID INTEGER,
    IsDemo BIT,
    DemoAutoImportPath TEXT(255) COLLATE NOCASE,
    LoginName TEXT(30) COLLATE NOCASE,
    RecordTimeStamp DATETIME
);

CREATE TABLE SysPurgedTranHistory (
    PurgedTranHistoryID INTEGER PRIMARY KEY AUTOINCREMENT,
    ModuleName TEXT(20) COLLATE NOCASE,
    TransactionDate DATETIME,
    TransactionReference TEXT(60) COLLATE NOCASE,
    SecondReference TEXT(60) COLLATE NOCASE,
    NetAmount DOUBLE,
    TaxAmount DOUBLE,
    ReceiptAmount DOUBLE,
    LoginName TEXT(30) COLLATE NOCASE,
    RecordTimeStamp DATETIME
);

CREATE TABLE SysShop (
    ShopID INTEGER PRIMARY KEY AUTOINCREMENT,
    ShopCode TEXT(6) COLLATE NOCASE,
    ShopName TEXT(255) COLLATE NOCASE,
    SageDepartment TEXT(3) COLLATE NOCASE,
    McDVPNIPAddress TEXT(60) COLLATE NOCASE,
    McDVPNDataFolder TEXT(255) COLLATE NOCASE,
    McDVPNSalesFileName TEXT(60) COLLATE NOCASE,
    McDVPNCashFileName TEXT(60) COLLATE NOCASE,
    LoginName TEXT(30) COLLATE NOCASE,
    RecordTimeStamp DATETIME,
    McDVPNUserName TEXT(255) COLLATE NOCASE,
    McDVPNUserPassword TEXT(255) COLLATE NOCASE
);

CREATE TABLE SysUILabel (
    UILabelID INTEGER PRIMARY KEY AUTOINCREMENT,
    UIName TEXT(255) COLLATE NOCASE,
    UIContainer TEXT(255) COLLATE NOCASE,
    UILabel TEXT(255) COLLATE NOCASE
);

-- Retail: the transaction types the links point at (TransactionTypeEnum: 1 sales, 3 receipts).
INSERT INTO RCTransactionType (TransactionTypeID, TransactionName) VALUES (1, 'Sales'), (3, 'Receipts');
