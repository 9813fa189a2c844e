' Builds a page that lists smart card history rows with TransactionID 0 for the chosen shops and
' date range, then shows them in a grid with a status text and a closing total row. Page_Load
' opens the ODBC connection, loads the localized text table and labels every control from it by
' row position. On the first request it also sets both dates to today and fills the shop list.
' btnOK and paging both call mBindData, which needs textTable from Page_Load, validates the input
' through ChkDate and builds the SQL. A single shop found by mBindListBox1 is kept in ViewState
' and switches mBindData to a query for that shop alone.
Imports System.Drawing
Imports System.Data.Odbc
Imports POSMySQL.POSControl
Imports SYNClass
Imports SYNClass.ClassWeb

Public Class SmartCardFill
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents ListBox1 As System.Web.UI.WebControls.ListBox
    Protected WithEvents txtSelectDateStart As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtSelectDateEnd As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label
    Protected WithEvents Label3 As System.Web.UI.WebControls.Label
    Protected WithEvents DataGrid1 As System.Web.UI.WebControls.DataGrid
    Protected WithEvents btnOK As System.Web.UI.WebControls.Button
    Protected WithEvents btnCancel As System.Web.UI.WebControls.Button

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

#End Region

    Dim oConn As New OdbcConnection
    Dim oMyConn As New CDBUtil
    Dim getUsr As New ClassWeb
    Dim getPageText As New DefaultText
    ''' <summary>
    ''' Localized strings for this page, read by row index (0 to 14) in Page_Load and mBindData, so
    ''' the order of rows returned by GetText matters.
    ''' </summary>
    Dim textTable As New DataTable
    Dim dt As New DataTable
    ''' <summary>
    ''' SQL text shared by mBindData and mBindListBox1; each one overwrites it before use.
    ''' </summary>
    Dim pStrSQL As String
    Dim i As Integer
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub
    Public Sub DisplayAlert(ByVal message As String)
        ' A fresh Guid key makes every alert in one request register separately, since registering
        ' a second block under an existing key is ignored.
        RegisterClientScriptBlock(System.Guid.NewGuid.ToString(), "<script language=""JavaScript"">" & GetAlertScript(message) & "</script>")
    End Sub
    Public Function GetAlertScript(ByVal message As String) As String
        '<summary>
        'Replaces the single quote with a backward slash and a single quote pair.
        'Used to prevent javascript functions from throwing errors
        '</summary>
        '<param name=message></param>
        GetAlertScript = "alert('" & message.Replace("\", "\\").Replace("'", "\'").Replace(vbCr, "\r").Replace(vbLf, "\n") & "');"
    End Function

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim strColor As String = Reports.GlobalParam.AdminBGColor
        If strColor <> "" Then
            ' The setting is expected as "#RRGGBB"; dropping the first character and adding "&H"
            ' lets CInt read it as hexadecimal, e.g. "#336699" gives "&H336699" = 3368601.
            strColor = "&H" & Mid(strColor, 2)

            DataGrid1.HeaderStyle.BackColor = Color.FromArgb(CInt(strColor))
        End If
        'Put user code to initialize the page here
        oConn = oMyConn.EstablishConnection
        ' Loads text group 116 in the session's language; every label, header, alert and status
        ' below is picked from this table by position.
        textTable = getPageText.GetText(116, CInt(Session("LangID")), oConn)

        btnOK.Text = textTable.Rows(0).Item("TextParamValue")
        btnCancel.Text = textTable.Rows(1).Item("TextParamValue")

        Label1.Text = textTable.Rows(2).Item("TextParamValue")
        Label2.Text = textTable.Rows(3).Item("TextParamValue")
        Label3.Text = textTable.Rows(4).Item("TextParamValue")
        ' The first column header reuses row 2, the same text as Label1.
        DataGrid1.Columns(0).HeaderText = textTable.Rows(2).Item("TextParamValue")
        DataGrid1.Columns(1).HeaderText = textTable.Rows(14).Item("TextParamValue")
        DataGrid1.Columns(2).HeaderText = textTable.Rows(8).Item("TextParamValue")
        DataGrid1.Columns(3).HeaderText = textTable.Rows(9).Item("TextParamValue")
        DataGrid1.Columns(4).HeaderText = textTable.Rows(10).Item("TextParamValue")
        DataGrid1.Columns(5).HeaderText = textTable.Rows(11).Item("TextParamValue")

        If Not IsPostBack Then
            ' Fills only on the first request so user edits survive postbacks; the d/m/yyyy text
            ' is later read back by IsDate and CDate under the current culture.
            txtSelectDateStart.Text = Day(Now()) & "/" & Month(Now()) & "/" & Year(Now())
            txtSelectDateEnd.Text = Day(Now()) & "/" & Month(Now()) & "/" & Year(Now())
            mBindListBox1()
        End If
    End Sub

    ' Closes the connection that Page_Load opened, whichever way the request went.
    Private Sub Page_Unload(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Unload
        oConn.Close()
    End Sub

    ''' <summary>
    ''' Checks the selection and dates, queries the history, turns each row into a display row and
    ''' adds a total row before binding the grid.
    ''' </summary>
    Public Sub mBindData()
        Dim dblTotalAmount As Double
        Dim dblAmount As Double
        Dim datShow As New DataTable
        Dim datShowRow As DataRow

        ' All columns are strings so the parenthesized amounts and the HTML total label fit in the
        ' same table.
        datShow.Columns.Add(New DataColumn("ProductLevelName", Type.GetType("System.String")))
        datShow.Columns.Add(New DataColumn("Status", Type.GetType("System.String")))
        datShow.Columns.Add(New DataColumn("MemberCode", Type.GetType("System.String")))
        datShow.Columns.Add(New DataColumn("CardID", Type.GetType("System.String")))
        datShow.Columns.Add(New DataColumn("Amount", Type.GetType("System.String")))
        datShow.Columns.Add(New DataColumn("Membername", Type.GetType("System.String")))
        datShow.Columns.Add(New DataColumn("CreateDate", Type.GetType("System.String")))

        ' A shop selection is required only when mBindListBox1 did not store a single shop in
        ' ViewState.
        If ViewState("ProductLevelID") Is Nothing Then
            If ListBox1.SelectedIndex = -1 Then
                DisplayAlert(textTable.Rows(6).Item("TextParamValue"))
                Exit Sub
            End If
        End If
        ' ChkDate returns "xxx" for any invalid or reversed date input, otherwise a fragment
        ' (possibly empty) that is appended to the WHERE clause.
        Dim strChkDate As String = ChkDate()
        If strChkDate = "xxx" Then
            DisplayAlert(textTable.Rows(7).Item("TextParamValue"))
            Exit Sub
        End If
        If ViewState("ProductLevelID") Is Nothing Then
            ' Several shops: the IN list is built from the list box selection, and the shown date
            ' comes from the history row, with the year shifted by 543.
            pStrSQL = "SELECT productlevel.ProductLevelName,members.MemberCode,smartcardinfo.CardID,FORMAT(smartcardhistory.Amount,2)as Amount,CONCAT(MemberFirstName,' ',MemberLastName)as Membername,CONCAT(DAYOFMONTH(smartcardhistory.HistoryDateTime),' ',MONTHNAME(smartcardhistory.HistoryDateTime),' ',(YEAR(smartcardhistory.HistoryDateTime))+543)as CreateDate " _
            & "FROM (((smartcardhistory INNER JOIN smartcardinfo ON smartcardhistory.CardID = smartcardinfo.CardID AND smartcardhistory.ProductLevelID = smartcardinfo.ProductLevelID) INNER JOIN productlevel ON " _
            & "smartcardhistory.ProductLevelID = productlevel.ProductLevelID) LEFT OUTER JOIN members ON smartcardinfo.MemberID = members.MemberID) " _
            & "WHERE (smartcardhistory.TransactionID = 0) " & strChkDate & " And smartcardhistory.InsertProductLevelID IN " & getUsr.mSelectListBox(ListBox1)
        Else
            ' Single shop: filters on the stored ID, and the shown date comes from
            ' smartcardinfo.CreateDate while the date filter still applies to HistoryDateTime.
            pStrSQL = "SELECT productlevel.ProductLevelName,members.MemberCode,smartcardinfo.CardID,FORMAT(smartcardhistory.Amount,2)as Amount,CONCAT(MemberFirstName,' ',MemberLastName)as Membername,CONCAT(DAYOFMONTH(smartcardinfo.CreateDate),' ',MONTHNAME(smartcardinfo.CreateDate),' ',(YEAR(smartcardinfo.CreateDate))+543)as CreateDate " _
            & "FROM (((smartcardhistory INNER JOIN smartcardinfo ON smartcardhistory.CardID = smartcardinfo.CardID AND smartcardhistory.ProductLevelID = smartcardinfo.ProductLevelID) INNER JOIN productlevel ON " _
            & "smartcardhistory.ProductLevelID = productlevel.ProductLevelID) LEFT OUTER JOIN members ON smartcardinfo.MemberID = members.MemberID) " _
            & "WHERE (smartcardhistory.TransactionID = 0) " & strChkDate & " And smartcardhistory.InsertProductLevelID = " & CInt(ViewState("ProductLevelID"))
        End If
        Try
            dt = ListDataMember(pStrSQL, oConn)
            ' With no rows, an empty table is bound so old results disappear and no total row is
            ' added.
            If dt.Rows.Count = 0 Then
                'IF DataTable has no data 
                DataGrid1.DataSource = datShow
                DataGrid1.DataBind()
                Exit Sub
            End If
            For i = 0 To dt.Rows.Count - 1
                ' Amount arrives as text from FORMAT (two decimals, thousands separators) and is
                ' compared to zero through implicit conversion.
                If dt.Rows(i).Item("Amount") < 0 Then
                    datShowRow = datShow.NewRow()
                    datShowRow.Item("ProductLevelName") = dt.Rows(i).Item("ProductLevelName")
                    datShowRow.Item("MemberCode") = dt.Rows(i).Item("MemberCode")
                    datShowRow.Item("CardID") = dt.Rows(i).Item("CardID")
                    datShowRow.Item("Membername") = dt.Rows(i).Item("Membername")
                    datShowRow.Item("CreateDate") = dt.Rows(i).Item("CreateDate")
                    datShowRow.Item("Status") = textTable.Rows(13).Item("TextParamValue")
                    ' Negative amounts are shown as their absolute value in parentheses with
                    ' status row 13, e.g. -1250.5 becomes "(1,250.50)"; other amounts keep their
                    ' text and get status row 12.
                    dblAmount = Math.Abs(CDbl(dt.Rows(i).Item("Amount")))
                    datShowRow.Item("Amount") = Format(dblAmount, "(##,##0.00)")
                    datShow.Rows.Add(datShowRow)
                Else
                    datShowRow = datShow.NewRow()
                    datShowRow.Item("ProductLevelName") = dt.Rows(i).Item("ProductLevelName")
                    datShowRow.Item("MemberCode") = dt.Rows(i).Item("MemberCode")
                    datShowRow.Item("CardID") = dt.Rows(i).Item("CardID")
                    datShowRow.Item("Amount") = dt.Rows(i).Item("Amount")
                    datShowRow.Item("Membername") = dt.Rows(i).Item("Membername")
                    datShowRow.Item("CreateDate") = dt.Rows(i).Item("CreateDate")
                    datShowRow.Item("Status") = textTable.Rows(12).Item("TextParamValue")
                    datShow.Rows.Add(datShowRow)
                End If
                ' Exactly one display row is added per query row, so datShow row i matches dt row
                ' i and its displayed Amount is what gets added to the total.
                dblTotalAmount = dblTotalAmount + CDbl(datShow.Rows(i).Item("Amount"))

            Next
            ' The total row fills only MemberCode, with a red HTML label, and Amount, formatted
            ' without parentheses.
            datShowRow = datShow.NewRow()
            datShowRow.Item("MemberCode") = "<font color='#FF0000'>" & textTable.Rows(5).Item("TextParamValue") & "</font>"
            datShowRow.Item("Amount") = Format(dblTotalAmount, "##,##0.00")
            datShow.Rows.Add(datShowRow)
            DataGrid1.DataSource = datShow
            DataGrid1.DataBind()
        Catch ex As Exception
            DisplayAlert(ex.Message)
            Exit Sub
        Finally
            ' The connection is closed on success, on failure and on the early exit for an empty
            ' result.
            oConn.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Fills the list box with shops (IsShop = 1, not deleted, excluding ProductLevelID 1). Exactly
    ''' one shop is also stored in ViewState so mBindData can query it without a selection; zero
    ''' shops leave the list empty and raise an alert.
    ''' </summary>
    Public Sub mBindListBox1()
        Dim dtShop As New DataTable
        pStrSQL = "Select ProductLevelID,ProductlevelName From ProductLevel Where (IsShop = 1 And not(ProductLevelID = 1) And Deleted = 0);"
        Try
            dtShop = ListDataMember(pStrSQL, oConn)
            ListBox1.Items.Clear()
            If dtShop.Rows.Count = 0 Then
                DisplayAlert("Not Found Shop!")
                Exit Sub
            ElseIf dtShop.Rows.Count = 1 Then
                ViewState("ProductLevelID") = dtShop.Rows(0).Item("ProductLevelID")
                ListBox1.DataSource = dtShop
                ListBox1.DataTextField = "ProductlevelName"
                ListBox1.DataValueField = "ProductLevelID"
                ListBox1.DataBind()
            Else
                ListBox1.DataSource = dtShop
                ListBox1.DataTextField = "ProductlevelName"
                ListBox1.DataValueField = "ProductLevelID"
                ListBox1.DataBind()
            End If

        Catch ex As Exception
            DisplayAlert(ex.Message)
            Exit Sub
        Finally
            oConn.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Turns the two date boxes into a HistoryDateTime range from the start date up to the day
    ''' after the end date (one day when only the start is given or both are equal), returns an
    ''' empty string when both are blank, or returns "xxx" for bad input.
    ''' </summary>
    Public Function ChkDate() As String

        ' Refuses a start later than the end before any other case is looked at.
        If IsDate(txtSelectDateStart.Text) AndAlso IsDate(txtSelectDateEnd.Text) AndAlso CDate(txtSelectDateStart.Text) > CDate(txtSelectDateEnd.Text) Then
            Return "xxx"
        End If
        If txtSelectDateStart.Text = "" And txtSelectDateEnd.Text = "" Then
            Return ""
        ElseIf txtSelectDateStart.Text <> "" And txtSelectDateEnd.Text = "" Then
            If IsDate(txtSelectDateStart.Text) Then
                Return " And smartcardhistory.HistoryDateTime >= " & FormatDate(CDate(txtSelectDateStart.Text)) & " And smartcardhistory.HistoryDateTime <= " & FormatDate(CDate(txtSelectDateStart.Text).AddDays(1))
            Else
                Return "xxx"
            End If
        ElseIf txtSelectDateStart.Text = txtSelectDateEnd.Text Then
            If Not IsDate(txtSelectDateStart.Text) Then
                Return "xxx"
            End If
            Return " And smartcardhistory.HistoryDateTime >= " & FormatDate(CDate(txtSelectDateStart.Text)) & " And smartcardhistory.HistoryDateTime <= " & FormatDate(CDate(txtSelectDateStart.Text).AddDays(1))
        ElseIf txtSelectDateStart.Text <> "" And txtSelectDateEnd.Text <> "" Then
            If Not IsDate(txtSelectDateStart.Text) Then
                Return "xxx"
            Else
                If Not IsDate(txtSelectDateEnd.Text) Then
                    Return "xxx"
                ElseIf CDate(txtSelectDateStart.Text) > CDate(txtSelectDateEnd.Text) Then
                    Return "xxx"
                Else
                    Return " And smartcardhistory.HistoryDateTime >= " & FormatDate(CDate(txtSelectDateStart.Text)) & " And smartcardhistory.HistoryDateTime <= " & FormatDate(CDate(txtSelectDateEnd.Text).AddDays(1))
                End If
            End If
        Else
            ' An end date with no start date is missing its start, so it is refused.
            Return "xxx"
        End If
    End Function

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Returns to the first page because the new filter may produce fewer pages than the
        ' current index.
        DataGrid1.CurrentPageIndex = 0
        mBindData()
    End Sub
    ''' <summary>
    ''' Moves to the requested page and then rebuilds the whole result, since the bound table is not
    ''' kept between requests.
    ''' </summary>
    Public Sub pageDataGrid(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs)
        DataGrid1.CurrentPageIndex = e.NewPageIndex
        mBindData()
    End Sub
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Clears only the inputs; the grid keeps its rows and any shop stored in ViewState stays.
        ListBox1.ClearSelection()
        txtSelectDateStart.Text = ""
        txtSelectDateEnd.Text = ""
    End Sub
End Class
