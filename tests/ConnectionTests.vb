' Every page closes the database connection that it opens, whichever way the request ends: first loads,
' refusals, empty results and postbacks that bind nothing. Run alone, after the other tests, so that only
' these requests open connections.
<CollectionDefinition("Connections", DisableParallelization:=True)>
Public Class ConnectionCollection
End Class

''' <summary>
''' Being in the Connections collection, which disables parallel runs, keeps other tests' requests
''' from changing the counts.
''' </summary>
<Collection("Connections")>
Public Class ConnectionTests
    ' The site's open connections to the database (user pos), less this query's own.
    Private Shared Function OpenConnections() As Integer
        ' Runs the mariadb client. -N drops the column header so the output is just the number,
        ' and the minus one leaves out the client's own session.
        Dim start As New System.Diagnostics.ProcessStartInfo("mariadb", "-h127.0.0.1 -P3307 -upos -ppos -N -e ""select count(*) - 1 from information_schema.processlist where user = 'pos'""") With {.RedirectStandardOutput = True}
        Using mariadb = System.Diagnostics.Process.Start(start)
            Dim text = mariadb.StandardOutput.ReadToEnd()
            mariadb.WaitForExit()
            Return CInt(text.Trim())
        End Using
    End Function

    <Fact>
    Public Sub PagesCloseTheirConnectionOnEveryPath()
        ' A Nothing value means only the first GET; otherwise the pairs are posted once, to reach
        ' refusals, cancels and empty results.
        Dim requests As New List(Of KeyValuePair(Of String, String())) From {
            New KeyValuePair(Of String, String())("DetailVendor.aspx?VendorID=0", Nothing),
            New KeyValuePair(Of String, String())("MoneyCoupon.aspx", {"btnCancel", "Cancel"}),
            New KeyValuePair(Of String, String())("OrderDetail11.aspx?TransactionID=403&ComputerID=1", Nothing),
            New KeyValuePair(Of String, String())("orderdetail.aspx?TransactionID=402&ComputerID=1", Nothing),
            New KeyValuePair(Of String, String())("PayType.aspx", {"btnOK", "OK"}),
            New KeyValuePair(Of String, String())("SmartCardFill.aspx", {"btnCancel", "Cancel"}),
            New KeyValuePair(Of String, String())("CardDetail.aspx?CardID=400&MemberID=400", Nothing),
            New KeyValuePair(Of String, String())("CardDetail2.aspx?CardID=700&MemberID=700", Nothing),
            New KeyValuePair(Of String, String())("reportBankDetail.aspx?CreditCardType=None&BankName=None", Nothing),
            New KeyValuePair(Of String, String())("Comment.aspx?AppointmentID=1001", {"txtComment", "", "btnInsert", "Save"}),
            New KeyValuePair(Of String, String())("Prepaid.aspx", Nothing),
            New KeyValuePair(Of String, String())("SmartCard.aspx", Nothing),
            New KeyValuePair(Of String, String())("SearchOrder.aspx", {"btnCancel", "Cancel"}),
            New KeyValuePair(Of String, String())("SearchCriteria.aspx", Nothing),
            New KeyValuePair(Of String, String())("otherfood1.aspx", {"btnCancel", "Cancel"}),
            New KeyValuePair(Of String, String())("Input.aspx", {"btnSave", "Save"}),
            New KeyValuePair(Of String, String())("SessionReports.aspx", {"btnOK", "OK"}),
            New KeyValuePair(Of String, String())("Void.aspx", {"btnOK", "OK"}),
            New KeyValuePair(Of String, String())("CreditCard.aspx", Nothing)}
        Dim leaks As New List(Of String)
        For Each request In requests
            ' Counts are taken before and after each page, so a leak is charged to that page
            ' alone.
            Dim before = OpenConnections()
            ' Three requests, each from a new browser and so a new session; a page that leaks once
            ' per request raises the count by three.
            For i = 1 To 3
                Dim page As New Browser
                page.Open(request.Key)
                If request.Value IsNot Nothing Then page.Post(request.Value)
            Next
            Dim after = OpenConnections()
            ' Any rise is recorded; a fall is ignored.
            If after > before Then leaks.Add(request.Key & " left " & (after - before) & " open")
        Next
        ' Every leaking page is reported together in the failure message, not just the first.
        Assert.True(leaks.Count = 0, String.Join("; ", leaks))
    End Sub
End Class
