-- GAccount.MDB of a company (the accounting database): the tables and columns that the queries of
-- GAccount's callers use (the partial export of GTransmission copies every column of each table).
-- Geski holds one row: the version of the data.
CREATE TABLE CashState (CompanyCode VARCHAR(10), InternalRef VARCHAR(30), UserCode VARCHAR(10), CashDeskCode VARCHAR(10), CashDeskModelCode VARCHAR(10), CreationDate DATETIME, PositionNumber INTEGER, AccountingDate DATETIME, Status INTEGER, TurnOver FLOAT, BAlreadySent BOOLEAN NOT NULL DEFAULT 0);
CREATE TABLE Stock (CashState_InternalRef VARCHAR(30), TicketCode VARCHAR(10), Quantity INTEGER);
CREATE TABLE PaperManagement (CashState_InternalRef VARCHAR(30), PaperCode VARCHAR(10), Quantity INTEGER);
CREATE TABLE CreditTemposki (CashState_InternalRef VARCHAR(30), Amount FLOAT);
CREATE TABLE SErrors (SCashState_InternalRef VARCHAR(30), ErrorDate DATETIME, Message VARCHAR(255));
CREATE TABLE RecycledKeycard (SCashState_InternalRef VARCHAR(30), SerialNumber VARCHAR(40));
CREATE TABLE PaymentOperation (CashState_InternalRef VARCHAR(30), InternalRef VARCHAR(30), PaymentTypeCode VARCHAR(10), Amount FLOAT);
CREATE TABLE PaymentMoreInfo (PaymentOperation_CashStateRef VARCHAR(30), PaymentOperation_InternalRef VARCHAR(30), Info VARCHAR(255));
CREATE TABLE PaymentOperationInvoice (PaymentOperation_CashStateRef VARCHAR(30), PaymentOperation_InternalRef VARCHAR(30), Invoice_Code VARCHAR(20), Amount FLOAT);
CREATE TABLE SaleOperation (CashState_InternalRef VARCHAR(30), InternalRef VARCHAR(30), TicketCode VARCHAR(10), Quantity INTEGER, Amount FLOAT, CompanyCode VARCHAR(10), ContractCustomerCode VARCHAR(20), Usage INTEGER, PriceGroupCode VARCHAR(20), Voucher VARCHAR(50), StartValidityDate DATETIME, Label VARCHAR(255));
CREATE TABLE SaleMoreInfo (SaleOperation_CashStateRef VARCHAR(30), SaleOperation_InternalRef VARCHAR(30), Info VARCHAR(255), Code VARCHAR(20));
CREATE TABLE SaleOperationInvoice (SaleOperation_CashStateRef VARCHAR(30), SaleOperation_InternalRef VARCHAR(30), Invoice_Code VARCHAR(20), Amount FLOAT);
CREATE TABLE SaleOperationDiscountInvoice (SaleOperation_CashStateRef VARCHAR(30), SaleOperation_InternalRef VARCHAR(30), Invoice_Code VARCHAR(20), Amount FLOAT);
CREATE TABLE OrderOperation (CashState_InternalRef VARCHAR(30), InternalRef VARCHAR(30), Order_Code VARCHAR(20), Amount FLOAT);
CREATE TABLE OrderMoreInfo (OrderOperation_CashStateRef VARCHAR(30), OrderOperation_InternalRef VARCHAR(30), Info VARCHAR(255));
CREATE TABLE OrderOperationInvoice (OrderOperation_CashStateRef VARCHAR(30), OrderOperation_InternalRef VARCHAR(30), Invoice_Code VARCHAR(20), Amount FLOAT);
CREATE TABLE OrderOperationDiscountInvoice (OrderOperation_CashStateRef VARCHAR(30), OrderOperation_InternalRef VARCHAR(30), Invoice_Code VARCHAR(20), Amount FLOAT);
CREATE TABLE SaleCancel (CCashState_InternalRef VARCHAR(30), SaleOperation_InternalRef VARCHAR(30), Amount FLOAT);
CREATE TABLE Geski (VersionNumber VARCHAR(20));
INSERT INTO Geski (VersionNumber) VALUES ('17.0.0');
