-- Member appointments: members 1001-1003 and two pending, commented appointments of member 1002
-- (inserted in January and March 2026, for the insert-date range). Rows the tests add through the
-- pages belong to members 1001-1003 and take the next AppointmentID/CommentID (1002, 1003, ...).
DELETE FROM MemberComment WHERE CommentID BETWEEN 1000 AND 1099 OR AppointmentID BETWEEN 1000 AND 1099;
DELETE FROM MemberAppointment WHERE AppointmentID BETWEEN 1000 AND 1099 OR MemberID BETWEEN 1000 AND 1099;
DELETE FROM Members WHERE MemberID BETWEEN 1000 AND 1099;
INSERT INTO Members (MemberID, MemberCode, MemberFirstName, MemberLastName, MemberTelephone) VALUES
(1001,'TEN-1001','Pranee','Sipsuk-Ten','02-610-1001'),(1002,'TEN-1002','Kanda','Sipsuk-Ten','02-610-1002'),
(1003,'TEN-2003','Malee','Sipsuk-Ten','02-610-2003');
INSERT INTO MemberAppointment (AppointmentID, MemberID, FirstName, LastName, Telephone, AppointDate, Note, Status, InsertDate, InputBy) VALUES
(1000,1002,'Kanda','Sipsuk-Ten','081-610-0101','2026-02-01 10:30:00','Facial',0,'2026-01-10 09:00:00',3),
(1001,1002,'Kanda','Sipsuk-Ten','081-610-0303','2026-04-02 14:00:00','Massage',0,'2026-03-10 16:00:00',3);
INSERT INTO MemberComment (CommentID, AppointmentID, Comment, CommentDate, InputBy) VALUES
(1000,1000,'Asked for a female therapist','2026-01-11 10:00:00',3),(1001,1000,'Confirmed by phone','2026-01-12 11:15:00',3),
(1002,1001,'Wants the late slot','2026-03-11 12:00:00',3);
ALTER TABLE MemberAppointment AUTO_INCREMENT = 1002;
ALTER TABLE MemberComment AUTO_INCREMENT = 1003;
