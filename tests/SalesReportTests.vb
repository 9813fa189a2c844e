' Open-price items, product sales by period, till-session report (data: data/06-sales.sql; a long
' product list: data/16-paging.sql; sessions with every discount kind: data/17-sessions.sql).
Public Class SalesReportTests
    ''' <summary>
    ''' Picks the shop by postback, because choosing a shop reloads the group and department lists
    ''' that later posts depend on.
    ''' </summary>
    Private Shared Function SearchCriteriaOf(shop As String) As Browser
        Dim page As New Browser
        page.Open("SearchCriteria.aspx")
        page.PostBack("DropDownList1", "DropDownList1", shop)
        Return page
    End Function

    ''' <summary>
    ''' Posts the shop and the day in one request and returns the rendered report.
    ''' </summary>
    Private Shared Function SessionReport(shop As String, day As String) As Browser
        Dim page As New Browser
        page.Open("SessionReports.aspx")
        page.Post("DropDownList1", shop, "txtSelectDate", day, "btnOK", "OK")
        Return page
    End Function

    <Fact>
    Public Sub OtherFoodOnOneDayListsThatDaysOpenPriceItems()
        Dim page As New Browser
        page.Open("otherfood1.aspx")
        ' Dates on this page are posted as two-digit day/month/year.
        page.Post("txtSelectDate", "14/04/2026", "btnOK", "OK")
        Assert.Contains("Herbal Tea Siam Spa 2 Nok Chan 14 Apr 2026 50.00", page.Text)
        ' Items with the same name prefix sold on other days are left out of a one-day report.
        Assert.DoesNotContain("Herbal Tonic", page.Text)
        Assert.DoesNotContain("Herbal Scrub", page.Text)
    End Sub

    <Fact>
    Public Sub OtherFoodOverARangeFiltersByShopAndName()
        Dim page As New Browser
        page.Open("otherfood1.aspx")
        page.PostBack("RadioButton2", "DateChoice", "RadioButton2")
        ' ListBox1 limits the report to shop 600, and txtSearch keeps only names containing
        ' "Herbal".
        page.Post("txtSelectStart", "01/04/2026", "txtSelectEnd", "31/05/2026", "ListBox1", "600", "txtSearch", "Herbal", "btnOK", "OK")
        Assert.Contains("Herbal Tea Siam Spa 2 Nok Chan 14 Apr 2026 50.00", page.Text)
        Assert.Contains("Herbal Scrub Siam Spa 1 Nok Chan 02 May 2026 250.00", page.Text)
        Assert.DoesNotContain("Ginger Tea", page.Text)
    End Sub

    <Fact>
    Public Sub OtherFoodRefusesBadDates()
        Dim page As New Browser
        page.Open("otherfood1.aspx")
        page.Post("txtSelectDate", "31/02/2026", "btnOK", "OK")
        Assert.Contains("alert('Invalid date')", page.Html)
        page.PostBack("RadioButton2", "DateChoice", "RadioButton2")
        ' An end date before the start date is refused like a date that does not exist.
        page.Post("txtSelectStart", "01/06/2026", "txtSelectEnd", "31/05/2026", "btnOK", "OK")
        Assert.Contains("alert('Invalid date')", page.Html)
    End Sub

    <Fact>
    Public Sub SearchCriteriaShowsEachShopsProductSalesWithShares()
        Dim page = SearchCriteriaOf("600")
        page.Post("txtSelectDate", "14/04/2026", "btnOK", "OK")
        ' The shares do not add up to 100 (64.25 + 30.17 + 8.38 = 102.80). Each is the amount over
        ' one shared base: 2,300 / 0.6425 and 300 / 0.0838 both give about 3,580.
        Assert.Contains("Thai Massage 60 3.00 2,300.00 64.25", page.Text)
        Assert.Contains("Aroma Massage 90 1.00 1,080.00 30.17", page.Text)
        Assert.Contains("Lavender Oil 2.00 300.00 8.38", page.Text)
        page = SearchCriteriaOf("601")
        page.Post("txtSelectDate", "14/04/2026", "btnOK", "OK")
        ' Shop 601 sells one product that day, so its share is 100.00.
        Assert.Contains("Foot Massage 45 1.00 450.00 100.00", page.Text)
        ' A deleted line of the bill is left out (data/24-mixed-cases.sql).
        page = SearchCriteriaOf("2400")
        page.Post("txtSelectDate", "20/08/2026", "btnOK", "OK")
        Assert.Contains("Herbal Compress 1.00 500.00 100.00", page.Text)
    End Sub

    <Fact>
    Public Sub SearchCriteriaByMonthYearAndRange()
        Dim page = SearchCriteriaOf("600")
        ' The ReportBy postback switches to month and year, which DropDownList2 and DropDownList3
        ' then supply.
        page.PostBack("RadioButton2", "ReportBy", "RadioButton2")
        page.Post("DropDownList2", "5", "DropDownList3", "2026", "btnOK", "OK")
        Assert.Contains("Lavender Oil 1.00 150.00 100.00", page.Text)
        Assert.DoesNotContain("Thai Massage 60", page.Text)
        page.PostBack("RadioButton3", "ReportBy", "RadioButton3")
        page.Post("DropDownList4", "2026", "btnOK", "OK")
        ' Over the year the shares again use one base: 450 / 0.1206 and 2,300 / 0.6166 both give
        ' about 3,730.
        Assert.Contains("Lavender Oil 3.00 450.00 12.06", page.Text)
        Assert.Contains("Thai Massage 60 3.00 2,300.00 61.66", page.Text)
        page.PostBack("RadioButton4", "ReportBy", "RadioButton4")
        page.Post("txtStartDate", "20/04/2026", "txtEndDate", "31/05/2026", "btnOK", "OK")
        Assert.Contains("Lavender Oil 1.00 150.00 100.00", page.Text)
        Assert.DoesNotContain("Thai Massage 60", page.Text)
        page.Post("txtStartDate", "01/06/2026", "txtEndDate", "31/05/2026", "btnOK", "OK")
        ' A reversed range on this page gets the alert 'Error' rather than 'Invalid date'.
        Assert.Contains("alert('Error')", page.Html)
    End Sub

    <Fact>
    Public Sub SearchCriteriaFiltersByGroupAndDepartment()
        Dim page = SearchCriteriaOf("600")
        ' DropDownList5 is the group. Its postback reloads DropDownList6, the departments, which
        ' the second post then filters by.
        page.PostBack("DropDownList5", "DropDownList5", "601")
        page.Post("txtSelectDate", "14/04/2026", "btnOK", "OK")
        Assert.Contains("Lavender Oil 2.00 300.00 100.00", page.Text)
        Assert.DoesNotContain("Thai Massage 60", page.Text)
        page.PostBack("DropDownList5", "DropDownList5", "600")
        page.Post("DropDownList6", "601", "btnOK", "OK")
        Assert.Contains("Aroma Massage 90 1.00 1,080.00 100.00", page.Text)
        Assert.DoesNotContain("Thai Massage 60", page.Text)
    End Sub

    <Fact>
    Public Sub SearchCriteriaSortsByTheClickedColumn()
        Dim page = SearchCriteriaOf("600")
        page.Post("txtSelectDate", "14/04/2026", "btnOK", "OK")
        ' Clicking the Sales header re-sorts the grid by sales in descending order: 2,300 > 1,080
        ' > 300.
        page.Click("Sales")
        Dim thai = page.Text.IndexOf("Thai Massage 60"), aroma = page.Text.IndexOf("Aroma Massage"), oil = page.Text.IndexOf("Lavender Oil")
        ' thai > 0 also fails when the text is missing, since IndexOf then gives -1. The page text
        ' is the failure message.
        Assert.True(thai > 0 AndAlso thai < aroma AndAlso aroma < oil, page.Text)
    End Sub

    <Fact>
    Public Sub SessionReportShowsBothSessionsOfTheDayAndGrandTotals()
        Dim page = SessionReport("600", "14/04/2026")
        ' First session: 2,300 - 100 - 120 - 50 + 40 = 2,070 net, and cash 2,070 + 500 float =
        ' 2,570. Payments 990 + 1,080 also give 2,070.
        Assert.Contains("Opening float 500.00 Siam Spa Till 1 Session in 09:00:00 - 13:00:00 Nok Chan Massage 2 2,000.00", page.Text)
        Assert.Contains("Retail 2 300.00 Summary Siam Spa 2,300.00 MemberDiscount (100.00) StaffDiscount (120.00) " &
                        "Other discount (50.00) Severice Change 40.00 Net 2,070.00 Cash 2,570.00 Payments Cash 990.00 Credit Card 1,080.00", page.Text)
        ' Grand totals add the sessions: net 2,070 + 1,600 = 3,670 and cash 2,570 + 1,600 = 4,170.
        Assert.Contains("Till 1 Session in 13:00:00 - 20:00:00 Mali Srisuk Massage 2 1,600.00 Thai Massage 2 1,600.00 Summary Siam Spa 1,600.00 " &
                        "Net 1,600.00 Cash 1,600.00 Payments Cash 1,600.00 Grand total net 3,670.00 Grand total cash 4,170.00", page.Text)
    End Sub

    <Fact>
    Public Sub SearchCriteriaNextPageGoesOnInTheSameOrder()
        Dim page = SearchCriteriaOf("1600")
        page.Post("txtSelectDate", "01/07/2026", "btnOK", "OK")
        ' The first page ends with product 10, and the next page must hold only 11 and 12, in the
        ' same order.
        Assert.Contains("Paging product 10 10.00", page.Text)
        page.Click("&gt;")
        Dim items = Regex.Matches(page.Text, "Paging product (\d\d)").Cast(Of Match).Select(Function(m) m.Groups(1).Value)
        Assert.Equal({"11", "12"}, items)
    End Sub

    <Fact>
    Public Sub SessionReportGivesEachSessionItsOwnFigures()
        Dim page = SessionReport("1700", "10/08/2026")
        Assert.DoesNotContain("alert(", page.Html)
        ' A group printed by department lists both its departments, in either order.
        Assert.Matches("Opening float 100.50 Session Spa Till A Session in 09:00:00 - 13:00:00 Fah Sai Body 3 2,600.00 " &
                       "(Scrub 1 1,000.00 |Wrap 2 1,600.00 ){2}Retail 1 200.00 Summary Session Spa 2,800.00 ", page.Text)
        ' 2,800 - 150 - 120 - 80 - 40 - 20 + 80.25 = 2,470.25 net. Cash adds the 100.50 float to
        ' make 2,570.75, and payments 1,620.25 + 850 = 2,470.25.
        Assert.Contains("Summary Session Spa 2,800.00 CouponDiscount (150.00) OtherPercentDiscount (120.00) VoucherDiscount (80.00) " &
                        "PricePromotionDiscount (40.00) EachProductOtherDiscount (20.00) Severice Change 80.25 Net 2,470.25 Cash 2,570.75 " &
                        "Payments Cash 1,620.25 Credit Card 850.00 ", page.Text)
        Assert.Contains("Till B Session in 10:00:00 - 18:00:00 Noi Lek Retail 1 200.00 Summary Session Spa 200.00 Net 200.00 " &
                        "Cash 200.00 Payments Cash 200.00 ", page.Text)
        ' 1,100 - 80 - 120 - 30 = 870. This session's discounts are its own and are not carried
        ' over from the morning session of the same till.
        Assert.Matches("Till A Session in 13:00:00 - 20:00:00 Fah Sai Body 2 900.00 (Scrub 1 500.00 |Wrap 1 400.00 ){2}Retail 1 200.00 " &
                       "Summary Session Spa 1,100.00 CouponDiscount \(80.00\) OtherPercentDiscount \(120.00\) Other discount \(30.00\) " &
                       "Net 870.00 Cash 870.00 Payments Cash 870.00 ", page.Text)
        ' A session with no sales still prints: net 0.00, and cash is just its 50.00 float.
        Assert.Contains("Opening float 50.00 Session Spa Till A Session in 20:00:00 - 21:00:00 Noi Lek Summary Session Spa 0.00 " &
                        "Net 0.00 Cash 50.00 Payments ", page.Text)
        ' Net 2,470.25 + 200 + 870 + 0 = 3,540.25. Cash 2,570.75 + 200 + 870 + 50 = 3,690.75.
        Assert.Contains("Grand total net 3,540.25 Grand total cash 3,690.75", page.Text)
    End Sub

    <Fact>
    Public Sub SessionReportTakesOnlyTheShopsOtherDiscount()
        Dim page = SessionReport("601", "14/04/2026")
        ' 500 - 50 = 450 net. Cash 650 implies a 200 float. Shop 600's other discount on the same
        ' day must not appear here.
        Assert.Contains("Summary Lanna Spa 500.00 MemberDiscount (50.00) Net 450.00 Cash 650.00 Payments Cash 450.00", page.Text)
    End Sub

    <Fact>
    Public Sub SessionReportRefusesNoShopAndBadDate()
        ' Shop value 999 gets the no-shop alert even though a valid date is posted.
        Assert.Contains("alert('Please select a shop and a date')", SessionReport("999", "14/04/2026").Html)
        Assert.Contains("alert('Invalid date')", SessionReport("600", "31/02/2026").Html)
    End Sub
End Class
