-- The example's database (an Access file, SQLite here): countries for the GCombo, reasons for the
-- GSelector and the GComboBox, and a message domain for the GECombo (columns as GBasic/Data/GMessage.sql).
CREATE TABLE Country (Code VARCHAR(5) NOT NULL PRIMARY KEY, Label VARCHAR(50));
CREATE TABLE Reason (Code VARCHAR(5) NOT NULL PRIMARY KEY, Label VARCHAR(50));
CREATE TABLE Message (Domain INTEGER NOT NULL, Code INTEGER NOT NULL, Message VARCHAR(255), PRIMARY KEY (Domain, Code));
