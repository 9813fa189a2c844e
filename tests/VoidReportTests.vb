' Voided bills (VoidBill) and voided items (Void) (data: data/08-voids.sql, shop 800;
' data/24-mixed-cases.sql, shop 2400).
Public Class VoidReportTests
    ''' <summary>
    ''' Opens the voided-bill page and, in one postback, picks shop 800 and the given ModeGroup
    ''' radio button. It returns the same Browser, so each test keeps posting on that page.
    ''' </summary>
    Private Shared Function VoidBill(mode As String) As Browser
        Dim page As New Browser
        page.Open("VoidBill.aspx")
        page.PostBack(mode, "DropDownList1", "800", "ModeGroup", mode)
        Return page
    End Function

    ''' <summary>
    ''' Opens the voided-item page and picks shop 800 through a DropDownList1 postback. The Void
    ''' tests start from this state.
    ''' </summary>
    Private Shared Function VoidPage() As Browser
        Dim page As New Browser
        page.Open("Void.aspx")
        page.PostBack("DropDownList1", "DropDownList1", "800")
        Return page
    End Function

    <Fact>
    Public Sub VoidBillListsEachVoidedBillWithStaffAndSummary()
        Dim page = VoidBill("RadioButton1")
        ' On VoidBill.aspx, RadioButton5 in DateGroup switches to the range fields
        ' txtSelectDateStart and txtSelectDateEnd.
        page.PostBack("RadioButton5", "DateGroup", "RadioButton5")
        page.Post("txtSelectDateStart", "10/3/2026", "txtSelectDateEnd", "11/3/2026", "btnOK", "OK")
        ' The summary adds up the four bills: 2,000+1,950+620+1,200 = 5,770, then 100+180+0+120 =
        ' 400, then 1,900+1,770+620+1,080 = 5,370. Bill 0803 is listed with no staff name.
        Assert.Contains("Jasmine Spa Asok RC032026/0801 Mali Chan 2,000.00 100.00 1,900.00 RC032026/0802 Dao Ruang 1,950.00 180.00 1,770.00 " &
                        "RC032026/0803 620.00 0.00 620.00 RC032026/0804 Mali Chan 1,200.00 120.00 1,080.00 Summary 5,770.00 400.00 5,370.00", page.Text)
        ' The pattern accepts the ampersand either raw or encoded as &amp;, and group 1 captures
        ' the whole link. If nothing matches, the value is an empty string.
        Dim link = Regex.Match(page.Html, "href=""(Detail\.aspx\?TransactionID=800&(amp;)?ComputerID=1)""").Groups(1).Value
        Assert.NotEqual("", link)
        ' HtmlDecode turns any &amp; back into &, so the detail page gets a plain query string.
        page.Open(System.Net.WebUtility.HtmlDecode(link))
        Assert.Contains("RC032026/0801", page.Text)
    End Sub

    <Fact>
    Public Sub VoidBillByStaffListsEachChosenStaffsBills()
        Dim page = VoidBill("RadioButton2")
        page.PostBack("RadioButton5", "DateGroup", "RadioButton5")
        ' ListBox1 is posted twice, which selects two staff at once.
        page.Post("ListBox1", "800", "ListBox1", "801", "txtSelectDateStart", "10/3/2026", "txtSelectDateEnd", "11/3/2026", "btnOK", "OK")
        ' Bill 0803 is split between the two staff: 500 under one and 120 under the other, which
        ' gives the 620 seen in the bill list. The first summary is 2,000+500+1,200 = 3,700.
        Assert.Contains("Mali Chan RC032026/0801 2,000.00 100.00 1,900.00 RC032026/0803 500.00 0.00 500.00 " &
                        "RC032026/0804 1,200.00 120.00 1,080.00 Summary 3,700.00 220.00 3,480.00", page.Text)
        Assert.Contains("Dao Ruang RC032026/0802 1,950.00 180.00 1,770.00 RC032026/0803 120.00 0.00 120.00 Summary 2,070.00 180.00 1,890.00", page.Text)
    End Sub

    <Fact>
    Public Sub VoidBillByOneStaffListsThatStaffsVoidedBills()
        Dim page = VoidBill("RadioButton2")
        ' No DateGroup postback is made here, so only the single date txtSelectDate1 applies. On
        ' 10/3 that leaves one bill for staff 801.
        page.Post("ListBox1", "801", "txtSelectDate1", "10/3/2026", "btnOK", "OK")
        Assert.Contains("Jasmine Spa Asok Dao Ruang RC032026/0802 1,950.00 180.00 1,770.00 Summary 1,950.00 180.00 1,770.00", page.Text)
        Assert.DoesNotContain("RC032026/0801", page.Text)
        ' Alone too, a staff's bills include the paid bill whose item the staff voided.
        page.PostBack("RadioButton5", "DateGroup", "RadioButton5")
        ' Widening the range to 11/3 adds the 120.00 share of bill 0803.
        page.Post("ListBox1", "801", "txtSelectDateStart", "10/3/2026", "txtSelectDateEnd", "11/3/2026", "btnOK", "OK")
        Assert.Contains("Dao Ruang RC032026/0802 1,950.00 180.00 1,770.00 RC032026/0803 120.00 0.00 120.00 Summary 2,070.00 180.00 1,890.00", page.Text)
    End Sub

    <Fact>
    Public Sub VoidBillShowsBillListAfterStaffList()
        Dim page = VoidBill("RadioButton2")
        ' No ListBox1 value is posted, yet a staff section still appears.
        page.Post("txtSelectDate1", "10/3/2026", "btnOK", "OK")
        Assert.Contains("Mali Chan RC032026/0801 2,000.00 100.00 1,900.00 Summary", page.Text)
        page.PostBack("RadioButton1", "ModeGroup", "RadioButton1")
        ' The date is not posted again. The test relies on the page keeping the date from the
        ' earlier post, and expects 3,950 = 2,000+1,950 for the same day.
        page.Post("btnOK", "OK")
        Assert.Contains("RC032026/0801 Mali Chan 2,000.00 100.00 1,900.00 RC032026/0802 Dao Ruang 1,950.00 180.00 1,770.00 " &
                        "Summary 3,950.00 280.00 3,670.00", page.Text)
    End Sub

    <Fact>
    Public Sub VoidBillByStaffGoesOnPastAStaffWithNoBillsToShow()
        ' data/24-mixed-cases.sql: staff 2460 voided a bill whose items name no voiding staff; staff 2461 voided one.
        Dim page As New Browser
        page.Open("VoidBill.aspx")
        ' Shop 2400 and the staff mode are chosen in one postback.
        page.PostBack("RadioButton2", "DropDownList1", "2400", "ModeGroup", "RadioButton2")
        page.Post("txtSelectDate1", "10/8/2026", "btnOK", "OK")
        ' The staff with nothing to show must not stop the staff listed after it.
        Assert.Contains("Porn Dee RC082026/2461 300.00 0.00 300.00 Summary 300.00 0.00 300.00", page.Text)
    End Sub

    <Fact>
    Public Sub VoidBillByReceiptNumberFindsTheBill()
        Dim page = VoidBill("RadioButton3")
        ' In receipt mode the prefix field holds the value RC.
        Assert.Contains("value=""RC""", page.Html)
        ' The period from DropDownList2, together with number 803, matches receipt RC032026/0803.
        page.Post("DropDownList2", "032026", "txtReceiptID", "803", "txtSelectDate1", "11/3/2026", "btnOK", "OK")
        Assert.Contains("Jasmine Spa Asok RC032026/0803 620.00 0.00 620.00", page.Text)
        ' The detail link carries TransactionID 802, so the transaction id is not the receipt
        ' number.
        Assert.Contains("href=""Detail.aspx?TransactionID=802&", page.Html)
    End Sub

    <Fact>
    Public Sub VoidBillRefusesNoShopNoDateAndBadReceiptNumber()
        Dim page As New Browser
        page.Open("VoidBill.aspx")
        ' No shop has been posted yet, so the page must refuse before it checks anything else.
        page.Post("txtSelectDate1", "10/3/2026", "btnOK", "OK")
        Assert.Contains("alert('Please select a shop')", page.Html)
        page.Post("DropDownList1", "800", "txtSelectDate1", "", "btnOK", "OK")
        Assert.Contains("alert('Invalid date')", page.Html)
        page.PostBack("RadioButton3", "ModeGroup", "RadioButton3")
        ' "8O3" holds a letter O in place of a zero, so the number is rejected.
        page.Post("txtReceiptID", "8O3", "txtSelectDate1", "11/3/2026", "btnOK", "OK")
        Assert.Contains("alert('Please enter a receipt number')", page.Html)
    End Sub

    <Fact>
    Public Sub VoidListsVoidedItemsByProduct()
        Dim page = VoidPage()
        page.Post("btnOK", "OK")
        ' The page does not order the products of one department: either order of the two massages is right.
        Assert.Matches("Void Group : Facial Dept : Facial Care Gold Facial 1 800.00 0.00 800.00 Subtotal 1 800.00 0.00 800.00 " &
                       "Group : Massage Dept : Thai Massage (Thai Massage 60 min 1 1,200.00 100.00 1,100.00 |Foot Massage 30 min 1 500.00 0.00 500.00 ){2}" &
                       "Subtotal 2 1,700.00 100.00 1,600.00 Other Menu 1 120.00 0.00 120.00", page.Text)
        Assert.Contains("Foot Massage 30 min 1 500.00 0.00 500.00", page.Text)
        Assert.Contains("Thai Massage 60 min 1 1,200.00 100.00 1,100.00", page.Text)
        ' Items voided as Not Produce are shown in a section of their own, with their own groups
        ' and subtotals.
        Assert.Contains("Void Not Produce Group : Massage Dept : Oil Massage Aroma Oil 90 min 2 1,800.00 180.00 1,620.00 Subtotal 2 1,800.00 180.00 1,620.00 " &
                        "Dept : Thai Massage Thai Massage 60 min 1 1,200.00 120.00 1,080.00 Subtotal 1 1,200.00 120.00 1,080.00 Other Menu 1 150.00 0.00 150.00", page.Text)
    End Sub

    <Fact>
    Public Sub VoidListsChosenDepartmentOnOneDay()
        Dim page = VoidPage()
        ' The ListBox1 postback fills ListBox2 with the departments of the chosen group.
        page.PostBack("ListBox1", "ListBox1", "800")
        Assert.Contains(">Oil Massage</option>", page.Html)
        ' RadioButton4 in ListByGroup is the department view, and the date 11/3 replaces the
        ' default day.
        page.Post("ListBox2", "800", "txtSelectDate1", "11/3/2026", "ListByGroup", "RadioButton4", "btnOK", "OK")
        Assert.Contains("Void Group : Massage Dept : Thai Massage 1 500.00 0.00 500.00 Subtotal 1 500.00 0.00 500.00 Other Menu 1.00 120.00 0.00 120.00 " &
                        "Void Not Produce Group : Massage Dept : Thai Massage 1 1,200.00 120.00 1,080.00 Subtotal 1", page.Text)
    End Sub

    <Fact>
    Public Sub VoidListsGroupsInDateRange()
        Dim page = VoidPage()
        ' On Void.aspx the range radio button is RadioButton2, whereas VoidBill.aspx uses
        ' RadioButton5.
        page.PostBack("RadioButton2", "DateGroup", "RadioButton2")
        page.Post("txtSelectDateStart", "10/3/2026", "txtSelectDateEnd", "10/3/2026", "ListByGroup", "RadioButton5", "btnOK", "OK")
        ' In the group view each group is a single line: 800+1,200 = 2,000, and the Not Produce
        ' subtotal is 1,800+150 = 1,950.
        Assert.Contains("Void Group : Facial 1 800.00 0.00 800.00 Group : Massage 1 1,200.00 100.00 1,100.00 Subtotal 2 2,000.00 100.00 1,900.00 " &
                        "Void Not Produce Group : Massage 2 1,800.00 180.00 1,620.00 Other Menu 1 150.00 0.00 150.00 Subtotal 3 1,950.00 180.00 1,770.00", page.Text)
    End Sub

    <Fact>
    Public Sub VoidLeavesOutDeletedLinesInEveryView()
        ' data/24-mixed-cases.sql: on 20 August one voided Herbal Steam, and one more that is deleted.
        For Each view In {"RadioButton3", "RadioButton4", "RadioButton5"}
            Dim page As New Browser
            page.Open("Void.aspx")
            page.PostBack("DropDownList1", "DropDownList1", "2400")
            ' Dates are read day first, so 20/8 is 20 August.
            page.Post("txtSelectDate1", "20/8/2026", "ListByGroup", view, "btnOK", "OK")
            Assert.Contains("1 300.00 0.00 300.00", page.Text)
            ' Both Herbal Steam lines are worth 300.00, so a total of 600.00 would mean the
            ' deleted line had been counted.
            Assert.DoesNotContain("600.00", page.Text)
        Next
    End Sub

    <Fact>
    Public Sub VoidRefusesNoShopAndBadDates()
        Dim page As New Browser
        page.Open("Void.aspx")
        page.Post("btnOK", "OK")
        Assert.Contains("alert('Please select a shop')", page.Html)
        page = VoidPage()
        ' Day 32 does not exist, so the date is rejected.
        page.Post("txtSelectDate1", "32/3/2026", "btnOK", "OK")
        Assert.Contains("alert('Invalid date')", page.Html)
        page.PostBack("RadioButton2", "DateGroup", "RadioButton2")
        ' A start date later than the end date is also reported as an invalid date.
        page.Post("txtSelectDateStart", "11/3/2026", "txtSelectDateEnd", "10/3/2026", "btnOK", "OK")
        Assert.Contains("alert('Invalid date')", page.Html)
    End Sub
End Class
