-- GInvoicing.MDB of a company (the invoicing database): the tables and columns that the queries of
-- GInvoicing's callers use. Invoice: the columns of GInvoice besides InvoiceDate and Amount (enums as numbers).
CREATE TABLE Invoice (CompanyCode VARCHAR(10), Code VARCHAR(20), InvoiceDate DATETIME, Amount FLOAT, IsAlreadySent BOOLEAN NOT NULL DEFAULT 0,
  ContractCustomer_CompanyCode VARCHAR(10), ContractCustomer_Code VARCHAR(20), CurrencyCode VARCHAR(10), Comment VARCHAR(255), EDComment VARCHAR(255), PPComment VARCHAR(255),
  ExternalRef VARCHAR(50), Group_CompanyCode VARCHAR(10), Group_Code VARCHAR(20), Group_Type VARCHAR(10), IType INTEGER, Status INTEGER, IDateMode INTEGER,
  DetailPresentation INTEGER, TotalsPresentation INTEGER, Rollup INTEGER, CreationDate DATETIME, StartDate DATETIME, EndDate DATETIME, ValidationDate DATETIME,
  PaymentDate DATETIME, IrrecoverableDate DATETIME, Adjustment BOOLEAN, Edit BOOLEAN, Irrecoverable BOOLEAN, LimitVoucher BOOLEAN, MoreInfo BOOLEAN,
  PriceGroup BOOLEAN, SaveSaleAmount BOOLEAN, AdjustmentAmount FLOAT, ContractDiscount FLOAT, ExtraDiscount FLOAT, CreditAmount FLOAT, CreditAmountRest FLOAT,
  DetailAmount FLOAT, InformationAmount FLOAT, InvoiceAmount FLOAT, InvoiceAmountTotal FLOAT, PartialPayment FLOAT, PaymentAmountRest FLOAT,
  PaymentAmountTotal FLOAT, SaleAmount FLOAT, SalePayDetailAmount FLOAT, TaxAmount FLOAT, TaxInformationAmount FLOAT, TermPayDetailAmount FLOAT);
CREATE TABLE InvoiceLine (Invoice_CompanyCode VARCHAR(10), Invoice_Code VARCHAR(20), Label VARCHAR(255), Amount FLOAT);
-- The invoiced rides of the ride contracts (GInvoiceRide) and, per contract customer, up to when its rides were made into sales (GICRide's GShiftMakerFollowUp).
CREATE TABLE InvoiceRide (CompanyCode VARCHAR(10), Invoice_Code VARCHAR(20), InvoiceDetail_Num INTEGER, PermissionId VARCHAR(40), SerialNumber VARCHAR(40), RideDate DATETIME);
CREATE TABLE ShiftMakerFollowUp (CompanyCode VARCHAR(10), ContractCustomer_Code VARCHAR(20), LastShiftDate DATETIME);
-- The company's invoicing settings, which GAdmin carries into a new season's database (Config with the company's logo).
CREATE TABLE Config (CompanyCode VARCHAR(10), Logo BLOB);
CREATE TABLE AdjAccount (CompanyCode VARCHAR(10));
CREATE TABLE GroupConfig (CompanyCode VARCHAR(10));
CREATE TABLE PaymentDateCalculation (CompanyCode VARCHAR(10));
CREATE TABLE StartPaymentDateCalculation (CompanyCode VARCHAR(10));
CREATE TABLE LetterConfig (CompanyCode VARCHAR(10));
