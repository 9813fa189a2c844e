' Jobs 17-20: the smart-card and prepaid-card lists and their top-up reports (data: data/07-cards.sql).
Public Class CardReportTests
    Private Shared Function Fill(page As String, ParamArray fields() As String) As Browser
        Dim b As New Browser
        b.Open(page)
        b.Post(fields.Concat({"btnOK", "OK"}).ToArray())
        Return b
    End Function

    ' Opens the card history that the list links a card's amount to.
    Private Shared Function Follow(list As Browser, url As String) As Browser
        Dim href = Regex.Match(list.Html, "href=""(" & Regex.Escape(url) & ")""").Groups(1).Value
        Assert.Equal(url, href)
        Dim detail As New Browser
        detail.Open(href)
        Return detail
    End Function

    <Fact>
    Public Sub SmartCardShowAllListsMemberCardsWithRemainingLinkedToCardDetail()
        Dim page As New Browser
        page.Open("SmartCard.aspx")
        page.Post("btnSelect", "Search")
        Assert.Contains("02-700-0001 700 Ratree Chanta 081-700-0001 M-700 1,500.00 1,300.00 30 Jun 2027", page.Text)
        Assert.Contains("02-700-0002 701 Wichai Boonmee 081-700-0002 M-701 1,750.00 1,750.00 31 Mar 2027", page.Text)
        Assert.DoesNotContain("CardID=702&", page.Html)
        Assert.Contains("Smart card history", Follow(page, "CardDetail.aspx?CardID=700&MemberID=700").Text)
    End Sub

    <Fact>
    Public Sub SmartCardSearchListsOnlyTheMatchingMember()
        Dim page As New Browser
        page.Open("SmartCard.aspx")
        page.Post("ShowMode", "RadioButton2", "btnSelect", "Search")
        page.Post("txtByName", "Wich", "btnShow", "Find")
        Assert.Contains("701 Wichai Boonmee", page.Text)
        Assert.DoesNotContain("Ratree", page.Text)
        page.Post("txtByName", "Nobody", "btnShow", "Find")
        Assert.Contains("alert('Data No Found!')", page.Html)
    End Sub

    <Fact>
    Public Sub PrepaidShowAllListsMemberAndNonMemberCardsLinkedToCardDetail2()
        Dim page As New Browser
        page.Open("Prepaid.aspx")
        page.Post("btnShow", "Search")
        Assert.Contains("xxx P-701 NoMember xxx xxx 450.00", page.Text)
        Assert.Contains("02-700-0001 P-700 Ratree Chanta 081-700-0001 M-700 850.00 31 Jan 2027", page.Text)
        Assert.DoesNotContain("CardDetail.aspx", page.Html)
        Dim detail = Follow(page, "CardDetail2.aspx?CardID=700&MemberID=700")
        Assert.Contains("Ratree Chanta Card no P-700", detail.Text)
        Assert.Contains("Non Member Card no P-701", Follow(page, "CardDetail2.aspx?CardID=701&MemberID=xxx").Text)
    End Sub

    <Fact>
    Public Sub PrepaidSearchTotalsTheMatchingMemberCards()
        Dim page As New Browser
        page.Open("Prepaid.aspx")
        page.Post("ShowMode", "RadioButton2", "btnShow", "Search")
        page.Post("txtByMemberCode", "M-70", "btnSubmit1", "Find")
        Assert.Contains("M-700 850.00 31 Jan 2027 02-700-0002 P-702 Wichai Boonmee 081-700-0002 M-701 1,200.00 28 Feb 2027 Total 2,050.00", page.Text)
        Assert.DoesNotContain("NoMember", page.Text)
    End Sub

    <Fact>
    Public Sub SmartCardFillShowsOneShopsTopUpsAndDeductionsInTheRange()
        Dim page = Fill("SmartCardFill.aspx", "ListBox1", "700", "txtSelectDateStart", "1/3/2026", "txtSelectDateEnd", "31/3/2026")
        Assert.Contains("Orchid Spa Ari Top-up M-700 700 1,000.00 Ratree Chanta Orchid Spa Ari Deduction M-700 700 (500.00) Ratree Chanta " &
                        "Orchid Spa Ari Top-up M-700 700 1,000.00 Ratree Chanta Total 1,500.00", page.Text)
    End Sub

    <Fact>
    Public Sub SmartCardFillAddsEveryPickedShopByWhereTheTopUpWasMade()
        Dim page = Fill("SmartCardFill.aspx", "ListBox1", "700", "ListBox1", "701", "txtSelectDateStart", "1/3/2026", "txtSelectDateEnd", "31/3/2026")
        Assert.Contains("Orchid Spa Thonglor Top-up M-701 701 2,000.00 Wichai Boonmee Orchid Spa Ari Top-up 702 300.00 Total 3,800.00", page.Text)
    End Sub

    <Fact>
    Public Sub SmartCardFillRefusesNoShopAndAReversedRange()
        Assert.Contains("alert('Please select a shop')", Fill("SmartCardFill.aspx", "txtSelectDateStart", "1/3/2026").Html)
        Dim page = Fill("SmartCardFill.aspx", "ListBox1", "701", "txtSelectDateStart", "31/3/2026", "txtSelectDateEnd", "1/3/2026")
        Assert.Contains("alert('Invalid date')", page.Html)
    End Sub

    <Fact>
    Public Sub PrePaidFillShowsEachTopUpOnceWithItsCard()
        Dim page = Fill("PrePaidFill.aspx", "ListBox1", "700", "txtSelectDateStart", "1/3/2026", "txtSelectDateEnd", "31/3/2026")
        Assert.Contains("Orchid Spa Ari Top-up M-700 700 1,000.00 Ratree Chanta Orchid Spa Ari Deduction M-700 700 (50.00) Ratree Chanta " &
                        "Orchid Spa Ari Top-up 701 450.00 Total 1,400.00", page.Text)
    End Sub

    <Fact>
    Public Sub PrePaidFillAddsEveryPickedShop()
        Dim page = Fill("PrePaidFill.aspx", "ListBox1", "700", "ListBox1", "701", "txtSelectDateStart", "1/2/2026", "txtSelectDateEnd", "31/3/2026")
        Assert.Contains("Orchid Spa Thonglor Top-up M-701 702 1,200.00 Wichai Boonmee Total 2,600.00", page.Text)
    End Sub

    <Fact>
    Public Sub PrePaidFillRefusesABadDate()
        Dim page = Fill("PrePaidFill.aspx", "ListBox1", "700", "txtSelectDateStart", "abc", "txtSelectDateEnd", "abc")
        Assert.Contains("alert('Invalid Date!')", page.Html)
    End Sub
End Class
