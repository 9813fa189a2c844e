-- PayType, CreditCard, MoneyCoupon: two shops, card/smart/prepaid/cash/coupon payments
-- from 1 to 10 April 2026, two banks and two card types.
DELETE FROM ProductLevel WHERE ProductLevelID BETWEEN 500 AND 599;
DELETE FROM BankName WHERE BankNameID BETWEEN 500 AND 599;
DELETE FROM CreditCardType WHERE CCTypeID BETWEEN 500 AND 599;
DELETE FROM OrderTransaction WHERE TransactionID BETWEEN 500 AND 599;
DELETE FROM PayDetail WHERE TransactionID BETWEEN 500 AND 599;
INSERT INTO ProductLevel (ProductLevelID, ProductLevelName, IsShop) VALUES (500,'Lotus Spa Silom',1),(501,'Lotus Spa Riverside',1);
INSERT INTO BankName (BankNameID, BankName) VALUES (500,'Thanachart Bank'),(501,'UOB Thai');
INSERT INTO CreditCardType (CCTypeID, CreditCardType) VALUES (500,'Diners Club'),(501,'UnionPay');
INSERT INTO OrderTransaction (TransactionID, ComputerID, ShopID, SaleDate, TransactionStatusID, DocType, ReceiptYear, ReceiptMonth, ReceiptID) VALUES
(500,1,500,'2026-04-01',2,8,2026,4,500),(501,1,500,'2026-04-02',2,8,2026,4,501),(502,1,500,'2026-04-05',2,8,2026,4,502),
(503,1,500,'2026-04-02',2,8,2026,4,503),(504,1,500,'2026-04-10',2,8,2026,4,504),
(510,1,501,'2026-04-02',2,8,2026,4,510),(511,1,501,'2026-04-10',2,8,2026,4,511);
INSERT INTO PayDetail (PayDetailID, TransactionID, ComputerID, PayTypeID, Amount, CreditCardNo, ExpireMonth, ExpireYear, CreditCardType, BankName, PaidByName) VALUES
(500,500,1,2,1000,'3600-0000-0001',5,2028,500,500,NULL),(501,500,1,1,200,NULL,NULL,NULL,0,0,NULL),
(502,501,1,2,500.5,'6200-0000-0002',7,2027,501,501,NULL),(503,501,1,3,300,NULL,NULL,NULL,0,0,NULL),
(504,502,1,9,250,NULL,NULL,NULL,0,0,NULL),(505,502,1,2,1200,'3600-0000-0003',1,2029,500,501,NULL),
(506,503,1,7,150,NULL,NULL,NULL,0,0,'Somchai Rakdee'),(507,504,1,7,75,NULL,NULL,NULL,0,0,'Somchai Rakdee'),
(510,510,1,2,2000,'3600-0000-0010',3,2028,500,500,NULL),(511,510,1,3,450,NULL,NULL,NULL,0,0,NULL),
(512,511,1,7,400,NULL,NULL,NULL,0,0,'Malee Srisuk'),(513,511,1,9,100,NULL,NULL,NULL,0,0,NULL);
