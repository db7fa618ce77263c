-- Model of GAdmin.mdb (the site's administration database), built into MODELADMIN/GAdmin.mdb
-- beside G7Version.exe. G7Version copies it to GCurrentPath\Admin on a first install, resets the
-- dates of the default season in it, and stamps its version on an upgrade.
CREATE TABLE IXNOREL (VersionNumber VARCHAR(20), VersionDate DATETIME);
INSERT INTO IXNOREL (VersionNumber, VersionDate) VALUES ('17.0.0', NULL);
CREATE TABLE Season (Code VARCHAR(10) NOT NULL PRIMARY KEY, Label VARCHAR(50), StartDate DATETIME, EndDate DATETIME);
INSERT INTO Season (Code, Label, StartDate, EndDate) VALUES ('DEFAULT', 'Default season', NULL, NULL);
CREATE TABLE Config (Administrator VARCHAR(50), Password VARCHAR(50));
