-- Sales reports: two shops; on 14/04/2026 two till sessions of shop 600 and one of shop 601;
-- products in two groups/three departments of shop 600, discounts, a service charge, opening floats;
-- open-price items (ProductID 0) on three dates.
DELETE FROM ProductLevel WHERE ProductLevelID BETWEEN 600 AND 699;
DELETE FROM ProductGroup WHERE ProductGroupID BETWEEN 600 AND 699;
DELETE FROM ProductDept WHERE ProductDeptID BETWEEN 600 AND 699;
DELETE FROM Products WHERE ProductID BETWEEN 600 AND 699;
DELETE FROM Staffs WHERE StaffID BETWEEN 600 AND 699;
DELETE FROM ComputerName WHERE ComputerID BETWEEN 600 AND 699;
DELETE FROM ComputerAccess WHERE ComputerID BETWEEN 600 AND 699;
DELETE FROM Session WHERE SessionID BETWEEN 600 AND 699;
DELETE FROM OrderTransaction WHERE TransactionID BETWEEN 600 AND 699;
DELETE FROM OrderDetail WHERE TransactionID BETWEEN 600 AND 699;
DELETE FROM OrderDiscountDetail WHERE TransactionID BETWEEN 600 AND 699;
DELETE FROM PayDetail WHERE TransactionID BETWEEN 600 AND 699;
INSERT INTO ProductLevel (ProductLevelID, ProductLevelName, IsShop) VALUES (600,'Siam Spa',1),(601,'Lanna Spa',1);
INSERT INTO ProductGroup (ProductGroupID, ProductGroupName, ProductLevelID, PrintDeptForSession) VALUES
(600,'Massage',600,1),(601,'Retail',600,0),(602,'Foot Care',601,0);
INSERT INTO ProductDept (ProductDeptID, ProductDeptName, ProductGroupID) VALUES
(600,'Thai Massage',600),(601,'Oil Massage',600),(602,'Oils',601),(603,'Reflexology',602);
INSERT INTO Products (ProductID, ProductName, ProductDeptID) VALUES
(600,'Thai Massage 60',600),(601,'Aroma Massage 90',601),(602,'Lavender Oil',602),(603,'Foot Massage 45',603);
INSERT INTO Staffs (StaffID, StaffFirstName, StaffLastName) VALUES (600,'Nok','Chan'),(601,'Mali','Srisuk');
INSERT INTO ComputerName (ComputerID, ComputerName) VALUES (600,'Till 1'),(601,'Till 2');
INSERT INTO ComputerAccess (ComputerID, ProductLevelID) VALUES (600,600),(601,601);
INSERT INTO Session (SessionID, ComputerID, SessionDate, OpenSessionDateTime, CloseSessionDateTime, OpenSessionAmount, CloseStaffID) VALUES
(600,600,'2026-04-14','2026-04-14 09:00:00','2026-04-14 13:00:00',500,600),
(601,600,'2026-04-14','2026-04-14 13:00:00','2026-04-14 20:00:00',0,601),
(602,601,'2026-04-14','2026-04-14 10:00:00','2026-04-14 18:00:00',200,601);
INSERT INTO OrderTransaction (TransactionID, ComputerID, ShopID, SaleDate, OpenTime, TransactionStatusID, OtherAmountDiscount, ServiceCharge, SessionID, CloseComputerID) VALUES
(600,600,600,'2026-04-14','2026-04-14 10:00:00',2,50,40,600,600),
(601,600,600,'2026-04-14','2026-04-14 11:00:00',2,0,0,600,600),
(602,600,600,'2026-04-14','2026-04-14 15:00:00',2,0,0,601,600),
(603,600,600,'2026-04-14','2026-04-14 16:00:00',2,0,0,0,0),
(604,601,601,'2026-04-20','2026-04-20 12:00:00',2,0,0,0,0),
(605,600,600,'2026-05-02','2026-05-02 12:00:00',2,0,0,0,0),
(606,601,601,'2026-04-14','2026-04-14 11:00:00',2,0,0,602,601),
(607,600,600,'2026-05-02','2026-05-02 13:00:00',2,0,0,0,0);
INSERT INTO OrderDetail (OrderDetailID, TransactionID, ComputerID, ProductID, OrderStatusID, Amount, Price, TotalRetailPrice, OtherFoodName, OrderStaffID) VALUES
(1,600,600,600,1,1,800,800,NULL,600),(2,600,600,602,1,2,150,300,NULL,600),
(1,601,600,601,1,1,1200,1200,NULL,600),
(1,602,600,600,1,2,800,1600,NULL,601),
(1,603,600,0,1,2,50,100,'Herbal Tea',600),(2,603,600,0,3,1,70,70,'Herbal Tonic',600),
(1,604,601,0,1,1,60,60,'Ginger Tea',601),
(1,605,600,0,1,1,250,250,'Herbal Scrub',600),
(1,606,601,603,1,1,500,500,NULL,601),
(1,607,600,602,1,1,150,150,NULL,600);
INSERT INTO OrderDiscountDetail (TransactionID, ComputerID, OrderDetailID, FoodID, SaleDate, TotalPrice, SalePrice, MemberDiscount, StaffDiscount) VALUES
(600,600,1,600,'2026-04-14',800,700,100,0),(600,600,2,602,'2026-04-14',300,300,0,0),
(601,600,1,601,'2026-04-14',1200,1080,0,120),
(602,600,1,600,'2026-04-14',1600,1600,0,0),
(606,601,1,603,'2026-04-14',500,450,50,0),
(607,600,1,602,'2026-05-02',150,150,0,0);
INSERT INTO PayDetail (PayDetailID, TransactionID, ComputerID, PayTypeID, Amount) VALUES
(1,600,600,1,990),(1,601,600,2,1080),(1,602,600,1,1600),(1,606,601,1,450),(1,607,600,1,150);
