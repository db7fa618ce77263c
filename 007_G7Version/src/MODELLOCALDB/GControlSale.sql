-- Model of GControlSale.MDB (the cash desk's closings), built into MODELLOCALDB/GControlSale.MDB
-- beside G7Version.exe: CCashState with the columns that GAdmin writes.
CREATE TABLE IXNOREL (VersionNumber VARCHAR(20), VersionDate DATETIME);
INSERT INTO IXNOREL (VersionNumber, VersionDate) VALUES ('17.0.0', NULL);
CREATE TABLE CCashState (CompanyCode VARCHAR(10), InternalRef DOUBLE, UserCode VARCHAR(10), CashDeskCode VARCHAR(10),
    CashDeskModelCode VARCHAR(10), CreationDate DATETIME, PositionNumber INTEGER, AccountingDate DATETIME,
    NumFirstTicket INTEGER, NumLastTicket INTEGER, Status INTEGER, TurnOver DOUBLE, IsAjusted BIT, ControlState INTEGER,
    Comment VARCHAR(128) NULL);
