-- GMSydeLor.mdb, SydeLor's message file (G7Path/Message, SydeLor.ini [Database] Message): the schema of
-- GBasic's GMessage.sql and the rows of the list domains that SydeLor's criteria lists bind, one for
-- each code that the code reads; GMMessage creates the missing file from it. The texts are not in the
-- repository, so each row reads as its domain and number, as a message that the store lacks does.
CREATE TABLE Message (
    Domain INTEGER NOT NULL,
    Code INTEGER NOT NULL,
    Message VARCHAR(255),
    PRIMARY KEY (Domain, Code)
);
-- 1, EGWGCDCriteriaList (GBasic's EDMEgal and ELEDate): the comparisons of the order list, the
-- payment-order list and the order sheet, 0 to 5 as CriteriaChoiced reads them.
INSERT INTO Message (Domain, Code, Message) VALUES
    (1, 0, '1.0'), (1, 1, '1.1'), (1, 2, '1.2'), (1, 3, '1.3'), (1, 4, '1.4'), (1, 5, '1.5');
-- 3, EGWGCDSendToHome (GBasic's EDMInfoDeviceModel): the order list's send-to-home list; 0 selects the
-- orders sent to home, another code the others.
INSERT INTO Message (Domain, Code, Message) VALUES
    (3, 0, '3.0'), (3, 1, '3.1');
-- 24, EGWGCDCritereList: the comparisons of the customer sheet's sale history and miles, 0 to 5 as
-- ECritereList and CritereChoiced read them.
INSERT INTO Message (Domain, Code, Message) VALUES
    (24, 0, '24.0'), (24, 1, '24.1'), (24, 2, '24.2'), (24, 3, '24.3'), (24, 4, '24.4'), (24, 5, '24.5');
-- 38, EGWGCDFormatDate: the date formats of a saved search's criterion (frmLimitCriteria), 0 to 6 as
-- ELimitCriteriaType and UpdateFormatDate read them.
INSERT INTO Message (Domain, Code, Message) VALUES
    (38, 0, '38.0'), (38, 1, '38.1'), (38, 2, '38.2'), (38, 3, '38.3'), (38, 4, '38.4'), (38, 5, '38.5'), (38, 6, '38.6');
