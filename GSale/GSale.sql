-- The sales database in its plainest form: the tables and columns that GSale's queries use.
-- The reads of cards at the access-control readers (GReaderLog).
CREATE TABLE ReaderLog (CompanyCode VARCHAR(10), CashDeskCode VARCHAR(10), ReadDate DATETIME, IssuerControlId INTEGER, DomainNumber INTEGER, CardNumber VARCHAR(40), PermissionSerialNumber VARCHAR(40), CustomerSDRef INTEGER, ValiditySDRef INTEGER, Depot BOOLEAN, Reservation BOOLEAN, StartValidityDate DATETIME, EndValidityDate DATETIME);
-- The cash states (shifts): each shift has a database of its own with this schema, GPath\DB\<company>\<cc>-<user>-<model>-<desk>.mdb
-- while it is open and GPath\DB\<company>\<yyyyMMdd>\<company>-<user>-<model>-<desk>-<position>.mdb once closed
-- (yyyyMMdd its accounting date); it holds its own SCashState row and its operations.
CREATE TABLE SCashState (CompanyCode VARCHAR(10), InternalRef VARCHAR(30), UserCode VARCHAR(10), CashDeskCode VARCHAR(10), CashDeskModelCode VARCHAR(10), CreationDate DATETIME, PositionNumber INTEGER, AccountingDate DATETIME, Status INTEGER);
CREATE TABLE SOperation (CompanyCode VARCHAR(10), InternalRef FLOAT, SCashState_InternalRef VARCHAR(30), OperationType INTEGER, TransactionCode INTEGER, OperationDate DATETIME, TicketLabel VARCHAR(255), Amount FLOAT, CurrencyCode VARCHAR(10), TicketCode VARCHAR(20), Usage INTEGER,
  ContractCustomerCode VARCHAR(20), Label VARCHAR(255), Quantity INTEGER, Amountlabel VARCHAR(50), MainCurrencyCode VARCHAR(10), CurrencyAmount FLOAT, TicketCompanyCode VARCHAR(10), TicketMinUnit INTEGER,
  TicketPrice FLOAT, CurrencyTicketPrice FLOAT, PriceGroupCode VARCHAR(20), TaxRate FLOAT, StartValidityDate DATETIME, EndValidityDate DATETIME, NumControlTicket INTEGER, NumFirstTicket INTEGER,
  Voucher VARCHAR(50), PaymentTypeCode VARCHAR(10));
-- The more infos of the tickets sold, in the shared database and in a shift's (021's link tickets: MoreInfo UPID = a permission's id; 017's CTNUM, UPID, PSRNM).
CREATE TABLE SOperationMoreInfo (CompanyCode VARCHAR(10), SOperation_InternalRef FLOAT, MoreInfo_CompanyCode VARCHAR(10), MoreInfo_Code VARCHAR(20), Value VARCHAR(128), NumOrder INTEGER, Quantity INTEGER, Store BOOLEAN);
