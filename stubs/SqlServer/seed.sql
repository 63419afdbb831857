-- A small shop for the example run: every upload stage finds rows in it.
INSERT INTO globalvars VALUES ('REG-0042', 'GST', 'PST', 95.5);
INSERT INTO miscdict VALUES ('ln_ShowBrowser', 'False'), ('int_CacheTime', '0'), ('cf_Enabled', 'True');
INSERT INTO OnlineInterface VALUES ('ALLDATA', 'shopuser', 'shoppass', 1), ('PARTSLINK', 'other', 'secret', 0);

INSERT INTO customer VALUES
 (1, NULL, 'Ann', 'Baker', '12 Elm St', 'Springfield', 'ON', 'K1A 0B1', 1, 0, 0, '613', '555-0101', NULL, NULL, NULL, NULL, 'ann@example.com', 1, 101, '2023-02-01 00:00:00'),
 (2, 'Cole Plumbing', 'Bob', 'Cole', '4 Main St', 'Springfield', 'ON', 'K1A 0B2', 0, 1, 0, NULL, NULL, '613', '555-0102', NULL, NULL, 'bob@example.com', 0, 102, '2023-03-15 00:00:00'),
 (3, NULL, 'Cara', 'Diaz', '9 Oak Ave', 'Shelbyville', 'ON', 'K2B 1C3', 0, 0, 1, NULL, NULL, NULL, NULL, '343', '555-0103', NULL, 1, 103, '2023-05-20 00:00:00'),
 (4, NULL, 'Dan', 'Evans', NULL, NULL, NULL, NULL, 0, 0, 0, '613', '555-0104', NULL, NULL, NULL, NULL, NULL, 0, 104, NULL);
-- vehicle 5 belongs to customer 9, who has been deleted
INSERT INTO vehicle VALUES
 (1, 'ABC 123', '2015', 'Honda', 'Civic', '2HGFB2F50FH000001', '1.8L', 120500, NULL, 1, 201, '10001', 'AD-1'),
 (2, 'VAN 77', '2018', 'Ford', 'Transit', '1FTYR2CM0JKA00002', '3.7L', 88000, 'U-7', 2, 202, '10002', NULL),
 (3, 'CDZ 9', NULL, 'Toyota', 'Corolla', NULL, NULL, NULL, NULL, 3, 203, NULL, NULL),
 (4, 'DEV 4', '2009', 'Mazda', '3', 'JM1BK32F091000004', '2.0L', 210000, NULL, 4, 204, NULL, NULL),
 (5, 'OLD 5', '2001', 'Volvo', 'V70', NULL, '2.4L', 301000, NULL, 9, 205, NULL, NULL);

-- repair orders: an estimate, a work order, two invoices (one with a core credit), a credit;
-- a purged one, one without customer and one without any number are not uploaded
INSERT INTO wo (roid, vehid, cusid, wodate, txtOdometer, Summary, estid, woid, invoiceid, credid, latestdate, invoicedate, stateandnumber, invoicetime,
    cmbServiceWriter, ponum, insurencedeductible, archive, tstamp, screenparts, screenlabour, screenTotPartsDisc, screenTotLabourDisc, screentotdiscount,
    screenother, screenLevy, screensubtotal, screentx1, screentx2, screentotal, paymentinadvance, txtTotalPerMargin, txtPartPerMargin, txtLabourPerMargin,
    WOTime, chkVoid, WOdeleted, chkEstPending, chkWorkOrderComplete, txtCustomerRequests, purged, OPTIONSnotetocustomer, cmbDepartment, cmbBay, cmbAdvertisement, WOorPWOorEorINVorCRED) VALUES
 (1, 1, 1, '2024-01-08 00:00:00', 120100, 'Brake estimate', 101, 0, NULL, NULL, '2024-01-08 00:00:00', NULL, NULL, NULL,
    'Sam', NULL, 0, 0, 301, 79.5, 95.5, 0, 0, 0, 0, 0, 175, 8.75, 0, 183.75, 0, 35.2, 30.1, 40.3,
    '1899-12-30 09:15:00', 0, 0, 1, 0, 'Squeal when braking', 0, NULL, 'Service', 'Bay 1', 'Radio', 'E'),
 (2, 2, 2, '2024-01-10 00:00:00', 87900, 'Oil service', 0, 201, 0, 0, '2024-01-10 00:00:00', NULL, '', NULL,
    'Sam', 'PO-77', 0, 0, 302, 19.99, 47.75, 0, 0, 0, 2.5, 0, 70.24, 3.51, 0, 73.75, 50, 28.4, 25, 30,
    '1899-12-30 10:30:00', 0, 0, 0, 0, 'Oil change', 0, 'Next service at 95000 km', 'Service', 'Bay 2', NULL, 'WO'),
 (3, 1, 1, '2024-01-12 00:00:00', 120500, 'Oil and filter', 0, 202, 301, 0, '2024-01-13 00:00:00', '2024-01-13 00:00:00', 'ON-301', '1899-12-30 16:45:00',
    'Lee', NULL, 0, 0, 303, 39.98, 47.75, 0, 0, 0, 0, 0, 87.73, 4.39, 0, 92.12, 40, 31.5, 37.5, 26,
    '1899-12-30 08:05:00', 0, 0, 0, 1, NULL, 0, NULL, 'Service', 'Bay 1', NULL, 'INV'),
 (4, 2, 2, '2024-01-15 00:00:00', 88000, 'Front brakes', 0, 203, 302, 0, '2024-01-16 00:00:00', '2024-01-16 00:00:00', 'ON-302', '1899-12-30 11:20:00',
    'Lee', 'PO-81', 100, 0, 304, 79.5, 143.25, 5, 0, 5, 0, 1.5, 219.25, 10.96, 0, 230.21, 100, 29.9, 49.7, 18.8,
    '1899-12-30 13:00:00', 0, 0, 0, 1, 'Replace pads', 0, 'Core returned', 'Brakes', 'Bay 3', 'Web', 'INV'),
 (5, 3, 3, '2024-01-20 00:00:00', 54000, 'Credit for wiper', 0, 0, 0, 401, '2024-01-20 00:00:00', NULL, NULL, NULL,
    'Sam', NULL, 0, 0, 305, -12, 0, 0, 0, 0, 0, 0, -12, -0.6, 0, -12.6, 0, 0, 0, 0,
    NULL, 0, 0, 0, 0, NULL, 0, NULL, 'Service', NULL, NULL, 'CRED'),
 (6, 4, 4, '2019-06-01 00:00:00', 150000, 'Old purged job', 0, 150, 120, 0, '2019-06-01 00:00:00', '2019-06-01 00:00:00', NULL, NULL,
    'Sam', NULL, 0, 1, 306, 10, 10, 0, 0, 0, 0, 0, 20, 1, 0, 21, 0, 0, 0, 0, NULL, 0, 0, 0, 1, NULL, 1, NULL, NULL, NULL, NULL, 'INV'),
 (7, 4, NULL, '2024-01-22 00:00:00', 210000, 'Walk-in, no customer', 0, 204, 0, 0, '2024-01-22 00:00:00', NULL, NULL, NULL,
    'Sam', NULL, 0, 0, 307, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, NULL, 0, 0, 0, 0, NULL, 0, NULL, NULL, NULL, NULL, 'WO'),
 (8, 4, 4, '2024-01-23 00:00:00', 210000, 'Never numbered', 0, 0, 0, 0, '2024-01-23 00:00:00', NULL, NULL, NULL,
    'Sam', NULL, 0, 0, 308, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, NULL, 1, 0, 0, 0, NULL, 0, NULL, NULL, NULL, NULL, 'WO');

INSERT INTO woparts (estid, woid, invoiceid, credid, qty, hrs, description, partsea, labour, tx, c, ok, needed, skip, mechuserid, total, linenum,
    presetpkg, presetheader, totparts, totpartsdo, totlabdo, invinvid, invsupid, invhitemid, discpart, disclab, discpartper, disclabper, SalesClass) VALUES
 (101, 0, 0, 0, 1, 0, 'Brake pads', 79.5, 0, 'T1', 0, 'Y', 'Y', 'N', 'lee', 79.5, 1, 0, 0, 79.5, 79.5, 0, 2, 2, 0, 0, 0, 0, 0, 'PARTS'),
 (101, 0, 0, 0, 0, 1, 'Replace front pads', 0, 95.5, 'T1', 0, 'Y', 'Y', 'N', 'lee', 95.5, 2, 0, 0, 0, 0, 95.5, 0, 0, 0, 0, 0, 0, 0, 'LABOUR'),
 (0, 201, 0, 0, 1, 0.5, 'Oil service package', 19.99, 47.75, 'T1', 1, 'Y', 'Y', 'N', 'sam', 67.74, 1, 1, 1, 19.99, 19.99, 47.75, 0, 0, 0, 0, 0, 0, 0, 'PKG'),
 (0, 201, 0, 0, 1, 0.5, 'Oil filter (in package)', 19.99, 47.75, 'T1', 2, 'Y', 'Y', 'N', 'sam', 67.74, 2, 1, 0, 19.99, 19.99, 47.75, 1, 1, 0, 0, 0, 0, 0, 'PKG'),
 (0, 202, 301, 0, 2, 0, 'Oil filter', 19.99, 0, 'T1', 0, 'Y', 'Y', 'N', 'lee', 39.98, 1, 0, 0, 39.98, 39.98, 0, 1, 1, 5001, 0, 0, 0, 0, 'PARTS'),
 (0, 202, 301, 0, 0, 0.5, 'Oil change labour', 0, 47.75, 'T1', 0, 'Y', 'Y', 'N', 'lee', 47.75, 2, 0, 0, 0, 0, 47.75, 0, 0, 0, 0, 0, 0, 0, 'LABOUR'),
 (0, 203, 302, 0, 1, 0, 'Brake pads', 79.5, 0, 'T1', 0, 'Y', 'Y', 'N', 'lee', 79.5, 1, 0, 0, 79.5, 79.5, 0, 2, 2, 5002, 5, 0, 6.29, 0, 'PARTS'),
 (0, 203, 302, 0, 0, 1.5, 'Replace front pads', 0, 143.25, 'T1', 0, 'Y', 'Y', 'N', 'lee', 143.25, 2, 0, 0, 0, 0, 143.25, 0, 0, 0, 0, 0, 0, 0, 'LABOUR'),
 (0, 0, 0, 401, -1, 0, 'Wiper blade returned', 12, 0, 'T1', 0, 'Y', 'Y', 'N', 'sam', -12, 1, 0, 0, -12, -12, 0, 3, 3, 0, 0, 0, 0, 0, 'PARTS');

-- advance payments: only those from a work order (from1 'WO...') are uploaded
INSERT INTO wopaymentadv VALUES
 (201, '2024-01-10 00:00:00', 50, 'Visa', 'WO 201'),
 (202, '2024-01-12 00:00:00', 40, 'Cash', 'WO 202'),
 (203, '2024-01-15 00:00:00', 100, 'Debit', 'WO 203'),
 (203, '2024-01-16 00:00:00', 130.21, 'Visa', 'INV 302');

INSERT INTO supplier VALUES (1, 'Parts Plus', '613', '555-0201'), (2, 'Brake World', '613', '555-0202'), (3, 'Filter Co', NULL, '555-0203'),
 (4, 'Tool Depot', '613', '555-0204'), (5, 'Wiper Warehouse', '343', '555-0205');
INSERT INTO inventory VALUES (1, 'OF-100', 'Oil filter', 1, 19.99, 0), (2, 'BP-200', 'Brake pads, front', 2, 79.5, 15), (3, 'WB-300', 'Wiper blade', 3, 12, 0);
INSERT INTO invtrans VALUES (1, 3, 5, 10, 4.5, '2024-01-05 00:00:00');
-- supplier 4 is in no transaction and not uploaded
INSERT INTO invwotrans VALUES (5001, 202, 1, 12.5, 0, 2, 1, 0), (5002, 203, 2, 40, 15, 1, 1, 5);
-- MiscID1 holds the supplier id (the work order id for sourcemod 2, sales)
INSERT INTO InventoryItemHistory VALUES
 (1, 1, '2024-01-03 00:00:00', '1', 1, 12.5, 0, 10, 401, 'Accounts Payable', 0),
 (2, 2, '2024-01-04 00:00:00', '2', 1, 40, 15, 4, 402, 'Received', 1),
 (3, 3, '2024-01-05 00:00:00', '3', 1, 4.5, 0, 10, 403, 'Accounts Payable', 0),
 (4, 3, '2024-01-06 00:00:00', '3', 1, 0, 0, -1, 404, 'Adjustment', 0),
 (5, 1, '2024-01-13 00:00:00', '202', 2, 12.5, 0, -2, 405, 'Sale', 0);
INSERT INTO PartsReturnDet VALUES (1, '2024-01-18 00:00:00', 2, 2, 40, 1), (2, '2024-01-19 00:00:00', 1, 1, 12.5, 2);

INSERT INTO chartofaccounts VALUES (1, 'Parts sales', 'Income', 'I', 0, 0), (2, 'Shop expenses', 'Expense', 'E', 0, 0),
 (3, 'Shop supplies', 'Expense', 'E', 2, 1), (4, 'Rent', 'Expense', 'E', 2, 1);
INSERT INTO chartofaccountsglpostingtable VALUES
 (1, 9001, 1, 'INV', 92.12, '2024-01-13 00:00:00'),
 (2, 9002, 3, 'AP', 54.25, '2024-01-14 00:00:00'),
 (3, 9003, 4, 'GJ', 1500, '2024-01-31 00:00:00'),
 (4, 9004, 3, 'AP', -4.5, '2024-02-02 00:00:00');

-- customer 6 was uploaded once and has since been deleted: the clean-up reports it
INSERT INTO LNFlag VALUES (6, 3, 'True');
