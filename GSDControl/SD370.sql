-- The access-control database (the SD370 server's) in its plainest form: the tables and columns
-- that GSDControl's queries and 021's WDL query use.
-- Domains of the ski area and the operators (companies) that sell on them; CompanyCode is the
-- operator's company in the suite.
CREATE TABLE ACSkiDomain (SDDomainCode INTEGER, SDCompanyID INTEGER, CompanyCode VARCHAR(10), SDLabel VARCHAR(50));
CREATE TABLE ACSkiCustomerType (SDInternalRef INTEGER, SDLabel VARCHAR(50));
-- SDLawControl: GDeclaration.ELawControl; a validity with a credit law has its credit in ACSkiCredit.
CREATE TABLE ACSkiValidity (SDInternalRef INTEGER, SDLabel VARCHAR(50), SDDomainCode INTEGER, SDLawControl INTEGER);
-- SDRefUnit: GDeclaration.ESDRefUnit.
CREATE TABLE ACSkiCredit (SDLawControl INTEGER, SDInternalRef INTEGER, SDRefUnit INTEGER, SDNumberOfUnit INTEGER);
-- The products the access control controls; an empty PriceGroupCode stands for every price group.
CREATE TABLE ACSkiProduct (CompanyCode VARCHAR(10), TicketCode VARCHAR(20), TicketUsage INTEGER, PriceGroupCode VARCHAR(20), SDCustomerType INTEGER, SDValidity INTEGER);
-- The permissions written on the data carriers (SDChid: chip id, GDevice EChipType).
CREATE TABLE ACSkiPermission (PermissionId VARCHAR(40), SDChid INTEGER, SDSerialNumber VARCHAR(40), CompanyCode VARCHAR(10), TicketCode VARCHAR(20), TicketUsage INTEGER, SDCustomerType INTEGER, SDValidity INTEGER, StartValidityDate DATETIME, EndValidityDate DATETIME, LastUseDate DATETIME, IsDeposit INTEGER);
CREATE TABLE ACSkiBlockKeycard (SDChid INTEGER, SDSerialNumber VARCHAR(40), StartDate DATETIME, EndDate DATETIME, Reason VARCHAR(50));
CREATE TABLE SupportedChipType (CompanyCode VARCHAR(10), ChipType INTEGER);
-- Produced web reservations (021: ktja, kcnr card serial, psnr permission serial, prdt production date).
CREATE TABLE WDL (ktja INTEGER, kcnr BIGINT, psnr VARCHAR(40), prdt DATETIME);
-- What a permission has left, by name (GACSki370): a section's passages (SECTION_CREDIT), a pool's days
-- (MULTI_CREDIT), the days of a limited pass (TIME_CREDIT, HOUR_CREDIT, NO_CONS_TIME_CREDIT).
CREATE TABLE ACSkiPermissionCounter (PermissionId VARCHAR(40), SDName VARCHAR(50), SDCounter INTEGER);
-- The rides: each passage of a permission (on its data carrier) at a gate of the ski area.
CREATE TABLE ACSkiRide (PermissionId VARCHAR(40), SDSerialNumber VARCHAR(40), RideDate DATETIME);
