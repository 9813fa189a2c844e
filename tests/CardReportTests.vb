' The smart-card and prepaid-card lists and their top-up reports (data: data/07-cards.sql; more
' cards in data/13-equal-rows.sql, data/15-smartcards.sql and data/24-mixed-cases.sql).
Public Class CardReportTests
    ''' <summary>
    ''' Opens a report page and posts the given name/value pairs with btnOK last; a repeated name,
    ''' such as ListBox1, posts each of its values.
    ''' </summary>
    Private Shared Function Fill(page As String, ParamArray fields() As String) As Browser
        Dim b As New Browser
        b.Open(page)
        b.Post(fields.Concat({"btnOK", "OK"}).ToArray())
        Return b
    End Function

    ' Opens the card history that the list links a card's amount to.
    Private Shared Function Follow(list As Browser, url As String) As Browser
        ' Regex.Escape makes the url match literally, so the href must hold a raw & and not &amp;.
        ' With no match the group is empty, and Assert.Equal fails showing the expected link.
        Dim href = Regex.Match(list.Html, "href=""(" & Regex.Escape(url) & ")""").Groups(1).Value
        Assert.Equal(url, href)
        Dim detail As New Browser
        ' A new browser opens the link, so the detail page is read in a session of its own.
        detail.Open(href)
        Return detail
    End Function

    <Fact>
    Public Sub SmartCardShowAllListsMemberCardsWithRemainingLinkedToCardDetail()
        Dim page As New Browser
        page.Open("SmartCard.aspx")
        page.Post("btnSelect", "Search")
        ' Each row reads phone, card number, name, mobile and member code, then the card's amounts
        ' and expiry.
        Assert.Contains("02-700-0001 700 Ratree Chanta 081-700-0001 M-700 1,500.00 1,300.00 30 Jun 2027", page.Text)
        Assert.Contains("02-700-0002 701 Wichai Boonmee 081-700-0002 M-701 1,750.00 1,750.00 31 Mar 2027", page.Text)
        Assert.Contains("Smart card history", Follow(page, "CardDetail.aspx?CardID=700&MemberID=700").Text)
    End Sub

    <Fact>
    Public Sub SmartCardShowAllListsEveryCardOnceAcrossPages()
        Dim page As New Browser
        page.Open("SmartCard.aspx")
        page.Post("btnSelect", "Search")
        ' Card and member IDs are taken from the links on each page; non-member cards carry xxx as
        ' MemberID.
        Dim links = Regex.Matches(page.Html, "CardDetail\.aspx\?CardID=(\d+)&MemberID=(\w+)").Cast(Of Match).ToList()
        ' Click follows the pager's "&gt;" postback link to the second page.
        page.Click("&gt;")
        Assert.Contains("02-715-1507 1507 Card Holder1507 081-715-1507 M-1507 800.00 800.00", page.Text)
        Assert.Contains("xxx 702 NoMember xxx xxx 300.00 300.00", page.Text)
        Assert.Contains("Name Non Member Card no 702", Follow(page, "CardDetail.aspx?CardID=702&MemberID=xxx").Text)
        links.AddRange(Regex.Matches(page.Html, "CardDetail\.aspx\?CardID=(\d+)&MemberID=(\w+)").Cast(Of Match))
        Dim cards = links.Select(Function(m) m.Groups(1).Value & ":" & m.Groups(2).Value).ToList()
        ' Each listed card must appear exactly once over both pages, member and non-member alike.
        ' With the Distinct check no card repeats, and card 1508 is never listed.
        For Each card In {"400:400", "700:700", "701:701", "1500:1500", "1507:1507", "401:xxx", "702:xxx", "1300:xxx"}
            Assert.Equal(1, cards.Where(Function(c) c = card).Count())
        Next
        Assert.Equal(cards.Count, cards.Distinct().Count())
        Assert.DoesNotContain("1508", String.Join(" ", cards))
    End Sub

    <Fact>
    Public Sub CardListsNameTheirColumnsAndSearchBoxes()
        For Each list In {"SmartCard.aspx", "Prepaid.aspx"}
            Dim page As New Browser
            page.Open(list)
            ' The caption sits in the cell right before its box, so a caption paired with the
            ' wrong box fails.
            Assert.Contains(">Mobile</span></td><td><input type=""text"" name=""txtByMobile""", page.Html)
            Assert.Contains(">Last name</span></td><td><input type=""text"" name=""txtByLastName""", page.Html)
            ' The show-all button is btnSelect on SmartCard.aspx but btnShow on Prepaid.aspx.
            page.Post(If(list = "SmartCard.aspx", "btnSelect", "btnShow"), "Search")
            Assert.Contains("Phone Card no Name Mobile Member code", page.Text)
        Next
    End Sub

    <Fact>
    Public Sub SmartCardSearchListsOnlyTheMatchingMember()
        Dim page As New Browser
        page.Open("SmartCard.aspx")
        ' Choosing RadioButton2 for ShowMode turns the page to its search form, whose Find button
        ' is btnShow.
        page.Post("ShowMode", "RadioButton2", "btnSelect", "Search")
        ' A partial first name is enough to match.
        page.Post("txtByName", "Wich", "btnShow", "Find")
        Assert.Contains("701 Wichai Boonmee", page.Text)
        Assert.DoesNotContain("Ratree", page.Text)
        page.Post("txtByName", "Nobody", "btnShow", "Find")
        Assert.Contains("alert('Data No Found!')", page.Html)
        ' txtByName must be blanked: Browser posts the form's current values, so the earlier
        ' "Nobody" would still be sent.
        page.Post("txtByName", "", "txtByCardNo", "701", "btnShow", "Find")
        Assert.Contains("701 Wichai Boonmee", page.Text)
        Assert.DoesNotContain("Ratree", page.Text)
    End Sub

    <Fact>
    Public Sub PrepaidShowAllListsMemberAndNonMemberCardsLinkedToCardDetail2()
        Dim page As New Browser
        page.Open("Prepaid.aspx")
        page.Post("btnShow", "Search")
        Assert.Contains("xxx P-701 NoMember xxx xxx 450.00", page.Text)
        Assert.Contains("02-700-0001 P-700 Ratree Chanta 081-700-0001 M-700 850.00 31 Jan 2027", page.Text)
        ' Prepaid rows link only to CardDetail2.aspx.
        Assert.DoesNotContain("CardDetail.aspx", page.Html)
        Dim detail = Follow(page, "CardDetail2.aspx?CardID=700&MemberID=700")
        Assert.Contains("Ratree Chanta Card no P-700", detail.Text)
        Assert.Contains("Non Member Card no P-701", Follow(page, "CardDetail2.aspx?CardID=701&MemberID=xxx").Text)
        Assert.Contains("xxx PP-1500 NoMember xxx xxx 450.00", page.Text)
        ' Only the total's date is matched by a pattern rather than a fixed value.
        Assert.Matches("Non Member Card no PP-1500 .* Top-up 02 May 2026 450.00 450.00 Total \d\d \w{3} \d{4} 450.00",
                       Follow(page, "CardDetail2.aspx?CardID=1500&MemberID=xxx").Text)
    End Sub

    <Fact>
    Public Sub PrepaidSearchTotalsTheMatchingMemberCards()
        Dim page As New Browser
        page.Open("Prepaid.aspx")
        page.Post("ShowMode", "RadioButton2", "btnShow", "Search")
        page.Post("txtByMemberCode", "M-70", "btnSubmit1", "Find")
        ' Member code M-70 matches both member cards, 850.00 + 1,200.00 = 2,050.00 in the total,
        ' and no non-member card.
        Assert.Contains("M-700 850.00 31 Jan 2027 02-700-0002 P-702 Wichai Boonmee 081-700-0002 M-701 1,200.00 28 Feb 2027 Total 2,050.00", page.Text)
        Assert.DoesNotContain("NoMember", page.Text)
        ' The member code is cleared so that only the card number is searched.
        page.Post("txtByMemberCode", "", "txtByCardNo", "P-2450", "btnSubmit1", "Find")
        Assert.Contains("P-2450 Zin Kaew", page.Text)
        Assert.DoesNotContain("P-700", page.Text)
    End Sub

    <Fact>
    Public Sub PrepaidNewListStartsOnItsFirstPage()
        Dim page As New Browser
        page.Open("Prepaid.aspx")
        page.Post("btnShow", "Search")
        ' The pager moves the grid to its second page before the search, which must still show its
        ' results from the first: no alert, and the total.
        page.Click("&gt;")
        Assert.Contains("P-2451 Zin Pong", page.Text)
        page.Post("ShowMode", "RadioButton2", "btnShow", "Search")
        page.Post("txtByMemberCode", "M-70", "btnSubmit1", "Find")
        Assert.DoesNotContain("alert(", page.Html)
        Assert.Contains("Total 2,050.00", page.Text)
    End Sub

    <Fact>
    Public Sub SmartCardFillShowsOneShopsTopUpsAndDeductionsInTheRange()
        ' For one shop, top-ups of 1,000.00 + 1,000.00 less the bracketed 500.00 deduction give
        ' 1,500.00.
        Dim page = Fill("SmartCardFill.aspx", "ListBox1", "700", "txtSelectDateStart", "1/3/2026", "txtSelectDateEnd", "31/3/2026")
        Assert.Contains("Orchid Spa Ari Top-up M-700 700 1,000.00 Ratree Chanta Orchid Spa Ari Deduction M-700 700 (500.00) Ratree Chanta " &
                        "Orchid Spa Ari Top-up M-700 700 1,000.00 Ratree Chanta Total 1,500.00", page.Text)
    End Sub

    <Fact>
    Public Sub SmartCardFillAddsEveryPickedShopByWhereTheTopUpWasMade()
        ' Repeating ListBox1 picks two shops: 1,500.00 + 2,000.00 + 300.00 = 3,800.00.
        Dim page = Fill("SmartCardFill.aspx", "ListBox1", "700", "ListBox1", "701", "txtSelectDateStart", "1/3/2026", "txtSelectDateEnd", "31/3/2026")
        Assert.Contains("Orchid Spa Thonglor Top-up M-701 701 2,000.00 Wichai Boonmee Orchid Spa Ari Top-up 702 300.00 Total 3,800.00", page.Text)
    End Sub

    <Fact>
    Public Sub SmartCardFillRefusesNoShopAndAReversedRange()
        ' With no ListBox1 pair, the post carries only what the form itself has selected, and the
        ' shop alert is expected even though a start date is given.
        Assert.Contains("alert('Please select a shop')", Fill("SmartCardFill.aspx", "txtSelectDateStart", "1/3/2026").Html)
        Dim page = Fill("SmartCardFill.aspx", "ListBox1", "701", "txtSelectDateStart", "31/3/2026", "txtSelectDateEnd", "1/3/2026")
        Assert.Contains("alert('Invalid date')", page.Html)
        ' A blank start with an end set is refused too, so this report needs both dates.
        Assert.Contains("alert('Invalid date')", Fill("SmartCardFill.aspx", "ListBox1", "700", "txtSelectDateStart", "", "txtSelectDateEnd", "31/3/2026").Html)
    End Sub

    <Fact>
    Public Sub PrePaidFillShowsEachTopUpOnceWithItsCard()
        Dim page = Fill("PrePaidFill.aspx", "ListBox1", "700", "txtSelectDateStart", "1/3/2026", "txtSelectDateEnd", "31/3/2026")
        ' 1,000.00 - 50.00 + 450.00 = 1,400.00.
        Assert.Contains("Orchid Spa Ari Top-up M-700 700 1,000.00 Ratree Chanta Orchid Spa Ari Deduction M-700 700 (50.00) Ratree Chanta " &
                        "Orchid Spa Ari Top-up 701 450.00 Total 1,400.00", page.Text)
    End Sub

    <Fact>
    Public Sub PrePaidFillAddsEveryPickedShop()
        Dim page = Fill("PrePaidFill.aspx", "ListBox1", "700", "ListBox1", "701", "txtSelectDateStart", "1/2/2026", "txtSelectDateEnd", "31/3/2026")
        ' With both shops and the wider range, the total is 2,600.00, which includes the second
        ' shop's 1,200.00 top-up.
        Assert.Contains("Orchid Spa Thonglor Top-up M-701 702 1,200.00 Wichai Boonmee Total 2,600.00", page.Text)
    End Sub

    <Fact>
    Public Sub PrePaidFillRefusesABadDate()
        Dim page = Fill("PrePaidFill.aspx", "ListBox1", "700", "txtSelectDateStart", "abc", "txtSelectDateEnd", "abc")
        ' This page's alert reads "Invalid Date!", unlike the "Invalid date" of
        ' SmartCardFill.aspx.
        Assert.Contains("alert('Invalid Date!')", page.Html)
        page = Fill("PrePaidFill.aspx", "ListBox1", "700", "txtSelectDateStart", "", "txtSelectDateEnd", "31/3/2026")
        Assert.Contains("alert('Invalid Date!')", page.Html)
    End Sub
End Class
