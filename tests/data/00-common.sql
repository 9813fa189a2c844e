-- Test data shared by every page: pay types, the sales receipt's document type, provinces.
-- Each other file holds the data of one group of tests, with IDs in its own range (file NN: NN00 to NN99) and
-- starts by deleting that range, so that it can be loaded again into a running database.
DELETE FROM PayType; DELETE FROM DocumentType WHERE DocumentTypeID IN (1, 2, 8); DELETE FROM Provinces;
INSERT INTO PayType (TypeID, PayType) VALUES
(1,'Cash'),(2,'Credit Card'),(3,'Smart Card'),(4,'Cheque'),(5,'Transfer'),(6,'Voucher'),(7,'Money Coupon'),(8,'Other'),(9,'Prepaid Card');
INSERT INTO DocumentType (DocumentTypeID, LangID, ComputerID, DocumentTypeHeader) VALUES (1,1,0,'PO'),(2,1,0,'GR'),(8,1,0,'RC');
INSERT INTO Provinces (ProvinceID, LangID, ProvinceName) VALUES (1,1,'Krung Thep'),(1,2,'Bangkok'),(2,2,'Chiang Mai');
