Imports System.Drawing
Imports System.Web.UI.WebControls
Imports System.Data.Odbc
Imports SYNClass.ClassWeb
Imports POSMySQL.POSControl

Public Class SearchCriteria
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Replaced on every request by the connection that Page_Load gets from EstablishConnection;
    ''' every query on the page runs through this field.
    ''' </summary>
    Dim oConn As OdbcConnection = New OdbcConnection()
    Dim oMyConn As CDBUtil = New CDBUtil
    Dim getUsr As New SYNClass.ClassWeb
    ''' <summary>
    ''' Supplies the localized captions that Page_Load reads by row position into textTable.
    ''' </summary>
    Dim getPageText As New DefaultText
    Dim textTable As New DataTable
    ''' <summary>
    ''' Shared result table: each bind method overwrites it with its own query result, so it holds
    ''' nothing between calls.
    ''' </summary>
    Dim dt As DataTable

    ''' <summary>
    ''' Shared loop counter used by every binding loop on the page.
    ''' </summary>
    Dim i As Integer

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

#Region "MsgBox:Web"

    Public Sub DisplayAlert(ByVal message As String)
        ' A fresh GUID key on each call means several alerts in one request each get their own
        ' script block rather than replacing one another.
        RegisterClientScriptBlock(Guid.NewGuid().ToString(), _
            "<script language=""JavaScript"">" & GetAlertScript(message) & _
            "</script>")
    End Sub

    Public Function GetAlertScript(ByVal message As String) As String
        ' Escapes the message for a single-quoted JavaScript string, backslashes first so the
        ' added escapes are not doubled: It's becomes It\'s, and a line break becomes \r\n.
        Return "alert('" & message.Replace("\", "\\").Replace("'", "\'").Replace(vbCr, "\r").Replace(vbLf, "\n") & "');"
    End Function

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        oConn = oMyConn.EstablishConnection()
        ' Captions come back as rows of text set 107 for the session language, and each control
        ' takes a fixed row index. This runs on every request, postbacks included, so the captions
        ' are reapplied before the IsPostBack check.
        textTable = getPageText.GetText(107, Session("LangID"), oConn)
        btnOK.Text = textTable.Rows(0).Item("TextParamValue")
        btnCancel.Text = textTable.Rows(1).Item("TextParamValue")
        Label1.Text = textTable.Rows(2).Item("TextParamValue")
        Label2.Text = textTable.Rows(3).Item("TextParamValue")
        Label3.Text = textTable.Rows(4).Item("TextParamValue")
        Label5.Text = textTable.Rows(5).Item("TextParamValue")
        Label6.Text = textTable.Rows(6).Item("TextParamValue")
        Label7.Text = textTable.Rows(7).Item("TextParamValue")
        Label8.Text = textTable.Rows(8).Item("TextParamValue")
        RadioButton1.Text = textTable.Rows(15).Item("TextParamValue")
        RadioButton2.Text = textTable.Rows(16).Item("TextParamValue")
        RadioButton3.Text = textTable.Rows(17).Item("TextParamValue")
        RadioButton4.Text = textTable.Rows(18).Item("TextParamValue")
        DataGrid1.Columns(0).HeaderText = textTable.Rows(9).Item("TextParamValue")
        DataGrid1.Columns(1).HeaderText = textTable.Rows(10).Item("TextParamValue")
        DataGrid1.Columns(2).HeaderText = textTable.Rows(11).Item("TextParamValue")
        DataGrid1.Columns(3).HeaderText = textTable.Rows(12).Item("TextParamValue")

        ' Only the second and third grid columns get underlined white headers.
        DataGrid1.Columns(1).HeaderStyle.Font.Underline = True
        DataGrid1.Columns(2).HeaderStyle.Font.Underline = True

        DataGrid1.Columns(1).HeaderStyle.ForeColor = Color.White
        DataGrid1.Columns(2).HeaderStyle.ForeColor = Color.White
        ' The lists are filled only on the first request; on postbacks they keep their items and
        ' selections through view state. Shop (list 1) must be bound first, because every later
        ' list filters on its selected value.
        If Not IsPostBack Then
            mBindDropDownList1()
            mBindDropDownList2()
            mBindDropDownList3()
            mBindDropDownList4()

            mBindDropDownList5()
            mBindDropDownList6()

            ' The default mode is a single date set to today, so only that text box is left
            ' enabled.
            CloseAll()
            txtSelectDate.Enabled = True
            txtSelectDate.Text = Today()
        End If

        Dim strBGColor As String = GlobalParam.AdminBGColor
        If strBGColor = "" Then
        Else
            ' A colour written as # followed by hex digits becomes a VB hex literal, e.g. #336699
            ' turns into &H336699, which the implicit conversion for FromArgb reads as 0x336699.
            ' An empty setting leaves the grid's own header and footer colours.
            strBGColor = "&H" & Mid(strBGColor, 2)
            DataGrid1.HeaderStyle.BackColor = Color.FromArgb(strBGColor)
            DataGrid1.FooterStyle.BackColor = Color.FromArgb(strBGColor)
        End If
    End Sub

    ' Closes the connection that Page_Load opened, whichever way the request went.
    Private Sub Page_Unload(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Unload
        oConn.Close()
    End Sub

#Region "Select Report"
    ''' <summary>
    ''' Works out the date filter for the checked radio button, enables only that mode's inputs and
    ''' stores the SQL fragment in view state for ChkData. The fragment is appended after the main
    ''' WHERE conditions, so it starts with an operator (MySQL reads &amp;&amp; as AND). An invalid
    ''' single date yields the marker "xxx", which mBindData checks before querying.
    ''' </summary>
    Public Sub mySelectReport()
        Me.ViewState("myStrSQL") = ""
        Select Case SelectRadioButton()
            Case 0
                CloseAll()
                txtSelectDate.Enabled = True
                Me.ViewState("myStrSQL") = ChkDate1()
            Case 1
                CloseAll()
                DropDownList2.Enabled = True
                DropDownList3.Enabled = True
                ' Month uses list 2's value, the numeric month, and year uses list 3's value, e.g.
                ' month 3 of 2012 gives Month(...) = 3 && YEAR(...) = 2012.
                Me.ViewState("myStrSQL") = " && Month(ot.SaleDate)  = " & SqlNumber(DropDownList2.SelectedValue) & " && YEAR(ot.SaleDate)  = " & SqlNumber(DropDownList3.SelectedValue)
            Case 2
                CloseAll()
                DropDownList4.Enabled = True
                Me.ViewState("myStrSQL") = " && YEAR(ot.SaleDate)  = " & SqlNumber(DropDownList4.SelectedValue)
            Case 3
                CloseAll()
                txtStartDate.Enabled = True
                txtEndDate.Enabled = True
                Label5.Enabled = True
                Me.ViewState("myStrSQL") = ChkDate2()
            Case Else
                Me.ViewState("myStrSQL") = ""
        End Select
    End Sub

    Public Sub SelectReport(ByVal sender As Object, ByVal e As System.EventArgs)
        mySelectReport()
    End Sub

    ''' <summary>
    ''' Disables every date input so each report mode can enable just its own controls.
    ''' </summary>
    Public Sub CloseAll()
        txtSelectDate.Enabled = False
        DropDownList2.Enabled = False
        DropDownList3.Enabled = False
        DropDownList4.Enabled = False
        txtStartDate.Enabled = False
        txtEndDate.Enabled = False
        Label5.Enabled = False
    End Sub

    ''' <summary>
    ''' Checks the four mode buttons in order. If none is checked, no Return runs and the Integer
    ''' function gives its default 0, the single-date mode.
    ''' </summary>
    Public Function SelectRadioButton() As Integer
        If RadioButton1.Checked = True Then
            Return 0
        ElseIf RadioButton2.Checked = True Then
            Return 1
        ElseIf RadioButton3.Checked = True Then
            Return 2
        ElseIf RadioButton4.Checked = True Then
            Return 3
        End If
    End Function

#End Region

#Region "Select Shop"
    ''' <summary>
    ''' Changing the shop rebinds every dependent list. List 5 comes before list 6 because the
    ''' department query filters on the selected product group.
    ''' </summary>
    Public Sub SelectShop(ByVal sender As Object, ByVal e As System.EventArgs)
        Label1.Text = DropDownList1.SelectedValue
        mBindDropDownList2()
        mBindDropDownList3()
        mBindDropDownList4()
        mBindDropDownList5()
        mBindDropDownList6()
    End Sub

    Public Sub mBindDropDownList1()
        Dim objItem As New ListItem
        ' Shops are ProductLevel rows flagged as shops, except ID 1 and deleted rows.
        Dim strSQL As String = "Select ProductLevelID,ProductlevelName From ProductLevel Where (IsShop = 1 And not(ProductLevelID = 1) And Deleted = 0);"

        Try
            dt = ListDataMember(strSQL, oConn)
            DropDownList1.Items.Clear()

            ' With no shops the list stays empty after the alert, and the later lists then filter
            ' on SqlNumber of an empty value, which is 0.
            If dt.Rows.Count = 0 Then
                DisplayAlert("Data No Found!")
                Exit Sub
            End If

            For i = 0 To dt.Rows.Count - 1
                objItem = New ListItem
                With objItem
                    .Value = dt.Rows(i).Item("ProductLevelID")
                    .Text = dt.Rows(i).Item("ProductlevelName")
                End With
                DropDownList1.Items.Add(objItem)
            Next
            oConn.Close()
        Catch ex As Exception
            DisplayAlert(ex.Message)
        End Try


    End Sub

    Public Sub mBindDropDownList2()
        Dim objItem As New ListItem
        ' %M gives the month name for display and %c its number for the value. Sorting by the
        ' number puts December first. DISTINCT merges the same month across years.
        Dim strSQL As String = "Select DISTINCT DATE_FORMAT(SaleDate,'%M')as SaleDate,DATE_FORMAT(SaleDate,'%c')as SaleDate1 From Ordertransaction Where Deleted = 0 And ShopID =" & SqlNumber(DropDownList1.SelectedValue) & " Order By SaleDate1 DESC;"


        Try
            dt = ListDataMember(strSQL, oConn)
            DropDownList2.Items.Clear()

            If dt.Rows.Count = 0 Then
                Exit Sub
            End If

            For i = 0 To dt.Rows.Count - 1
                objItem = New ListItem
                With objItem
                    .Value = dt.Rows(i).Item("SaleDate1")
                    .Text = dt.Rows(i).Item("SaleDate")
                End With
                DropDownList2.Items.Add(objItem)
            Next
            oConn.Close()
        Catch ex As Exception
            DisplayAlert(ex.Message)
        End Try
    End Sub

    Public Sub mBindDropDownList3()
        mBindDropDownListYear(DropDownList3)
    End Sub

    Public Sub mBindDropDownList4()
        mBindDropDownListYear(DropDownList4)
    End Sub

    ''' <summary>
    ''' Shared by lists 3 and 4: the distinct sale years of the selected shop, newest first, with
    ''' the year used as both text and value.
    ''' </summary>
    Public Sub mBindDropDownListYear(ByVal pDropDownList As DropDownList)
        Dim objItem As New ListItem
        Dim strSQL As String = "Select DISTINCT DATE_FORMAT(SaleDate,'%Y')as SaleDate From Ordertransaction Where Deleted = 0 And ShopID =" & SqlNumber(DropDownList1.SelectedValue) & " Order By SaleDate DESC;"


        Try
            dt = ListDataMember(strSQL, oConn)
            pDropDownList.Items.Clear()

            If dt.Rows.Count = 0 Then
                Exit Sub
            End If

            For i = 0 To dt.Rows.Count - 1
                objItem = New ListItem
                With objItem
                    .Value = dt.Rows(i).Item("SaleDate")
                    .Text = dt.Rows(i).Item("SaleDate")
                End With
                pDropDownList.Items.Add(objItem)
            Next
            oConn.Close()
        Catch ex As Exception
            DisplayAlert(ex.Message)
        End Try
    End Sub

    Public Sub mBindDropDownList5()
        Dim objItem As New ListItem
        Dim strSQL As String = "Select DISTINCT ProductGroupID,ProductGroupName From ProductGroup  Where not (Deleted = 1) And ProductlevelID =" & SqlNumber(DropDownList1.SelectedValue) & ";"


        Try
            dt = ListDataMember(strSQL, oConn)

            DropDownList5.Items.Clear()
            ' The first item is the localized "all" text with the marker value 999, which
            ' ChkDataLast treats as "no group filter".
            objItem.Text = textTable.Rows(13).Item("TextParamValue")
            objItem.Value = "999"
            DropDownList5.Items.Add(objItem)

            If dt.Rows.Count = 0 Then
                Exit Sub
            End If

            For i = 0 To dt.Rows.Count - 1
                objItem = New ListItem
                With objItem
                    .Value = dt.Rows(i).Item("ProductGroupID")
                    .Text = dt.Rows(i).Item("ProductGroupName")
                End With
                DropDownList5.Items.Add(objItem)
            Next
            oConn.Close()
        Catch ex As Exception
            DisplayAlert(ex.Message)
        End Try
    End Sub

    Public Sub mBindDropDownList6()
        Dim objItem As New ListItem
        ' Departments are limited to the selected shop and group. While the group is the 999
        ' marker, no group matches, so only the "all" item is left.
        Dim strSQL As String = "Select DISTINCT ProductDeptID,ProductDeptName From ProductDept pd,ProductGroup pg  Where not (pd.Deleted = 1) And pd.ProductGroupID = pg.ProductGroupID " & _
                                "  And pg.ProductlevelID =" & SqlNumber(DropDownList1.SelectedValue) & " And pd.ProductGroupID = " & SqlNumber(DropDownList5.SelectedValue) & ";"



        Try
            dt = ListDataMember(strSQL, oConn)

            DropDownList6.Items.Clear()
            ' Same 999 "all" marker as list 5, read by ChkDataLast to skip the department filter.
            objItem = New ListItem
            objItem.Text = textTable.Rows(13).Item("TextParamValue")
            objItem.Value = "999"
            DropDownList6.Items.Add(objItem)

            If dt.Rows.Count = 0 Then
                Exit Sub
            End If

            For i = 0 To dt.Rows.Count - 1
                objItem = New ListItem
                With objItem
                    .Value = dt.Rows(i).Item("ProductDeptID")
                    .Text = dt.Rows(i).Item("ProductDeptName")
                End With
                DropDownList6.Items.Add(objItem)
            Next
            oConn.Close()
        Catch ex As Exception
            DisplayAlert(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' A new product group invalidates the department list, so it is rebound.
    ''' </summary>
    Public Sub mSelectDropDownList5(ByVal sender As Object, ByVal e As System.EventArgs)
        mBindDropDownList6()
    End Sub
#End Region

#Region "Sort"
    ''' <summary>
    ''' Paging reuses the sort column and direction stored by the last sort or OK click, so the same
    ''' ordering carries across pages.
    ''' </summary>
    Public Sub pageDataGrid(ByVal source As Object, ByVal e As DataGridPageChangedEventArgs)
        DataGrid1.CurrentPageIndex = e.NewPageIndex
        mBindData(CStr(Me.ViewState("SortExprValue")), Me.ViewState("OrderBy"))
    End Sub

    ''' <summary>
    ''' Each sort click flips the direction stored in view state. On the first click the stored
    ''' value is empty, so it becomes " ASC".
    ''' </summary>
    Public Sub SortDataGrid(ByVal source As Object, ByVal e As DataGridSortCommandEventArgs)
        DataGrid1.CurrentPageIndex = 0

        Me.ViewState("SortExprValue") = e.SortExpression
        If Me.ViewState("OrderBy") = " ASC" Then
            Me.ViewState("OrderBy") = " DESC"
        Else
            Me.ViewState("OrderBy") = " ASC"
        End If
        mBindData(e.SortExpression, Me.ViewState("OrderBy"))
    End Sub
#End Region

#Region "Check Date"
    Public Function ChkDate1() As String
        If txtSelectDate.Text = "" Then Return ""
        ' Empty input adds no date filter, while an unparsable date returns the "xxx" marker so
        ' mBindData shows an error instead of querying.
        If IsDate(txtSelectDate.Text) = False Then Return "xxx"
        Return " And ot.SaleDate = " & FormatDate(txtSelectDate.Text)
    End Function

    Public Function ChkDate2() As String
        ' Builds a from/to range on the sale date from the two text boxes, using the given
        ' comparison prefixes.
        Return SelectManyDate(txtStartDate.Text, txtEndDate.Text, " And ot.Saledate >=", " And ot.SaleDate <=")
    End Function

#End Region

#Region "BindData"

    ''' <summary>
    ''' Val reads only the leading number, so "12abc" gives "12" and "" gives "0". The invariant
    ''' culture keeps the decimal point a dot in the SQL text.
    ''' </summary>
    Private Function SqlNumber(ByVal value As String) As String
        Return Val(value).ToString(System.Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Builds the full per-product sales query in fixed order: base joins and shop/status
    ''' conditions, the date fragment from mySelectReport, the group/department fragment, then the
    ''' transaction joins and GROUP BY. Each fragment begins with &amp;&amp; so it can sit between
    ''' these parts.
    ''' </summary>
    Public Function ChkData() As String
        Dim mySQL As String = "Select ProductName,SUM(od.Amount)as Amount,SUM(odd.salePrice)as salePrice,SUM(ot.OtherAmountDiscount)as OtherAmountDiscount From OrderDetail od,OrderTransaction ot,Products pd,OrderDiscountDetail odd, ProductDept pt,ProductGroup pg " & _
                              "Where (!(ot.Deleted = 1 || od.Deleted = 1 || pt.Deleted = 1 || pg.Deleted = 1 || pd.Deleted = 1) " & _
                                "&& ot.ShopID = " & SqlNumber(DropDownList1.SelectedValue) & _
                                " && od.OrderStatusID = 1 && ot.TransactionStatusID = 2)" & _
                                " && pg.ProductLevelID = ot.ShopID" & _
                                " && od.ComputerID = ot.ComputerID && od.ComputerID =  odd.ComputerID && odd.ComputerID = ot.ComputerID && od.orderDetailID = odd.orderDetailID && pt.ProductGroupID = pg.ProductGroupID && pd.ProductDeptID = pt.ProductDeptID && od.ProductID = odd.FoodID && od.ProductID = pd.ProductID "
        Dim strGroupBy As String = " && od.TransactionID = ot.TransactionID && od.TransactionID = odd.TransactionID && ot.TransactionID = odd.TransactionID Group By od.ProductID"
        Return mySQL & Me.ViewState("myStrSQL") & ChkDataLast() & strGroupBy
    End Function

    Public Sub mBindData(ByVal pOrder As String, ByVal pOrderBy As String)
        Dim myTotalAmount As Double = 0
        Dim myTotalAmount1 As Double
        Dim mySQL As String
        ' The "xxx" marker from ChkDate1 stops the query and shows an alert instead.
        If Me.ViewState("myStrSQL") = "xxx" Then
            DisplayAlert("Error")
            Exit Sub
        End If
        ' The ORDER BY takes the column and direction from the caller, e.g. "Amount" and " DESC".
        mySQL = ChkData & " Order By " & pOrder & pOrderBy & ";"
        Try
            dt = ListDataMember(mySQL, oConn)

            If txtNumPerPage.Text <> "" Then
                DataGrid1.PageSize = txtNumPerPage.Text
            End If

            ' String columns hold display-formatted copies, so the numeric originals are kept for
            ' the totals.
            dt.Columns.Add(New DataColumn("salePrice1", System.Type.GetType("System.String")))
            dt.Columns.Add(New DataColumn("Amount1", System.Type.GetType("System.String")))
            dt.Columns.Add(New DataColumn("myPerCent", System.Type.GetType("System.String")))
            For i = 0 To dt.Rows.Count - 1
                dt.Rows(i).Item("salePrice1") = Format(dt.Rows(i).Item("salePrice"), "##,##0.00")
                dt.Rows(i).Item("Amount1") = Format(dt.Rows(i).Item("Amount"), "##,##0.00")
                myTotalAmount += dt.Rows(i).Item("salePrice")
                myTotalAmount1 += dt.Rows(i).Item("OtherAmountDiscount")

            Next

            ' Percentages are each row's sale price times 100 over the summed sale price. With all
            ' groups selected, the summed OtherAmountDiscount is subtracted from the total first.
            ' For example, rows of 300 and 700 with discounts totalling 200 give 1000 - 200 = 800,
            ' so 300 shows 37.50.
            If DropDownList5.SelectedValue = 999 Then
                myTotalAmount -= myTotalAmount1
                For i = 0 To dt.Rows.Count - 1
                    dt.Rows(i).Item("myPerCent") = Format((dt.Rows(i).Item("salePrice1") * 100) / (myTotalAmount), "##,##0.00")
                Next

            Else
                For i = 0 To dt.Rows.Count - 1
                    dt.Rows(i).Item("myPerCent") = Format((dt.Rows(i).Item("salePrice1") * 100) / (myTotalAmount), "##,##0.00")
                Next
            End If


            DataGrid1.DataSource = dt
            DataGrid1.DataBind()

        Catch ex As Exception
            DisplayAlert(ex.Message)
        Finally
            oConn.Close()
        End Try

    End Sub
    ''' <summary>
    ''' Returns the group and department filters, each left out when its list holds the 999 "all"
    ''' marker. With both filters set this gives " &amp;&amp; pg.ProductGroupID = 4 &amp;&amp;
    ''' pt.ProductDeptID =7".
    ''' </summary>
    Public Function ChkDataLast() As String
        Dim myProductdeptID As String
        Dim myProductGroupID As String
        If DropDownList5.SelectedValue = 999 Then
            myProductGroupID = ""
        Else
            myProductGroupID = " && pg.ProductGroupID = " & SqlNumber(DropDownList5.SelectedValue)
        End If

        If DropDownList6.SelectedValue = 999 Then
            myProductdeptID = ""
        Else
            myProductdeptID = " && pt.ProductDeptID =" & SqlNumber(DropDownList6.SelectedValue)
        End If
        Return myProductGroupID & myProductdeptID
    End Function
#End Region

    ''' <summary>
    ''' Each OK click restarts at page one, sorts by Amount and flips the stored direction.
    ''' mySelectReport must run before mBindData so the date fragment in view state matches the
    ''' current inputs.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        DataGrid1.CurrentPageIndex = 0
        Me.ViewState("SortExprValue") = "Amount"
        If Me.ViewState("OrderBy") = " ASC" Then
            Me.ViewState("OrderBy") = " DESC"
        Else
            Me.ViewState("OrderBy") = " ASC"
        End If
        mySelectReport()
        mBindData(Me.ViewState("SortExprValue").ToString, Me.ViewState("OrderBy"))
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click

    End Sub
End Class
