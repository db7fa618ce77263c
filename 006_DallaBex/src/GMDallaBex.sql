-- GMDallaBex.mdb, DallaBex's message file (G7Path/Message, DallaBex.ini [Database] Message): the schema
-- of GBasic's GMessage.sql and the rows of the list domains that the saved-search screens walk, one for
-- each code that the code reads; GMMessage creates the missing file from it. The texts are not in the
-- repository, so each row reads as its domain and number, as a message that the store lacks does.
CREATE TABLE Message (
    Domain INTEGER NOT NULL,
    Code INTEGER NOT NULL,
    Message VARCHAR(255),
    PRIMARY KEY (Domain, Code)
);
-- 26, EGGCGRefCriteriaAdvanced: the criteria, 0 to 65 as ERefCriteriaAdvanced numbers them
-- (frmLimitCriteria lists those that RefCriteria holds for the saved search's type).
INSERT INTO Message (Domain, Code, Message) VALUES
    (26, 0, '26.0'), (26, 1, '26.1'), (26, 2, '26.2'), (26, 3, '26.3'), (26, 4, '26.4'), (26, 5, '26.5'), (26, 6, '26.6'), (26, 7, '26.7'),
    (26, 8, '26.8'), (26, 9, '26.9'), (26, 10, '26.10'), (26, 11, '26.11'), (26, 12, '26.12'), (26, 13, '26.13'), (26, 14, '26.14'), (26, 15, '26.15'),
    (26, 16, '26.16'), (26, 17, '26.17'), (26, 18, '26.18'), (26, 19, '26.19'), (26, 20, '26.20'), (26, 21, '26.21'), (26, 22, '26.22'), (26, 23, '26.23'),
    (26, 24, '26.24'), (26, 25, '26.25'), (26, 26, '26.26'), (26, 27, '26.27'), (26, 28, '26.28'), (26, 29, '26.29'), (26, 30, '26.30'), (26, 31, '26.31'),
    (26, 32, '26.32'), (26, 33, '26.33'), (26, 34, '26.34'), (26, 35, '26.35'), (26, 36, '26.36'), (26, 37, '26.37'), (26, 38, '26.38'), (26, 39, '26.39'),
    (26, 40, '26.40'), (26, 41, '26.41'), (26, 42, '26.42'), (26, 43, '26.43'), (26, 44, '26.44'), (26, 45, '26.45'), (26, 46, '26.46'), (26, 47, '26.47'),
    (26, 48, '26.48'), (26, 49, '26.49'), (26, 50, '26.50'), (26, 51, '26.51'), (26, 52, '26.52'), (26, 53, '26.53'), (26, 54, '26.54'), (26, 55, '26.55'),
    (26, 56, '26.56'), (26, 57, '26.57'), (26, 58, '26.58'), (26, 59, '26.59'), (26, 60, '26.60'), (26, 61, '26.61'), (26, 62, '26.62'), (26, 63, '26.63'),
    (26, 64, '26.64'), (26, 65, '26.65');
-- 27, EGGCGComparison: the comparisons, the bits of EComparison that a criterion's ComparisonFlag offers.
INSERT INTO Message (Domain, Code, Message) VALUES
    (27, 1, '27.1'), (27, 2, '27.2'), (27, 4, '27.4'), (27, 8, '27.8'), (27, 16, '27.16'), (27, 32, '27.32');
