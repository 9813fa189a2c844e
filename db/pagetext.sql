-- English page captions (LangID 2) for the PageText table: rows read by position (TextID order) through DefaultText.GetText(pageID, LangID, conn).
-- Rows marked "(unused)" are read by no page; they only keep the TextIDs of a page ID gapless.
-- Captions avoid single quotes, backslashes and HTML characters: some are shown in alert('...'), some straight in HTML.

-- 100: CardDetail2.aspx.vb, carddetail.aspx.vb, OrderDetail11.aspx.vb, orderdetail.aspx.vb, Prepaid.aspx.vb
-- Row 21 is a quantity header in orderdetail/OrderDetail11 (od.Amount) and the money Amount1 header in the two card
--   history pages: "Amount" covers both.
-- Row 20 closes carddetail (running total), CardDetail2 (the card current balance) and orderdetail (sum): "Total".
-- Card history grids (carddetail, CardDetail2): col0 row 11 Transactionid1, col1 row 16 HistoryDateTime,
--   col2 row 13 StaffName, col3 row 21 Amount1, col4 row 9 Total (running balance).
INSERT INTO PageText (PageID, LangID, TextID, TextParamValue) VALUES
(100,2,0,'Total'),            -- Prepaid: total row, CardNo column
(100,2,1,'Show all'),         -- Prepaid: RadioButton1
(100,2,2,'Search'),           -- Prepaid: RadioButton2 and btnShow
(100,2,3,'Name'),             -- Prepaid: Label1 and grid col2 (full name); card history pages: Label7 (holder name)
(100,2,4,'Mobile'),           -- Prepaid: Label2 (beside the mobile box), grid col3 (MemberMobile)
(100,2,5,'Phone'),            -- Prepaid: Label3, grid col0
(100,2,6,'Last name'),        -- Prepaid: Label4 (beside the last-name box)
(100,2,7,'Member code'),      -- Prepaid: Label5, grid col4
(100,2,8,'Card no'),          -- Prepaid: Label6, grid col1; card history pages: Label3 (card number)
(100,2,9,'Balance'),          -- Prepaid: grid col5 (CurrentAmountMoney); card history pages: grid col4 (running total)
(100,2,10,'Expiry date'),     -- Prepaid: grid col6; card history pages: Label5 (expiry)
(100,2,11,'Receipt no'),      -- card history pages: grid col0; orderdetail/OrderDetail11: Label1 before the receipt number
(100,2,12,'Top-up'),          -- card history pages: receipt cell of a history row with no sale (TransactionID or ComputerID 0)
(100,2,13,'Staff'),           -- card history pages: grid col2
(100,2,14,'(unused)'),
(100,2,15,'Price'),           -- orderdetail/OrderDetail11: grid col2 (SalePrice)
(100,2,16,'Date'),            -- card history pages: grid col1; orderdetail/OrderDetail11: Label2 before the sale date
(100,2,17,'Find'),            -- Prepaid: btnSubmit1 (runs the search)
(100,2,18,'(unused)'),
(100,2,19,'(unused)'),
(100,2,20,'Total'),           -- orderdetail/OrderDetail11: total row; card history pages: closing row
(100,2,21,'Amount'),          -- orderdetail/OrderDetail11: grid col1 (quantity); card history pages: grid col3 (Amount1)
(100,2,22,'Product');         -- orderdetail/OrderDetail11: grid col0

-- 101: CreditCard.aspx.vb, Transaction2.aspx.vb, reportBankDetail.aspx.vb
-- CreditCard compares the selected text of its bank and card-type lists with rows 5 and 16, so these two captions
--   must differ from each other and from every bank name and card type.
-- Transaction2 grid: col0 row 12 ProductName, col1 row 13 Amount (quantity), col2 row 11 SalePrice.
INSERT INTO PageText (PageID, LangID, TextID, TextParamValue) VALUES
(101,2,0,'Total'),            -- CreditCard: total row (card type column); reportBankDetail: total row
(101,2,1,'Card type'),        -- CreditCard: Label4, DataGrid1 col3, DataGrid2 col0; reportBankDetail: lblCard before the card type
(101,2,2,'Date'),             -- CreditCard: Label14 (the date range; the one control set left without a label)
(101,2,3,'Bank'),             -- CreditCard: RadioButton1, DataGrid1 col4, DataGrid2 col1; reportBankDetail: lblBankName
(101,2,4,'Summary by bank'),  -- CreditCard: RadioButton2 (second bank list, summary grid)
(101,2,5,'(select)'),         -- CreditCard: first entry of the bank and card-type lists (nothing chosen)
(101,2,6,'Show'),             -- CreditCard: btnGo
(101,2,7,'Date'),             -- CreditCard: DataGrid1 col0 (saledate)
(101,2,8,'Card no'),          -- CreditCard: DataGrid1 col1
(101,2,9,'Card expiry'),      -- CreditCard: DataGrid1 col2
(101,2,10,'Amount'),          -- CreditCard: DataGrid1 col5, DataGrid2 col2; reportBankDetail: grid col1
(101,2,11,'Price'),           -- Transaction2: grid col2
(101,2,12,'Product'),         -- Transaction2: grid col0
(101,2,13,'Qty'),             -- Transaction2: grid col1
(101,2,14,'Total'),           -- Transaction2: total row
(101,2,15,'Paid by '),        -- Transaction2: put straight before the pay type name (keeps its trailing space)
(101,2,16,'All'),             -- CreditCard: second entry of the bank and card-type lists (no filter)
(101,2,17,'Please select a bank, card type or date'), -- CreditCard: alert
(101,2,18,'Invalid date'),    -- CreditCard: alert
(101,2,19,'Receipt no'),      -- Transaction2: Label1 (then replaced by the receipt number); reportBankDetail: grid col0
(101,2,20,'Discount'),        -- Transaction2: other-amount discount row
(101,2,21,'Select shop');     -- CreditCard: Label2 and the first entry of the shop list (value 999)

-- 102: Vendor1.aspx.vb
-- Grid: col0 row 8 DocumentDate, col1 row 2 VendorName, col2 row 9 ReceiptNo, col3 row 10 ProductLevelName
--   (the total caption lands there), col4 row 11 Price.
INSERT INTO PageText (PageID, LangID, TextID, TextParamValue) VALUES
(102,2,0,'Total'),            -- total row
(102,2,1,'Vendor group'),     -- Label1 (DropDownList1)
(102,2,2,'Vendor'),           -- Label2 (ListBox1) and grid col1
(102,2,3,'From'),             -- Label3 (txtSelectStart)
(102,2,4,'To'),               -- Label4 (txtSelectEnd)
(102,2,5,'Inventory'),        -- Label5 (ListBox2, stock levels)
(102,2,6,'OK'),               -- btnOK
(102,2,7,'Cancel'),           -- btnCancel
(102,2,8,'Date'),             -- grid col0
(102,2,9,'Document no'),      -- grid col2
(102,2,10,'Inventory'),       -- grid col3
(102,2,11,'Amount'),          -- grid col4
(102,2,12,'Invalid date'),    -- alert
(102,2,13,'No data found');   -- alert

-- 104: SearchOrder.aspx.vb, DetailVendor.aspx.vb
-- DetailVendor reads rows 8, 10, 15, 16 as the labels before the vendor name, address, phone and mobile.
-- SearchOrder grid: col0 row 8 VendorName, col1 row 9 VendorFirstName, col2 row 10 VendorTelephone,
--   col3 row 11 MaterialName, col4 row 12 DocumentDate1, col5 row 13 ProductPricePerUnit (col6 has no text row).
INSERT INTO PageText (PageID, LangID, TextID, TextParamValue) VALUES
(104,2,0,'OK'),               -- SearchOrder: btnOK
(104,2,1,'Clear'),            -- SearchOrder: btnCancel
(104,2,2,'By group'),         -- SearchOrder: RadioButton1
(104,2,3,'By material name'), -- SearchOrder: RadioButton2
(104,2,4,'All groups'),       -- SearchOrder: first entry of DropDownList1
(104,2,5,'All departments'),  -- SearchOrder: first entry of DropDownList2
(104,2,6,'Invalid date'),     -- SearchOrder: alert
(104,2,7,'Please select a material or enter a name'), -- SearchOrder: alert
(104,2,8,'Vendor'),           -- SearchOrder: grid col0; DetailVendor: Label1
(104,2,9,'Contact'),          -- SearchOrder: grid col1
(104,2,10,'Phone'),           -- SearchOrder: grid col2; DetailVendor: Label3
(104,2,11,'Material'),        -- SearchOrder: grid col3
(104,2,12,'Date'),            -- SearchOrder: grid col4
(104,2,13,'Price'),           -- SearchOrder: grid col5
(104,2,14,'From date'),       -- SearchOrder: Label1 (txtSelectStart)
(104,2,15,'Address'),         -- DetailVendor: label2
(104,2,16,'Mobile'),          -- DetailVendor: Label4
(104,2,17,'To date');         -- SearchOrder: Label2 (txtSelectEnd)

-- 105: otherfood1.aspx.vb
-- Row 4 is Label3 (shown only with the one-day date box) and the header of grid col4, which shows SaleDate1 so
--   that one caption fits both. Grid: col0 OtherFoodName, col1 ProductLevelName, col2 Amount, col3 StaffName,
--   col4 SaleDate1, col5 Price.
INSERT INTO PageText (PageID, LangID, TextID, TextParamValue) VALUES
(105,2,0,'OK'),               -- btnOK
(105,2,1,'Clear'),            -- btnCancel
(105,2,2,'Item name'),        -- Label1 (txtSearch) and grid col0
(105,2,3,'Shop'),             -- Label2 (ListBox1)
(105,2,4,'Date'),             -- Label3 (txtSelectDate) and grid col4
(105,2,5,'From'),             -- Label4 (txtSelectStart)
(105,2,6,'To'),               -- Label5 (txtSelectEnd)
(105,2,7,'Shop'),             -- grid col1
(105,2,8,'Qty'),              -- grid col2
(105,2,9,'Staff'),            -- grid col3
(105,2,10,'Price'),           -- grid col5
(105,2,11,'One day'),         -- RadioButton1
(105,2,12,'Date range'),      -- RadioButton2
(105,2,13,'Invalid date');    -- alert

-- 107: SearchCriteria.aspx.vb
-- Label5 (row 5) is enabled only with the date range, between the two dates. Which of Label1-4, 6-8 sits beside which
--   control is not in the code; the captions follow the controls that need one (shop, period, year of the month
--   choice, group, department, rows per page). SelectShop overwrites Label1 with the shop ID.
-- Grid: col0 ProductName, col1 Amount1 (sortable), col2 salePrice1 (sortable), col3 myPerCent.
INSERT INTO PageText (PageID, LangID, TextID, TextParamValue) VALUES
(107,2,0,'OK'),               -- btnOK
(107,2,1,'Cancel'),           -- btnCancel (does nothing)
(107,2,2,'Shop'),             -- Label1
(107,2,3,'Report by'),        -- Label2
(107,2,4,'Year'),             -- Label3
(107,2,5,'to'),               -- Label5
(107,2,6,'Group'),            -- Label6
(107,2,7,'Rows per page'),    -- Label7 (txtNumPerPage)
(107,2,8,'Department'),       -- Label8
(107,2,9,'Product'),          -- grid col0
(107,2,10,'Qty'),             -- grid col1
(107,2,11,'Sales'),           -- grid col2
(107,2,12,'Percent'),         -- grid col3
(107,2,13,'All'),             -- first entry of the group and department lists
(107,2,14,'(unused)'),
(107,2,15,'Day'),             -- RadioButton1
(107,2,16,'Month'),           -- RadioButton2
(107,2,17,'Year'),            -- RadioButton3
(107,2,18,'Date range');      -- RadioButton4

-- 108: SmartCard.aspx.vb
INSERT INTO PageText (PageID, LangID, TextID, TextParamValue) VALUES
(108,2,0,'(unused)'),
(108,2,1,'Show all'),         -- RadioButton1
(108,2,2,'Search'),           -- RadioButton2 and btnSelect
(108,2,3,'Name'),             -- Label1 and grid col2 (full name)
(108,2,4,'Mobile'),           -- Label2 (beside the mobile box), grid col3 (MemberMobile)
(108,2,5,'Phone'),            -- Label3, grid col0
(108,2,6,'Last name'),        -- Label4 (beside the last-name box)
(108,2,7,'Member code'),      -- Label5, grid col4
(108,2,8,'Card no'),          -- Label6, grid col1
(108,2,9,'Current amount'),   -- grid col5 (CurrentAmountMoney)
(108,2,10,'Expiry date'),     -- grid col7
(108,2,11,'(unused)'),
(108,2,12,'(unused)'),
(108,2,13,'(unused)'),
(108,2,14,'(unused)'),
(108,2,15,'(unused)'),
(108,2,16,'(unused)'),
(108,2,17,'Find'),            -- btnShow (runs the search)
(108,2,18,'(unused)'),
(108,2,19,'(unused)'),
(108,2,20,'(unused)'),
(108,2,21,'(unused)'),
(108,2,22,'(unused)'),
(108,2,23,'Remaining');       -- grid col6 (RemainingAmount, linked to CardDetail)

-- 110: SessionReports.aspx.vb
-- Grid: col0 ProductLevelName, col1 ProductGroupName (groups, departments and the caption rows), col2 Amount,
--   col3 TotalPrice.
INSERT INTO PageText (PageID, LangID, TextID, TextParamValue) VALUES
(110,2,0,'OK'),               -- btnOK
(110,2,1,'Clear'),            -- btnCancel
(110,2,2,'Shop'),             -- Label1 and grid col0
(110,2,3,'Date'),             -- Label2 (txtSelectDate)
(110,2,4,'Select shop'),      -- first entry of the shop list (value 999)
(110,2,5,'Group'),            -- grid col1
(110,2,6,'Qty'),              -- grid col2
(110,2,7,'Amount'),           -- grid col3
(110,2,8,'Please select a shop and a date'), -- alert
(110,2,9,'Opening float'),    -- row of the session opening amount
(110,2,10,'Summary'),         -- heading before the session totals (shop column)
(110,2,11,'Other discount'),  -- other-amount discount row
(110,2,12,'Net'),             -- net row
(110,2,13,'Cash'),            -- net plus opening float
(110,2,14,'Payments'),        -- heading before the pay-type rows (shop column)
(110,2,15,'Grand total net'), -- last rows of the report
(110,2,16,'Grand total cash'),
(110,2,17,'Invalid date');    -- alert

-- 111: MoneyCoupon.aspx.vb
-- Row 4 is read by no code; Label3 (shown with the date range) is the one label left unset, so row 4 holds its text.
INSERT INTO PageText (PageID, LangID, TextID, TextParamValue) VALUES
(111,2,0,'OK'),               -- btnOK
(111,2,1,'Clear'),            -- btnCancel
(111,2,2,'Paid by'),          -- Label1 (txtSearch, payer name; always shown)
(111,2,3,'Date'),             -- Label2 (one-day date box)
(111,2,4,'From'),             -- read by no code; the text Label3 (date range) would need
(111,2,5,'To'),               -- Label4 (date range)
(111,2,6,'One day'),          -- RadioButton1
(111,2,7,'Date range'),       -- RadioButton2
(111,2,8,'Receipt no'),       -- grid col0 (ReceiptNo; the total caption lands there)
(111,2,9,'Paid by'),          -- grid col1 (PaidByName)
(111,2,10,'Amount'),          -- grid col2
(111,2,11,'Invalid date'),    -- alert
(111,2,12,'Total');           -- total row

-- 112: VoidBill.aspx.vb, Detail.aspx.vb
-- Row 4: VoidBill uses it for Label3 and the receipt column of both grids; Detail writes it before the receipt number
--   (Label2). Row 2 is Detail's Label1, before the shop name.
-- Detail grid: col0 row 23 ProductName, col1 row 24 Amount (the code comment says Discount Name, but the columns the
--   code fills and sums are Amount, Price, DiscountPrice, SalePrice), col2-4 rows 20-22 Price, DiscountPrice, SalePrice.
-- VoidBill DataGrid1: col0 ReceiptNo, col1 StaffName, col2-4 TotalPrice, DisCountPrice, SalePrice; DataGrid2 the
--   same without StaffName. Which of Label1, 2, 5-8 sits beside which control is not in the code.
INSERT INTO PageText (PageID, LangID, TextID, TextParamValue) VALUES
(112,2,0,'OK'),               -- VoidBill: btnOK
(112,2,1,'Clear'),            -- VoidBill: btnCancel (clears the staff list)
(112,2,2,'Shop'),             -- VoidBill: Label1; Detail: Label1 (before the shop name)
(112,2,3,'Date'),             -- VoidBill: Label2
(112,2,4,'Receipt no'),       -- VoidBill: Label3, grid col0 of both grids; Detail: Label2
(112,2,5,'Staff'),            -- VoidBill: Label4 (ListBox1) and DataGrid1 col1
(112,2,6,'From'),             -- VoidBill: Label5
(112,2,7,'To'),               -- VoidBill: Label6
(112,2,8,'Receipt month'),    -- VoidBill: Label7 (DropDownList2, month and year)
(112,2,9,'Receipt prefix'),   -- VoidBill: Label8 (txtHeader)
(112,2,10,'(unused)'),
(112,2,11,'Please enter a receipt number'), -- VoidBill: alert
(112,2,12,'Please select a shop'), -- VoidBill: alert
(112,2,13,'Invalid date'),    -- VoidBill: alert
(112,2,14,'Select shop'),     -- VoidBill: first entry of the shop list (value 999)
(112,2,15,'By bill'),         -- VoidBill: RadioButton1
(112,2,16,'By staff'),        -- VoidBill: RadioButton2
(112,2,17,'By receipt no'),   -- VoidBill: RadioButton3
(112,2,18,'One day'),         -- VoidBill: RadioButton4
(112,2,19,'Date range'),      -- VoidBill: RadioButton5
(112,2,20,'Regular price'),   -- VoidBill: DataGrid1 col2, DataGrid2 col1; Detail: grid col2
(112,2,21,'Discount'),        -- VoidBill: DataGrid1 col3, DataGrid2 col2; Detail: grid col3
(112,2,22,'Net price'),       -- VoidBill: DataGrid1 col4, DataGrid2 col3; Detail: grid col4
(112,2,23,'Item'),            -- Detail: grid col0
(112,2,24,'Qty');             -- Detail: grid col1

-- 113: Void.aspx.vb
-- Which of Label1-9 sits beside which control is not in the code; the captions follow the controls that need one.
-- Grid: col0 ProductName, col1 Amount, col2 TotalPrice, col3 DisCountPrice, col4 SalePrice.
INSERT INTO PageText (PageID, LangID, TextID, TextParamValue) VALUES
(113,2,0,'OK'),               -- btnOK
(113,2,1,'Cancel'),           -- btnCancel (no handler)
(113,2,2,'Shop'),             -- Label1
(113,2,3,'Group'),            -- Label2 (ListBox1)
(113,2,4,'Department'),       -- Label3 (ListBox2)
(113,2,5,'Date'),             -- Label4
(113,2,6,'From'),             -- Label5
(113,2,7,'To'),               -- Label6
(113,2,8,'Period'),           -- Label7
(113,2,9,'List by'),          -- Label8
(113,2,10,'Voided items'),    -- Label9
(113,2,11,'Select shop'),     -- first entry of the shop list (value 999)
(113,2,12,'One day'),         -- RadioButton1
(113,2,13,'Date range'),      -- RadioButton2
(113,2,14,'By product'),      -- RadioButton3
(113,2,15,'By department'),   -- RadioButton4
(113,2,16,'By group'),        -- RadioButton5
(113,2,17,'Product'),         -- grid col0
(113,2,18,'Qty'),             -- grid col1
(113,2,19,'Regular price'),   -- grid col2
(113,2,20,'Discount'),        -- grid col3
(113,2,21,'Net price'),       -- grid col4
(113,2,22,'Invalid date'),    -- alert
(113,2,23,'Subtotal'),        -- subtotal rows
(113,2,24,'Please select a shop'); -- alert

-- 114: PayType.aspx.vb, PayDetail.aspx.vb, Transaction.aspx.vb
-- Row 4: PayType Label3 and PayDetail grid col0, which the code comment calls ProductLevelName; PayDetail puts its
--   total caption in SaleDate, so col0 is SaleDate and "Date" fits both.
-- Row 12: PayType grid col1 (pay type), PayDetail Label1 (row 12 & " " & pay type), Transaction payment rows
--   (row 12 & " By  " & pay type): "Payment" reads in all three.
-- Row 13: PayType grid col2 (money) and Transaction grid col1 (quantity): "Amount".
-- Row 16: PayDetail grid col2 (payment amount) and Transaction grid col2 (SalePrice): "Total".
-- PayDetail grid: col0 SaleDate, col1 ReceiptNo, col2 Amount. Transaction grid: col0 ProductName, col1 Amount,
--   col2 SalePrice.
INSERT INTO PageText (PageID, LangID, TextID, TextParamValue) VALUES
(114,2,0,'OK'),               -- PayType: btnOK
(114,2,1,'Clear'),            -- PayType: btnCancel
(114,2,2,'Shop'),             -- PayType: Label1, grid col0; PayDetail: Label1 before the shop name
(114,2,3,'Pay type'),         -- PayType: Label2 (the four pay-type choices)
(114,2,4,'Date'),             -- PayType: Label3; PayDetail: grid col0
(114,2,5,'From'),             -- PayType: Label4
(114,2,6,'To'),               -- PayType: Label5
(114,2,7,'One day'),          -- PayType: RadioButton5
(114,2,8,'Date range'),       -- PayType: RadioButton6
(114,2,9,'Please select a shop'), -- PayType: alert
(114,2,10,'Invalid date'),    -- PayType: alert
(114,2,11,'Total'),           -- PayType, PayDetail, Transaction: total row
(114,2,12,'Payment'),         -- PayType: grid col1; PayDetail: Label1; Transaction: payment rows
(114,2,13,'Amount'),          -- PayType: grid col2; Transaction: grid col1
(114,2,14,'Receipt no'),      -- PayDetail: grid col1
(114,2,15,'Product'),         -- Transaction: grid col0
(114,2,16,'Total');           -- PayDetail: grid col2; Transaction: grid col2

-- 115: Input.aspx.vb, Search.aspx.vb, Comment.aspx.vb
-- Conflict, row 18: Comment shows it when the comment is empty and again after a comment is saved; Search shows it
--   after an appointment is saved. The caption has to read for both outcomes.
-- Row 12: the appointment note (Input Label8, Search Label7) and the comment label and grid header on Comment.
-- Search DataGrid1: col0 check box (no text row), col1 row 23 mStatus, col2 row 21 MemberName, col3 row 22 Telephone,
--   col4 row 10 AppointDate. Input DataGrid2: col0 row 20 MemberCode, col1 row 21 name link, col2 row 22 MemberTelephone.
INSERT INTO PageText (PageID, LangID, TextID, TextParamValue) VALUES
(115,2,0,'Search'),           -- Input: btnSearch
(115,2,1,'Save'),             -- Input: btnSave; Comment: btnInsert
(115,2,2,'(unused)'),
(115,2,3,'Add appointment'),  -- Search: btnApp
(115,2,4,'Mark as done'),     -- Search: btnUpdate (asks confirm_delete first)
(115,2,5,'Member code'),      -- Input, Search: Label1 (txtCode)
(115,2,6,'Name'),             -- Input, Search: Label2 (txtName, first name)
(115,2,7,'Last name'),        -- Input, Search: Label3 (txtLast)
(115,2,8,'Phone'),            -- Input, Search: Label4 (txtTel)
(115,2,9,'Contact phone'),    -- Input: Label5 (txtReTel, used instead of txtTel when filled)
(115,2,10,'Appointment date'),-- Input: Label6 (txtSelectDate); Search: DataGrid1 col4
(115,2,11,'Time'),            -- Input: Label7 (hour list and minute box)
(115,2,12,'Note'),            -- Input: Label8; Search: Label7; Comment: Label1 and grid col0
(115,2,13,'Please enter a note'), -- Input, Search: alert
(115,2,14,'Please enter a first name'), -- Input, Search: alert
(115,2,15,'Please enter a last name'), -- Input, Search: alert
(115,2,16,'Please enter a date'), -- Input: alert
(115,2,17,'Invalid date'),    -- Input: alert (date); Search: alert (date range)
(115,2,18,'Done (empty comments are not saved)'), -- Comment: alert on empty comment and after saving; Search: alert after saving
(115,2,19,'(unused)'),
(115,2,20,'Member code'),     -- Input: DataGrid2 col0
(115,2,21,'Name'),            -- Input: DataGrid2 col1; Search: DataGrid1 col2
(115,2,22,'Phone'),           -- Input: DataGrid2 col2; Search: DataGrid1 col3
(115,2,23,'Status'),          -- Search: DataGrid1 col1
(115,2,24,'Minutes must be 0 to 59'), -- Input: alert
(115,2,25,'From'),            -- Search: Label5 (insert date from)
(115,2,26,'To'),              -- Search: Label6 (insert date to)
(115,2,27,'No. ');            -- Comment: put straight before the comment number (keeps its trailing space)

-- 116: SmartCardFill.aspx.vb, PrePaidFill.aspx.vb
-- Grid: col0 row 2 ProductLevelName, col1 row 14 Status, col2 row 8 MemberCode (the total caption lands there),
--   col3 row 9 CardID, col4 row 10 Amount, col5 row 11 Membername. Row 7 is read by SmartCardFill only.
INSERT INTO PageText (PageID, LangID, TextID, TextParamValue) VALUES
(116,2,0,'OK'),               -- btnOK
(116,2,1,'Clear'),            -- btnCancel
(116,2,2,'Shop'),             -- Label1 (ListBox1) and grid col0
(116,2,3,'From'),             -- Label2 (txtSelectDateStart)
(116,2,4,'To'),               -- Label3 (txtSelectDateEnd)
(116,2,5,'Total'),            -- total row
(116,2,6,'Please select a shop'), -- alert
(116,2,7,'Invalid date'),     -- SmartCardFill: alert
(116,2,8,'Member code'),      -- grid col2
(116,2,9,'Card no'),          -- grid col3
(116,2,10,'Amount'),          -- grid col4
(116,2,11,'Member name'),     -- grid col5
(116,2,12,'Top-up'),          -- status of a zero or positive amount
(116,2,13,'Deduction'),       -- status of a negative amount
(116,2,14,'Status');          -- grid col1
