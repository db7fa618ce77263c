-- The DTA contractor service's own database (appSettings dsn): the audit log of its web calls.
CREATE TABLE AuditLog (LogDate DATETIME, Service VARCHAR(50), LogType INTEGER, ContractorId VARCHAR(255), ClientId VARCHAR(255), UserName VARCHAR(255), Message TEXT);
