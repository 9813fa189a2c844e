-- Card reports: two shops, two members, smart and prepaid cards (member and non-member), top-ups,
-- deductions and sale deductions in and out of March 2026.
DELETE FROM ProductLevel WHERE ProductLevelID BETWEEN 700 AND 799;
DELETE FROM Members WHERE MemberID BETWEEN 700 AND 799;
DELETE FROM Staffs WHERE StaffID BETWEEN 700 AND 799;
DELETE FROM SmartCardInfo WHERE CardID BETWEEN 700 AND 799;
DELETE FROM SmartCardHistory WHERE CardID BETWEEN 700 AND 799;
DELETE FROM PrepaidCardInfo WHERE CardID BETWEEN 700 AND 799;
DELETE FROM PrepaidCardHistory WHERE CardID BETWEEN 700 AND 799;
INSERT INTO ProductLevel (ProductLevelID, ProductLevelName, IsShop) VALUES (700,'Orchid Spa Ari',1),(701,'Orchid Spa Thonglor',1);
INSERT INTO Members (MemberID, MemberCode, MemberFirstName, MemberLastName, MemberTelephone, MemberMobile) VALUES
(700,'M-700','Ratree','Chanta','02-700-0001','081-700-0001'),(701,'M-701','Wichai','Boonmee','02-700-0002','081-700-0002');
INSERT INTO Staffs (StaffID, StaffFirstName, StaffLastName) VALUES (700,'Nid','Desk');
INSERT INTO SmartCardInfo (CardID, ProductLevelID, MemberID, CurrentAmountMoney, ExpireDate, CreateDate) VALUES
(700,700,700,1500,'2027-06-30','2026-03-05'),(701,701,701,1750,'2027-03-31','2026-03-10'),(702,700,0,300,'2027-03-31','2026-03-08');
INSERT INTO SmartCardHistory (CardID, ProductLevelID, InsertProductLevelID, Amount, HistoryDateTime, TransactionID, ComputerID, StaffID) VALUES
(700,700,700,1000,'2026-03-05 10:00',0,0,700),(700,700,700,-500,'2026-03-12 11:00',0,0,700),
(700,700,700,-200,'2026-03-15 12:00',700,1,700),(700,700,700,1000,'2026-03-20 13:00',0,0,700),
(701,701,701,2000,'2026-03-10 10:00',0,0,700),(701,701,701,-250,'2026-04-02 10:00',0,0,700),
(702,700,701,300,'2026-03-08 15:00',0,0,700);
INSERT INTO PrepaidCardInfo (CardID, CardNo, PayTypeID, ProductLevelID, MemberID, CurrentAmountMoney, ExpireDate, CreateDate) VALUES
(700,'P-700',9,700,700,850,'2027-01-31','2026-03-03'),(701,'P-701',9,700,-1,450,NULL,'2026-03-18'),
(702,'P-702',9,701,701,1200,'2027-02-28','2026-02-10');
INSERT INTO PrepaidCardHistory (CardID, PayTypeID, ProductLevelID, InsertProductLevelID, Amount, HistoryDateTime, TransactionID, ComputerID, StaffID) VALUES
(700,9,700,700,1000,'2026-03-03 10:00',0,0,700),(700,9,700,700,-100,'2026-03-09 10:00',701,1,700),
(700,9,700,700,-50,'2026-03-25 10:00',0,0,700),(701,9,700,700,450,'2026-03-18 10:00',0,0,700),
(702,9,701,701,1200,'2026-02-10 10:00',0,0,700);
