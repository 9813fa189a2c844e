-- Receipt and vendor pages: one vendor, one sale with two items, two payments and a member discount.
DELETE FROM Vendors WHERE VendorID BETWEEN 300 AND 399;
DELETE FROM Products WHERE ProductID BETWEEN 300 AND 399;
DELETE FROM OrderTransaction WHERE TransactionID BETWEEN 300 AND 399;
DELETE FROM OrderDetail WHERE TransactionID BETWEEN 300 AND 399;
DELETE FROM OrderDiscountDetail WHERE TransactionID BETWEEN 300 AND 399;
DELETE FROM PayDetail WHERE TransactionID BETWEEN 300 AND 399;
INSERT INTO Vendors (VendorID, VendorName, VendorFirstName, VendorLastName, VendorAddress1, VendorAddress2, VendorCity,
  VendorZipCode, VendorProvince, VendorTelephone, VendorMobile) VALUES
(300,'Lotus Oils Co.','Anong','Suk','12 Sukhumvit Rd','Soi 4','Khlong Toei','10110',1,'02-555-0101','081-555-0101'),
(301,'Herbal Supply','Chai','Dee','9 Nimman Rd','','Mueang','50200',2,'053-555-0202','089-555-0202');
INSERT INTO Products (ProductID, ProductName) VALUES (300,'Thai Massage 60 min'),(301,'Aroma Oil');
INSERT INTO OrderTransaction (TransactionID, ComputerID, ShopID, SaleDate, TransactionStatusID, DocType, ReceiptYear, ReceiptMonth, ReceiptID, OtherAmountDiscount) VALUES
(300,1,300,'2026-03-10',2,8,2026,3,17,0);
INSERT INTO OrderDetail (OrderDetailID, TransactionID, ComputerID, ProductID, Amount, Price, TotalRetailPrice) VALUES
(1,300,1,300,1,1200,1200),(2,300,1,301,2,150,300);
INSERT INTO OrderDiscountDetail (TransactionID, ComputerID, OrderDetailID, FoodID, SaleDate, TotalPrice, SalePrice, MemberDiscount) VALUES
(300,1,1,300,'2026-03-10',1200,1100,100),(300,1,2,301,'2026-03-10',300,300,0);
INSERT INTO PayDetail (PayDetailID, TransactionID, ComputerID, PayTypeID, Amount) VALUES (1,300,1,1,400),(2,300,1,2,1000);
