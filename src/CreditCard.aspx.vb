' Serves a credit-card payment report page. The user picks a shop, an optional date range, a card
' type and a bank, and the Go button runs either a per-payment detail query or a per-bank summary
' query against the POS database. Page_Load opens an ODBC connection, loads the page texts for the
' session language into textTable and, on the first request, fills the shop, bank and card-type
' lists. btnGo_Click and pageDataGrid build the SQL through ChkData (detail) or ChkData1
' (summary); each returns the marker "xxx" after showing an alert when it refuses the input.
' myBindData then runs the query, appends a total row and binds the chosen grid. Labels, list
' entries and filter tests all read fixed row positions of textTable, so the row order of that
' text set is part of how this page works.
Imports SYNClass.ClassWeb
Imports System.Data.Odbc
Imports System.Threading
Imports System.Globalization
Imports System.Web.UI.WebControls
Imports POSMySQL.POSControl


Public Class CreditCard
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Both radio button captions come from textTable rows 3 and 4 in Page_Load; the rows are not
    ''' read anywhere else in this class.
    ''' </summary>
    Protected WithEvents RadioButton1 As System.Web.UI.WebControls.RadioButton
    ''' <summary>
    ''' Panel6 holds the summary grid DataGrid2. btnGo_Click shows it only on the DropDownList2 path
    ''' and hides Panel5 at the same time.
    ''' </summary>
    Protected WithEvents Panel6 As System.Web.UI.WebControls.Panel
    ''' <summary>
    ''' Detail grid, one row per payment plus a total row. pageDataGrid pages through it by running
    ''' the whole detail query again.
    ''' </summary>
    Protected WithEvents DataGrid1 As System.Web.UI.WebControls.DataGrid
    ''' <summary>
    ''' Panel5 holds the detail grid DataGrid1. btnGo_Click makes it visible whenever the summary
    ''' path is not taken.
    ''' </summary>
    Protected WithEvents Panel5 As System.Web.UI.WebControls.Panel
    ''' <summary>
    ''' Bank filter for the detail query in ChkData. Its first two items are the textTable row 5 and
    ''' row 16 texts; either of them means the query gets no bank condition.
    ''' </summary>
    Protected WithEvents DropDownList1 As System.Web.UI.WebControls.DropDownList
    ''' <summary>
    ''' Bank filter for the summary query in ChkData1. It starts disabled, and btnGo_Click takes the
    ''' summary path only while this list is enabled and not on the row 5 text.
    ''' </summary>
    Protected WithEvents DropDownList2 As System.Web.UI.WebControls.DropDownList
    ''' <summary>
    ''' Card-type filter shared by both queries. Picking the row 5 or the row 16 text adds no
    ''' card-type condition.
    ''' </summary>
    Protected WithEvents DropDownList3 As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Panel1 As System.Web.UI.WebControls.Panel
    Protected WithEvents btnGo As System.Web.UI.WebControls.Button
    Protected WithEvents Label14 As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Shop list filled by mBindDropDownList4. Its SelectedValue is written directly into both
    ''' queries as the ShopID value.
    ''' </summary>
    Protected WithEvents DropDownList4 As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label
    Protected WithEvents Label4 As System.Web.UI.WebControls.Label
    Protected WithEvents DataGrid2 As System.Web.UI.WebControls.DataGrid
    Protected WithEvents RadioButton2 As System.Web.UI.WebControls.RadioButton
    Protected WithEvents txtSelectEnd As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtSelectStart As System.Web.UI.WebControls.TextBox

    ''' <summary>
    ''' Date clauses are kept in fields and not in locals, so a value set by one ChkData or ChkData1
    ''' call stays in place until the next call sets it again.
    ''' </summary>
    Dim DateSelectStart As String
    Dim DateSelectEnd As String
    ''' <summary>
    ''' Shared by mBindDropDownList4 and myBindData. Each of them replaces it with a fresh query
    ''' result before using it.
    ''' </summary>
    Dim dt As DataTable
    Dim mySelectData As Double
    ''' <summary>
    ''' Only used in myBindData, where it wraps bank names in DataGrid2 as popup links.
    ''' </summary>
    Dim getUsr As New SYNClass.ClassWeb
    Dim oConn As New OdbcConnection
    Dim oMyConn As New POSMySQL.POSControl.CDBUtil
    Dim getPageText As New POSMySQL.POSControl.DefaultText
    ''' <summary>
    ''' Localized texts for this page. Page_Load replaces it on every request, before any handler
    ''' reads from it.
    ''' </summary>
    Dim textTable As New DataTable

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
    ''' <summary>
    ''' Fills the shop list. The first entry has value 999 and means no shop is chosen. myBindData
    ''' checks for that value and stops, so no query with ShopID = 999 is ever run.
    ''' </summary>
    Public Sub mBindDropDownList4()
        ' The same mItem variable is reused for every row. A new ListItem is created inside the
        ' loop so that each Add gets its own item and does not overwrite the placeholder.
        Dim i As Integer
        Dim mItem As New ListItem
        ' Lists shop levels except ID 1 and deleted ones. Each row's ID becomes an item value, and
        ' that value later goes into the ShopID condition.
        Dim mSQL As String = "Select ProductLevelID,ProductlevelName From ProductLevel " & _
                                        "Where (IsShop = 1 And not(ProductLevelID = 1) And Deleted = 0);"
        Try
            dt = ListDataMember(mSQL, oConn)
            DropDownList4.Items.Clear()
            ' The placeholder uses text row 21, the same text that Page_Load puts into Label2.
            mItem.Text = textTable.Rows(21).Item("TextParamValue")
            mItem.Value = "999"
            DropDownList4.Items.Add(mItem)
            ' With no shops found, only the placeholder stays in the list, so every later
            ' myBindData call stops at its 999 test.
            If dt.Rows.Count = 0 Then
                Exit Sub
            End If
            For i = 0 To dt.Rows.Count - 1
                mItem = New ListItem
                With mItem
                    .Value = dt.Rows(i).Item("ProductLevelID")
                    .Text = dt.Rows(i).Item("ProductlevelName")
                End With
                DropDownList4.Items.Add(mItem)
            Next
            oConn.Close()
        Catch ex As Exception
            DisplayAlert(ex.Message)

        Finally
            ' The Finally block closes the connection on the normal, the early-exit and the error
            ' path alike.
            oConn.Close()
        End Try
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Put user code to initialize the page here
        oConn = oMyConn.EstablishConnection
        ' Texts are fetched for text set 101 in the language held in Session("LangID"). Later
        ' steps read them by row index, for example row 21 for the shop placeholder and rows 5 and
        ' 16 for the first two entries of each filter list.
        textTable = getPageText.GetText(101, CInt(Session("LangID")), oConn)
        Label2.Text = textTable.Rows(21).Item("TextParamValue")
        Label4.Text = textTable.Rows(1).Item("TextParamValue")
        Label14.Text = textTable.Rows(2).Item("TextParamValue")
        RadioButton1.Text = textTable.Rows(3).Item("TextParamValue")
        RadioButton2.Text = textTable.Rows(4).Item("TextParamValue")
        btnGo.Text = textTable.Rows(6).Item("TextParamValue")
        DataGrid1.Columns(0).HeaderText = textTable.Rows(7).Item("TextParamValue")
        DataGrid1.Columns(1).HeaderText = textTable.Rows(8).Item("TextParamValue")
        DataGrid1.Columns(2).HeaderText = textTable.Rows(9).Item("TextParamValue")
        ' Column 3 of the detail grid and column 0 of the summary grid share the Label4 text (row
        ' 1), and both grids also reuse rows 3 and 10. The same caption is thus shown on matching
        ' columns of both grids.
        DataGrid1.Columns(3).HeaderText = textTable.Rows(1).Item("TextParamValue")
        DataGrid1.Columns(4).HeaderText = textTable.Rows(3).Item("TextParamValue")
        DataGrid1.Columns(5).HeaderText = textTable.Rows(10).Item("TextParamValue")
        DataGrid2.Columns(0).HeaderText = textTable.Rows(1).Item("TextParamValue")
        DataGrid2.Columns(1).HeaderText = textTable.Rows(3).Item("TextParamValue")
        DataGrid2.Columns(2).HeaderText = textTable.Rows(10).Item("TextParamValue")
        ' The lists and their first entries are built only on the first request. The label and
        ' header texts above are set again on every request.
        If Not IsPostBack Then
            mBindDropDownList4()
            Panel1.Visible = True
            ' DropDownList2 starts disabled, so the first Go always takes the detail path until
            ' SelectBank2 enables it.
            DropDownList2.Enabled = False

            ' Each filter list starts with the row 5 and row 16 texts. ChkData and ChkData1
            ' recognise these two entries by their text, not by their value.
            DropDownList1.Items.Add(textTable.Rows(5).Item("TextParamValue"))
            DropDownList1.Items.Add(textTable.Rows(16).Item("TextParamValue"))
            DropDownList2.Items.Add(textTable.Rows(5).Item("TextParamValue"))
            DropDownList2.Items.Add(textTable.Rows(16).Item("TextParamValue"))
            DropDownList3.Items.Add(textTable.Rows(5).Item("TextParamValue"))
            DropDownList3.Items.Add(textTable.Rows(16).Item("TextParamValue"))

            Dim strSel As String
            Dim Dr As DataTable
            Dim i As Integer
            ' DISTINCT keeps each bank name once. Both bank lists get the same names in the same
            ' order, behind their two fixed entries.
            strSel = "Select DISTINCT bankname from bankname"
            Dr = ListDataMember(strSel, oConn)
            For i = 0 To Dr.Rows.Count - 1
                DropDownList1.Items.Add(Dr.Rows(i).Item("bankname"))
                DropDownList2.Items.Add(Dr.Rows(i).Item("bankname"))
            Next
            strSel = "Select DISTINCT CreditCardType from CreditCardType"
            Dr = ListDataMember(strSel, oConn)
            For i = 0 To Dr.Rows.Count - 1
                DropDownList3.Items.Add(Dr.Rows(i).Item("CreditCardType"))
            Next

        End If
        Dim CtrlColor As String = GlobalParam.AdminBGColor
        ' No header colour is set when the parameter is empty. Otherwise the first character is
        ' replaced by "&H" so that CInt reads the rest as hex, for example "#336699" becomes
        ' "&H336699", which is 3368601.
        If CtrlColor <> "" Then
            'Convert Hexadesimals to ARGB
            'Remove #
            CtrlColor = "&H" & Mid(CtrlColor, 2)
            DataGrid1.HeaderStyle.BackColor = System.Drawing.Color.FromArgb(CInt(CtrlColor))
            DataGrid2.HeaderStyle.BackColor = System.Drawing.Color.FromArgb(CInt(CtrlColor))
        End If
        ' The connection is closed again at the end of Page_Load. Page_Unload closes it once more
        ' at the end of the request.
        oConn.Close()
    End Sub

    ' Closes the connection that Page_Load opened, whichever way the request went.
    Private Sub Page_Unload(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Unload
        oConn.Close()
    End Sub

    ''' <summary>
    ''' Runs the query pString and shows the result in pDataGrid, with a total row added at the
    ''' bottom. It does nothing while the shop placeholder 999 is selected, and it only alerts when
    ''' the query returns no rows.
    ''' </summary>
    Public Sub myBindData(ByVal pString As String, ByVal pDataGrid As DataGrid)
        Dim CCTotal As Double
        Dim i As Integer
        Dim nr As DataRow
        ' CDbl works here because every item value in DropDownList4 is numeric: the placeholder
        ' "999" or a ProductLevelID.
        If CDbl(DropDownList4.SelectedValue) = 999 Then
            Exit Sub
        End If
        Try
            dt = ListDataMember(pString, oConn)
            ' When the query returns no rows, DataBind is not called and no total row is built.
            If dt.Rows.Count = 0 Then
                DisplayAlert("Data No Found!")
                Exit Sub
            End If
            ViewState("mySelectData") = mySelectData
            ' The culture is switched to en-US before the loop. The Amount strings made by
            ' FORMAT(...,2), such as "1,234.50", are then read with a comma as group separator and
            ' a period as decimal point when they are added to the Double.
            Thread.CurrentThread.CurrentCulture = New CultureInfo("en-us")
            For i = 0 To dt.Rows.Count - 1
                CCTotal = CCTotal + dt.Rows(i).Item("Amount")
                ' Only the summary grid gets links. The grid is chosen by reference, so passing
                ' any other grid leaves bank names as plain text. Card type and bank are
                ' URL-encoded into the link; a bank "A & B" gives BankName=A+%26+B.
                If pDataGrid Is DataGrid2 Then dt.Rows(i).Item("bankname") = getUsr.getAHrefPopUp(dt.Rows(i).Item("bankname"), "reportBankDetail.aspx?CreditCardType=" & Server.UrlEncode(dt.Rows(i).Item("CreditCardType")) & "&BankName=" & Server.UrlEncode(dt.Rows(i).Item("bankname")), 450, 400)
            Next
            ' The total row is added after the loop, so it is neither summed nor linked. It shows
            ' the text from row 0 and a blank bank; for example, 1234.5 and 200 give "1,434.50".
            nr = dt.NewRow
            nr.Item("CreditCardType") = textTable.Rows(0).Item("TextParamValue")
            nr.Item("bankname") = " "
            nr.Item("Amount") = Format(CCTotal, "##,##0.00")
            dt.Rows.Add(nr)
            pDataGrid.DataSource = dt
            pDataGrid.DataBind()
            oConn.Close()
        Catch ex As Exception
            ' Any failure, such as a missing column or bad SQL, ends as a browser alert carrying
            ' the exception message. The grid is then left unbound.
            DisplayAlert(ex.Message)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Paging applies only to the detail grid. The query is not stored between requests, so it is
    ''' rebuilt from the current control values; values that ChkData refuses stop at its alert.
    ''' </summary>
    Public Sub pageDataGrid(ByVal source As Object, ByVal e As DataGridPageChangedEventArgs)
        Dim mSQL As String
        DataGrid1.CurrentPageIndex = e.NewPageIndex
        ' pageDataGrid only sets CurrentPageIndex; it does not check whether the new page falls
        ' inside the rebound data.
        mSQL = ChkData()
        If mSQL = "xxx" Then Exit Sub
        myBindData(mSQL, DataGrid1)
    End Sub
    ''' <summary>
    ''' Each alert is registered under a new GUID key, so several alerts in one request are all
    ''' emitted; a repeated key would keep only the first block.
    ''' </summary>
    Public Sub DisplayAlert(ByVal message As String)
        RegisterClientScriptBlock(System.Guid.NewGuid.ToString(), _
                   "<script language=""JavaScript"">" & GetAlertScript( _
                   message) & "</script>")
    End Sub
    Public Function GetAlertScript(ByVal message As String) As String
        ' The text goes inside a single-quoted JavaScript string. Backslash is escaped first so
        ' that the backslashes added by the next replacements are not doubled; "It's" becomes
        ' It\'s, and a line break becomes \r\n.
        Return "alert('" & message.Replace("\", "\\").Replace("'", "\'").Replace(vbCr, "\r").Replace(vbLf, "\n") & "');"
    End Function
    Public Sub DisplayPopup(ByVal url As String, ByVal options As String)
        ' Unlike DisplayAlert, this uses a startup script, which ASP.NET writes at the end of the
        ' form instead of near its start.
        RegisterStartupScript(System.Guid.NewGuid.ToString(), _
            "<script language=""JavaScript"">" & GetPopupScript( _
            url, options) & "</script>")
    End Sub
    Public Function GetPopupScript(ByVal url As String, ByVal options As String) As String
        ' url and options are placed between double quotes exactly as given, so a value that
        ' contains a double quote ends the string early.
        Return "var w = window.open(""" & url & """, null, """ & _
        options & """);"
    End Function

    ''' <summary>
    ''' Both grids go back to page 0 so a new search starts on its first page. The date texts are
    ''' also stored in Session for use outside this handler.
    ''' </summary>
    Private Sub btnGo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGo.Click
        Dim mSQL As String
        DataGrid1.CurrentPageIndex = 0
        DataGrid2.CurrentPageIndex = 0
        Session("txtSelectStart") = txtSelectStart.Text
        Session("txtSelectEnd") = txtSelectEnd.Text
        ' The summary path needs DropDownList2 to be enabled and not set to its row 5 text. Every
        ' other case, including the initial disabled state, goes to the detail grid.
        If DropDownList2.SelectedItem.Text <> textTable.Rows(5).Item("TextParamValue") And DropDownList2.Enabled = True Then
            Panel6.Visible = True
            Panel5.Visible = False
            ' The first call only tests for the "xxx" marker, and any alert comes from that call.
            ' On success the second call rebuilds the same string, since no input changes in
            ' between.
            If ChkData1() = "xxx" Then Exit Sub
            mSQL = ChkData1()
            myBindData(mSQL, DataGrid2)
        Else
            Panel5.Visible = True
            Panel6.Visible = False
            If ChkData() = "xxx" Then Exit Sub
            mSQL = ChkData()
            myBindData(mSQL, DataGrid1)
        End If
    End Sub

    ''' <summary>
    ''' Doubles each backslash and each single quote so that list text stays inside its quoted SQL
    ''' literal; O'Brien becomes O''Brien.
    ''' </summary>
    Private Function SqlText(ByVal value As String) As String
        Return value.Replace("\", "\\").Replace("'", "''")
    End Function

    ''' <summary>
    ''' Builds the detail query for DataGrid1, or returns "xxx" after an alert. The base SELECT
    ''' fixes PaytypeID 2, TransactionStatusID 2 and the chosen shop. Optional bank, card-type and
    ''' date conditions follow, and sBindJoin must come last because it ends with ORDER BY. A filter
    ''' is added only when its list shows neither the row 5 nor the row 16 text.
    ''' </summary>
    Public Function ChkData() As String
        Dim mSQL As String
        mSQL = " select DATE_FORMAT(ot.saledate,'%d %b %Y') as saledate," & _
               "pd.CreditCardNo, CONCAT(pd.ExpireMonth,'-',pd.ExpireYear) as ccExpire, " & _
               "cct.CreditCardType,bn.bankname,FORMAT(pd.Amount,2) as Amount, " & _
               "  pd.PayDetailID, pd.TransactionID, pd.ComputerID  " & _
               "from PayDetail pd,BankName bn,CreditCardType cct,OrderTransaction ot  " & _
               "where(pd.PaytypeID = 2 And ot.TransactionStatusID = 2) And ot.ShopID = " & DropDownList4.SelectedValue

        ' The filter fragments are built up front even if the chosen branch leaves them out, so
        ' text lookups such as SelectedItem must not fail.
        Dim sBindJoin, sqlBank, sqlCCType As String
        sqlCCType = " and cct.CreditCardType='" & SqlText(DropDownList3.SelectedItem.Text) & "'"
        sqlBank = " and bn.bankname = '" & SqlText(DropDownList1.SelectedItem.Text) & "'"
        ' These equalities are the real joins between the four tables in the FROM list. Without
        ' them the query would return a cross product of all four tables.
        sBindJoin = " and pd.CreditCardType = cct.CCTypeID" & _
               " and pd.BankName = bn.BankNameID " & _
               " and pd.TransactionID = ot.TransactionID " & _
               " and pd.ComputerID = ot.ComputerID" & _
               " Order By ot.saledate"
        ' The date texts pick one of five branches: none, both, start only, end only, or the final
        ' Else. Each branch then makes the same bank and card-type choices.
        If txtSelectStart.Text = "" And txtSelectEnd.Text = "" Then
            If DropDownList3.SelectedItem.Text = textTable.Rows(5).Item("TextParamValue") And DropDownList1.SelectedItem.Text = textTable.Rows(5).Item("TextParamValue") And DropDownList3.SelectedItem.Text = textTable.Rows(5).Item("TextParamValue") Then
                ' With no dates and every filter on its row 5 text, the request is refused with
                ' text row 17 instead of listing all the shop's payments.
                DisplayAlert(textTable.Rows(17).Item("TextParamValue"))
                Return "xxx"
            End If
            If DropDownList3.SelectedItem.Text <> textTable.Rows(5).Item("TextParamValue") Then
                ' Card type on the row 16 text counts as "all types", so only the bank condition
                ' can still be added.
                If DropDownList3.SelectedItem.Text = textTable.Rows(16).Item("TextParamValue") Then
                    If DropDownList1.SelectedItem.Text <> textTable.Rows(5).Item("TextParamValue") And DropDownList1.SelectedItem.Text <> textTable.Rows(16).Item("TextParamValue") Then
                        Return mSQL & sqlBank & sBindJoin
                    Else
                        ' Example: no dates, card type on the row 16 text and bank on the row 5
                        ' text. The query is only the base SELECT plus sBindJoin.
                        Return mSQL & sBindJoin
                    End If
                Else
                    If DropDownList1.SelectedItem.Text <> textTable.Rows(5).Item("TextParamValue") And DropDownList1.SelectedItem.Text <> textTable.Rows(16).Item("TextParamValue") Then
                        Return mSQL & sqlBank & sqlCCType & sBindJoin
                    Else
                        Return mSQL & sqlCCType & sBindJoin
                    End If
                End If
            Else
                If DropDownList1.SelectedItem.Text <> textTable.Rows(5).Item("TextParamValue") And DropDownList1.SelectedItem.Text <> textTable.Rows(16).Item("TextParamValue") Then
                    Return mSQL & sqlBank & sBindJoin
                Else
                    Return mSQL & sBindJoin
                End If
            End If
        ElseIf txtSelectStart.Text <> "" And txtSelectEnd.Text <> "" Then
            ' Both dates are validated before either clause is built. The first bad one triggers
            ' alert row 18 and returns the marker.
            If Not IsDate(txtSelectStart.Text) Then
                DisplayAlert(textTable.Rows(18).Item("TextParamValue"))
                Return "xxx"
            ElseIf Not IsDate(txtSelectEnd.Text) Then
                DisplayAlert(textTable.Rows(18).Item("TextParamValue"))
                Return "xxx"
            End If
            ' FormatDate turns the parsed date into the SQL literal. The result is kept in the
            ' shared fields that the return lines below concatenate.
            DateSelectStart = " and ot.saledate >=" & FormatDate(CDate(txtSelectStart.Text))
            DateSelectEnd = " and ot.saledate <=" & FormatDate(CDate(txtSelectEnd.Text))
            If DropDownList3.SelectedItem.Text <> textTable.Rows(5).Item("TextParamValue") Then
                If DropDownList3.SelectedItem.Text = textTable.Rows(16).Item("TextParamValue") Then
                    If DropDownList1.SelectedItem.Text <> textTable.Rows(5).Item("TextParamValue") And DropDownList1.SelectedItem.Text <> textTable.Rows(16).Item("TextParamValue") Then
                        Return mSQL & sqlBank & DateSelectStart & DateSelectEnd & sBindJoin
                    Else
                        Return mSQL & DateSelectStart & DateSelectEnd & sBindJoin
                    End If
                Else
                    If DropDownList1.SelectedItem.Text <> textTable.Rows(5).Item("TextParamValue") And DropDownList1.SelectedItem.Text <> textTable.Rows(16).Item("TextParamValue") Then
                        Return mSQL & DateSelectStart & DateSelectEnd & sqlBank & sqlCCType & sBindJoin
                    Else
                        Return mSQL & DateSelectStart & DateSelectEnd & sqlCCType & sBindJoin
                    End If
                End If
            Else
                If DropDownList1.SelectedItem.Text <> textTable.Rows(5).Item("TextParamValue") And DropDownList1.SelectedItem.Text <> textTable.Rows(16).Item("TextParamValue") Then
                    Return mSQL & DateSelectStart & DateSelectEnd & sqlBank & sBindJoin
                Else
                    Return mSQL & DateSelectStart & DateSelectEnd & sBindJoin
                End If
            End If


        ElseIf txtSelectStart.Text <> "" Then
            If Not IsDate(txtSelectStart.Text) Then
                DisplayAlert(textTable.Rows(18).Item("TextParamValue"))
                Return "xxx"
            End If
            ' Only the lower bound is set here, so the query covers from that date onward.
            DateSelectStart = " and ot.saledate >=" & FormatDate(CDate(txtSelectStart.Text))
            If DropDownList3.SelectedItem.Text <> textTable.Rows(5).Item("TextParamValue") Then
                If DropDownList3.SelectedItem.Text = textTable.Rows(16).Item("TextParamValue") Then
                    If DropDownList1.SelectedItem.Text <> textTable.Rows(5).Item("TextParamValue") And DropDownList1.SelectedItem.Text <> textTable.Rows(16).Item("TextParamValue") Then
                        Return mSQL & DateSelectStart & sqlBank & sBindJoin
                    Else
                        Return mSQL & DateSelectStart & sBindJoin
                    End If
                Else
                    If DropDownList1.SelectedItem.Text <> textTable.Rows(5).Item("TextParamValue") And DropDownList1.SelectedItem.Text <> textTable.Rows(16).Item("TextParamValue") Then
                        Return mSQL & DateSelectStart & sqlBank & sqlCCType & sBindJoin
                    Else
                        Return mSQL & DateSelectStart & sqlCCType & sBindJoin
                    End If
                End If
            Else
                If DropDownList1.SelectedItem.Text <> textTable.Rows(5).Item("TextParamValue") And DropDownList1.SelectedItem.Text <> textTable.Rows(16).Item("TextParamValue") Then
                    Return mSQL & DateSelectStart & sqlBank & sBindJoin
                Else
                    Return mSQL & DateSelectStart & sBindJoin
                End If
            End If

        ElseIf txtSelectEnd.Text <> "" Then
            If Not IsDate(txtSelectEnd.Text) Then
                DisplayAlert(textTable.Rows(18).Item("TextParamValue"))
                Return "xxx"
            End If
            ' Only the upper bound is set here, so the query covers everything up to that date.
            DateSelectEnd = " and ot.saledate <=" & FormatDate(CDate(txtSelectEnd.Text))
            If DropDownList3.SelectedItem.Text <> textTable.Rows(5).Item("TextParamValue") Then
                If DropDownList3.SelectedItem.Text = textTable.Rows(16).Item("TextParamValue") Then
                    If DropDownList1.SelectedItem.Text <> textTable.Rows(5).Item("TextParamValue") And DropDownList1.SelectedItem.Text <> textTable.Rows(16).Item("TextParamValue") Then
                        Return mSQL & DateSelectEnd & sqlBank & sBindJoin
                    Else
                        Return mSQL & DateSelectEnd & sBindJoin
                    End If
                Else
                    If DropDownList1.SelectedItem.Text <> textTable.Rows(5).Item("TextParamValue") And DropDownList1.SelectedItem.Text <> textTable.Rows(16).Item("TextParamValue") Then
                        Return mSQL & DateSelectEnd & sqlBank & sqlCCType & sBindJoin
                    Else
                        Return mSQL & DateSelectEnd & sqlCCType & sBindJoin
                    End If
                End If
            Else
                If DropDownList1.SelectedItem.Text <> textTable.Rows(5).Item("TextParamValue") And DropDownList1.SelectedItem.Text <> textTable.Rows(16).Item("TextParamValue") Then
                    Return mSQL & DateSelectEnd & sqlBank & sBindJoin
                Else
                    Return mSQL & DateSelectEnd & sBindJoin
                End If
            End If

        Else
            If DropDownList3.SelectedItem.Text <> textTable.Rows(5).Item("TextParamValue") Then
                If DropDownList3.SelectedItem.Text = textTable.Rows(16).Item("TextParamValue") Then
                    If DropDownList1.SelectedItem.Text <> textTable.Rows(5).Item("TextParamValue") And DropDownList1.SelectedItem.Text <> textTable.Rows(16).Item("TextParamValue") Then
                        Return mSQL & DateSelectEnd & sqlBank & sBindJoin
                    Else
                        Return mSQL & DateSelectEnd & sBindJoin
                    End If
                Else
                    If DropDownList1.SelectedItem.Text <> textTable.Rows(5).Item("TextParamValue") And DropDownList1.SelectedItem.Text <> textTable.Rows(16).Item("TextParamValue") Then
                        Return mSQL & DateSelectEnd & sqlBank & sqlCCType & sBindJoin
                    Else
                        Return mSQL & DateSelectEnd & sqlCCType & sBindJoin
                    End If
                End If
            Else
                If DropDownList1.SelectedItem.Text <> textTable.Rows(5).Item("TextParamValue") And DropDownList1.SelectedItem.Text <> textTable.Rows(16).Item("TextParamValue") Then
                    Return mSQL & DateSelectEnd & sqlBank & sBindJoin
                Else
                    Return mSQL & DateSelectEnd & sBindJoin
                End If
            End If

        End If


    End Function


    ''' <summary>
    ''' Builds the summary query for DataGrid2. It sums Amount per card type and bank, takes the
    ''' bank filter from DropDownList2 instead of DropDownList1, and orders banks in descending
    ''' order. Its branches, date handling and "xxx" marker follow ChkData.
    ''' </summary>
    Public Function ChkData1() As String
        Dim mSQL As String
        mSQL = "Select cct.CreditCardType,bn.bankname,FORMAT(SUM(pd.Amount),2) as Amount " & _
               " from PayDetail pd,BankName bn,CreditCardType cct,OrderTransaction ot " & _
               " where(pd.PaytypeID = 2 And ot.TransactionStatusID = 2) And ot.ShopID = " & DropDownList4.SelectedValue

        Dim sBindJoin, sqlBank1, sqlCCType As String
        sqlCCType = " and cct.CreditCardType='" & SqlText(DropDownList3.SelectedItem.Text) & "'"
        sqlBank1 = " and bn.bankname = '" & SqlText(DropDownList2.SelectedItem.Text) & "'"
        ' GROUP BY comes after every WHERE condition and before ORDER BY. That is why this
        ' fragment closes every returned string.
        sBindJoin = " and  pd.CreditCardType = cct.CCTypeID" & _
               " and pd.BankName = bn.BankNameID" & _
               " and pd.TransactionID = ot.TransactionID " & _
               " and pd.ComputerID = ot.ComputerID" & _
               " Group By cct.CreditCardType,bn.bankname" & _
               " Order By bn.bankname Desc"
        If txtSelectStart.Text = "" And txtSelectEnd.Text = "" Then
            ' The refusal needs all three lists on the row 5 text, DropDownList1 included, even
            ' though this query filters on DropDownList2 only.
            If DropDownList3.SelectedItem.Text = textTable.Rows(5).Item("TextParamValue") And DropDownList1.SelectedItem.Text = textTable.Rows(5).Item("TextParamValue") And DropDownList2.SelectedItem.Text = textTable.Rows(5).Item("TextParamValue") Then
                DisplayAlert(textTable.Rows(17).Item("TextParamValue"))
                Return "xxx"
            End If
            If DropDownList3.SelectedItem.Text <> textTable.Rows(5).Item("TextParamValue") Then
                If DropDownList3.SelectedItem.Text = textTable.Rows(16).Item("TextParamValue") Then
                    If DropDownList2.SelectedItem.Text <> textTable.Rows(5).Item("TextParamValue") And DropDownList2.SelectedItem.Text <> textTable.Rows(16).Item("TextParamValue") Then
                        Return mSQL & sqlBank1 & sBindJoin
                    Else
                        Return mSQL & sBindJoin
                    End If
                Else
                    If DropDownList2.SelectedItem.Text <> textTable.Rows(5).Item("TextParamValue") And DropDownList2.SelectedItem.Text <> textTable.Rows(16).Item("TextParamValue") Then
                        Return mSQL & sqlBank1 & sqlCCType & sBindJoin
                    Else
                        Return mSQL & sqlCCType & sBindJoin
                    End If
                End If
            Else
                If DropDownList2.SelectedItem.Text <> textTable.Rows(5).Item("TextParamValue") And DropDownList2.SelectedItem.Text <> textTable.Rows(16).Item("TextParamValue") Then
                    Return mSQL & sqlBank1 & sBindJoin
                Else
                    Return mSQL & sBindJoin
                End If
            End If
        ElseIf txtSelectStart.Text <> "" And txtSelectEnd.Text <> "" Then
            If Not IsDate(txtSelectStart.Text) Then
                DisplayAlert(textTable.Rows(18).Item("TextParamValue"))
                Return "xxx"
            ElseIf Not IsDate(txtSelectEnd.Text) Then
                DisplayAlert(textTable.Rows(18).Item("TextParamValue"))
                Return "xxx"
            End If
            DateSelectStart = " and ot.saledate >=" & FormatDate(CDate(txtSelectStart.Text))
            DateSelectEnd = " and ot.saledate <=" & FormatDate(CDate(txtSelectEnd.Text))
            If DropDownList3.SelectedItem.Text <> textTable.Rows(5).Item("TextParamValue") Then
                If DropDownList3.SelectedItem.Text = textTable.Rows(16).Item("TextParamValue") Then
                    If DropDownList2.SelectedItem.Text <> textTable.Rows(5).Item("TextParamValue") And DropDownList2.SelectedItem.Text <> textTable.Rows(16).Item("TextParamValue") Then
                        ' This order puts the bank condition before the date clauses. The result
                        ' matches the other branches, since WHERE conditions joined by AND can
                        ' appear in any order.
                        Return mSQL & sqlBank1 & DateSelectStart & DateSelectEnd & sBindJoin
                    Else
                        Return mSQL & DateSelectStart & DateSelectEnd & sBindJoin
                    End If
                Else
                    If DropDownList2.SelectedItem.Text <> textTable.Rows(5).Item("TextParamValue") And DropDownList2.SelectedItem.Text <> textTable.Rows(16).Item("TextParamValue") Then
                        Return mSQL & DateSelectStart & DateSelectEnd & sqlBank1 & sqlCCType & sBindJoin
                    Else
                        Return mSQL & DateSelectStart & DateSelectEnd & sqlCCType & sBindJoin
                    End If
                End If
            Else
                If DropDownList2.SelectedItem.Text <> textTable.Rows(5).Item("TextParamValue") And DropDownList2.SelectedItem.Text <> textTable.Rows(16).Item("TextParamValue") Then
                    Return mSQL & DateSelectStart & DateSelectEnd & sqlBank1 & sBindJoin
                Else
                    Return mSQL & DateSelectStart & DateSelectEnd & sBindJoin
                End If
            End If


        ElseIf txtSelectStart.Text <> "" Then
            If Not IsDate(txtSelectStart.Text) Then
                DisplayAlert(textTable.Rows(18).Item("TextParamValue"))
                Return "xxx"
            End If
            DateSelectStart = " and ot.saledate >=" & FormatDate(CDate(txtSelectStart.Text))
            If DropDownList3.SelectedItem.Text <> textTable.Rows(5).Item("TextParamValue") Then
                If DropDownList3.SelectedItem.Text = textTable.Rows(16).Item("TextParamValue") Then
                    If DropDownList2.SelectedItem.Text <> textTable.Rows(5).Item("TextParamValue") And DropDownList2.SelectedItem.Text <> textTable.Rows(16).Item("TextParamValue") Then
                        Return mSQL & DateSelectStart & sqlBank1 & sBindJoin
                    Else
                        Return mSQL & DateSelectStart & sBindJoin
                    End If
                Else
                    If DropDownList2.SelectedItem.Text <> textTable.Rows(5).Item("TextParamValue") And DropDownList2.SelectedItem.Text <> textTable.Rows(16).Item("TextParamValue") Then
                        Return mSQL & DateSelectStart & sqlBank1 & sqlCCType & sBindJoin
                    Else
                        Return mSQL & DateSelectStart & sqlCCType & sBindJoin
                    End If
                End If
            Else
                If DropDownList2.SelectedItem.Text <> textTable.Rows(5).Item("TextParamValue") And DropDownList2.SelectedItem.Text <> textTable.Rows(16).Item("TextParamValue") Then
                    Return mSQL & DateSelectStart & sqlBank1 & sBindJoin
                Else
                    Return mSQL & DateSelectStart & sBindJoin
                End If
            End If

        ElseIf txtSelectEnd.Text <> "" Then
            If Not IsDate(txtSelectEnd.Text) Then
                DisplayAlert(textTable.Rows(18).Item("TextParamValue"))
                Return "xxx"
            End If
            DateSelectEnd = " and ot.saledate <=" & FormatDate(CDate(txtSelectEnd.Text))
            If DropDownList3.SelectedItem.Text <> textTable.Rows(5).Item("TextParamValue") Then
                If DropDownList3.SelectedItem.Text = textTable.Rows(16).Item("TextParamValue") Then
                    If DropDownList2.SelectedItem.Text <> textTable.Rows(5).Item("TextParamValue") And DropDownList2.SelectedItem.Text <> textTable.Rows(16).Item("TextParamValue") Then
                        Return mSQL & DateSelectEnd & sqlBank1 & sBindJoin
                    Else
                        Return mSQL & DateSelectEnd & sBindJoin
                    End If
                Else
                    If DropDownList2.SelectedItem.Text <> textTable.Rows(5).Item("TextParamValue") And DropDownList2.SelectedItem.Text <> textTable.Rows(16).Item("TextParamValue") Then
                        Return mSQL & DateSelectEnd & sqlBank1 & sqlCCType & sBindJoin
                    Else
                        Return mSQL & DateSelectEnd & sqlCCType & sBindJoin
                    End If
                End If
            Else
                If DropDownList2.SelectedItem.Text <> textTable.Rows(5).Item("TextParamValue") And DropDownList2.SelectedItem.Text <> textTable.Rows(16).Item("TextParamValue") Then
                    Return mSQL & DateSelectEnd & sqlBank1 & sBindJoin
                Else
                    Return mSQL & DateSelectEnd & sBindJoin
                End If
            End If

        Else
            If DropDownList3.SelectedItem.Text <> textTable.Rows(5).Item("TextParamValue") Then
                If DropDownList3.SelectedItem.Text = textTable.Rows(16).Item("TextParamValue") Then
                    If DropDownList2.SelectedItem.Text <> textTable.Rows(5).Item("TextParamValue") And DropDownList2.SelectedItem.Text <> textTable.Rows(16).Item("TextParamValue") Then
                        Return mSQL & DateSelectEnd & sqlBank1 & sBindJoin
                    Else
                        Return mSQL & DateSelectEnd & sBindJoin
                    End If
                Else
                    If DropDownList2.SelectedItem.Text <> textTable.Rows(5).Item("TextParamValue") And DropDownList2.SelectedItem.Text <> textTable.Rows(16).Item("TextParamValue") Then
                        Return mSQL & DateSelectEnd & sqlBank1 & sqlCCType & sBindJoin
                    Else
                        Return mSQL & DateSelectEnd & sqlCCType & sBindJoin
                    End If
                End If
            Else
                If DropDownList2.SelectedItem.Text <> textTable.Rows(5).Item("TextParamValue") And DropDownList2.SelectedItem.Text <> textTable.Rows(16).Item("TextParamValue") Then
                    Return mSQL & DateSelectEnd & sqlBank1 & sBindJoin
                Else
                    Return mSQL & DateSelectEnd & sBindJoin
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Copies the start date text into both ViewState keys. Nothing else shown here reads these
    ''' keys.
    ''' </summary>
    Private Sub btnStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ViewState("DateSelectEnd") = txtSelectStart.Text
        ViewState("DateSelectStart") = txtSelectStart.Text
    End Sub

    Private Sub btnEnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Enables only the detail bank list. btnGo_Click then always takes the detail path, because
    ''' DropDownList2 is disabled.
    ''' </summary>
    Sub SelectBank1(ByVal sender As Object, ByVal e As EventArgs)
        DropDownList2.Enabled = False
        DropDownList1.Enabled = True
    End Sub

    ''' <summary>
    ''' Enables only the summary bank list, which lets btnGo_Click use DataGrid2 once a bank other
    ''' than the row 5 text is picked.
    ''' </summary>
    Sub SelectBank2(ByVal sender As Object, ByVal e As EventArgs)
        DropDownList1.Enabled = False
        DropDownList2.Enabled = True
    End Sub

End Class
