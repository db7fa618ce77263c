-- GGQuery's database: the writes kept for later instead of run ("by query" mode), each with the DSN it is meant for.
CREATE TABLE Query (InternalRef DOUBLE NOT NULL PRIMARY KEY, DSN VARCHAR(50) NOT NULL, Query TEXT NOT NULL, InsertDate DATETIME);
