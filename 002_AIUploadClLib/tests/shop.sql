-- The upload tests' shop: a row or two for every stage.
INSERT INTO globalvars VALUES ('REG-7', 'GST', 'QST', 80);
INSERT INTO miscdict VALUES ('ln_ShowBrowser', 'False'), ('int_CacheTime', '0'), ('cf_Enabled', 'True');
INSERT INTO OnlineInterface VALUES ('ALLDATA', 'shopuser', 'shoppass', 1);
INSERT INTO customer (cusid, fname, lname, chksolicit, tstamp) VALUES (1, 'Ann', 'Baker', 1, 11), (2, 'Bob', 'Cole', 0, 12);
INSERT INTO vehicle (vehid, plate, make, cusid, tstamp) VALUES (1, 'ABC 1', 'Honda', 1, 21), (2, 'XYZ 2', 'Ford', 2, 22);
-- an invoice with a part line and a labour line, one advance payment from its work order and one not
INSERT INTO wo (roid, vehid, cusid, estid, woid, invoiceid, credid, tstamp, purged) VALUES (1, 1, 1, 0, 11, 21, 0, 31, 0);
INSERT INTO woparts (woid, invoiceid, qty, description, partsea, invinvid, invhitemid, linenum) VALUES
 (11, 21, 1, 'Brake pads', 80, 1, 501, 1), (11, 21, 0, 'Labour', 0, 0, 0, 2);
INSERT INTO wopaymentadv VALUES (11, '2024-01-10 00:00:00', 50, 'Visa', 'WO 11'), (11, '2024-01-11 00:00:00', 30, 'Cash', 'INV 21');
-- supplier 2 is in no transaction
INSERT INTO supplier VALUES (1, 'Parts Plus', '613', '555-0201'), (2, 'Tool Depot', '613', '555-0202');
INSERT INTO inventory VALUES (1, 'BP-1', 'Brake pads', 1, 80, 10);
-- the part's sale with a core credit (corestate 5); its history row (sourcemod 2, MiscID1 the woid); a purchase; a return
INSERT INTO invwotrans VALUES (501, 11, 1, 40, 10, 1, 1, 5);
INSERT INTO InventoryItemHistory VALUES (1, 1, '2024-01-05 00:00:00', '1', 1, 40, 10, 4, 41, 'Accounts Payable', 0),
 (2, 1, '2024-01-10 00:00:00', '11', 2, 40, 10, -1, 42, 'Sale', 0);
INSERT INTO PartsReturnDet VALUES (1, '2024-01-12 00:00:00', 1, 1, 40, 1);
-- only postings of expense accounts (E) are uploaded
INSERT INTO chartofaccounts VALUES (1, 'Shop supplies', 'Expense', 'E', 0, 0), (2, 'Parts sales', 'Income', 'I', 0, 0);
INSERT INTO chartofaccountsglpostingtable VALUES (1, 901, 1, 'AP', 54.25, '2024-01-14 00:00:00'), (2, 902, 2, 'INV', 92.12, '2024-01-13 00:00:00');
