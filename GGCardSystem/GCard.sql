-- The card database (DSN GCard): the card systems, the card types (components) each offers with
-- their default contract, and the companies' management models (contracts) of each card type.
CREATE TABLE CardSystem (Code INTEGER NOT NULL PRIMARY KEY, Label VARCHAR(50), Type INTEGER, WriteClientId BOOLEAN, NeedsTskPrinting BOOLEAN, DefaultEndValidity DATETIME, DefaultCardType INTEGER);
CREATE TABLE CardComponent (CardSystemCode INTEGER NOT NULL, CardType INTEGER NOT NULL, Label VARCHAR(50), ContractCode VARCHAR(10), ContractLabel VARCHAR(50));
CREATE TABLE ManagementModel (CompanyCode VARCHAR(10) NOT NULL, Code VARCHAR(10) NOT NULL, Label VARCHAR(50), CardType INTEGER, EndValidityDate DATETIME, EndDateLocked BOOLEAN, PriceGroupCode VARCHAR(10), InitialAmount INTEGER);
-- The sell card system (cards sold at the cash desk), with its miles and linked cards.
INSERT INTO CardSystem (Code, Label, Type, WriteClientId, NeedsTskPrinting, DefaultEndValidity, DefaultCardType) VALUES (1, 'Sell', 2, 0, 1, NULL, 0);
INSERT INTO CardComponent (CardSystemCode, CardType, Label, ContractCode, ContractLabel) VALUES (1, 1, 'Miles', '', '');
INSERT INTO CardComponent (CardSystemCode, CardType, Label, ContractCode, ContractLabel) VALUES (1, 2, 'Link', '', '');
-- The IntegraTM card system (the automatic one, whose cards frmBadgeUpdateMulti makes several at once), with the same card types.
INSERT INTO CardSystem (Code, Label, Type, WriteClientId, NeedsTskPrinting, DefaultEndValidity, DefaultCardType) VALUES (2, 'IntegraTM', 2, 0, 0, NULL, 0);
INSERT INTO CardComponent (CardSystemCode, CardType, Label, ContractCode, ContractLabel) VALUES (2, 1, 'Miles', '', '');
INSERT INTO CardComponent (CardSystemCode, CardType, Label, ContractCode, ContractLabel) VALUES (2, 2, 'Link', '', '');