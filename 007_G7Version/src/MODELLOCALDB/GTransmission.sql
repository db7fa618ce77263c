-- Model of GTransmission.MDB (the cash desk's transmission settings), built into
-- MODELLOCALDB/GTransmission.MDB beside G7Version.exe: the columns that the conversions change.
CREATE TABLE IXNOREL (VersionNumber VARCHAR(20), VersionDate DATETIME);
INSERT INTO IXNOREL (VersionNumber, VersionDate) VALUES ('17.0.0', NULL);
CREATE TABLE TransmissionConfig (NetworkPath VARCHAR(128) NULL, UseFtp BIT NOT NULL DEFAULT 0);
