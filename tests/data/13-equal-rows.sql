-- Rows that are equal in every column a page selects. Shop 1300; sale 1300 (RC062026/1300) has two equal
-- lines paid by two equal card payments; 1301 (smart card) and 1302 (prepaid card) each have two equal lines; the
-- no-member cards 1300 of each kind have two equal top-ups on one day by one staff.
DELETE FROM ProductLevel WHERE ProductLevelID BETWEEN 1300 AND 1399;
DELETE FROM Products WHERE ProductID BETWEEN 1300 AND 1399;
DELETE FROM Staffs WHERE StaffID BETWEEN 1300 AND 1399;
DELETE FROM BankName WHERE BankNameID BETWEEN 1300 AND 1399;
DELETE FROM CreditCardType WHERE CCTypeID BETWEEN 1300 AND 1399;
DELETE FROM OrderTransaction WHERE TransactionID BETWEEN 1300 AND 1399;
DELETE FROM OrderDetail WHERE TransactionID BETWEEN 1300 AND 1399;
DELETE FROM OrderDiscountDetail WHERE TransactionID BETWEEN 1300 AND 1399;
DELETE FROM PayDetail WHERE TransactionID BETWEEN 1300 AND 1399;
DELETE FROM SmartCardInfo WHERE CardID BETWEEN 1300 AND 1399;
DELETE FROM SmartCardHistory WHERE CardID BETWEEN 1300 AND 1399;
DELETE FROM PrepaidCardInfo WHERE CardID BETWEEN 1300 AND 1399;
DELETE FROM PrepaidCardHistory WHERE CardID BETWEEN 1300 AND 1399;
INSERT INTO ProductLevel (ProductLevelID, ProductLevelName, IsShop) VALUES (1300,'Lotus Spa Silom',1);
INSERT INTO Products (ProductID, ProductName) VALUES (1300,'Hot Oil 60 min');
INSERT INTO Staffs (StaffID, StaffFirstName, StaffLastName) VALUES (1300,'Ploy','Kaew');
INSERT INTO BankName (BankNameID, BankName) VALUES (1300,'Twin Bank');
INSERT INTO CreditCardType (CCTypeID, CreditCardType) VALUES (1300,'Twin Card');
INSERT INTO OrderTransaction (TransactionID, ComputerID, ShopID, SaleDate, TransactionStatusID, DocType, ReceiptYear, ReceiptMonth, ReceiptID) VALUES
(1300,1,1300,'2026-06-02',2,8,2026,6,1300),(1301,1,1300,'2026-06-03',2,8,2026,6,1301),(1302,1,1300,'2026-06-04',2,8,2026,6,1302);
INSERT INTO OrderDetail (OrderDetailID, TransactionID, ComputerID, ProductID, OrderStatusID, Amount, Price, TotalRetailPrice) VALUES
(1,1300,1,1300,1,1,750,750),(2,1300,1,1300,1,1,750,750),(1,1301,1,1300,1,1,225,225),(2,1301,1,1300,1,1,225,225),
(1,1302,1,1300,1,1,375,375),(2,1302,1,1300,1,1,375,375);
INSERT INTO OrderDiscountDetail (TransactionID, ComputerID, OrderDetailID, FoodID, TotalPrice, SalePrice) VALUES
(1300,1,1,1300,750,750),(1300,1,2,1300,750,750),(1301,1,1,1300,225,225),(1301,1,2,1300,225,225),
(1302,1,1,1300,375,375),(1302,1,2,1300,375,375);
INSERT INTO PayDetail (PayDetailID, TransactionID, ComputerID, PayTypeID, Amount, CreditCardType, BankName) VALUES
(1,1300,1,2,750,1300,1300),(2,1300,1,2,750,1300,1300),(1,1301,1,3,450,0,0),(1,1302,1,9,750,0,0);
INSERT INTO SmartCardInfo (CardID, ProductLevelID, MemberID, CurrentAmountMoney) VALUES (1300,1300,-1,150);
INSERT INTO SmartCardHistory (CardID, ProductLevelID, InsertProductLevelID, Amount, HistoryDateTime, TransactionID, ComputerID, StaffID) VALUES
(1300,1300,1300,300,'2026-06-01 10:00',0,0,1300),(1300,1300,1300,300,'2026-06-01 16:00',0,0,1300),
(1300,1300,1300,-450,'2026-06-03 11:00',1301,1,1300);
INSERT INTO PrepaidCardInfo (CardID, CardNo, PayTypeID, ProductLevelID, MemberID, CurrentAmountMoney) VALUES (1300,'PP-1300',9,1300,-1,50);
INSERT INTO PrepaidCardHistory (CardID, PayTypeID, ProductLevelID, InsertProductLevelID, Amount, HistoryDateTime, TransactionID, ComputerID, StaffID) VALUES
(1300,9,1300,1300,400,'2026-06-01 10:00',0,0,1300),(1300,9,1300,1300,400,'2026-06-01 16:00',0,0,1300),
(1300,9,1300,1300,-750,'2026-06-04 11:00',1302,1,1300);
