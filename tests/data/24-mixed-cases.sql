-- Shop 2400 with 51 card payments on 1 August 2026 (CreditCard's detail runs to a second page);
-- on 10 August a bill voided by staff 2460 whose items name no voiding staff, and one voided by staff 2461;
-- on 20 August a bill with a sold and a voided line of products 2400/2401, each also once as a deleted line;
-- a vendor with no province; two more member prepaid cards (Prepaid's "Show all" runs to a second page).
DELETE FROM ProductLevel WHERE ProductLevelID BETWEEN 2400 AND 2499;
DELETE FROM Staffs WHERE StaffID BETWEEN 2400 AND 2499;
DELETE FROM ProductGroup WHERE ProductGroupID BETWEEN 2400 AND 2499;
DELETE FROM ProductDept WHERE ProductDeptID BETWEEN 2400 AND 2499;
DELETE FROM Products WHERE ProductID BETWEEN 2400 AND 2499;
DELETE FROM OrderTransaction WHERE TransactionID BETWEEN 2400 AND 2499;
DELETE FROM OrderDetail WHERE TransactionID BETWEEN 2400 AND 2499;
DELETE FROM OrderDiscountDetail WHERE TransactionID BETWEEN 2400 AND 2499;
DELETE FROM PayDetail WHERE PayDetailID BETWEEN 2400 AND 2499;
DELETE FROM Vendors WHERE VendorID BETWEEN 2400 AND 2499;
DELETE FROM Members WHERE MemberID BETWEEN 2400 AND 2499;
DELETE FROM PrepaidCardInfo WHERE CardID BETWEEN 2400 AND 2499;
INSERT INTO ProductLevel (ProductLevelID, ProductLevelName, IsShop) VALUES (2400,'Bamboo Spa Sathorn',1);
INSERT INTO OrderTransaction (TransactionID, ComputerID, ShopID, SaleDate, TransactionStatusID, DocType, ReceiptYear, ReceiptMonth, ReceiptID)
SELECT seq, 1, 2400, '2026-08-01', 2, 8, 2026, 8, seq FROM seq_2400_to_2450;
INSERT INTO PayDetail (PayDetailID, TransactionID, ComputerID, PayTypeID, Amount, CreditCardNo, ExpireMonth, ExpireYear, CreditCardType, BankName)
SELECT seq, seq, 1, 2, 10, CONCAT('3600-0000-', seq), 5, 2028, 500, 500 FROM seq_2400_to_2450;
INSERT INTO Staffs (StaffID, StaffFirstName, StaffLastName) VALUES (2460,'Nid','Wong'),(2461,'Porn','Dee');
INSERT INTO ProductGroup (ProductGroupID, ProductGroupName, ProductLevelID) VALUES (2400,'Herbal',2400);
INSERT INTO ProductDept (ProductDeptID, ProductDeptName, ProductGroupID) VALUES (2400,'Compress',2400);
INSERT INTO Products (ProductID, ProductName, ProductDeptID) VALUES (2400,'Herbal Compress',2400),(2401,'Herbal Steam',2400);
INSERT INTO OrderTransaction (TransactionID, ComputerID, ShopID, SaleDate, TransactionStatusID, DocType, ReceiptYear, ReceiptMonth, ReceiptID, VoidStaffID) VALUES
(2460,1,2400,'2026-08-10',5,8,2026,8,2460,2460),(2461,1,2400,'2026-08-10',5,8,2026,8,2461,2461),
(2470,1,2400,'2026-08-20',2,8,2026,8,2470,0);
INSERT INTO OrderDetail (OrderDetailID, TransactionID, ComputerID, ProductID, OrderStatusID, Amount, Price, TotalRetailPrice, VoidStaffID, Deleted) VALUES
(1,2460,1,2400,1,1,500,500,0,0),(1,2461,1,2401,3,1,300,300,2461,0),
(1,2470,1,2400,1,1,500,500,0,0),(2,2470,1,2400,1,1,500,500,0,1),(3,2470,1,2401,3,1,300,300,2461,0),(4,2470,1,2401,3,1,300,300,2461,1);
INSERT INTO OrderDiscountDetail (TransactionID, ComputerID, OrderDetailID, FoodID, SaleDate, TotalPrice, SalePrice) VALUES
(2460,1,1,2400,'2026-08-10',500,500),(2461,1,1,2401,'2026-08-10',300,300),
(2470,1,1,2400,'2026-08-20',500,500),(2470,1,2,2400,'2026-08-20',500,500),(2470,1,3,2401,'2026-08-20',300,300),(2470,1,4,2401,'2026-08-20',300,300);
INSERT INTO Vendors (VendorID, VendorName, VendorAddress1, VendorProvince, VendorTelephone) VALUES (2400,'Teak Supplies','9 Soi Ari',0,'02-240-0000');
INSERT INTO Members (MemberID, MemberCode, MemberFirstName, MemberLastName) VALUES (2450,'M-2450','Zin','Kaew'),(2451,'M-2451','Zin','Pong');
INSERT INTO PrepaidCardInfo (CardID, CardNo, PayTypeID, ProductLevelID, MemberID, CurrentAmountMoney) VALUES
(2450,'P-2450',9,700,2450,100),(2451,'P-2451',9,700,2451,200);
