-- Eight more member smart cards (so that "Show all" runs to a second page), a deleted one, and a
-- prepaid card stored with MemberID 0.
DELETE FROM Members WHERE MemberID BETWEEN 1500 AND 1599;
DELETE FROM SmartCardInfo WHERE CardID BETWEEN 1500 AND 1599;
DELETE FROM SmartCardHistory WHERE CardID BETWEEN 1500 AND 1599;
DELETE FROM PrepaidCardInfo WHERE CardID BETWEEN 1500 AND 1599;
DELETE FROM PrepaidCardHistory WHERE CardID BETWEEN 1500 AND 1599;
INSERT INTO Members (MemberID, MemberCode, MemberFirstName, MemberLastName, MemberTelephone, MemberMobile)
SELECT seq, CONCAT('M-', seq), 'Card', CONCAT('Holder', seq), CONCAT('02-715-', seq), CONCAT('081-715-', seq) FROM seq_1500_to_1508;
INSERT INTO SmartCardInfo (CardID, ProductLevelID, MemberID, CurrentAmountMoney, Deleted)
SELECT seq, 700, seq, 100 * (seq - 1499), seq = 1508 FROM seq_1500_to_1508;
INSERT INTO SmartCardHistory (CardID, ProductLevelID, InsertProductLevelID, Amount, HistoryDateTime, StaffID)
SELECT seq, 700, 700, 100 * (seq - 1499), '2026-05-01 10:00', 700 FROM seq_1500_to_1508;
INSERT INTO PrepaidCardInfo (CardID, CardNo, PayTypeID, ProductLevelID, MemberID, CurrentAmountMoney) VALUES (1500,'PP-1500',9,700,0,450);
INSERT INTO PrepaidCardHistory (CardID, PayTypeID, ProductLevelID, InsertProductLevelID, Amount, HistoryDateTime, StaffID) VALUES
(1500,9,700,700,450,'2026-05-02 10:00',700);
