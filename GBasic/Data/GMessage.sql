-- Schema of the message databases (GM<program>.mdb): one text for each domain and number.
-- GMMessage creates a missing message file from it; the texts themselves are not in the repository.
CREATE TABLE Message (
    Domain INTEGER NOT NULL,
    Code INTEGER NOT NULL,
    Message VARCHAR(255),
    PRIMARY KEY (Domain, Code)
);
