-- The shop program's tables and columns that the upload library reads, with the SQL Server types
-- the library reads them as (int ids and tstamps, smallint flags, bit, float amounts, datetime).
CREATE TABLE globalvars (WOreg nvarchar(50) NULL, COMPtx1name nvarchar(20) NULL, COMPtx2name nvarchar(20) NULL, WOlabrate float NULL);
CREATE TABLE miscdict ([key] nvarchar(50) NOT NULL, keyvalue nvarchar(255) NULL);
CREATE TABLE OnlineInterface (IName nvarchar(50) NOT NULL, IUsr nvarchar(50) NULL, IPswd nvarchar(50) NULL, IIUseit smallint NOT NULL);

CREATE TABLE customer (
    cusid int NOT NULL PRIMARY KEY, company nvarchar(50) NULL, fname nvarchar(30) NULL, lname nvarchar(30) NULL,
    street nvarchar(50) NULL, city nvarchar(30) NULL, province nvarchar(20) NULL, postal nvarchar(10) NULL,
    opthome smallint NULL, optbus smallint NULL, optcell smallint NULL,
    ahtel nvarchar(3) NULL, htel nvarchar(8) NULL, abtel nvarchar(3) NULL, btel nvarchar(8) NULL, acell nvarchar(3) NULL, cell nvarchar(8) NULL,
    email nvarchar(100) NULL, chksolicit int NOT NULL, tstamp int NULL, adddate datetime NULL);

CREATE TABLE vehicle (
    vehid int NOT NULL PRIMARY KEY, plate nvarchar(15) NULL, [year] nvarchar(4) NULL, make nvarchar(30) NULL, model nvarchar(30) NULL,
    vin nvarchar(20) NULL, engsize nvarchar(10) NULL, Odometer int NULL, UnitNo nvarchar(20) NULL, cusid int NULL, tstamp int NULL,
    AAIACarID nvarchar(20) NULL, AlldataCarID nvarchar(20) NULL);

CREATE TABLE wo (
    roid int NOT NULL PRIMARY KEY, vehid int NULL, cusid int NULL, wodate datetime NULL, txtOdometer int NULL, Summary nvarchar(255) NULL,
    estid int NULL, woid int NULL, invoiceid int NULL, credid int NULL, latestdate datetime NULL, invoicedate datetime NULL,
    stateandnumber nvarchar(20) NULL, invoicetime datetime NULL, cmbServiceWriter nvarchar(30) NULL, ponum nvarchar(20) NULL,
    insurencedeductible float NULL, archive int NULL, tstamp int NULL,
    screenparts float NULL, screenlabour float NULL, screenTotPartsDisc float NULL, screenTotLabourDisc float NULL, screentotdiscount float NULL,
    screenother float NULL, screenLevy float NULL, screensubtotal float NULL, screentx1 float NULL, screentx2 float NULL, screentotal float NULL,
    paymentinadvance float NULL, txtTotalPerMargin float NULL, txtPartPerMargin float NULL, txtLabourPerMargin float NULL,
    WOTime datetime NULL, chkVoid smallint NULL, WOdeleted smallint NULL, chkEstPending smallint NULL, chkWorkOrderComplete smallint NULL,
    txtCustomerRequests nvarchar(1000) NULL, purged bit NOT NULL, OPTIONSnotetocustomer nvarchar(1000) NULL,
    cmbDepartment nvarchar(30) NULL, cmbBay nvarchar(30) NULL, cmbAdvertisement nvarchar(30) NULL, WOorPWOorEorINVorCRED nvarchar(10) NULL);

CREATE TABLE woparts (
    estid int NULL, woid int NULL, invoiceid int NULL, credid int NULL,
    qty float NULL, hrs float NULL, description nvarchar(255) NULL, partsea float NULL, labour float NULL, tx nvarchar(5) NULL,
    c smallint NULL, ok nvarchar(5) NULL, needed nvarchar(5) NULL, skip nvarchar(5) NULL, mechuserid nvarchar(20) NULL, total float NULL,
    linenum smallint NULL, presetpkg smallint NULL, presetheader smallint NULL, totparts float NULL, totpartsdo float NULL, totlabdo float NULL,
    invinvid int NULL, invsupid int NULL, invhitemid int NULL, discpart float NULL, disclab float NULL, discpartper float NULL, disclabper float NULL,
    SalesClass nvarchar(20) NULL);

CREATE TABLE wopaymentadv (id int NOT NULL, trandate datetime NULL, payment float NULL, type nvarchar(20) NULL, from1 nvarchar(20) NULL);

CREATE TABLE supplier (supid int NOT NULL PRIMARY KEY, company nvarchar(50) NULL, atel nvarchar(3) NULL, tel nvarchar(8) NULL);
CREATE TABLE inventory (invid int NOT NULL PRIMARY KEY, partnum nvarchar(30) NULL, description nvarchar(100) NULL, supid int NULL, LastList float NULL, lastcorecost float NULL);
CREATE TABLE InventoryItemHistory (
    ID int NOT NULL PRIMARY KEY, InventoryItemID int NULL, TransDate datetime NULL, MiscID1 nvarchar(20) NULL, sourcemod int NULL,
    Cost float NULL, CoreCost float NULL, QTY float NULL, TStamp int NULL, TransNote nvarchar(50) NULL, AP bit NULL);
CREATE TABLE invwotrans (wohitemid int NOT NULL, woid int NULL, supid int NULL, costea float NULL, coresea float NULL, qty float NULL, ap bit NULL, corestate int NULL);
CREATE TABLE invtrans (transid int NOT NULL PRIMARY KEY, invid int NULL, supid int NULL, qty float NULL, cost float NULL, tdate datetime NULL);
CREATE TABLE PartsReturnDet (rowid int NOT NULL PRIMARY KEY, tdate datetime NULL, invid int NULL, supid int NULL, Cost float NULL, QTY float NULL);

CREATE TABLE chartofaccounts (chid int NOT NULL PRIMARY KEY, accountname nvarchar(50) NULL, type nvarchar(20) NULL, FiveTypeName nvarchar(1) NULL, ParentID int NULL, SubLevel int NULL);
CREATE TABLE chartofaccountsglpostingtable (rowid int NOT NULL PRIMARY KEY, transid int NULL, chid int NULL, srcmod nvarchar(10) NULL, amt float NULL, transdate datetime NULL);
