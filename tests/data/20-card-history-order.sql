-- Member and no-member cards of each kind whose histories are stored out of date order (across a month
-- end, so that day-of-month text order is wrong too), with two equal top-ups of a member's card on one day. Shop
-- 2000 is left out of ProductLevel, so that no shop report lists these rows.
DELETE FROM Members WHERE MemberID BETWEEN 2000 AND 2099;
DELETE FROM Staffs WHERE StaffID BETWEEN 2000 AND 2099;
DELETE FROM SmartCardInfo WHERE CardID BETWEEN 2000 AND 2099;
DELETE FROM SmartCardHistory WHERE CardID BETWEEN 2000 AND 2099;
DELETE FROM PrepaidCardInfo WHERE CardID BETWEEN 2000 AND 2099;
DELETE FROM PrepaidCardHistory WHERE CardID BETWEEN 2000 AND 2099;
INSERT INTO Members (MemberID, MemberCode, MemberFirstName, MemberLastName) VALUES (2000,'M2000','Suda','Rak');
INSERT INTO Staffs (StaffID, StaffFirstName, StaffLastName) VALUES (2000,'Kaew','Ta'),(2001,'Dao','Fah');
INSERT INTO SmartCardInfo (CardID, ProductLevelID, MemberID, CurrentAmountMoney) VALUES (2000,2000,2000,1600),(2001,2000,-1,300);
INSERT INTO SmartCardHistory (CardID, ProductLevelID, InsertProductLevelID, Amount, HistoryDateTime, StaffID) VALUES
(2000,2000,2000,500,'2026-03-15 09:00',2001),(2000,2000,2000,-300,'2026-03-12 11:00',2000),(2000,2000,2000,200,'2026-03-10 10:00',2000),
(2000,2000,2000,200,'2026-03-10 15:00',2000),(2000,2000,2000,1000,'2026-02-28 10:00',2001),
(2001,2000,2000,-100,'2026-03-05 10:00',2000),(2001,2000,2000,400,'2026-02-28 10:00',2000);
INSERT INTO PrepaidCardInfo (CardID, CardNo, PayTypeID, ProductLevelID, MemberID, CurrentAmountMoney) VALUES
(2000,'PP-2000',9,2000,2000,1600),(2001,'PP-2001',9,2000,-1,300);
INSERT INTO PrepaidCardHistory (CardID, PayTypeID, ProductLevelID, InsertProductLevelID, Amount, HistoryDateTime, StaffID)
SELECT CardID, 9, ProductLevelID, InsertProductLevelID, Amount, HistoryDateTime, StaffID FROM SmartCardHistory WHERE CardID BETWEEN 2000 AND 2099;
