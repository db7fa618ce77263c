-- GDCComm.MDB: the component's contracts and their price groups.
CREATE TABLE Contract (CompanyCode VARCHAR(255), Code VARCHAR(255), Label VARCHAR(255), InsertDate DATETIME, UpdateDate DATETIME);
CREATE TABLE ContractPriceGroup (CompanyCode VARCHAR(255), Contract_Code VARCHAR(255), PriceGroup_CompanyCode VARCHAR(255), PriceGroup_Code VARCHAR(255));
