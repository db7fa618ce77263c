-- The transfer file of the partial exports, G7Path/modeldb/GImportExport.mdb: the tables of
-- GAccount.sql and GInvoicing.sql (made together with this file at build time) and the sender.
CREATE TABLE OwnerCompany (CompanyCode VARCHAR(10), SeasonCode VARCHAR(10), G7Version VARCHAR(20));
