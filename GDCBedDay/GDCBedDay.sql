-- GDCBedDay.MDB: the component's contracts, each with its price group and ticket.
CREATE TABLE Contract (CompanyCode VARCHAR(255), Code VARCHAR(255), Label VARCHAR(255), InsertDate DATETIME, UpdateDate DATETIME, PriceGroup_CompanyCode VARCHAR(255), PriceGroup_Code VARCHAR(255), Ticket_CompanyCode VARCHAR(255), Ticket_Code VARCHAR(255), Ticket_MinUnit INTEGER);
