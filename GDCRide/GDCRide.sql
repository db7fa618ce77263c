-- GDCRide.MDB: the component's contracts, their price groups and linked price group pairs.
-- InvoiceMode: how the rides are invoiced (GICRide's IRide.RideForInvoicingModeEnum).
CREATE TABLE Contract (CompanyCode VARCHAR(255), Code VARCHAR(255), Label VARCHAR(255), InsertDate DATETIME, UpdateDate DATETIME, InvoiceMode INTEGER);
CREATE TABLE ContractPriceGroup (CompanyCode VARCHAR(255), Contract_Code VARCHAR(255), PriceGroup_CompanyCode VARCHAR(255), PriceGroup_Code VARCHAR(255));
CREATE TABLE ContractPriceGroupLink (CompanyCode VARCHAR(255), Contract_Code VARCHAR(255), IPriceGroup_CompanyCode VARCHAR(255), IPriceGroup_Code VARCHAR(255), RPriceGroup_CompanyCode VARCHAR(255), RPriceGroup_Code VARCHAR(255));
