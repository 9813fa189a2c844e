-- VoidBill and Void: shop 800, two staff, four voided bills on 10 and 11 March 2026
-- (receipts RC032026/0801-0804): two whole bills voided (status 5, 8), one paid bill with two voided items,
-- one more voided bill; void (3) and void-not-produced (4) items in groups Massage and Facial, open-price items too.
DELETE FROM ProductLevel WHERE ProductLevelID BETWEEN 800 AND 899;
DELETE FROM Staffs WHERE StaffID BETWEEN 800 AND 899;
DELETE FROM ProductGroup WHERE ProductGroupID BETWEEN 800 AND 899;
DELETE FROM ProductDept WHERE ProductDeptID BETWEEN 800 AND 899;
DELETE FROM Products WHERE ProductID BETWEEN 800 AND 899;
DELETE FROM OrderTransaction WHERE TransactionID BETWEEN 800 AND 899;
DELETE FROM OrderDetail WHERE TransactionID BETWEEN 800 AND 899;
DELETE FROM OrderDiscountDetail WHERE TransactionID BETWEEN 800 AND 899;
INSERT INTO ProductLevel (ProductLevelID, ProductLevelName, IsShop) VALUES (800,'Jasmine Spa Asok',1);
INSERT INTO Staffs (StaffID, StaffFirstName, StaffLastName) VALUES (800,'Mali','Chan'),(801,'Dao','Ruang');
INSERT INTO ProductGroup (ProductGroupID, ProductGroupName, ProductLevelID) VALUES (800,'Massage',800),(801,'Facial',800);
INSERT INTO ProductDept (ProductDeptID, ProductDeptName, ProductGroupID) VALUES (800,'Thai Massage',800),(801,'Oil Massage',800),(802,'Facial Care',801);
INSERT INTO Products (ProductID, ProductName, ProductDeptID) VALUES
(800,'Thai Massage 60 min',800),(801,'Foot Massage 30 min',800),(802,'Aroma Oil 90 min',801),(803,'Gold Facial',802);
INSERT INTO OrderTransaction (TransactionID, ComputerID, ShopID, SaleDate, TransactionStatusID, DocType, ReceiptYear, ReceiptMonth, ReceiptID, VoidStaffID) VALUES
(800,1,800,'2026-03-10',5,8,2026,3,801,800),(801,1,800,'2026-03-10',8,8,2026,3,802,801),
(802,1,800,'2026-03-11',2,8,2026,3,803,0),(803,1,800,'2026-03-11',5,8,2026,3,804,800);
INSERT INTO OrderDetail (OrderDetailID, TransactionID, ComputerID, ProductID, OrderStatusID, Amount, Price, TotalRetailPrice, OtherFoodName, VoidStaffID) VALUES
(1,800,1,800,3,1,1200,1200,NULL,800),(2,800,1,803,3,1,800,800,NULL,800),
(1,801,1,802,4,2,900,1800,NULL,801),(2,801,1,0,4,1,150,150,'Herbal tea',801),
(1,802,1,801,3,1,500,500,NULL,800),(2,802,1,800,1,1,1200,1200,NULL,0),(3,802,1,0,3,1,120,120,'Ginger tea',801),
(1,803,1,800,4,1,1200,1200,NULL,800);
INSERT INTO OrderDiscountDetail (TransactionID, ComputerID, OrderDetailID, FoodID, SaleDate, TotalPrice, SalePrice, MemberDiscount) VALUES
(800,1,1,800,'2026-03-10',1200,1100,100),(800,1,2,803,'2026-03-10',800,800,0),
(801,1,1,802,'2026-03-10',1800,1620,180),(801,1,2,0,'2026-03-10',150,150,0),
(802,1,1,801,'2026-03-11',500,500,0),(802,1,2,800,'2026-03-11',1200,1200,0),(802,1,3,0,'2026-03-11',120,120,0),
(803,1,1,800,'2026-03-11',1200,1080,120);
