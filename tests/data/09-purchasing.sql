-- SearchOrder and Vendor1: two vendor groups, three vendors, two stock levels, materials in
-- three departments of two groups, purchase orders (type 1) and goods receipts (type 2) referring to them.
-- Property (YearSetting) has one row, owned by this file: 0 = Gregorian years (tests that set 1 put 0 back).
DELETE FROM VendorGroup WHERE VendorGroupID BETWEEN 900 AND 999;
DELETE FROM Vendors WHERE VendorID BETWEEN 900 AND 999;
DELETE FROM ProductLevel WHERE ProductLevelID BETWEEN 900 AND 999;
DELETE FROM MaterialGroup WHERE MaterialGroupID BETWEEN 900 AND 999;
DELETE FROM MaterialDept WHERE MaterialDeptID BETWEEN 900 AND 999;
DELETE FROM Materials WHERE MaterialID BETWEEN 900 AND 999;
DELETE FROM Document WHERE DocumentID BETWEEN 900 AND 999;
DELETE FROM DocDetail WHERE DocumentID BETWEEN 900 AND 999;
DELETE FROM Property;
INSERT INTO Property (YearSetting) VALUES (0);
INSERT INTO VendorGroup (VendorGroupID, VendorGroupName) VALUES (900,'Oil suppliers'),(901,'Linen suppliers');
INSERT INTO Vendors (VendorID, VendorGroupID, VendorName, VendorFirstName, VendorLastName, VendorTelephone, VendorMobile) VALUES
(900,900,'Siam Oils','Malee','Srisuk','02-555-0901','081-555-0901'),
(901,900,'Herb House','Somchai','Jaidee','02-555-0902','081-555-0902'),
(902,901,'Cotton Craft','Nok','Panya','053-555-0903','089-555-0903');
INSERT INTO ProductLevel (ProductLevelID, ProductLevelName, IsShop, IsInv) VALUES (900,'Main store',0,1),(901,'Spa store',0,1);
INSERT INTO MaterialGroup (MaterialGroupID, MaterialGroupName) VALUES (900,'Spa supplies'),(901,'Laundry');
INSERT INTO MaterialDept (MaterialDeptID, MaterialDeptName, MaterialGroupID) VALUES (900,'Oils',900),(901,'Herbs',900),(902,'Towels',901);
INSERT INTO Materials (MaterialID, MaterialName, MaterialDeptID) VALUES
(900,'Coconut oil',900),(901,'Almond oil',900),(902,'Lemongrass',901),(903,'Bath towel',902);
INSERT INTO Document (DocumentID, DocumentTypeID, DocumentIDRef, DocumentDate, DocumentYear, DocumentMonth, DocumentNumber, ProductLevelID, VendorID) VALUES
(900,1,0,'2026-02-20',2026,2,11,900,900),
(901,1,0,'2026-02-25',2026,2,12,901,902),
(910,2,900,'2026-03-02',2026,3,21,900,900),
(911,2,901,'2026-03-05',2026,3,22,901,902),
(912,2,900,'2026-03-09',2026,3,23,900,901);
INSERT INTO DocDetail (DocumentID, ProductID, ProductAmount, ProductPricePerUnit, ProductDiscount) VALUES
(900,900,10,120,0),(900,901,4,250.5,0),(901,903,20,85,0),
(910,900,10,120,50),(910,902,5,40,0),(911,903,20,85,0),(912,901,4,250.5,2);
