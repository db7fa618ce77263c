-- GTransmission.MDB (LocalDB of a workstation): how this site reaches each cash desk, and the dates
-- of its partial transmissions. IXNOREL holds the version of the data (007 upgrades it).
CREATE TABLE IXNOREL (VersionNumber VARCHAR(20), VersionDate DATETIME);
INSERT INTO IXNOREL (VersionNumber, VersionDate) VALUES ('17.0.0', NULL);
CREATE TABLE TransmissionConfig (CompanyCode VARCHAR(10), CashDeskCode VARCHAR(10), NetworkPath VARCHAR(128) NULL, UseFtp BOOLEAN NOT NULL DEFAULT 0, UserModem VARCHAR(50), Password VARCHAR(50), CurrentTransmission INTEGER NOT NULL DEFAULT 0);
CREATE TABLE PartialTransDate (CompanyCode VARCHAR(10), TFunction INTEGER, TransmissionDate DATETIME);
