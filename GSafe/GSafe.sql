-- GSafe's database: rights profiles, services and the services each profile is allowed.
CREATE TABLE Profile (CompanyCode VARCHAR(20) NOT NULL, Code VARCHAR(20) NOT NULL, Label VARCHAR(100), InsertDate DATETIME, UpdateDate DATETIME, PRIMARY KEY (CompanyCode, Code));
CREATE TABLE Service (Code VARCHAR(50) NOT NULL PRIMARY KEY, Label VARCHAR(255), Flag VARCHAR(50));
CREATE TABLE ProfileService (Profile_CompanyCode VARCHAR(20) NOT NULL, Profile_Code VARCHAR(20) NOT NULL, Service_Code VARCHAR(50) NOT NULL, PRIMARY KEY (Profile_CompanyCode, Profile_Code, Service_Code));
