' Shows one smart card's transaction history as a grid with a running balance and a closing total
' row, for the card and member given in the query string. Page_Load opens the connection, loads
' the localized text table, sets labels, grid headers and header color, then calls myBindData.
' pageDataGrid and myBindData share oConn and textTable, so both must be filled by Page_Load
' before any rebind. Page_Unload closes oConn at the end of every request.
Imports System.Data.Odbc
Imports System.Web.UI.HtmlControls
Imports POSMySQL.POSControl
Imports SYNClass
Public Class CardDetail
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Replaced in Page_Load by the connection EstablishConnection returns; every query and every
    ''' ClassWeb call on this page uses it.
    ''' </summary>
    Dim oConn As OdbcConnection = New OdbcConnection
    Dim oMyConn As New CDBUtil
    Dim mDateStart As DateTime = Nothing
    Dim mDateEnd As DateTime = Nothing
    Dim mStrDateStart, mStrDateEnd As String
    Dim runningSum As Single = 0
    Dim getPageText As New DefaultText
    ''' <summary>
    ''' Localized captions read by row position, so the order of rows GetText returns must not
    ''' change; row 12 marks zero-id transactions and row 20 labels the total row.
    ''' </summary>
    Dim textTable As New DataTable
    ''' <summary>
    ''' Number of history rows found, not counting the total row added later.
    ''' </summary>
    Dim RcdCount As Integer

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        oConn = oMyConn.EstablishConnection
        ' Session("LangID") must hold a number, because CInt throws on a missing or non-numeric
        ' value before any label is set.
        textTable = getPageText.GetText(100, CInt(Session("LangID")), oConn)
        Label7.Text = textTable.Rows(3).Item("TextParamValue")
        Label3.Text = textTable.Rows(8).Item("TextParamValue")
        Label5.Text = textTable.Rows(10).Item("TextParamValue")
        DataGrid1.Columns(0).HeaderText = textTable.Rows(11).Item("TextParamValue")
        DataGrid1.Columns(1).HeaderText = textTable.Rows(16).Item("TextParamValue")
        DataGrid1.Columns(2).HeaderText = textTable.Rows(13).Item("TextParamValue")
        DataGrid1.Columns(3).HeaderText = textTable.Rows(21).Item("TextParamValue")
        DataGrid1.Columns(4).HeaderText = textTable.Rows(9).Item("TextParamValue")

        Dim dgColor As String = GlobalParam.AdminBGColor
        If dgColor <> "" Then
            ' A color such as "#336699" becomes "&H336699", which CInt reads as hexadecimal,
            ' giving red 0x33, green 0x66 and blue 0x99.
            dgColor = "&H" & Mid(dgColor, 2)
            DataGrid1.HeaderStyle.BackColor = System.Drawing.Color.FromArgb(CInt(dgColor))
        End If

        ' Runs on every request, postbacks included, so the grid is bound before any paging event
        ' handler runs.
        myBindData()
    End Sub

    ' Closes the connection that Page_Load opened, whichever way the request went.
    Private Sub Page_Unload(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Unload
        oConn.Close()
    End Sub

    Sub myBindData()
        Dim dt_new, dt As DataTable
        Dim index As Integer = 0
        ' Both ids come straight from the query string; only the cleaned copies below go into the
        ' SQL text.
        Dim CardID As String = Request.QueryString("CardID")
        Dim MemberID As String = Request.QueryString("MemberID")
        Dim cardNumber As Long
        Dim safeCardID As String = "0"
        ' Any CardID that does not parse as a Long, including a missing one, becomes 0 and matches
        ' no card.
        If Long.TryParse(CardID, cardNumber) Then safeCardID = cardNumber.ToString()
        ' Doubles backslashes and single quotes so the value stays inside its quoted literal, e.g.
        ' O'Neil becomes O''Neil.
        Dim safeMemberID As String = Replace(Replace(MemberID, "\", "\\"), "'", "''")
        Dim strSQL As String
        ' MemberID "xxx" picks the non-member query. It fills mName with "Non Member" and leaves
        ' ExpireDate and StaffName as empty strings. An empty ExpireDate is not DBNull, so the
        ' label shows blank rather than "No Expire".
        If MemberID <> "xxx" Then
            ' Joins card info, members, history and staff for one member and one card, sorted
            ' oldest first so the running total builds in time order.
            strSQL = "Select DISTINCT ph.HistoryDateTime as HistoryTime,CONCAT(m.MemberFirstName,m.MemberLastName) as memberName, " & _
                    "CurrentAmountMoney,amount,DATE_FORMAT(HistoryDateTime,'%d %b %Y')as HistoryDateTime,Transactionid,DATE_FORMAT(ExpireDate,'%d %b %Y')as ExpireDate,Computerid," & _
                    "  ph.Staffid,CONCAT(st.StaffFirstName, ' ', st.StaffLastName) as StaffName,  CONCAT(m.MemberFirstName,' ',m.MemberLastName) as mName " & _
                    "From SmartCardInfo pf, Members m, SmartCardHistory ph, Staffs st, Provinces pr  " & _
                    "Where(pf.Deleted = 0 And pf.MemberID <> 0) and m.MemberID = '" & safeMemberID & "' and pf.CardID = " & safeCardID & ""
            strSQL += " AND pf.MemberID = m.MemberID   and pf.CardID = ph.CardID  and ph.Staffid = st.Staffid ORDER BY ph.HistoryDateTime"
        Else
            ' Matches only cards whose MemberID is 0 or less.
            strSQL = "Select DISTINCT ph.HistoryDateTime as HistoryTime,CurrentAmountMoney,amount,DATE_FORMAT(HistoryDateTime,'%d %b %Y')as HistoryDateTime,Transactionid, '' as ExpireDate,Computerid,  " & _
                "ph.Staffid, '' as StaffName,'Non Member' as mName  From SmartCardInfo pf, Members m, SmartCardHistory ph, " & _
                "Staffs st, Provinces pr Where(pf.Deleted = 0 And pf.MemberID <= 0) and pr.LangID = 2 and pf.CardID = " & safeCardID & ""
            strSQL += " and pf.CardID = ph.CardID and ph.Staffid = st.Staffid ORDER BY ph.HistoryDateTime"
        End If
        Try
            dt = ClassWeb.ListDataMember(strSQL, oConn)
            ' With no rows, dt_new is still Nothing, so the grid renders empty and the name,
            ' expiry and card labels keep their previous values.
            If dt.Rows.Count = 0 Then
                DataGrid1.DataSource = dt_new
                DataGrid1.DataBind()
                Exit Sub
            End If
            ' Added before the copy so dt_new receives both display columns; Total is added only
            ' to dt_new.
            dt.Columns.Add(New DataColumn("Transactionid1", Type.GetType("System.String")))
            dt.Columns.Add(New DataColumn("Amount1", Type.GetType("System.String")))
            dt_new = dt.Copy
            dt_new.Columns.Add(New DataColumn("Total", Type.GetType("System.String")))
            ' Seeds the first row's Total; the loop below writes every row's Total again.
            dt_new.Rows(0)("Total") = 0
            Dim Amount As Double
            Dim total As Double
            If IsDBNull(dt.Rows(0).Item("mName")) Then
                lblName.Text = ""
            Else
                lblName.Text = dt.Rows(0).Item("mName")
            End If

            If IsDBNull(dt.Rows(0).Item("ExpireDate")) Then
                lblExpireDateTime.Text = "No Expire"
            Else
                lblExpireDateTime.Text = dt.Rows(0).Item("ExpireDate")
            End If
            ' Encoded because the raw query value is written into the page markup.
            lblCardID.Text = Server.HtmlEncode(CardID)
            For index = 0 To dt.Rows.Count - 1
                ' A row with a null transaction or computer id gets blank display text in its
                ' columns.
                If IsDBNull(dt.Rows(index).Item("Transactionid")) Or IsDBNull(dt.Rows(index).Item("Computerid")) Then
                    dt.Rows(index).Item("Transactionid1") = ""
                    dt_new.Rows(index).Item("Amount1") = "0.00"
                    dt_new.Rows(index).Item("HistoryDateTime") = ""
                    dt_new.Rows(index).Item("StaffName") = ""
                    dt_new.Rows(index).Item("Total") = "0.00"
                End If
                ' A zero transaction or computer id marks a row without an order; it is drawn in
                ' blue with the row 12 caption and its amount shown signed.
                If dt.Rows(index).Item("Transactionid") = 0 Or dt.Rows(index).Item("Computerid") = 0 Then
                    dt.Rows(index).Item("Transactionid1") = "<strong><font color='#0000FF'>" & textTable.Rows(12).Item("TextParamValue") & " </font></strong> "
                    dt_new.Rows(index).Item("Transactionid1") = dt.Rows(index).Item("Transactionid1")
                    Amount = dt.Rows(index).Item("Amount")
                    dt_new.Rows(index).Item("Amount1") = "<strong><font color='#0000FF'>" & Format(Amount, "##,##0.00") & " </font></strong> "
                    dt_new.Rows(index).Item("HistoryDateTime") = "<strong><font color='#0000FF'>" & dt_new.Rows(index).Item("HistoryDateTime") & " </font></strong> "
                    dt_new.Rows(index).Item("StaffName") = "<strong><font color='#0000FF'>" & dt_new.Rows(index).Item("StaffName") & " </font></strong> "
                    dt_new.Rows(index).Item("Total") = "<strong><font color='#0000FF'>" & dt_new.Rows(index).Item("Total") & " </font></strong> "
                Else
                    If IsDBNull(dt.Rows(index).Item("Transactionid")) Or IsDBNull(dt.Rows(index).Item("Computerid")) Then
                        dt.Rows(index).Item("Transactionid1") = ""
                        dt_new.Rows(index).Item("Amount1") = "0.00"
                        dt_new.Rows(index).Item("HistoryDateTime") = ""
                        dt_new.Rows(index).Item("StaffName") = ""
                        dt_new.Rows(index).Item("Total") = "0.00"
                    Else
                        ' Rows with both ids show the code ClassWeb.GentCode builds from them
                        ' instead of the raw numbers.
                        dt_new.Rows(index).Item("Transactionid1") = ClassWeb.GentCode(CStr(dt.Rows(index).Item("Transactionid")), CStr(dt.Rows(index).Item("Computerid")), oConn)
                        Amount = dt.Rows(index).Item("Amount")
                        ' Shown as an absolute value in parentheses, so -150.5 appears as
                        ' "(150.50)".
                        dt_new.Rows(index).Item("Amount1") = Format(Math.Abs(Amount), "(##,##0.00)")
                    End If
                End If
                ' Adds the signed amount: a 500 row followed by a -150.5 row gives Totals of
                ' 500.00 and then 349.50.
                total += Amount
                dt_new.Rows(index).Item("Total") = Format(total, "##,##0.00")
            Next
            RcdCount = dt.Rows.Count
            ' Resets to the first page only on the first request, so a paging postback keeps the
            ' index pageDataGrid sets.
            If Not Page.IsPostBack Then
                DataGrid1.CurrentPageIndex = 0
            End If
            RecordCount.Text = "<b><font color=red>" & RcdCount & "</font> records found"
            ' The appended total row uses text row 20 as its label, today's date and the final
            ' running total.
            Dim drt As DataRow = dt_new.NewRow()
            drt("Transactionid1") = textTable.Rows(20).Item("TextParamValue")
            drt("HistoryDateTime") = Format(Now(), "dd MMM yyyy")
            ' Negative totals use the parenthesized pattern; zero or positive totals use the plain
            ' one.
            If total < 0 Then
                drt("Amount1") = Format(total, "(##,##0.00)")
            Else
                drt("Amount1") = Format(total, "##,##0.00")
            End If
            dt_new.Rows.Add(drt)
            DataGrid1.DataSource = dt_new
            DataGrid1.DataBind()

        Catch ex As Exception
            ' Any failure in the query, conversion or binding is shown to the user as a browser
            ' alert instead of an error page.
            DisplayAlert(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Page_Load has already bound the grid once in this request; this binds again so the new page
    ''' index takes effect.
    ''' </summary>
    Public Sub pageDataGrid(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs)
        ' Set CurrentPageIndex to the page the user clicked.
        DataGrid1.CurrentPageIndex = e.NewPageIndex
        ' Rebind the data.
        myBindData()
    End Sub

    Sub DisplayAlert(ByVal message As String)


        ' A new GUID as the key means that several alerts in one request are each registered
        ' rather than merged into one.
        RegisterClientScriptBlock(System.Guid.NewGuid().ToString(), "<script language=""JavaScript"">" & GetAlertScript(message) & "</script>")


    End Sub

    Function GetAlertScript(ByVal message As String) As String
        ' Backslashes are escaped first so the backslashes added for quotes and line breaks are
        ' not doubled; "It's" becomes alert('It\'s');.
        Return "alert('" & message.Replace("\", "\\").Replace("'", "\'").Replace(vbCr, "\r").Replace(vbLf, "\n") & "');"
    End Function

    Sub DisplayPopup(ByVal url As String, ByVal options As String)
        ' Startup scripts are written at the end of the form, so the popup opens after the page
        ' elements exist.
        RegisterStartupScript(System.Guid.NewGuid().ToString(), "<script language=""JavaScript"">" & GetPopupScript(url, options) & "</script>")
    End Sub

    Function GetPopupScript(ByVal url As String, ByVal options As String) As String
        ' url and options go inside double-quoted JavaScript strings as given, so callers must
        ' pass values that contain no double quotes.
        Return "var w = window.open(""" & url & """, null, """ & options & """);"
    End Function


End Class
