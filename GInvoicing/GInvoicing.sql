-- GInvoicing.MDB of a company (the invoicing database): the tables and columns that the queries of
-- GInvoicing's callers use.
CREATE TABLE Invoice (CompanyCode VARCHAR(10), Code VARCHAR(20), InvoiceDate DATETIME, Amount FLOAT, IsAlreadySent BOOLEAN NOT NULL DEFAULT 0);
CREATE TABLE InvoiceLine (Invoice_CompanyCode VARCHAR(10), Invoice_Code VARCHAR(20), Label VARCHAR(255), Amount FLOAT);
