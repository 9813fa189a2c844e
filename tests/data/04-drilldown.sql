-- Drill-down pages: two shops, sales paid in cash, by credit card, smart card and prepaid card, and
-- one member and one non-member card of each kind with their histories.
DELETE FROM ProductLevel WHERE ProductLevelID BETWEEN 400 AND 499;
DELETE FROM Products WHERE ProductID BETWEEN 400 AND 499;
DELETE FROM Staffs WHERE StaffID BETWEEN 400 AND 499;
DELETE FROM Members WHERE MemberID BETWEEN 400 AND 499;
DELETE FROM BankName WHERE BankNameID BETWEEN 400 AND 499;
DELETE FROM CreditCardType WHERE CCTypeID BETWEEN 400 AND 499;
DELETE FROM OrderTransaction WHERE TransactionID BETWEEN 400 AND 499;
DELETE FROM OrderDetail WHERE TransactionID BETWEEN 400 AND 499;
DELETE FROM OrderDiscountDetail WHERE TransactionID BETWEEN 400 AND 499;
DELETE FROM PayDetail WHERE TransactionID BETWEEN 400 AND 499;
DELETE FROM SmartCardInfo WHERE CardID BETWEEN 400 AND 499;
DELETE FROM SmartCardHistory WHERE CardID BETWEEN 400 AND 499;
DELETE FROM PrepaidCardInfo WHERE CardID BETWEEN 400 AND 499;
DELETE FROM PrepaidCardHistory WHERE CardID BETWEEN 400 AND 499;
INSERT INTO ProductLevel (ProductLevelID, ProductLevelName, IsShop) VALUES (400,'Spa Silom',1),(401,'Spa Sathorn',1);
INSERT INTO Products (ProductID, ProductName) VALUES (400,'Hot Stone 90 min'),(401,'Foot Scrub'),(402,'Facial'),(403,'Body Wrap');
INSERT INTO Staffs (StaffID, StaffFirstName, StaffLastName) VALUES (400,'Nok','Sri'),(401,'Pim','Dao');
INSERT INTO Members (MemberID, MemberCode, MemberFirstName, MemberLastName) VALUES (400,'M400','Mali','Wong'),(401,'M401','Somchai','Jai');
INSERT INTO BankName (BankNameID, BankName) VALUES (400,'Lotus Bank');
INSERT INTO CreditCardType (CCTypeID, CreditCardType) VALUES (400,'Visa Gold'),(401,'JCB Plus');
-- Receipt numbers: RC, month, year, /, the ReceiptID (= TransactionID). 402, 404: smart card; 403, 405: prepaid card.
INSERT INTO OrderTransaction (TransactionID, ComputerID, ShopID, SaleDate, TransactionStatusID, DocType, ReceiptYear, ReceiptMonth, ReceiptID, OtherAmountDiscount) VALUES
(400,1,400,'2026-04-02',2,8,2026,4,400,50),(401,1,401,'2026-04-03',2,8,2026,4,401,0),(402,1,400,'2026-04-05',2,8,2026,4,402,100),
(403,1,401,'2026-04-07',2,8,2026,4,403,80),(404,1,400,'2026-04-06',2,8,2026,4,404,0),(405,1,401,'2026-04-09',2,8,2026,4,405,0),
(406,1,401,'2026-04-08',2,8,2026,4,406,0);
INSERT INTO OrderDetail (OrderDetailID, TransactionID, ComputerID, ProductID, Amount, Price, TotalRetailPrice) VALUES
(1,400,1,400,1,1800,1800),(2,400,1,401,2,200,400),(1,401,1,402,1,900,900),(1,402,1,403,1,1500,1500),(2,402,1,401,1,200,200),
(1,403,1,402,2,900,1800),(1,404,1,401,1,200,200),(1,405,1,402,1,900,900),(1,406,1,403,1,1250,1250);
INSERT INTO OrderDiscountDetail (TransactionID, ComputerID, OrderDetailID, FoodID, TotalPrice, SalePrice, MemberDiscount) VALUES
(400,1,1,400,1800,1620,180),(400,1,2,401,400,400,0),(401,1,1,402,900,900,0),(402,1,1,403,1500,1500,0),(402,1,2,401,200,200,0),
(403,1,1,402,1800,1800,0),(404,1,1,401,200,200,0),(405,1,1,402,900,900,0),(406,1,1,403,1250,1250,0);
INSERT INTO PayDetail (PayDetailID, TransactionID, ComputerID, PayTypeID, Amount, CreditCardType, BankName) VALUES
(1,400,1,1,1000,0,0),(2,400,1,2,970,400,400),(1,401,1,2,900,401,400),(1,402,1,3,1600,0,0),(1,403,1,9,1720,0,0),
(1,404,1,3,200,0,0),(1,405,1,9,900,0,0),(1,406,1,2,1250,400,400);
-- Card 400 of each kind belongs to member 400 (smart) or 401 (prepaid); card 401 has no member (MemberID -1).
INSERT INTO SmartCardInfo (CardID, ProductLevelID, MemberID, CurrentAmountMoney, ExpireDate) VALUES
(400,400,400,3400,'2027-04-01'),(401,400,-1,800,NULL);
INSERT INTO SmartCardHistory (CardID, ProductLevelID, InsertProductLevelID, Amount, HistoryDateTime, TransactionID, ComputerID, StaffID) VALUES
(400,400,400,5000,'2026-04-01 10:00:00',0,0,400),(400,400,400,-1600,'2026-04-05 11:00:00',402,1,401),
(401,400,400,1000,'2026-04-02 09:00:00',0,0,400),(401,400,400,-200,'2026-04-06 15:00:00',404,1,400);
INSERT INTO PrepaidCardInfo (CardID, CardNo, PayTypeID, ProductLevelID, MemberID, CurrentAmountMoney, ExpireDate) VALUES
(400,'P-0400',9,401,401,1280,'2027-06-30'),(401,'P-0401',9,401,-1,100,NULL);
INSERT INTO PrepaidCardHistory (CardID, PayTypeID, ProductLevelID, InsertProductLevelID, Amount, HistoryDateTime, TransactionID, ComputerID, StaffID) VALUES
(400,9,401,401,3000,'2026-04-02 12:00:00',0,0,401),(400,9,401,401,-1720,'2026-04-07 13:00:00',403,1,401),
(401,9,401,401,1000,'2026-04-03 10:00:00',0,0,400),(401,9,401,401,-900,'2026-04-09 16:00:00',405,1,400);
