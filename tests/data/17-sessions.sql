-- Shop 1700 on 10 Aug 2026. Till A (1700) runs sessions 1701, 1702 and 1703 (nothing sold); till B (1701)
-- also runs a session 1701. Group Body (departments Scrub and Wrap, PrintDeptForSession 1) and group Retail (Oils);
-- every discount kind on lines of several departments, service charges on two bills, cash and card payments.
DELETE FROM ProductLevel WHERE ProductLevelID BETWEEN 1700 AND 1799;
DELETE FROM ProductGroup WHERE ProductGroupID BETWEEN 1700 AND 1799;
DELETE FROM ProductDept WHERE ProductDeptID BETWEEN 1700 AND 1799;
DELETE FROM Products WHERE ProductID BETWEEN 1700 AND 1799;
DELETE FROM Staffs WHERE StaffID BETWEEN 1700 AND 1799;
DELETE FROM ComputerName WHERE ComputerID BETWEEN 1700 AND 1799;
DELETE FROM ComputerAccess WHERE ComputerID BETWEEN 1700 AND 1799;
DELETE FROM Session WHERE SessionID BETWEEN 1700 AND 1799;
DELETE FROM OrderTransaction WHERE TransactionID BETWEEN 1700 AND 1799;
DELETE FROM OrderDetail WHERE TransactionID BETWEEN 1700 AND 1799;
DELETE FROM OrderDiscountDetail WHERE TransactionID BETWEEN 1700 AND 1799;
DELETE FROM PayDetail WHERE TransactionID BETWEEN 1700 AND 1799;
INSERT INTO ProductLevel (ProductLevelID, ProductLevelName, IsShop) VALUES (1700,'Session Spa',1);
INSERT INTO ProductGroup (ProductGroupID, ProductGroupName, ProductLevelID, PrintDeptForSession) VALUES (1700,'Body',1700,1),(1701,'Retail',1700,0);
INSERT INTO ProductDept (ProductDeptID, ProductDeptName, ProductGroupID) VALUES (1700,'Scrub',1700),(1701,'Wrap',1700),(1702,'Oils',1701);
INSERT INTO Products (ProductID, ProductName, ProductDeptID) VALUES (1700,'Salt Scrub',1700),(1701,'Mud Wrap',1701),(1702,'Argan Oil',1702);
INSERT INTO Staffs (StaffID, StaffFirstName, StaffLastName) VALUES (1700,'Fah','Sai'),(1701,'Noi','Lek');
INSERT INTO ComputerName (ComputerID, ComputerName) VALUES (1700,'Till A'),(1701,'Till B');
INSERT INTO ComputerAccess (ComputerID, ProductLevelID) VALUES (1700,1700),(1701,1700);
INSERT INTO Session (SessionID, ComputerID, SessionDate, OpenSessionDateTime, CloseSessionDateTime, OpenSessionAmount, CloseStaffID) VALUES
(1701,1700,'2026-08-10','2026-08-10 09:00:00','2026-08-10 13:00:00',100.50,1700),
(1702,1700,'2026-08-10','2026-08-10 13:00:00','2026-08-10 20:00:00',0,1700),
(1703,1700,'2026-08-10','2026-08-10 20:00:00','2026-08-10 21:00:00',50,1701),
(1701,1701,'2026-08-10','2026-08-10 10:00:00','2026-08-10 18:00:00',0,1701);
INSERT INTO OrderTransaction (TransactionID, ComputerID, ShopID, SaleDate, TransactionStatusID, OtherAmountDiscount, ServiceCharge, SessionID, CloseComputerID) VALUES
(1700,1700,1700,'2026-08-10',2,0,30.25,1701,1700),(1701,1700,1700,'2026-08-10',2,0,50,1701,1700),
(1702,1701,1700,'2026-08-10',2,0,0,1701,1701),(1703,1700,1700,'2026-08-10',2,30,0,1702,1700);
INSERT INTO OrderDetail (OrderDetailID, TransactionID, ComputerID, ProductID, OrderStatusID, Amount, Price, TotalRetailPrice) VALUES
(1,1700,1700,1700,1,1,1000,1000),(2,1700,1700,1701,1,1,800,800),(3,1700,1700,1702,1,1,200,200),(1,1701,1700,1701,1,1,800,800),
(1,1702,1701,1702,1,1,200,200),(1,1703,1700,1700,1,1,500,500),(2,1703,1700,1701,1,1,400,400),(3,1703,1700,1702,1,1,200,200);
INSERT INTO OrderDiscountDetail (TransactionID, ComputerID, OrderDetailID, FoodID, TotalPrice, SalePrice, CouponDiscount, OtherPercentDiscount,
  VoucherDiscount, PricePromotionDiscount, EachProductOtherDiscount) VALUES
(1700,1700,1,1700,1000,840,50,60,40,0,10),(1700,1700,2,1701,800,660,50,60,0,20,10),(1700,1700,3,1702,200,90,50,0,40,20,0),
(1701,1700,1,1701,800,800,0,0,0,0,0),(1702,1701,1,1702,200,200,0,0,0,0,0),
(1703,1700,1,1700,500,420,80,0,0,0,0),(1703,1700,2,1701,400,280,0,120,0,0,0),(1703,1700,3,1702,200,200,0,0,0,0,0);
INSERT INTO PayDetail (PayDetailID, TransactionID, ComputerID, PayTypeID, Amount) VALUES
(1,1700,1700,1,1620.25),(1,1701,1700,2,850),(1,1702,1701,1,200),(1,1703,1700,1,870);
