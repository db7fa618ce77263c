-- GMGData.mdb, GData's message file (G7Path/Message, GData.ini [Database] Message): the schema of
-- GBasic's GMessage.sql and the rows of the one list domain that a screen binds to it, one for each
-- code that the code reads; GMMessage creates the missing file from it. The texts are not in the
-- repository, so each row reads as its domain and number, as a message that the store lacks does.
CREATE TABLE Message (
    Domain INTEGER NOT NULL,
    Code INTEGER NOT NULL,
    Message VARCHAR(255),
    PRIMARY KEY (Domain, Code)
);
-- 127, EGDDRefCriteria: the references of a saved search's Country criterion (SydeLor's
-- frmLimitCriteria, GEComboRef), kept in its LCType: the list-value kinds 7 to 9 of
-- DallaBex's ELimitCriteriaType (fixed value, list value with another value, another value with
-- a list value), as frmLimit reads them.
INSERT INTO Message (Domain, Code, Message) VALUES
    (127, 7, '127.7'), (127, 8, '127.8'), (127, 9, '127.9');
