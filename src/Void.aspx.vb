Imports System
Imports System.Data
Imports System.Data.sqlclient
Imports System.Drawing
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports SYNClass
Imports System.Data.Odbc
Imports POSMySQL.POSControl
''' <summary>
''' Web form that reports order lines with status 3 or 4, labelled in the output as "Void" and "Void
''' Not Produce". The user picks a shop level in DropDownList1, either a single date or a date
''' range, and optionally product groups (ListBox1) and departments (ListBox2). The result is a
''' per-product, per-department or per-group table, chosen by RadioButton3, 4 or 5. The table is
''' built in memory and bound to DataGrid1.
''' </summary>
Public Class Void
    Inherits Page


#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents DropDownList1 As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Panel1 As System.Web.UI.WebControls.Panel
    Protected WithEvents Panel2 As System.Web.UI.WebControls.Panel
    Protected WithEvents Panel3 As System.Web.UI.WebControls.Panel
    Protected WithEvents DataGrid1 As System.Web.UI.WebControls.DataGrid
    Protected WithEvents RadioButton1 As System.Web.UI.WebControls.RadioButton
    Protected WithEvents RadioButton2 As System.Web.UI.WebControls.RadioButton
    Protected WithEvents ListBox1 As System.Web.UI.WebControls.ListBox
    Protected WithEvents ListBox2 As System.Web.UI.WebControls.ListBox
    Protected WithEvents RadioButton3 As System.Web.UI.WebControls.RadioButton
    Protected WithEvents RadioButton4 As System.Web.UI.WebControls.RadioButton
    Protected WithEvents RadioButton5 As System.Web.UI.WebControls.RadioButton
    Protected WithEvents Panel4 As System.Web.UI.WebControls.Panel
    Protected WithEvents Panel5 As System.Web.UI.WebControls.Panel
    ''' <summary>
    ''' txtSelectDate1 is read when RadioButton1 is checked. txtSelectDateStart and txtSelectDateEnd
    ''' are read in the other date mode, as the two bounds passed to ClassWeb.SelectManyDate.
    ''' </summary>
    Protected WithEvents txtSelectDate1 As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtSelectDateStart As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtSelectDateEnd As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label
    Protected WithEvents Label4 As System.Web.UI.WebControls.Label
    Protected WithEvents Label5 As System.Web.UI.WebControls.Label
    Protected WithEvents Label3 As System.Web.UI.WebControls.Label
    Protected WithEvents Label6 As System.Web.UI.WebControls.Label
    Protected WithEvents Label7 As System.Web.UI.WebControls.Label
    Protected WithEvents Label8 As System.Web.UI.WebControls.Label
    Protected WithEvents Label9 As System.Web.UI.WebControls.Label
    Protected WithEvents Panel6 As System.Web.UI.WebControls.Panel
    Protected WithEvents btnOK As System.Web.UI.WebControls.Button
    Protected WithEvents btnCancel As System.Web.UI.WebControls.Button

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
    ''' Starts as a new, unopened connection. Page_Load replaces it with the one returned by
    ''' EstablishConnection, and every query on the page goes through that shared object. The bind
    ''' and report methods close it in their Finally blocks, and Page_Unload closes it again at the
    ''' end of the request.
    ''' </summary>
    Dim oConn As OdbcConnection = New OdbcConnection
    Dim oMyConn As New POSMySQL.POSControl.CDBUtil
    Dim getUsr As New ClassWeb
    Dim getPageText As New DefaultText
    ''' <summary>
    ''' Localized strings loaded in Page_Load and read purely by row position. Rows 0 to 21 label
    ''' the controls, except row 11, which is the dropdown's first entry. Rows 22 and 24 are the
    ''' alerts for the two filter sentinels, and row 23 labels subtotal rows. The table therefore
    ''' needs at least 25 rows, or the report methods fail on an index error.
    ''' </summary>
    Dim textTable As New DataTable
    ''' <summary>
    ''' dt holds the main query result (the dropdown source or the product-level rows) and dt1 holds
    ''' the ProductID 0 rows. Both are overwritten by each report run, so they carry no state
    ''' between requests.
    ''' </summary>
    Dim dt As DataTable
    Dim dt1 As DataTable
    ''' <summary>
    ''' Class-level loop counters shared by every method. The report builders nest loops over i, j
    ''' and k, so nothing called inside those loops may use these counters itself.
    ''' </summary>
    Dim i, j, k As Integer
    ''' <summary>
    ''' Scratch SQL text reused by the dropdown and list-box binders; each binder overwrites it
    ''' before use.
    ''' </summary>
    Dim pStrSQL As String

    ''' <summary>
    ''' Each call uses a fresh Guid as the script key. RegisterClientScriptBlock ignores a second
    ''' block with a key already registered, so unique keys let several alerts in one request each
    ''' reach the page.
    ''' </summary>
    Public Sub DisplayAlert(ByVal message As String)
        RegisterClientScriptBlock(Guid.NewGuid().ToString(), "<script language=""JavaScript"">" + GetAlertScript(message) + "</script>")
    End Sub

    Public Function GetAlertScript(ByVal message As String) As String
        ' Backslashes are escaped before quotes; in the other order, the backslash added in front
        ' of each quote would be doubled again. For example, the message It's becomes
        ' alert('It\'s');. Carriage returns and line feeds become \r and \n so the JavaScript
        ' string literal stays on one line.
        Return "alert('" + message.Replace("\", "\\").Replace("'", "\'").Replace(vbCr, "\r").Replace(vbLf, "\n") + "');"
    End Function
    ''' <summary>
    ''' Fills DropDownList1 with a first entry whose value is "999", followed by one entry per
    ''' ProductLevel row with IsShop = 1, Deleted = 0 and an ID other than 1. Each entry's value is
    ''' the ProductLevelID. The filter builders later compare it both to pg.ProductLevelID and to
    ''' ot.ShopID.
    ''' </summary>
    Public Sub mBindDropDownList1()
        Dim addItem As New ListItem

        pStrSQL = "Select ProductLevelID,ProductlevelName From ProductLevel Where " & _
                  "(IsShop = 1 And not(ProductLevelID = 1) And Deleted = 0);"

        Try
            dt = ClassWeb.ListDataMember(pStrSQL, oConn)

            ' When the query returns no rows, the user gets an alert and the dropdown is left as
            ' it was. The Finally block still closes the connection.
            If dt.Rows.Count = 0 Then
                DisplayAlert("Data No Found!")
                Exit Sub
            End If
            DropDownList1.Items.Clear()

            ' The "999" value is how the selection handler and every filter builder recognise that
            ' no real shop level has been chosen.
            addItem.Text = textTable.Rows(11).Item("TextParamValue")
            addItem.Value = "999"
            DropDownList1.Items.Add(addItem)

            If dt.Rows.Count = 0 Then
                Exit Sub
            End If
            For i = 0 To dt.Rows.Count - 1
                ' A new ListItem is created on each pass. Adding the same instance repeatedly
                ' would put one object in the list several times, so every entry would show the
                ' last row's text and value.
                addItem = New ListItem
                With addItem
                    .Value = dt.Rows(i).Item("ProductLevelID")
                    .Text = dt.Rows(i).Item("ProductlevelName")
                End With
                DropDownList1.Items.Add(addItem)
            Next
        Catch ex As Exception
            ' Any failure, such as a query error or textTable lacking row 11, is reported to the
            ' browser as an alert instead of an error page.
            DisplayAlert(ex.Message)
            Exit Sub
        Finally
            ' Runs after success, early exit or exception alike, closing the connection Page_Load
            ' opened.
            oConn.Close()
        End Try

    End Sub
    ''' <summary>
    ''' Lists the non-deleted product groups of the selected level. CInt turns the selected value
    ''' into an integer, so a non-numeric value throws here before any query text is sent.
    ''' </summary>
    Public Sub mBindListBox1()

        pStrSQL = "Select ProductGroupID,ProductGroupName From ProductGroup Where Deleted = 0 And ProductLevelID = " & CInt(DropDownList1.SelectedValue)

        ' The shared helper receives the query, the connection, the value and text column names,
        ' and the target list box.
        getUsr.mBindListBox(pStrSQL, oConn, "ProductGroupID", "ProductGroupName", ListBox1)

    End Sub
    ''' <summary>
    ''' Lists the non-deleted departments of every group selected in ListBox1. The text from
    ''' mSelectListBox is placed right after IN, so it has to form the parenthesised list that SQL
    ''' expects.
    ''' </summary>
    Public Sub mBindListBox2()

        pStrSQL = "Select ProductDeptID,ProductDeptName From ProductDept Where Deleted = 0 And ProductGroupID In " & getUsr.mSelectListBox(ListBox1)

        getUsr.mBindListBox(pStrSQL, oConn, "ProductDeptID", "ProductDeptName", ListBox2)

    End Sub
    ''' <summary>
    ''' Selection handler for the shop-level dropdown. The string SelectedValue is compared with the
    ''' number 999 through VB's implicit conversion, which is why entry values must be numeric.
    ''' Choosing the "999" entry leaves the group list untouched.
    ''' </summary>
    Public Sub mSelectDropDownList1(ByVal sender As Object, ByVal e As EventArgs)
        If DropDownList1.SelectedValue = 999 Then
            Exit Sub
        End If
        mBindListBox1()

    End Sub
    ''' <summary>
    ''' Shows Panel4 and hides Panel5 when RadioButton1 is chosen. That is the mode in which the
    ''' filter builders read the single date in txtSelectDate1.
    ''' </summary>
    Public Sub mSelectRadioButton1(ByVal sender As Object, ByVal e As EventArgs)

        Panel4.Visible = True
        Panel5.Visible = False

    End Sub
    ''' <summary>
    ''' Shows Panel5 and hides Panel4 for the other date mode. In that mode the filter builders read
    ''' the start and end text boxes.
    ''' </summary>
    Public Sub mSelectRadioButton2(ByVal sender As Object, ByVal e As EventArgs)

        Panel4.Visible = False
        Panel5.Visible = True

    End Sub
    ''' <summary>
    ''' A SelectedIndex of -1 means no group is selected. Departments are reloaded only when at
    ''' least one group is picked, so the IN list is built from a real selection.
    ''' </summary>
    Public Sub mSelectListBox1(ByVal sender As Object, ByVal e As EventArgs)

        If ListBox1.SelectedIndex = -1 Then
            Exit Sub
        End If

        mBindListBox2()

    End Sub
    ''' <summary>
    ''' Returns the sentinel "xxx" when the text is empty or not a date, clearing invalid text so
    ''' the box shows empty. Otherwise it returns a clause on ot.SaleDate, with a leading " And" so
    ''' it can be appended to a WHERE condition. No return type is declared, so the result is an
    ''' Object holding a string.
    ''' </summary>
    Function ChkDate1()
        If txtSelectDate1.Text = "" Then
            Return "xxx"
        Else
            If IsDate(txtSelectDate1.Text) Then
                Return "  And ot.SaleDate =" & ClassWeb.FormatDate(CDate(txtSelectDate1.Text))
            Else

                txtSelectDate1.Text = ""
                Return "xxx"
            End If

        End If

    End Function
    ''' <summary>
    ''' Builds a date-range clause on ot.SaleDate through ClassWeb.FormatDate's sibling
    ''' FixSelectManyDate. It passes the start and end text and the two operator prefixes to be
    ''' placed in front of each bound.
    ''' </summary>
    Function ChkDate2() As String
        Return ClassWeb.FixSelectManyDate(txtSelectDateStart.Text, txtSelectDateEnd.Text, " And ot.SaleDate >= ", " And ot.SaleDate <= ")
    End Function
    ''' <summary>
    ''' Runs on every request. It colours the grid header, opens the shared connection and loads the
    ''' page's strings. It then labels all controls, and on the first request only, sets the default
    ''' date mode and fills the dropdown.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim strAdminBGColor As String = GlobalParam.AdminBGColor
        If strAdminBGColor <> "" Then
            ' The first character of the configured colour is dropped and "&H" is prefixed so CInt
            ' reads the rest as hex. For example, "#336699" becomes "&H336699", which is 3368601,
            ' and that integer is passed to Color.FromArgb.
            strAdminBGColor = "&H" & Mid(strAdminBGColor, 2)
            DataGrid1.HeaderStyle.BackColor = Color.FromArgb(CInt(strAdminBGColor))
        End If
        ' The connection must exist before GetText, which reads the strings through it, and before
        ' any bind method runs.
        oConn = oMyConn.EstablishConnection
        ' 113 selects this page's string set, and the session's LangID selects the language.
        textTable = getPageText.GetText(113, Session("LangID"), oConn)

        ' Labels are reassigned on postbacks too, by fixed row positions, so reordering the stored
        ' texts shifts every caption. Row 11 is skipped because mBindDropDownList1 uses it.
        btnOK.Text = textTable.Rows(0).Item("TextParamValue")
        btnCancel.Text = textTable.Rows(1).Item("TextParamValue")
        Label1.Text = textTable.Rows(2).Item("TextParamValue")
        Label2.Text = textTable.Rows(3).Item("TextParamValue")
        Label3.Text = textTable.Rows(4).Item("TextParamValue")
        Label4.Text = textTable.Rows(5).Item("TextParamValue")
        Label5.Text = textTable.Rows(6).Item("TextParamValue")
        Label6.Text = textTable.Rows(7).Item("TextParamValue")
        Label7.Text = textTable.Rows(8).Item("TextParamValue")
        Label8.Text = textTable.Rows(9).Item("TextParamValue")
        Label9.Text = textTable.Rows(10).Item("TextParamValue")
        RadioButton1.Text = textTable.Rows(12).Item("TextParamValue")
        RadioButton2.Text = textTable.Rows(13).Item("TextParamValue")
        RadioButton3.Text = textTable.Rows(14).Item("TextParamValue")
        RadioButton4.Text = textTable.Rows(15).Item("TextParamValue")
        RadioButton5.Text = textTable.Rows(16).Item("TextParamValue")
        ' The grid must define at least five columns, whose headers come from rows 17 to 21.
        DataGrid1.Columns(0).HeaderText = textTable.Rows(17).Item("TextParamValue")
        DataGrid1.Columns(1).HeaderText = textTable.Rows(18).Item("TextParamValue")
        DataGrid1.Columns(2).HeaderText = textTable.Rows(19).Item("TextParamValue")
        DataGrid1.Columns(3).HeaderText = textTable.Rows(20).Item("TextParamValue")
        DataGrid1.Columns(4).HeaderText = textTable.Rows(21).Item("TextParamValue")

        ' On the first request, the page defaults to single-date mode and fills the dropdown.
        ' Postbacks skip this, so the shop level the user chose is not replaced by a freshly bound
        ' list.
        If IsPostBack = False Then
            Panel4.Visible = True
            Panel5.Visible = False
            mBindDropDownList1()
        End If

    End Sub

    ' Closes the connection that Page_Load opened, whichever way the request went.
    Private Sub Page_Unload(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Unload
        oConn.Close()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' A new report starts on its first page. Otherwise the page index left from a previous,
        ' possibly longer result could exceed the new page count.
        DataGrid1.CurrentPageIndex = 0
        mBindData()
    End Sub
    ''' <summary>
    ''' Runs the report for each checked option: RadioButton3 for per product, RadioButton4 for per
    ''' department, RadioButton5 for per group. If none is checked, the grid is not rebound. Both
    ''' the OK button and paging come through here, so both rebuild from the current filter
    ''' controls.
    ''' </summary>
    Public Sub mBindData()
        If RadioButton3.Checked = True Then
            ListProduct()
        End If
        If RadioButton4.Checked = True Then
            ListDept()
        End If
        If RadioButton5.Checked = True Then
            ListGroup()
        End If

    End Sub
    ''' <summary>
    ''' Validates the filters, runs the product query and the ProductID 0 query, and builds a
    ''' display table. For each status, it holds a red status header, then for each group a blank
    ''' row and a "Group" header. Under each group come department headers, one line per product and
    ''' a department subtotal. An "Other Menu" line from the ProductID 0 query closes each status.
    ''' </summary>
    Public Sub ListProduct()
        ' The filter builders read the controls afresh on every call, so calling them once per
        ' check and again while building the SQL yields the same text. "xxx" marks a bad date and
        ' shows text row 22; "xxxxx" marks the placeholder shop level and shows row 24.
        If ChkDataRadioButton3() = "xxx" Then
            DisplayAlert(textTable.Rows(22).Item("TextParamValue"))
            Exit Sub
        End If
        If ChkDataRadioButton3() = "xxxxx" Then
            DisplayAlert(textTable.Rows(24).Item("TextParamValue"))
            Exit Sub
        End If
        ' With the same dropdown and date controls, the placeholder and single-date errors are
        ' already caught by the checks above. A bad range is caught only by ChkDataRadioButton3's
        ' check, because mChkDataRadioButton3 appends the shop clause to whatever SelectManyDate
        ' returns.
        If mChkDataRadioButton3() = "xxxxx" Then
            DisplayAlert(textTable.Rows(24).Item("TextParamValue"))
            Exit Sub
        End If
        If mChkDataRadioButton3() = "xxx" Then
            DisplayAlert(textTable.Rows(22).Item("TextParamValue"))
            Exit Sub
        End If

        Dim resultTable As New DataTable
        Dim resultRow As DataRow
        Dim sumDiscountPrice, sumSalePrice, sumTotalPrice, sumAmount As Double
        Dim main_Group, main_Dept As String

        ' Every column is a string. Cells hold preformatted numbers, "0.00" for missing sums, or
        ' HTML fragments in ProductName for headers and list items.
        resultTable.Columns.Add(New DataColumn("ProductName", Type.GetType("System.String")))
        resultTable.Columns.Add(New DataColumn("Amount", Type.GetType("System.String")))
        resultTable.Columns.Add(New DataColumn("TotalPrice", Type.GetType("System.String")))
        resultTable.Columns.Add(New DataColumn("SalePrice", Type.GetType("System.String")))
        resultTable.Columns.Add(New DataColumn("DisCountPrice", Type.GetType("System.String")))

        ' Returns one row per product and status for statuses 3 and 4, leaving ProductID 0 to the
        ' second query. The filter text is inserted mid-WHERE; each of its clauses starts with "
        ' And", so it chains onto the conditions around it. FORMAT returns text, and the left join
        ' leaves the price sums NULL for lines with no discount-detail row. The ordering by
        ' status, group and then department is what the nesting loops below rely on.
        Dim sqlProduct As String = "SELECT od.OrderStatusID,pd.ProductDeptName, pg.ProductGroupName" _
        & ", pt.ProductName,FORMAT(SUM(od.Amount),0)as Amount" _
        & ",FORMAT(SUM(odd.TotalPrice),2)As TotalPrice" _
        & ",FORMAT(SUM(odd.TotalPrice - odd.SalePrice),2)as DiscountPrice" _
        & ",FORMAT(SUM(odd.SalePrice),2)as SalePrice" _
        & " From Products pt,ProductDept pd,ProductGroup pg,OrderDetail od" _
        & " Left Join OrderDiscountDetail odd" _
        & " ON od.OrderDetailID = odd.OrderDetailID" _
        & " And od.ComputerID = odd.ComputerID" _
        & " And od.TransactionID = odd.TransactionID" _
        & " WHERE not(((od.Deleted=1 Or pd.Deleted=1 Or pg.Deleted=1)))" _
        & "And(((od.OrderStatusID) In (3,4)))" _
        & " And (Not(pt.ProductID = 0)) " & ChkDataRadioButton3() _
        & " And pd.ProductGroupID = pg.ProductGroupID" _
        & " And pt.ProductDeptID = pd.ProductDeptID" _
        & " And od.ProductId = pt.ProductID" _
        & " Group By pt.ProductID,od.OrderStatusID" _
        & " Order By od.OrderStatusID,pg.ProductGroupName,pd.ProductDeptName  ASC;"

        ' Totals lines with ProductID 0, joined to OrderTransaction so the shop and date filters
        ' from mChkDataRadioButton3 apply. Grouping by ProductID (fixed at 0) and status gives at
        ' most one row per status, ordered status 3 first.
        Dim sqlOtherProduct As String = "SELECT od.OrderStatusID,FORMAT(SUM(od.Amount),0)as Amount" _
                & ",FORMAT(SUM(odd.TotalPrice),2)As TotalPrice" _
                & ",FORMAT(SUM(odd.TotalPrice - odd.SalePrice),2)as DiscountPrice" _
                & ",FORMAT(SUM(odd.SalePrice),2)as SalePrice" _
                & " From OrderTransaction ot,OrderDetail od" _
                & " Left Join OrderDiscountDetail odd" _
                & " ON od.OrderDetailID = odd.OrderDetailID" _
                & " And od.ComputerID = odd.ComputerID" _
                & " And od.TransactionID = odd.TransactionID" _
                & " WHERE not(od.Deleted=1)" _
                & "And od.OrderStatusID In (3,4) And od.ProductID = 0 " & mChkDataRadioButton3() _
                & "  And od.TransactionID = ot.TransactionID" _
                & " And od.ComputerID = ot.ComputerID" _
                & " Group By od.ProductID,od.OrderStatusID" _
                & " Order By od.OrderStatusID ASC;"

        Try

            Dim statusID As Integer
            main_Dept = ""
            main_Group = ""
            dt = ClassWeb.ListDataMember(sqlProduct, oConn)
            dt1 = ClassWeb.ListDataMember(sqlOtherProduct, oConn)

            ' When both queries are empty, an empty table is bound so any earlier report is
            ' cleared from the grid. The Finally block still closes the connection.
            If dt.Rows.Count = 0 And dt1.Rows.Count = 0 Then

                DataGrid1.DataSource = resultTable
                DataGrid1.DataBind()
                Exit Sub
            End If
            ' Two passes, one for each status the queries allow. main_Group and main_Dept are
            ' cleared so the first group and department of status 4 get headers even when their
            ' names match the last ones under status 3.
            For statusID = 3 To 4
                main_Group = "" : main_Dept = ""
                If statusID = 3 Then
                    resultRow = resultTable.NewRow()
                    resultRow("ProductName") = "<font color='#FF0000'>Void</font>"
                    resultTable.Rows.Add(resultRow)
                Else
                    resultRow = resultTable.NewRow()
                    resultRow("ProductName") = "<font color='#FF0000'>Void Not Produce</font>"
                    resultTable.Rows.Add(resultRow)
                End If
                For i = 0 To dt.Rows.Count - 1

                    ' The outer loop only finds the first row of each group within the current
                    ' status. Because rows are sorted by status and then group name, each group's
                    ' rows form one run, so each group header appears once.
                    If dt.Rows(i).Item("OrderStatusID") = statusID Then
                        If dt.Rows(i).Item("ProductGroupName") <> main_Group Then
                            resultRow = resultTable.NewRow()
                            resultRow("ProductName") = ""
                            resultTable.Rows.Add(resultRow)
                            main_Group = dt.Rows(i).Item("ProductGroupName")
                            resultRow = resultTable.NewRow()
                            resultRow("ProductName") = "<B>Group : " & dt.Rows(i).Item("ProductGroupName") & "</B>"
                            resultTable.Rows.Add(resultRow)
                            ' Scans all rows for departments of this group and status. main_Dept
                            ' remembers the last department header, so repeated rows of the same
                            ' department are skipped. For example, rows (G1,D1,P1), (G1,D1,P2),
                            ' (G1,D2,P3) yield a D1 header at j=0, skip j=1 and yield a D2 header
                            ' at j=2.
                            For j = 0 To dt.Rows.Count - 1
                                If dt.Rows(j).Item("ProductDeptName") <> main_Dept And dt.Rows(j).Item("OrderStatusID") = statusID And dt.Rows(i).Item("ProductGroupName") = dt.Rows(j).Item("ProductGroupName") Then
                                    main_Dept = dt.Rows(j).Item("ProductDeptName")
                                    resultRow = resultTable.NewRow()
                                    resultRow("ProductName") = "<B>Dept : " & dt.Rows(j).Item("ProductDeptName") & "</B>"
                                    resultTable.Rows.Add(resultRow)
                                    ' Collects every row with this department name and status,
                                    ' giving one product line per row under the department header.
                                    For k = 0 To dt.Rows.Count - 1

                                        If dt.Rows(j).Item("ProductDeptName") = dt.Rows(k).Item("ProductDeptName") And dt.Rows(k).Item("OrderStatusID") = statusID Then
                                            resultRow = resultTable.NewRow()
                                            resultRow("ProductName") = "<li>" & dt.Rows(k).Item("ProductName") & "</li>"
                                            ' A NULL sum is displayed as "0.00" and left out of
                                            ' the subtotal. Each of the four values is handled
                                            ' independently, so a row can show some real values
                                            ' and some zeros.
                                            If IsDBNull(dt.Rows(k).Item("Amount")) Then
                                                resultRow("Amount") = "0.00"
                                            Else
                                                resultRow("Amount") = dt.Rows(k).Item("Amount")

                                                ' The FORMAT text, such as "1,234.50", is added to a
                                                ' Double through VB's late-bound conversion, so it
                                                ' must parse as a number under the server's culture.
                                                sumAmount += dt.Rows(k).Item("Amount")
                                            End If
                                            If IsDBNull(dt.Rows(k).Item("TotalPrice")) Then
                                                resultRow("TotalPrice") = "0.00"
                                            Else
                                                resultRow("TotalPrice") = dt.Rows(k).Item("TotalPrice")

                                                sumTotalPrice += dt.Rows(k).Item("TotalPrice")
                                            End If
                                            If IsDBNull(dt.Rows(k).Item("DisCountPrice")) Then
                                                resultRow("DisCountPrice") = "0.00"
                                            Else
                                                resultRow("DisCountPrice") = dt.Rows(k).Item("DisCountPrice")
                                                sumDiscountPrice += dt.Rows(k).Item("DisCountPrice")
                                            End If
                                            If IsDBNull(dt.Rows(k).Item("SalePrice")) Then
                                                resultRow("SalePrice") = "0.00"
                                            Else
                                                resultRow("SalePrice") = dt.Rows(k).Item("SalePrice")
                                                sumSalePrice += dt.Rows(k).Item("SalePrice")
                                            End If
                                            resultTable.Rows.Add(resultRow)

                                        End If

                                    Next

                                    ' Subtotal row for the department just listed, labelled with
                                    ' text row 23. The sums are reset afterwards so the next
                                    ' department starts from zero.
                                    resultRow = resultTable.NewRow()
                                    resultRow("ProductName") = textTable.Rows(23).Item("TextParamValue")
                                    resultRow("Amount") = Format(sumAmount, "##,##0")
                                    resultRow("TotalPrice") = Format(sumTotalPrice, "##,##0.00")
                                    resultRow("DisCountPrice") = Format(sumDiscountPrice, "##,##0.00")
                                    resultRow("SalePrice") = Format(sumSalePrice, "##,##0.00")
                                    resultTable.Rows.Add(resultRow)
                                    sumSalePrice = 0
                                    sumDiscountPrice = 0
                                    sumTotalPrice = 0
                                    sumAmount = 0

                                End If

                            Next

                        End If

                    End If


                Next
                ' A blank spacer row ends the status block before the Other Menu line.
                resultRow = resultTable.NewRow()
                resultRow("ProductName") = ""
                resultTable.Rows.Add(resultRow)
                ' Select tests whether dt1 has a row for this status. Because dt1 has at most one
                ' row per status, sorted ascending, a status 3 row is always Rows(0) and a status
                ' 4 row is always the last row. For example, with both present, Rows(0) is status
                ' 3 and Rows(1) is status 4; with only status 4, its single row is both first and
                ' last. These values are not added to any subtotal.
                If dt1.Select("OrderStatusID = " & statusID).Length > 0 Then
                    If statusID = 3 Then
                        resultRow = resultTable.NewRow()
                        resultRow("ProductName") = "<B>Other Menu</B>"
                        If IsDBNull(dt1.Rows(0).Item("Amount")) Then
                            resultRow("Amount") = "0.00"
                        Else
                            resultRow("Amount") = dt1.Rows(0).Item("Amount")
                        End If
                        If IsDBNull(dt1.Rows(0).Item("TotalPrice")) Then
                            resultRow("TotalPrice") = "0.00"
                        Else
                            resultRow("TotalPrice") = dt1.Rows(0).Item("TotalPrice")
                        End If
                        If IsDBNull(dt1.Rows(0).Item("DisCountPrice")) Then
                            resultRow("DisCountPrice") = "0.00"
                        Else
                            resultRow("DisCountPrice") = dt1.Rows(0).Item("DisCountPrice")
                        End If
                        If IsDBNull(dt1.Rows(0).Item("SalePrice")) Then
                            resultRow("SalePrice") = "0.00"
                        Else
                            resultRow("SalePrice") = dt1.Rows(0).Item("SalePrice")
                        End If
                        resultTable.Rows.Add(resultRow)
                    Else
                        resultRow = resultTable.NewRow()
                        resultRow("ProductName") = "<B>Other Menu</B>"
                        If IsDBNull(dt1.Rows(dt1.Rows.Count - 1).Item("Amount")) Then
                            resultRow("Amount") = "0.00"
                        Else
                            resultRow("Amount") = dt1.Rows(dt1.Rows.Count - 1).Item("Amount")
                        End If
                        If IsDBNull(dt1.Rows(dt1.Rows.Count - 1).Item("TotalPrice")) Then
                            resultRow("TotalPrice") = "0.00"
                        Else
                            resultRow("TotalPrice") = dt1.Rows(dt1.Rows.Count - 1).Item("TotalPrice")
                        End If
                        If IsDBNull(dt1.Rows(dt1.Rows.Count - 1).Item("DisCountPrice")) Then
                            resultRow("DisCountPrice") = "0.00"
                        Else
                            resultRow("DisCountPrice") = dt1.Rows(dt1.Rows.Count - 1).Item("DisCountPrice")
                        End If
                        If IsDBNull(dt1.Rows(dt1.Rows.Count - 1).Item("SalePrice")) Then
                            resultRow("SalePrice") = "0.00"
                        Else
                            resultRow("SalePrice") = dt1.Rows(dt1.Rows.Count - 1).Item("SalePrice")
                        End If
                        resultTable.Rows.Add(resultRow)
                    End If
                    resultRow = resultTable.NewRow()
                    resultRow("ProductName") = ""
                    resultTable.Rows.Add(resultRow)
                End If

            Next

            ' The finished table replaces the grid's data. With paging, DataBind shows the page
            ' set in CurrentPageIndex.
            DataGrid1.DataSource = resultTable
            DataGrid1.DataBind()

        Catch ex As Exception
            ' Any failure, including a missing text row or a value that will not convert, becomes
            ' an alert, and the grid is not rebound.
            DisplayAlert(ex.Message)
            Exit Sub

        Finally
            oConn.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Uses the same filters, queries and status blocks as ListProduct, but lists one line per
    ''' department. Each group gets a blank row and a header, then each of its departments with
    ''' totals, then one group subtotal.
    ''' </summary>
    Public Sub ListDept()

        Dim sqlProduct As String
        Dim sqlOtherProduct As String

        ' These are the same sentinel checks as in ListProduct, using this report's builders. The
        ' placeholder shop level is caught by the ChkDataRadioButton4 check before the
        ' mChkDataRadioButton4 checks are reached.
        If ChkDataRadioButton4() = "xxx" Then
            DisplayAlert(textTable.Rows(22).Item("TextParamValue"))
            Exit Sub
        End If
        If ChkDataRadioButton4() = "xxxxx" Then
            DisplayAlert(textTable.Rows(24).Item("TextParamValue"))
            Exit Sub
        End If
        If mChkDataRadioButton4() = "xxxxx" Then
            DisplayAlert(textTable.Rows(24).Item("TextParamValue"))
            Exit Sub
        End If
        If mChkDataRadioButton4() = "xxx" Then
            DisplayAlert(textTable.Rows(22).Item("TextParamValue"))
            Exit Sub
        End If

        Dim resultTable As New DataTable
        Dim resultRow As DataRow
        Dim sumDiscountPrice, sumSalePrice, sumTotalPrice, sumAmount As Double
        Dim main_Group, main_Dept As String

        resultTable.Columns.Add(New DataColumn("ProductName", Type.GetType("System.String")))
        resultTable.Columns.Add(New DataColumn("Amount", Type.GetType("System.String")))
        resultTable.Columns.Add(New DataColumn("TotalPrice", Type.GetType("System.String")))
        resultTable.Columns.Add(New DataColumn("SalePrice", Type.GetType("System.String")))
        resultTable.Columns.Add(New DataColumn("DisCountPrice", Type.GetType("System.String")))

        ' Grouped by department name and status, so each department yields one row per status. Its
        ' sums cover all of its products.
        sqlProduct = "SELECT od.OrderStatusID,pd.ProductDeptName, pg.ProductGroupName" _
        & ", pt.ProductName,FORMAT(SUM(od.Amount),0)as Amount" _
        & ",FORMAT(SUM(odd.TotalPrice),2)As TotalPrice" _
        & ",FORMAT(SUM(odd.TotalPrice - odd.SalePrice),2)as DiscountPrice" _
        & ",FORMAT(SUM(odd.SalePrice),2)as SalePrice" _
        & " From Products pt,ProductDept pd,ProductGroup pg,OrderDetail od" _
        & " Left Join OrderDiscountDetail odd" _
        & " ON od.OrderDetailID = odd.OrderDetailID" _
        & " And od.ComputerID = odd.ComputerID" _
        & " And od.TransactionID = odd.TransactionID" _
        & " WHERE not(((od.Deleted=1 Or pd.Deleted=1 Or pg.Deleted=1)))" _
        & "And(((od.OrderStatusID) In (3,4)))" _
        & " And (Not(pt.ProductID = 0)) " & ChkDataRadioButton4() _
        & " And pd.ProductGroupID = pg.ProductGroupID" _
        & " And pt.ProductDeptID = pd.ProductDeptID" _
        & " And od.ProductId = pt.ProductID" _
        & " Group By pd.ProductDeptName,od.OrderStatusID" _
        & " Order By od.OrderStatusID,pg.ProductGroupName,pd.ProductDeptName  ASC;"

        ' Here Amount is formatted with two decimals, unlike the other queries, so the Other Menu
        ' amount shows as, for example, "3.00".
        sqlOtherProduct = "SELECT od.OrderStatusID,FORMAT(SUM(od.Amount),2)as Amount" _
                & ",FORMAT(SUM(odd.TotalPrice),2)As TotalPrice" _
                & ",FORMAT(SUM(odd.TotalPrice - odd.SalePrice),2)as DiscountPrice" _
                & ",FORMAT(SUM(odd.SalePrice),2)as SalePrice" _
                & " From OrderTransaction ot,OrderDetail od" _
                & " Left Join OrderDiscountDetail odd" _
                & " ON od.OrderDetailID = odd.OrderDetailID" _
                & " And od.ComputerID = odd.ComputerID" _
                & " And od.TransactionID = odd.TransactionID" _
                & " WHERE not(od.Deleted=1)" _
                & "And od.OrderStatusID In (3,4) And od.ProductID = 0 " & mChkDataRadioButton4() _
                & " And od.TransactionID = ot.TransactionID" _
                & " And od.ComputerID = ot.ComputerID" _
                & " Group By od.ProductID,od.OrderStatusID" _
                & " Order By od.OrderStatusID ASC;"

        j = 0
        Try

            Dim statusID As Integer
            main_Dept = ""
            main_Group = ""
            dt = ClassWeb.ListDataMember(sqlProduct, oConn)
            dt1 = ClassWeb.ListDataMember(sqlOtherProduct, oConn)

            If dt.Rows.Count = 0 And dt1.Rows.Count = 0 Then

                DataGrid1.DataSource = resultTable
                DataGrid1.DataBind()
                Exit Sub
            End If
            For statusID = 3 To 4
                ' Both trackers are cleared per status so headers restart for the second status
                ' block.
                main_Group = "" : main_Dept = ""
                If statusID = 3 Then
                    resultRow = resultTable.NewRow()
                    resultRow("ProductName") = "<font color='#FF0000'>Void</font>"
                    resultTable.Rows.Add(resultRow)
                Else
                    resultRow = resultTable.NewRow()
                    resultRow("ProductName") = "<font color='#FF0000'>Void Not Produce</font>"
                    resultTable.Rows.Add(resultRow)
                End If
                For i = 0 To dt.Rows.Count - 1
                    If dt.Rows(i).Item("OrderStatusID") = statusID Then
                        ' A new group name within the status starts a block made of a blank row, a
                        ' group header and then its departments.
                        If dt.Rows(i).Item("ProductGroupName") <> main_Group Then
                            resultRow = resultTable.NewRow()
                            resultRow("ProductName") = ""
                            resultTable.Rows.Add(resultRow)
                            main_Group = dt.Rows(i).Item("ProductGroupName")
                            resultRow = resultTable.NewRow()
                            resultRow("ProductName") = "<B>Group : " & dt.Rows(i).Item("ProductGroupName") & "</B>"
                            resultTable.Rows.Add(resultRow)
                            ' Takes departments of the current group and status in sorted order.
                            ' The main_Dept check stops a department name being listed twice in a
                            ' row.
                            For j = 0 To dt.Rows.Count - 1
                                If dt.Rows(j).Item("ProductDeptName") <> main_Dept And dt.Rows(j).Item("OrderStatusID") = statusID And dt.Rows(i).Item("ProductGroupName") = dt.Rows(j).Item("ProductGroupName") Then
                                    main_Dept = dt.Rows(j).Item("ProductDeptName")
                                    resultRow = resultTable.NewRow()
                                    resultRow("ProductName") = "<B>Dept : " & dt.Rows(j).Item("ProductDeptName") & "</B>"
                                    ' NULL sums show "0.00" and are not added to the group
                                    ' subtotal, matching ListProduct.
                                    If IsDBNull(dt.Rows(j).Item("Amount")) Then
                                        resultRow("Amount") = "0.00"
                                    Else
                                        resultRow("Amount") = dt.Rows(j).Item("Amount")
                                        sumAmount += dt.Rows(j).Item("Amount")
                                    End If
                                    If IsDBNull(dt.Rows(j).Item("TotalPrice")) Then
                                        resultRow("TotalPrice") = "0.00"
                                    Else
                                        resultRow("TotalPrice") = dt.Rows(j).Item("TotalPrice")
                                        sumTotalPrice += dt.Rows(j).Item("TotalPrice")
                                    End If
                                    If IsDBNull(dt.Rows(j).Item("DisCountPrice")) Then
                                        resultRow("DisCountPrice") = "0.00"
                                    Else
                                        resultRow("DisCountPrice") = dt.Rows(j).Item("DisCountPrice")
                                        sumDiscountPrice += dt.Rows(j).Item("DisCountPrice")
                                    End If
                                    If IsDBNull(dt.Rows(j).Item("SalePrice")) Then
                                        resultRow("SalePrice") = "0.00"
                                    Else
                                        resultRow("SalePrice") = dt.Rows(j).Item("SalePrice")
                                        sumSalePrice += dt.Rows(j).Item("SalePrice")
                                    End If
                                    resultTable.Rows.Add(resultRow)

                                End If
                            Next
                            ' One subtotal row per group, placed after all its departments. The
                            ' sums are then reset for the next group.
                            resultRow = resultTable.NewRow()
                            resultRow("ProductName") = textTable.Rows(23).Item("TextParamValue")
                            resultRow("Amount") = Format(sumAmount, "##,##0")
                            resultRow("TotalPrice") = Format(sumTotalPrice, "##,##0.00")
                            resultRow("DisCountPrice") = Format(sumDiscountPrice, "##,##0.00")
                            resultRow("SalePrice") = Format(sumSalePrice, "##,##0.00")
                            resultTable.Rows.Add(resultRow)
                            sumSalePrice = 0
                            sumDiscountPrice = 0
                            sumTotalPrice = 0
                            sumAmount = 0
                        End If
                    End If
                Next
                ' A blank spacer row ends the group blocks of this status.
                resultRow = resultTable.NewRow()
                resultRow("ProductName") = ""
                resultTable.Rows.Add(resultRow)
                ' The Other Menu line uses the same row choice as ListProduct: Rows(0) for status
                ' 3 and the last row for status 4. It is not counted in any subtotal.
                If dt1.Select("OrderStatusID = " & statusID).Length > 0 Then
                    If statusID = 3 Then
                        resultRow = resultTable.NewRow()
                        resultRow("ProductName") = "<B>Other Menu</B>"
                        If IsDBNull(dt1.Rows(0).Item("Amount")) Then
                            resultRow("Amount") = "0.00"
                        Else
                            resultRow("Amount") = dt1.Rows(0).Item("Amount")
                        End If
                        If IsDBNull(dt1.Rows(0).Item("TotalPrice")) Then
                            resultRow("TotalPrice") = "0.00"
                        Else
                            resultRow("TotalPrice") = dt1.Rows(0).Item("TotalPrice")
                        End If
                        If IsDBNull(dt1.Rows(0).Item("DisCountPrice")) Then
                            resultRow("DisCountPrice") = "0.00"
                        Else
                            resultRow("DisCountPrice") = dt1.Rows(0).Item("DisCountPrice")
                        End If
                        If IsDBNull(dt1.Rows(0).Item("SalePrice")) Then
                            resultRow("SalePrice") = "0.00"
                        Else
                            resultRow("SalePrice") = dt1.Rows(0).Item("SalePrice")
                        End If
                        resultTable.Rows.Add(resultRow)
                    Else
                        resultRow = resultTable.NewRow()
                        resultRow("ProductName") = "<B>Other Menu</B>"
                        If IsDBNull(dt1.Rows(dt1.Rows.Count - 1).Item("Amount")) Then
                            resultRow("Amount") = "0.00"
                        Else
                            resultRow("Amount") = dt1.Rows(dt1.Rows.Count - 1).Item("Amount")
                        End If
                        If IsDBNull(dt1.Rows(dt1.Rows.Count - 1).Item("TotalPrice")) Then
                            resultRow("TotalPrice") = "0.00"
                        Else
                            resultRow("TotalPrice") = dt1.Rows(dt1.Rows.Count - 1).Item("TotalPrice")
                        End If
                        If IsDBNull(dt1.Rows(dt1.Rows.Count - 1).Item("DisCountPrice")) Then
                            resultRow("DisCountPrice") = "0.00"
                        Else
                            resultRow("DisCountPrice") = dt1.Rows(dt1.Rows.Count - 1).Item("DisCountPrice")
                        End If
                        If IsDBNull(dt1.Rows(dt1.Rows.Count - 1).Item("SalePrice")) Then
                            resultRow("SalePrice") = "0.00"
                        Else
                            resultRow("SalePrice") = dt1.Rows(dt1.Rows.Count - 1).Item("SalePrice")
                        End If
                        resultTable.Rows.Add(resultRow)
                    End If
                    resultRow = resultTable.NewRow()
                    resultRow("ProductName") = ""
                    resultTable.Rows.Add(resultRow)
                End If

            Next

            ' Binds the assembled department report to the grid.
            DataGrid1.DataSource = resultTable
            DataGrid1.DataBind()

        Catch ex As Exception
            ' Failures are shown as an alert, and the Finally block still closes the connection.
            DisplayAlert(ex.Message)
            Exit Sub

        Finally
            oConn.Close()
        End Try
    End Sub
    ''' <summary>
    ''' The coarsest report, with one line per product group per status. The Other Menu line is
    ''' included in the running sums, and a single total row closes each status block.
    ''' </summary>
    Public Sub ListGroup()

        Dim sqlProduct As String
        Dim sqlOtherProduct As String

        ' These are the same sentinel checks as in the other reports. Here ChkDataRadioButton5
        ' applies no department filter.
        If ChkDataRadioButton5() = "xxx" Then
            DisplayAlert(textTable.Rows(22).Item("TextParamValue"))
            Exit Sub
        End If
        If ChkDataRadioButton5() = "xxxxx" Then
            DisplayAlert(textTable.Rows(24).Item("TextParamValue"))
            Exit Sub
        End If
        If mChkDataRadioButton5() = "xxxxx" Then
            DisplayAlert(textTable.Rows(24).Item("TextParamValue"))
            Exit Sub
        End If
        If mChkDataRadioButton5() = "xxx" Then
            DisplayAlert(textTable.Rows(22).Item("TextParamValue"))
            Exit Sub
        End If

        Dim resultTable As New DataTable
        Dim resultRow As DataRow
        Dim sumDiscountPrice, sumSalePrice, sumTotalPrice, sumAmount As Double
        Dim main_Group, main_Dept As String

        resultTable.Columns.Add(New DataColumn("ProductName", Type.GetType("System.String")))
        resultTable.Columns.Add(New DataColumn("Amount", Type.GetType("System.String")))
        resultTable.Columns.Add(New DataColumn("TotalPrice", Type.GetType("System.String")))
        resultTable.Columns.Add(New DataColumn("SalePrice", Type.GetType("System.String")))
        resultTable.Columns.Add(New DataColumn("DisCountPrice", Type.GetType("System.String")))

        ' Grouped by group ID and status, so each group contributes one row per status, summed
        ' over all its departments and products.
        sqlProduct = "SELECT od.OrderStatusID,pd.ProductDeptName, pg.ProductGroupName" _
        & ", pt.ProductName,FORMAT(SUM(od.Amount),0)as Amount" _
        & ",FORMAT(SUM(odd.TotalPrice),2)As TotalPrice" _
        & ",FORMAT(SUM(odd.TotalPrice - odd.SalePrice),2)as DiscountPrice" _
        & ",FORMAT(SUM(odd.SalePrice),2)as SalePrice" _
        & " From Products pt,ProductDept pd,ProductGroup pg,OrderDetail od" _
        & " Left Join OrderDiscountDetail odd" _
        & " ON od.OrderDetailID = odd.OrderDetailID" _
        & " And od.ComputerID = odd.ComputerID" _
        & " And od.TransactionID = odd.TransactionID" _
        & " WHERE not(((od.Deleted=1 Or pd.Deleted=1 Or pg.Deleted=1)))" _
        & "And(((od.OrderStatusID) In (3,4)))" _
        & " And (Not(pt.ProductID = 0))" & ChkDataRadioButton5() _
        & " And pd.ProductGroupID = pg.ProductGroupID" _
        & " And pt.ProductDeptID = pd.ProductDeptID" _
        & " And od.ProductId = pt.ProductID" _
        & " Group By pg.ProductGroupID,od.OrderStatusID" _
        & " Order By od.OrderStatusID,pg.ProductGroupName,pd.ProductDeptName  ASC;"

        ' The ProductID 0 totals, filtered by mChkDataRadioButton5 on ot.ShopID and the sale date.
        sqlOtherProduct = "SELECT od.OrderStatusID,FORMAT(SUM(od.Amount),0)as Amount" _
                & ",FORMAT(SUM(odd.TotalPrice),2)As TotalPrice" _
                & ",FORMAT(SUM(odd.TotalPrice - odd.SalePrice),2)as DiscountPrice" _
                & ",FORMAT(SUM(odd.SalePrice),2)as SalePrice" _
                & " From OrderTransaction ot,OrderDetail od" _
                & " Left Join OrderDiscountDetail odd" _
                & " ON od.OrderDetailID = odd.OrderDetailID" _
                & " And od.ComputerID = odd.ComputerID" _
                & " And od.TransactionID = odd.TransactionID" _
                & " WHERE not(od.Deleted=1)" _
                & "And od.OrderStatusID In (3,4) And od.ProductID = 0 " & mChkDataRadioButton5() _
                & " And od.TransactionID = ot.TransactionID" _
                & " And od.ComputerID = ot.ComputerID" _
                & " Group By od.ProductID,od.OrderStatusID" _
                & " Order By od.OrderStatusID ASC;"

        j = 0
        Try

            Dim statusID As Integer
            main_Dept = ""
            main_Group = ""

            dt = ClassWeb.ListDataMember(sqlProduct, oConn)
            dt1 = ClassWeb.ListDataMember(sqlOtherProduct, oConn)

            If dt.Rows.Count = 0 And dt1.Rows.Count = 0 Then

                DataGrid1.DataSource = resultTable
                DataGrid1.DataBind()
                Exit Sub
            End If
            For statusID = 3 To 4
                ' Only the group tracker exists at this level; it is cleared so status 4 restarts
                ' its group lines.
                main_Group = ""
                If statusID = 3 Then
                    resultRow = resultTable.NewRow()
                    resultRow("ProductName") = "<font color='#FF0000'>Void</font>"
                    resultTable.Rows.Add(resultRow)
                Else
                    resultRow = resultTable.NewRow()
                    resultRow("ProductName") = "<font color='#FF0000'>Void Not Produce</font>"
                    resultTable.Rows.Add(resultRow)
                End If
                For i = 0 To dt.Rows.Count - 1
                    If dt.Rows(i).Item("OrderStatusID") = statusID Then
                        ' A line is added when the group name differs from the previous row's. Its
                        ' values accumulate into the totals for the whole status, not per group.
                        If dt.Rows(i).Item("ProductGroupName") <> main_Group Then
                            main_Group = dt.Rows(i).Item("ProductGroupName")
                            resultRow = resultTable.NewRow()
                            resultRow("ProductName") = "<B>Group : " & dt.Rows(i).Item("ProductGroupName") & "</B>"
                            ' NULL sums show "0.00" and contribute nothing to the status total.
                            If IsDBNull(dt.Rows(i).Item("Amount")) Then
                                resultRow("Amount") = "0.00"
                            Else
                                resultRow("Amount") = dt.Rows(i).Item("Amount")
                                sumAmount += dt.Rows(i).Item("Amount")
                            End If
                            If IsDBNull(dt.Rows(i).Item("TotalPrice")) Then
                                resultRow("TotalPrice") = "0.00"
                            Else
                                resultRow("TotalPrice") = dt.Rows(i).Item("TotalPrice")
                                sumTotalPrice += dt.Rows(i).Item("TotalPrice")
                            End If
                            If IsDBNull(dt.Rows(i).Item("DisCountPrice")) Then
                                resultRow("DisCountPrice") = "0.00"
                            Else
                                resultRow("DisCountPrice") = dt.Rows(i).Item("DisCountPrice")
                                sumDiscountPrice += dt.Rows(i).Item("DisCountPrice")
                            End If
                            If IsDBNull(dt.Rows(i).Item("SalePrice")) Then
                                resultRow("SalePrice") = "0.00"
                            Else
                                resultRow("SalePrice") = dt.Rows(i).Item("SalePrice")
                                sumSalePrice += dt.Rows(i).Item("SalePrice")
                            End If
                            resultTable.Rows.Add(resultRow)
                        End If
                    End If
                Next
                ' Unlike the other two reports, the Other Menu values are added to the sums here,
                ' so the status total covers ProductID 0 lines as well.
                If dt1.Select("OrderStatusID = " & statusID).Length > 0 Then
                    If statusID = 3 Then
                        resultRow = resultTable.NewRow()
                        resultRow("ProductName") = "<B>Other Menu</B>"
                        If IsDBNull(dt1.Rows(0).Item("Amount")) Then
                            resultRow("Amount") = "0.00"
                        Else
                            resultRow("Amount") = dt1.Rows(0).Item("Amount")
                            sumAmount += dt1.Rows(0).Item("Amount")
                        End If
                        If IsDBNull(dt1.Rows(0).Item("TotalPrice")) Then
                            resultRow("TotalPrice") = "0.00"
                        Else
                            resultRow("TotalPrice") = dt1.Rows(0).Item("TotalPrice")
                            sumTotalPrice += dt1.Rows(0).Item("TotalPrice")
                        End If
                        If IsDBNull(dt1.Rows(0).Item("DisCountPrice")) Then
                            resultRow("DisCountPrice") = "0.00"
                        Else
                            resultRow("DisCountPrice") = dt1.Rows(0).Item("DisCountPrice")
                            sumDiscountPrice += dt1.Rows(0).Item("DisCountPrice")
                        End If
                        If IsDBNull(dt1.Rows(0).Item("SalePrice")) Then
                            resultRow("SalePrice") = "0.00"
                        Else
                            resultRow("SalePrice") = dt1.Rows(0).Item("SalePrice")
                            sumSalePrice += dt1.Rows(0).Item("SalePrice")
                        End If
                        resultTable.Rows.Add(resultRow)
                    Else
                        resultRow = resultTable.NewRow()
                        resultRow("ProductName") = "<B>Other Menu</B>"
                        If IsDBNull(dt1.Rows(dt1.Rows.Count - 1).Item("Amount")) Then
                            resultRow("Amount") = "0.00"
                        Else
                            resultRow("Amount") = dt1.Rows(dt1.Rows.Count - 1).Item("Amount")
                            sumAmount += dt1.Rows(dt1.Rows.Count - 1).Item("Amount")
                        End If
                        If IsDBNull(dt1.Rows(dt1.Rows.Count - 1).Item("TotalPrice")) Then
                            resultRow("TotalPrice") = "0.00"
                        Else
                            resultRow("TotalPrice") = dt1.Rows(dt1.Rows.Count - 1).Item("TotalPrice")
                            sumTotalPrice += dt1.Rows(dt1.Rows.Count - 1).Item("TotalPrice")
                        End If
                        If IsDBNull(dt1.Rows(dt1.Rows.Count - 1).Item("DisCountPrice")) Then
                            resultRow("DisCountPrice") = "0.00"
                        Else
                            resultRow("DisCountPrice") = dt1.Rows(dt1.Rows.Count - 1).Item("DisCountPrice")
                            sumDiscountPrice += dt1.Rows(dt1.Rows.Count - 1).Item("DisCountPrice")
                        End If
                        If IsDBNull(dt1.Rows(dt1.Rows.Count - 1).Item("SalePrice")) Then
                            resultRow("SalePrice") = "0.00"
                        Else
                            resultRow("SalePrice") = dt1.Rows(dt1.Rows.Count - 1).Item("SalePrice")
                            sumSalePrice += dt1.Rows(dt1.Rows.Count - 1).Item("SalePrice")
                        End If
                        resultTable.Rows.Add(resultRow)
                    End If
                End If
                ' One total row per status, added even when the status had no rows, in which case
                ' it shows zeros. The sums are reset before the next status.
                resultRow = resultTable.NewRow()
                resultRow("ProductName") = textTable.Rows(23).Item("TextParamValue")
                resultRow("Amount") = Format(sumAmount, "##,##0")
                resultRow("TotalPrice") = Format(sumTotalPrice, "##,##0.00")
                resultRow("DisCountPrice") = Format(sumDiscountPrice, "##,##0.00")
                resultRow("SalePrice") = Format(sumSalePrice, "##,##0.00")
                resultTable.Rows.Add(resultRow)
                sumSalePrice = 0
                sumDiscountPrice = 0
                sumTotalPrice = 0
                sumAmount = 0
                ' A blank spacer row separates the two status blocks.
                resultRow = resultTable.NewRow()
                resultRow("ProductName") = ""
                resultTable.Rows.Add(resultRow)

            Next

            ' Binds the assembled group report to the grid.
            DataGrid1.DataSource = resultTable
            DataGrid1.DataBind()

        Catch ex As Exception
            ' Failures are shown as an alert, and the Finally block still closes the connection.
            DisplayAlert(ex.Message)
            Exit Sub

        Finally
            oConn.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Grid paging handler. The whole report is rebuilt by requerying, since the table is not kept
    ''' between requests. The new index is set first so the rebind shows the requested page.
    ''' </summary>
    Public Sub pageDataGrid(ByVal source As Object, ByVal e As DataGridPageChangedEventArgs)

        DataGrid1.CurrentPageIndex = e.NewPageIndex
        mBindData()

    End Sub
    ''' <summary>
    ''' Builds the WHERE fragment for the product-level query, or returns a sentinel instead. It
    ''' returns "xxxxx" for the placeholder shop level and "xxx" for a date that cannot be used.
    ''' Every clause begins with " And" so the pieces concatenate straight into the query.
    ''' </summary>
    Function ChkDataRadioButton3() As String

        Dim pStrShop, pStrTransaction, pStrGroup, pStrDept As String

        ' "999" is the placeholder entry added by mBindDropDownList1, so no shop level has been
        ' chosen.
        If DropDownList1.SelectedValue = 999 Then
            Return "xxxxx"
        End If

        ' The dropdown's value is a ProductLevelID, matched against the product group's level.
        pStrShop = " And pg.ProductLevelID = " & DropDownList1.SelectedValue

        If RadioButton1.Checked = True Then
            ' An empty single date adds no date restriction, so every sale date is included.
            If txtSelectDate1.Text = "" Then
                pStrTransaction = ""
            Else
                Dim strDate As String = Trim(txtSelectDate1.Text)
                ' The trimmed text must parse as a date; otherwise the "xxx" sentinel makes
                ' ListProduct show text row 22.
                If Not IsDate(strDate) Then
                    Return "xxx"
                End If
                ' ClassWeb.FormatDate turns the parsed date into the literal placed after the
                ' equals sign.
                pStrTransaction = " And odd.SaleDate = " & ClassWeb.FormatDate(CDate(strDate))
            End If
        Else
            ' In range mode, SelectManyDate builds both bounds using the given prefixes and
            ' reports an unusable range as "xxx", which is passed on unchanged.
            pStrTransaction = ClassWeb.SelectManyDate(txtSelectDateStart.Text, txtSelectDateEnd.Text, " And odd.SaleDate >= ", " And odd.SaleDate <= ")
            If pStrTransaction = "xxx" Then Return "xxx"
        End If

        ' No selected group means no group restriction.
        If ListBox1.SelectedIndex = -1 Then

            pStrGroup = ""

        Else

            ' mSelectListBox's text for the selected groups follows IN directly, so it must be a
            ' parenthesised list.
            pStrGroup = " And pg.ProductGroupID IN " & getUsr.mSelectListBox(ListBox1)

        End If
        If ListBox2.SelectedIndex = -1 Then
            pStrDept = ""

        Else
            ' Restricts to the selected departments in the same way as the group filter.
            pStrDept = " And pd.ProductDeptID IN " & getUsr.mSelectListBox(ListBox2)

        End If

        ' The fragment is assembled in the order date, groups, departments, shop. For example,
        ' level 2 with no date and two groups selected gives " And pg.ProductGroupID IN <list> And
        ' pg.ProductLevelID = 2".
        ChkDataRadioButton3 = pStrTransaction & pStrGroup & pStrDept & pStrShop

    End Function
    ''' <summary>
    ''' Follows the same steps as ChkDataRadioButton3 and yields the same fragment, used by
    ''' ListDept's product query.
    ''' </summary>
    Function ChkDataRadioButton4() As String

        Dim pStrShop, pStrTransaction, pStrGroup, pStrDept As String

        If DropDownList1.SelectedValue = 999 Then
            Return "xxxxx"
        End If

        pStrShop = " And pg.ProductLevelID = " & DropDownList1.SelectedValue

        If RadioButton1.Checked = True Then
            If txtSelectDate1.Text = "" Then
                pStrTransaction = ""
            Else
                Dim strDate As String = Trim(txtSelectDate1.Text)
                If Not IsDate(strDate) Then
                    Return "xxx"
                End If
                pStrTransaction = " And odd.SaleDate = " & ClassWeb.FormatDate(CDate(strDate))
            End If
        Else
            pStrTransaction = ClassWeb.SelectManyDate(txtSelectDateStart.Text, txtSelectDateEnd.Text, " And odd.SaleDate >= ", " And odd.SaleDate <= ")
            If pStrTransaction = "xxx" Then Return "xxx"
        End If

        If ListBox1.SelectedIndex = -1 Then

            pStrGroup = ""

        Else

            pStrGroup = " And pg.ProductGroupID IN " & getUsr.mSelectListBox(ListBox1)

        End If
        If ListBox2.SelectedIndex = -1 Then
            pStrDept = ""

        Else
            pStrDept = " And pd.ProductDeptID IN " & getUsr.mSelectListBox(ListBox2)

        End If

        ' The fragment is assembled in the same order as for ListProduct: date, groups,
        ' departments, shop.
        ChkDataRadioButton4 = pStrTransaction & pStrGroup & pStrDept & pStrShop

    End Function
    ''' <summary>
    ''' Like ChkDataRadioButton3 but without the department filter, since the group report has no
    ''' department level. Its fragment is appended right after "(Not(pt.ProductID = 0))" with no
    ''' space between, which works because every clause starts with a space.
    ''' </summary>
    Function ChkDataRadioButton5() As String

        Dim pStrShop, pStrTransaction, pStrGroup As String

        If DropDownList1.SelectedValue = 999 Then
            Return "xxxxx"
        End If

        pStrShop = " And pg.ProductLevelID = " & DropDownList1.SelectedValue

        If RadioButton1.Checked = True Then
            If txtSelectDate1.Text = "" Then
                pStrTransaction = ""
            Else
                Dim strDate As String = Trim(txtSelectDate1.Text)
                If Not IsDate(strDate) Then
                    Return "xxx"
                End If
                pStrTransaction = " And odd.SaleDate = " & ClassWeb.FormatDate(CDate(strDate))
            End If
        Else
            pStrTransaction = ClassWeb.SelectManyDate(txtSelectDateStart.Text, txtSelectDateEnd.Text, " And odd.SaleDate >= ", " And odd.SaleDate <= ")
            If pStrTransaction = "xxx" Then Return "xxx"
        End If

        If ListBox1.SelectedIndex = -1 Then

            pStrGroup = ""

        Else

            pStrGroup = " And pg.ProductGroupID IN " & getUsr.mSelectListBox(ListBox1)

        End If


        ' With the placeholder excluded, the shop clause is always present, so the fragment is
        ' never empty.
        ChkDataRadioButton5 = pStrTransaction & pStrGroup & pStrShop

    End Function
    ''' <summary>
    ''' Builds the filter for the ProductID 0 query. That query has no group or department tables,
    ''' so the shop is matched on ot.ShopID using the same dropdown value, and only the date and
    ''' shop clauses are returned.
    ''' </summary>
    Function mChkDataRadioButton3() As String

        Dim pStrShop, pStrTransaction As String

        If DropDownList1.SelectedValue = 999 Then
            Return "xxxxx"
        End If

        ' The same dropdown value that filters pg.ProductLevelID in the product query is compared
        ' here with the transaction's ShopID.
        pStrShop = " And ot.ShopID = " & DropDownList1.SelectedValue

        If RadioButton1.Checked = True Then
            If txtSelectDate1.Text = "" Then
                pStrTransaction = ""
            Else
                Dim strDate As String = Trim(txtSelectDate1.Text)
                If Not IsDate(strDate) Then
                    Return "xxx"
                End If
                pStrTransaction = " And odd.SaleDate = " & ClassWeb.FormatDate(CDate(strDate))
            End If
        Else
            ' The range text from SelectManyDate is used as returned; ListProduct relies on
            ' ChkDataRadioButton3's earlier check to stop a bad range.
            pStrTransaction = ClassWeb.SelectManyDate(txtSelectDateStart.Text, txtSelectDateEnd.Text, " And odd.SaleDate >= ", " And odd.SaleDate <= ")
        End If

        mChkDataRadioButton3 = pStrTransaction & pStrShop

    End Function
    ''' <summary>
    ''' Follows the same steps as mChkDataRadioButton3, for ListDept's ProductID 0 query.
    ''' </summary>
    Function mChkDataRadioButton4() As String

        Dim pStrShop, pStrTransaction As String

        If DropDownList1.SelectedValue = 999 Then
            Return "xxxxxx"
        End If

        pStrShop = " And ot.ShopID = " & DropDownList1.SelectedValue

        If RadioButton1.Checked = True Then
            If txtSelectDate1.Text = "" Then
                pStrTransaction = ""
            Else
                Dim strDate As String = Trim(txtSelectDate1.Text)
                If Not IsDate(strDate) Then
                    Return "xxx"
                End If
                pStrTransaction = " And odd.SaleDate = " & ClassWeb.FormatDate(CDate(strDate))
            End If
        Else
            pStrTransaction = ClassWeb.SelectManyDate(txtSelectDateStart.Text, txtSelectDateEnd.Text, " And odd.SaleDate >= ", " And odd.SaleDate <= ")
        End If

        mChkDataRadioButton4 = pStrTransaction & pStrShop

    End Function
    ''' <summary>
    ''' Follows the same steps as mChkDataRadioButton3, for ListGroup's ProductID 0 query.
    ''' </summary>
    Function mChkDataRadioButton5() As String

        Dim pStrShop, pStrTransaction As String

        If DropDownList1.SelectedValue = 999 Then
            Return "xxxxx"
        End If

        pStrShop = " And ot.ShopID = " & DropDownList1.SelectedValue

        If RadioButton1.Checked = True Then
            If txtSelectDate1.Text = "" Then
                pStrTransaction = ""
            Else
                Dim strDate As String = Trim(txtSelectDate1.Text)
                If Not IsDate(strDate) Then
                    Return "xxx"
                End If
                pStrTransaction = " And odd.SaleDate = " & ClassWeb.FormatDate(CDate(strDate))
            End If
        Else
            pStrTransaction = ClassWeb.SelectManyDate(txtSelectDateStart.Text, txtSelectDateEnd.Text, " And odd.SaleDate >= ", " And odd.SaleDate <= ")
        End If

        ' Returned as the date clause followed by the shop clause, chained onto the WHERE
        ' condition of sqlOtherProduct.
        mChkDataRadioButton5 = pStrTransaction & pStrShop

    End Function
End Class
