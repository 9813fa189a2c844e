-- Lists longer than a grid page. 55 goods receipts of one vendor (materials 'Paging towel 00' to '54',
-- one a day from 1 July 2026) for SearchOrder; one sale of shop 1600 on 1 July 2026 with twelve products sold
-- 1 to 12 times for SearchCriteria.
DELETE FROM ProductLevel WHERE ProductLevelID BETWEEN 1600 AND 1699;
DELETE FROM VendorGroup WHERE VendorGroupID BETWEEN 1600 AND 1699;
DELETE FROM Vendors WHERE VendorID BETWEEN 1600 AND 1699;
DELETE FROM MaterialGroup WHERE MaterialGroupID BETWEEN 1600 AND 1699;
DELETE FROM MaterialDept WHERE MaterialDeptID BETWEEN 1600 AND 1699;
DELETE FROM Materials WHERE MaterialID BETWEEN 1600 AND 1699;
DELETE FROM Document WHERE DocumentID BETWEEN 1600 AND 1699;
DELETE FROM DocDetail WHERE DocumentID BETWEEN 1600 AND 1699;
DELETE FROM ProductGroup WHERE ProductGroupID BETWEEN 1600 AND 1699;
DELETE FROM ProductDept WHERE ProductDeptID BETWEEN 1600 AND 1699;
DELETE FROM Products WHERE ProductID BETWEEN 1600 AND 1699;
DELETE FROM OrderTransaction WHERE TransactionID BETWEEN 1600 AND 1699;
DELETE FROM OrderDetail WHERE TransactionID BETWEEN 1600 AND 1699;
DELETE FROM OrderDiscountDetail WHERE TransactionID BETWEEN 1600 AND 1699;
INSERT INTO ProductLevel (ProductLevelID, ProductLevelName, IsShop, IsInv) VALUES (1600,'Paging Spa',1,0),(1601,'Paging store',0,1);
INSERT INTO VendorGroup (VendorGroupID, VendorGroupName) VALUES (1600,'Towel suppliers');
INSERT INTO Vendors (VendorID, VendorGroupID, VendorName) VALUES (1600,1600,'Towel World');
INSERT INTO MaterialGroup (MaterialGroupID, MaterialGroupName) VALUES (1600,'Paging');
INSERT INTO MaterialDept (MaterialDeptID, MaterialDeptName, MaterialGroupID) VALUES (1600,'Paging towels',1600);
INSERT INTO Materials (MaterialID, MaterialName, MaterialDeptID) SELECT seq, CONCAT('Paging towel ', LPAD(seq - 1600, 2, '0')), 1600 FROM seq_1600_to_1654;
INSERT INTO Document (DocumentID, DocumentTypeID, DocumentDate, DocumentYear, DocumentMonth, DocumentNumber, ProductLevelID, VendorID)
SELECT seq, 2, '2026-07-01' + INTERVAL (seq - 1600) DAY, 2026, MONTH('2026-07-01' + INTERVAL (seq - 1600) DAY), seq, 1601, 1600 FROM seq_1600_to_1654;
INSERT INTO DocDetail (DocumentID, ProductID, ProductAmount, ProductPricePerUnit) SELECT seq, seq, 1, 10 FROM seq_1600_to_1654;
INSERT INTO ProductGroup (ProductGroupID, ProductGroupName, ProductLevelID) VALUES (1600,'Paging group',1600);
INSERT INTO ProductDept (ProductDeptID, ProductDeptName, ProductGroupID) VALUES (1600,'Paging dept',1600);
INSERT INTO Products (ProductID, ProductName, ProductDeptID) SELECT seq, CONCAT('Paging product ', LPAD(seq - 1599, 2, '0')), 1600 FROM seq_1600_to_1611;
INSERT INTO OrderTransaction (TransactionID, ComputerID, ShopID, SaleDate, TransactionStatusID) VALUES (1600,1,1600,'2026-07-01',2);
INSERT INTO OrderDetail (OrderDetailID, TransactionID, ComputerID, ProductID, OrderStatusID, Amount, Price, TotalRetailPrice)
SELECT seq - 1599, 1600, 1, seq, 1, seq - 1599, 10, 10 * (seq - 1599) FROM seq_1600_to_1611;
INSERT INTO OrderDiscountDetail (TransactionID, ComputerID, OrderDetailID, FoodID, SaleDate, TotalPrice, SalePrice)
SELECT 1600, 1, seq - 1599, seq, '2026-07-01', 10 * (seq - 1599), 10 * (seq - 1599) FROM seq_1600_to_1611;
