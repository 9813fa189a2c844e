-- A vendor with no mobile number (the column left to its default).
DELETE FROM Vendors WHERE VendorID BETWEEN 1400 AND 1499;
INSERT INTO Vendors (VendorID, VendorName, VendorAddress1, VendorCity, VendorProvince, VendorTelephone) VALUES
(1400,'Bare Linen','8 Rama IV Rd','Pathum Wan',1,'02-555-1400');
