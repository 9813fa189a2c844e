' Purchase prices (SearchOrder) and purchase documents by vendor (Vendor1)
' (data: data/09-purchasing.sql, Property.YearSetting 0; tests that set 1 put 0 back; a long list: data/16-paging.sql).
Public Class PurchasingReportTests
    ''' <summary>
    ''' Runs the mariadb command-line client against the test database to set Property.YearSetting.
    ''' The test fails if the client exits with a non-zero code.
    ''' </summary>
    Private Shared Sub SetYearSetting(value As Integer)
        Dim info As New System.Diagnostics.ProcessStartInfo("mariadb")
        For Each arg In {"-h127.0.0.1", "-P3307", "-upos", "-ppos", "pos", "-e", "UPDATE Property SET YearSetting = " & value}
            ' Each argument is added on its own through ArgumentList, so the SQL statement with
            ' its spaces is passed as one argument without shell quoting.
            info.ArgumentList.Add(arg)
        Next
        Using p = System.Diagnostics.Process.Start(info)
            ' The method waits for the client to exit, so the update is finished before the next
            ' page request reads the setting.
            p.WaitForExit()
            Assert.Equal(0, p.ExitCode)
        End Using
    End Sub

    ''' <summary>
    ''' Opens SearchOrder and switches the search to name mode by postback, so txtSearch is accepted
    ''' on the next post.
    ''' </summary>
    Private Shared Function OpenSearchOrderByName() As Browser
        Dim page As New Browser
        page.Open("SearchOrder.aspx")
        page.PostBack("RadioButton2", "SearchBy", "RadioButton2")
        Return page
    End Function

    <Fact>
    Public Sub SearchOrderListsPricesOfChosenMaterialsWithVendorLinks()
        Dim page As New Browser
        page.Open("SearchOrder.aspx")
        ' Each drop-down postback narrows the list below it, so materials 900 and 901 can then be
        ' chosen in ListBox1.
        page.PostBack("DropDownList1", "DropDownList1", "900")
        page.PostBack("DropDownList2", "DropDownList2", "900")
        page.Post("ListBox1", "900", "ListBox1", "901", "txtSelectStart", "1/3/2026", "txtSelectEnd", "31/3/2026", "btnOK", "OK")
        Assert.Contains("Siam Oils Malee Srisuk 02-555-0901 Coconut oil 02 Mar 2026 120.00 GR032026/0021", page.Text)
        Assert.Contains("Herb House Somchai Jaidee 02-555-0902 Almond oil 09 Mar 2026 250.50 GR032026/0023", page.Text)
        Assert.Contains("href=""DetailVendor.aspx?VendorID=900""", page.Html)
        ' Only the chosen materials are priced, so a material outside the selection does not
        ' appear.
        Assert.DoesNotContain("Lemongrass", page.Text)
        ' Choosing every group again leaves no department of the earlier group behind.
        Assert.Contains(">Oils</option>", page.Html)
        ' Value 999 is the "every group" choice. The department list must be rebuilt without the
        ' earlier group's entries and without an alert.
        page.PostBack("DropDownList1", "DropDownList1", "999")
        Assert.DoesNotContain("alert(", page.Html)
        Assert.DoesNotContain(">Oils</option>", page.Html)
    End Sub

    <Fact>
    Public Sub SearchOrderByNameShowsBuddhistYearsWhenYearSettingIs1()
        ' With YearSetting 1, document numbers carry the Buddhist year (2026 + 543 = 2569), while
        ' the date column stays Gregorian.
        SetYearSetting(1)
        Try
            Dim page = OpenSearchOrderByName()
            ' Only a start date is posted, and the rows found run from that day on.
            page.Post("txtSearch", "towel", "txtSelectStart", "1/3/2026", "btnOK", "OK")
            Assert.Contains("Cotton Craft Nok Panya 053-555-0903 Bath towel 05 Mar 2026 85.00 GR032569/0022", page.Text)
            Assert.DoesNotContain("Coconut oil", page.Text)
        Finally
            SetYearSetting(0)
        End Try
    End Sub

    <Fact>
    Public Sub SearchOrderNextPageGoesOnInTheSameOrder()
        Dim page = OpenSearchOrderByName()
        page.Post("txtSearch", "Paging towel", "txtSelectStart", "1/7/2026", "txtSelectEnd", "31/8/2026", "btnOK", "OK")
        ' The first page holds 50 rows.
        Assert.Equal(50, Regex.Matches(page.Text, "Paging towel").Count)
        Assert.Contains("Paging towel 00", page.Text)
        page.Click("&gt;")
        Dim items = Regex.Matches(page.Text, "Paging towel (\d\d)").Cast(Of Match).Select(Function(m) m.Groups(1).Value)
        ' The second page must hold exactly items 50 to 54 in order, so the query returns the same
        ' order on every request and no row repeats or goes missing across pages.
        Assert.Equal({"50", "51", "52", "53", "54"}, items)
    End Sub

    <Fact>
    Public Sub SearchOrderRefusesMissingChoiceAndBadDate()
        Dim page = OpenSearchOrderByName()
        ' An empty name with no material chosen gets the missing-choice alert.
        page.Post("txtSearch", "", "btnOK", "OK")
        Assert.Contains("alert('Please select a material or enter a name')", page.Html)
        ' A start date after the end date is also reported as an invalid date.
        page.Post("txtSearch", "oil", "txtSelectStart", "5/3/2026", "txtSelectEnd", "1/3/2026", "btnOK", "OK")
        Assert.Contains("alert('Invalid date')", page.Html)
    End Sub

    <Fact>
    Public Sub Vendor1ListsDocumentsWithTheirOrdersAndTotal()
        Dim page As New Browser
        page.Open("Vendor1.aspx")
        page.Post("ListBox1", "900", "ListBox1", "901", "ListBox1", "902", "txtSelectStart", "1/3/2026", "txtSelectEnd", "31/3/2026", "btnOK", "OK")
        ' 1,350 + 1,700 + 1,000 = 4,050. Two documents from different vendors share one purchase
        ' order, and each is listed with it.
        Assert.Contains("02 Mar 2026 Siam Oils GR032026/0021 PO022026/0011 Main store 1,350.00 " &
                        "05 Mar 2026 Cotton Craft GR032026/0022 PO022026/0012 Spa store 1,700.00 " &
                        "09 Mar 2026 Herb House GR032026/0023 PO022026/0011 Main store 1,000.00 Total 4,050.00", page.Text)
    End Sub

    <Fact>
    Public Sub Vendor1GroupNarrowsVendorListAndStockLevelFilters()
        Dim page As New Browser
        page.Open("Vendor1.aspx")
        Assert.Contains(">Siam Oils<", page.Html)
        ' The group postback reloads ListBox1 with only that group's vendors.
        page.PostBack("DropDownList1", "DropDownList1", "Linen suppliers")
        Assert.DoesNotContain(">Siam Oils<", page.Html)
        ' ListBox2 is the stock-level filter, and it leaves only the document for that store.
        page.Post("ListBox1", "902", "ListBox2", "901", "btnOK", "OK")
        Assert.Contains("Cotton Craft GR032026/0022 PO022026/0012 Spa store 1,700.00 Total 1,700.00", page.Text)
    End Sub

    <Fact>
    Public Sub Vendor1ShowsBuddhistYearsWhenYearSettingIs1()
        SetYearSetting(1)
        Try
            Dim page As New Browser
            page.Open("Vendor1.aspx")
            ' Only an end date is posted.
            page.Post("ListBox1", "900", "txtSelectEnd", "31/3/2026", "btnOK", "OK")
            Assert.Contains("02 Mar 2026 Siam Oils GR032569/0021 PO022569/0011 Main store 1,350.00 Total 1,350.00", page.Text)
        Finally
            SetYearSetting(0)
        End Try
    End Sub

    <Fact>
    Public Sub Vendor1RefusesBadDateAndSaysWhenNothingIsFound()
        Dim page As New Browser
        page.Open("Vendor1.aspx")
        ' Day 32 is invalid. The next post uses a valid date that finds no documents and gets a
        ' different alert.
        page.Post("ListBox1", "900", "txtSelectStart", "32/1/2026", "btnOK", "OK")
        Assert.Contains("alert('Invalid date')", page.Html)
        page.Post("ListBox1", "900", "txtSelectStart", "1/4/2026", "btnOK", "OK")
        Assert.Contains("alert('No data found')", page.Html)
    End Sub
End Class
