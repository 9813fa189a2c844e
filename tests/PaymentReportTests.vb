' Payments by pay type, card payments (detail and per-bank summary), money coupons
' (data: data/05-payments.sql, shops 500 and 501, April 2026; data/24-mixed-cases.sql, shop 2400).
Public Class PaymentReportTests
    ''' <summary>
    ''' Opens PayType.aspx and posts shops 500 and 501. The name ListBox1 is repeated once for each
    ''' selected value, then the caller's fields follow.
    ''' </summary>
    Private Shared Function PayType(ParamArray fields() As String) As Browser
        Dim page As New Browser
        page.Open("PayType.aspx")
        ' The fields must come in name-then-value pairs, like the fixed prefix. They are joined
        ' into one flat array, which is what Post takes.
        page.Post({"ListBox1", "500", "ListBox1", "501"}.Concat(fields).ToArray())
        Return page
    End Function

    <Fact>
    Public Sub PayTypeTotalsCardSmartAndPrepaidPerShopWithLinks()
        Dim page = PayType("btnOK", "OK")
        Assert.Contains("Lotus Spa Silom Credit Card 2,700.50", page.Text)
        Assert.Contains("Lotus Spa Silom Smart Card 300.00", page.Text)
        Assert.Contains("Lotus Spa Silom Prepaid Card 250.00", page.Text)
        Assert.Contains("Lotus Spa Riverside Credit Card 2,000.00", page.Text)
        ' 2,700.50 + 300.00 + 250.00 + 2,000.00 = 5,800.50.
        Assert.Contains("Total 5,800.50", page.Text)
        ' Each row links to PayDetail, carrying the shop as ProductLevelID together with the pay
        ' type id.
        Assert.Contains("href=""PayDetail.aspx?ProductLevelID=501&PayTypeID=3""", page.Html)
    End Sub

    <Fact>
    Public Sub PayTypeOneDayKeepsOnlyThatDate()
        ' Dates are posted day-first, so "2/4/2026" is day 2 of month 4.
        Dim page = PayType("PayTypeGroup", "RadioButton1", "txtSelectDate1", "2/4/2026", "btnOK", "OK")
        Assert.Contains("Lotus Spa Silom Credit Card 500.50 Lotus Spa Riverside Credit Card 2,000.00 Total 2,500.50", page.Text)
    End Sub

    <Fact>
    Public Sub PayTypeRangeKeepsDatesBetween()
        Dim page As New Browser
        page.Open("PayType.aspx")
        ' PostBack imitates the radio button's automatic postback, so the server renders the start
        ' and end boxes before they are posted.
        page.PostBack("RadioButton6", "DateGroup", "RadioButton6")
        page.Post("ListBox1", "500", "ListBox1", "501", "PayTypeGroup", "RadioButton3",
                  "txtSelectDateStart", "1/4/2026", "txtSelectDateEnd", "5/4/2026", "btnOK", "OK")
        Assert.Contains("Lotus Spa Silom Prepaid Card 250.00 Total 250.00", page.Text)
        ' Cancel goes back to the one-date choice and its box.
        page.Post("btnCancel", "Cancel")
        Assert.Contains("name=""txtSelectDate1""", page.Html)
        Assert.DoesNotContain("name=""txtSelectDateStart""", page.Html)
        ' The regex picks out the input tag named RadioButton6, and the test asserts that
        ' "checked" is absent from it.
        Assert.DoesNotContain("checked", Regex.Match(page.Html, "<input[^>]*""RadioButton6""[^>]*>").Value)
    End Sub

    <Fact>
    Public Sub PayTypeRefusesNoShopAndBadDate()
        Dim page As New Browser
        page.Open("PayType.aspx")
        ' With no shop chosen, the shop check fires before any date check.
        page.Post("btnOK", "OK")
        Assert.Contains("alert('Please select a shop')", page.Html)
        ' Day 31 of month 2 does not exist, so the day-first date fails to parse.
        page.Post("ListBox1", "500", "txtSelectDate1", "31/2/2026", "btnOK", "OK")
        Assert.Contains("alert('Invalid date')", page.Html)
    End Sub

    <Fact>
    Public Sub CreditCardDetailFiltersByBankAndDates()
        Dim page As New Browser
        page.Open("CreditCard.aspx")
        ' DropDownList4 is the shop, DropDownList1 the bank and DropDownList3 the card type, left
        ' as "All".
        page.Post("DropDownList4", "500", "DropDownList1", "UOB Thai", "DropDownList3", "All",
                  "txtSelectStart", "1/4/2026", "txtSelectEnd", "2/4/2026", "btnGo", "Show")
        Assert.Contains("Amount 02 Apr 2026 6200-0000-0002 7-2027 UnionPay UOB Thai 500.50 Total 500.50", page.Text)
    End Sub

    <Fact>
    Public Sub CreditCardSummarySumsPerBankAndCardTypeWithDrillDownLinks()
        Dim page As New Browser
        page.Open("CreditCard.aspx")
        ' This postback switches the page to the per-bank summary before the filters are posted.
        page.PostBack("RadioButton2", "BankGroup", "RadioButton2")
        page.Post("DropDownList4", "500", "DropDownList2", "All", "txtSelectStart", "1/4/2026", "txtSelectEnd", "2/4/2026", "btnGo", "Show")
        Assert.Contains("Amount UnionPay UOB Thai 500.50 Diners Club Thanachart Bank 1,000.00 Total 1,500.50", page.Text)
        ' The href may carry a plain or HTML-encoded ampersand, and the bank name's space arrives
        ' encoded as "+".
        Dim link = Regex.Match(page.Html, "href=""(reportBankDetail\.aspx\?CreditCardType=UnionPay&(?:amp;)?BankName=UOB\+Thai)""")
        Assert.True(link.Success)
        ' The browser needs a raw ampersand, so "&amp;" is turned back before the link is opened.
        page.Open(link.Groups(1).Value.Replace("&amp;", "&"))
        Assert.Contains("RC042026/0501 500.50 Total 500.50", page.Text)
    End Sub

    <Fact>
    Public Sub CreditCardRefusesNoFilterAndBadDate()
        Dim page As New Browser
        page.Open("CreditCard.aspx")
        page.Post("DropDownList4", "500", "btnGo", "Show")
        Assert.Contains("alert('Please select a bank, card type or date')", page.Html)
        ' Month 13 is out of range in a day-first date.
        page.Post("DropDownList4", "500", "txtSelectStart", "1/13/2026", "btnGo", "Show")
        Assert.Contains("alert('Invalid date')", page.Html)
        ' A page change of the detail grid stops at the same alert (data/24-mixed-cases.sql: 51 payments of shop 2400).
        page.Post("DropDownList4", "2400", "txtSelectStart", "1/8/2026", "txtSelectEnd", "1/8/2026", "btnGo", "Show")
        Assert.Contains("3600-0000-2400", page.Text)
        ' The next-page click posts an invalid start date, so the date check must also run when
        ' the grid changes page.
        page.Click("&gt;", "txtSelectStart", "1/13/2026")
        ' Exactly one alert must be in the page, so the paging step does not add a second alert or
        ' a grid error.
        Assert.Equal(1, Regex.Matches(page.Html, "alert\(").Count)
        Assert.Contains("alert('Invalid date')", page.Html)
    End Sub

    <Fact>
    Public Sub MoneyCouponOneDayListsReceiptsAndTotal()
        Dim page As New Browser
        page.Open("MoneyCoupon.aspx")
        page.Post("txtSearch", "Rakdee", "txtSelectDate", "2/4/2026", "btnOK", "OK")
        Assert.Contains("Amount RC042026/0503 Somchai Rakdee 150.00 Total 150.00", page.Text)
        ' A day that does not exist gets the same alert as on the other report pages.
        page.Post("txtSelectDate", "30/2/2026", "btnOK", "OK")
        Assert.Contains("alert('Invalid date')", page.Html)
    End Sub

    <Fact>
    Public Sub MoneyCouponRangeKeepsDatesBetween()
        Dim page As New Browser
        page.Open("MoneyCoupon.aspx")
        ' Range mode has to be switched on by postback before the start and end boxes can be
        ' posted.
        page.PostBack("RadioButton2", "DateGroup", "RadioButton2")
        page.Post("txtSearch", "Rakdee", "txtSelectDateStart", "3/4/2026", "txtSelectDateEnd", "10/4/2026", "btnOK", "OK")
        Assert.Contains("Amount RC042026/0504 Somchai Rakdee 75.00 Total 75.00", page.Text)
    End Sub
End Class
