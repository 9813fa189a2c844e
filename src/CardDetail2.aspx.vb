' Shows the history of one prepaid card, chosen by the CardID and MemberID query string values.
' Page_Load opens the ODBC connection, loads the page's label texts for the session language, sets
' the grid headers and header colour, then calls myBindData. myBindData queries the history,
' builds display copies of the rows with a running total, appends a current-balance row and binds
' the grid. The connection lives in the oConn field so that pageDataGrid, which rebinds after a
' page change, and Page_Unload, which closes it, use the same one. Errors raised while binding are
' shown as a browser alert instead of being thrown.
Imports System.Data.Odbc
Imports SYNClass
Imports POSMySQL.POSControl
Imports System.Data.SqlClient
Imports System.Drawing
Imports System.Text.RegularExpressions

Public Class CardDetail2
    Inherits System.Web.UI.Page
    Protected WithEvents Label8 As System.Web.UI.WebControls.Label
    Protected WithEvents lblName As System.Web.UI.WebControls.Label
    Protected WithEvents Label7 As System.Web.UI.WebControls.Label
    Protected WithEvents lblTel As System.Web.UI.WebControls.Label
    Protected WithEvents lblAddress As System.Web.UI.WebControls.Label
    Protected WithEvents Label6 As System.Web.UI.WebControls.Label
    Protected WithEvents lblExpireDateTime As System.Web.UI.WebControls.Label
    Protected WithEvents Label5 As System.Web.UI.WebControls.Label
    Protected WithEvents lblCardID As System.Web.UI.WebControls.Label
    Protected WithEvents Label4 As System.Web.UI.WebControls.Label
    Protected WithEvents RecordCount As System.Web.UI.WebControls.Label
    Protected WithEvents Label3 As System.Web.UI.WebControls.Label
    Protected WithEvents lblPageCount As System.Web.UI.WebControls.Label
    Protected WithEvents DataGrid1 As System.Web.UI.WebControls.DataGrid

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    'CODEGEN: This method call is required by the Web Form Designer
    'Do not modify it using the code editor.
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region
    ''' <summary>
    ''' Page_Load replaces this with the connection EstablishConnection returns, so every later
    ''' query runs on that one.
    ''' </summary>
    Dim oConn As New System.Data.Odbc.OdbcConnection

    Dim oMyConn As New POSMySQL.POSControl.CDBUtil

    Dim mDateStart As Date = Nothing
    Dim mDateEnd As Date = Nothing
    Dim mStrDateStart As String
    Dim mStrDateEnd As String
    Dim dt1 As DataTable
    Dim runningSum As Single = 0
    Dim getPageText As New POSMySQL.POSControl.DefaultText
    ''' <summary>
    ''' Holds the localized label strings, read by row position, so code below depends on the order
    ''' of the rows GetText returns.
    ''' </summary>
    Dim textTable As New DataTable

    ''' <summary>
    ''' Counts the history rows of the last bind; the balance row appended afterwards is not
    ''' included.
    ''' </summary>
    Private RcdCount As Integer
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        oConn = oMyConn.EstablishConnection

        ' Must run before myBindData, which reads rows 12 and 20 of this table. A table with fewer
        ' rows than an index used below throws.
        textTable = getPageText.GetText(100, Session("LangID"), oConn)
        ' Put user code to initialize the page here

        Label7.Text = textTable.Rows(3).Item("TextParamValue")
        Label3.Text = textTable.Rows(8).Item("TextParamValue")
        Label5.Text = textTable.Rows(10).Item("TextParamValue")

        ' The text rows are not in grid order, so each of the five column headers picks its own
        ' row.
        DataGrid1.Columns(0).HeaderText = textTable.Rows(11).Item("TextParamValue")
        DataGrid1.Columns(1).HeaderText = textTable.Rows(16).Item("TextParamValue")
        DataGrid1.Columns(2).HeaderText = textTable.Rows(13).Item("TextParamValue")
        DataGrid1.Columns(3).HeaderText = textTable.Rows(21).Item("TextParamValue")
        DataGrid1.Columns(4).HeaderText = textTable.Rows(9).Item("TextParamValue")


        Dim AdminBGColor As String = GlobalParam.AdminBGColor
        If AdminBGColor <> "" Then
            ' Mid drops the first character and "&H" lets CInt read the rest as hex, for example
            ' "#336699" becomes "&H336699", which is 3368601, passed to FromArgb.
            AdminBGColor = "&H" & Mid(AdminBGColor, 2)
            DataGrid1.HeaderStyle.BackColor = Color.FromArgb(CInt(AdminBGColor))

        End If

        ' Runs on every load, postbacks included, so the grid is rebuilt from the database on each
        ' request.
        myBindData()


    End Sub

    ' Closes the connection that Page_Load opened, whichever way the request went.
    Private Sub Page_Unload(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Unload
        oConn.Close()
    End Sub

    ''' <summary>
    ''' Builds and binds the card history: dt keeps the raw query rows, and dtNew, a copy, holds the
    ''' display strings, running total and final balance row.
    ''' </summary>
    Sub myBindData()
        Dim dt As DataTable, dtNew As DataTable
        Dim i As Integer
        Dim SQLSTR1 As String

        Dim CardID As String = Request.QueryString("CardID")
        Dim MemberID As String = Request.QueryString("MemberID")

        ' "xxx" selects the second query, which reads cards whose MemberID is at most 0 and
        ' returns fixed text for the name columns.
        If MemberID <> "xxx" Then
            ' MemberID is embedded inside quotes with backslashes and single quotes doubled, and
            ' CardID goes through ToSqlNumber, so a non-numeric CardID becomes 0.
            SQLSTR1 = "Select DISTINCT ph.HistoryDateTime as HistoryTime,pf.CardNo,CONCAT(m.MemberFirstName,m.MemberLastName) as memberName, CurrentAmountMoney,amount,DATE_FORMAT(HistoryDateTime,'%d %b %Y')as HistoryDateTime,Transactionid,DATE_FORMAT(ExpireDate,'%d %b %Y')as ExpireDate,Computerid,  ph.Staffid,CONCAT(st.StaffFirstName, ' ', st.StaffLastName) as StaffName,  CONCAT(m.MemberFirstName,' ',m.MemberLastName) as mName From PrepaidCardInfo pf, Members m, PrepaidCardHistory ph, Staffs st, Provinces pr  Where(pf.Deleted = 0 And pf.PayTypeID = 9 And pf.MemberID <> 0) and m.MemberID = '" & Replace(Replace(MemberID, "\", "\\"), "'", "''") & "' and pf.CardID = " & ToSqlNumber(CardID) & " AND pf.MemberID = m.MemberID   and pf.CardID = ph.CardID  and pf.PayTypeID = ph.PayTypeID  and ph.Staffid = st.Staffid ORDER BY ph.HistoryDateTime"
        Else
            ' ExpireDate comes back as '' rather than NULL here, so the expiry label shows blank
            ' instead of "No Expire".
            SQLSTR1 = "Select DISTINCT ph.HistoryDateTime as HistoryTime,pf.CardNo,CurrentAmountMoney,amount,DATE_FORMAT(HistoryDateTime,'%d %b %Y')as HistoryDateTime,Transactionid, '' as ExpireDate,Computerid,  ph.Staffid, '' as StaffName,'Non Member' as mName  From PrepaidCardInfo pf, Members m, PrepaidCardHistory ph, Staffs st, Provinces pr Where(pf.Deleted = 0 And pf.PayTypeID = 9 And pf.MemberID <= 0) and pr.LangID = 2 and pf.CardID = " & ToSqlNumber(CardID) & " and pf.CardID = ph.CardID  and pf.PayTypeID = ph.PayTypeID  and ph.Staffid = st.Staffid ORDER BY ph.HistoryDateTime"
        End If

        Try
            dt = ClassWeb.ListDataMember(SQLSTR1, oConn)
            ' dtNew has not been assigned yet, so the grid is bound to Nothing and shows no rows.
            If dt.Rows.Count = 0 Then
                DisplayAlert("Data No Found!")
                DataGrid1.DataSource = dtNew
                DataGrid1.DataBind()
                Exit Sub
            Else

            End If

            ' The name, expiry and card number labels come from the first row, since the query
            ' joins every row to the same card.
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

            lblCardID.Text = dt.Rows(0).Item("CardNo")

            ' These two columns are added to dt before the copy so dtNew has them too; Total
            ' exists only in dtNew.
            dt.Columns.Add(New DataColumn("Transactionid1", Type.GetType("System.String")))
            dt.Columns.Add(New DataColumn("Amount1", Type.GetType("System.String")))

            dtNew = dt.Copy
            dtNew.Columns.Add(New DataColumn("Total", Type.GetType("System.String")))

            dtNew.Rows(0).Item("Total") = 0
            Dim amount As Double, total As Double
            For i = 0 To dt.Rows.Count - 1
                ' Rows with a zero Transactionid or Computerid show the fixed text from textTable
                ' row 12 and the signed amount in bold blue. Other rows show the code GentCode
                ' builds from both ids and the amount without its sign.
                If dt.Rows(i).Item("Transactionid") = 0 Or dt.Rows(i).Item("Computerid") = 0 Then
                    dt.Rows(i).Item("Transactionid1") = "<strong><font color='#0000FF'>" & textTable.Rows(12).Item("TextParamValue") & " </font></strong> "
                    dtNew.Rows(i).Item("Transactionid1") = dt.Rows(i).Item("Transactionid1")
                    amount = dt.Rows(i).Item("Amount")
                    dtNew.Rows(i).Item("Amount1") = "<strong><font color='#0000FF'>" & Format(amount, "##,##0.00") & " </font></strong> "
                    dtNew.Rows(i).Item("HistoryDateTime") = "<strong><font color='#0000FF'>" & dtNew.Rows(i).Item("HistoryDateTime") & " </font></strong> "
                    dtNew.Rows(i).Item("StaffName") = "<strong><font color='#0000FF'>" & dtNew.Rows(i).Item("StaffName") & " </font></strong> "
                    dtNew.Rows(i).Item("Total") = "<strong><font color='#0000FF'>" & dtNew.Rows(i).Item("Total") & " </font></strong> "
                Else
                    dtNew.Rows(i).Item("Transactionid1") = SYNClass.ClassWeb.GentCode(dtNew.Rows(i).Item("Transactionid"), dtNew.Rows(i).Item("Computerid"), oConn)

                    amount = dt.Rows(i).Item("Amount")
                    ' The parentheses are literal characters in the format, so -120.5 is shown as
                    ' "(120.50)".
                    dtNew.Rows(i).Item("Amount1") = Format(Math.Abs(amount), "(##,##0.00)")
                End If
                ' Each amount is added with its stored sign, in the order of the history time.
                ' For example, 500 followed by -120.50 gives totals of 500.00 and 379.50.
                total += amount
                dtNew.Rows(i).Item("Total") = Format(total, "##,##0.00")
            Next

            ' Taken before the balance row is added, so the label reports history rows only.
            RcdCount = dt.Rows.Count
            ' On a postback the index restored from view state is kept, and pageDataGrid later
            ' sets the new one and binds again.
            If Not Page.IsPostBack Then
                DataGrid1.CurrentPageIndex = 0
            End If

            RecordCount.Text = "<b><font color=red>" & RcdCount & "</font> records found"

            ' CurrentAmountMoney is a card-level value repeated on every row, so row 0 supplies
            ' it. It ends the grid as a row dated today, labelled from textTable row 12's
            ' neighbour row 20, with an empty Total cell.
            Dim currentAmount As Double = dt.Rows(0).Item("CurrentAmountMoney"), dR As DataRow

            dR = dtNew.NewRow
            dR.Item("Transactionid1") = textTable.Rows(20).Item("TextParamValue")
            dR.Item("HistoryDateTime") = Format(Now, "dd MMM yyyy")
            dR.Item("Amount1") = Format(currentAmount, "##,##0.00")
            dtNew.Rows.Add(dR)

            DataGrid1.DataSource = dtNew
            DataGrid1.DataBind()
        Catch eSQL As Exception
            ' Any exception in the block, including a missing column or text row, ends up here as
            ' an alert.
            DisplayAlert(eSQL.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The grid's data source is not kept between requests, so a page change has to query and bind
    ''' again.
    ''' </summary>
    Sub pageDataGrid(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs)

        DataGrid1.CurrentPageIndex = e.NewPageIndex


        myBindData()
    End Sub


    ''' <summary>
    ''' A fresh GUID key for each call means several alerts in one request are all registered
    ''' instead of replacing one another.
    ''' </summary>
    Public Sub DisplayAlert(ByVal message As String)
        Me.RegisterClientScriptBlock(System.Guid.NewGuid().ToString(), "<script language=""JavaScript"">" + GetAlertScript(message) + "</script>")
    End Sub
    Public Function GetAlertScript(ByVal message As String) As String
        ' Backslashes are doubled first so the ones added for quotes stay single, and CR and LF
        ' become escapes because a raw line break would end the script string. For example, It's
        ' becomes alert('It\'s');.
        Return "alert('" + message.Replace("\", "\\").Replace("'", "\'").Replace(vbCr, "\r").Replace(vbLf, "\n") + "');"
    End Function

    ''' <summary>
    ''' RegisterStartupScript places the script at the end of the form, so it runs after the page's
    ''' elements are loaded.
    ''' </summary>
    Public Sub DisplayPopup(ByVal url As String, ByVal options As String)
        Me.RegisterStartupScript(System.Guid.NewGuid().ToString(), "<script language=""JavaScript"">" + GetPopupScript(url, options) + "</script>")
    End Sub
    Public Function GetPopupScript(ByVal url As String, ByVal options As String) As String
        ' url and options go between double quotes as given, so neither may contain a double
        ' quote.
        Return "var w = window.open(""" + url + """, null, """ + options + """);"
    End Function

    ''' <summary>
    ''' Accepts only an optional minus sign followed by digits across the whole trimmed text. " 42 "
    ''' gives "42" and "-7" stays "-7", while "4.5", "12abc" or an empty value give "0".
    ''' </summary>
    Private Function ToSqlNumber(ByVal value As String) As String
        value = Trim(value)
        If Regex.IsMatch(value, "\A-?[0-9]+\z") Then
            Return value
        End If
        Return "0"
    End Function

End Class
