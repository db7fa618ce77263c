-- GDevice.MDB: the printer types GDevice knows and the queue of print requests.
CREATE TABLE PrinterType (Code INTEGER PRIMARY KEY, Label VARCHAR(50), PaperSource SMALLINT, Speed INTEGER, LongWord SMALLINT, Parity VARCHAR(1), StopBit SMALLINT, ConnectType SMALLINT, PictureType SMALLINT, PictureWidth INTEGER, PictureHeight INTEGER, Driver VARCHAR(100));
CREATE TABLE Request (Id INTEGER PRIMARY KEY, CashDeskCode VARCHAR(10), Code VARCHAR(50), CompanyCode VARCHAR(10), UserCode VARCHAR(10), ClientCode VARCHAR(20), TicketCode VARCHAR(20), SerialNumber VARCHAR(40), StartValidityDate DATETIME, StopValidityDate DATETIME, LocalPrinterCode SMALLINT, DistantPrinterCode SMALLINT, Quantity SMALLINT, NumberOfPrinted SMALLINT, Status SMALLINT, RequestType SMALLINT, PaperSource SMALLINT, IsSpecimen BIT, EndBatch BIT, PrintingFormatXDim INTEGER, PrintingFormatYDim INTEGER);
CREATE TABLE RequestField (Request_Id INTEGER, Num INTEGER, FieldType SMALLINT, Info VARCHAR(255), XPos INTEGER, YPos INTEGER, XDim INTEGER, YDim INTEGER, WritingDirection SMALLINT, Style INTEGER, Format INTEGER, AutoIncr INTEGER);
CREATE TABLE RequestBackground (Request_Id INTEGER, Num INTEGER, BackgroundCode VARCHAR(20));
CREATE TABLE RequestTicketCode (Request_Id INTEGER, Num INTEGER, TicketCode VARCHAR(20), PermissionUPID VARCHAR(40), PermissionSerialNumber VARCHAR(40), DomainNumber INTEGER);
CREATE TABLE RequestMoreInfo (Request_Id INTEGER, Num INTEGER, CompanyCode VARCHAR(10), Code VARCHAR(20), Value VARCHAR(255));
-- The last ticket numbers of the cash desk (GAdmin empties it when a season starts).
CREATE TABLE LastTicketNumber (CompanyCode VARCHAR(10), CashDeskCode VARCHAR(10), Number INTEGER);
