Imports System.Data.Odbc
Imports System.Data
Imports System.Drawing
Imports POSMySQL.POSControl
Imports SYNClass
Imports SYNClass.ClassWeb

Public Class VoidBill
    Inherits System.Web.UI.Page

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
    ''' Shared ODBC connection for every query on the page. Page_Load replaces this instance with
    ''' the one returned by EstablishConnection on each request. Each query method closes it in its
    ''' Finally block, and Page_Unload closes it again.
    ''' </summary>
    Dim oConn As New OdbcConnection
    ''' <summary>
    ''' Used only in Page_Load, where EstablishConnection supplies the connection that all later
    ''' queries share.
    ''' </summary>
    Dim oMyConn As New CDBUtil
    ''' <summary>
    ''' ClassWeb helper. It binds the staff list box, turns the list box selection into SQL text,
    ''' and builds the pop-up links to Detail.aspx in the result grids.
    ''' </summary>
    Dim getUsr As New ClassWeb
    Dim getPageText As New DefaultText
    ''' <summary>
    ''' Localized UI strings loaded in Page_Load. Every caption and alert on the page reads them by
    ''' row position (0 through 22), so the order of rows returned by GetText is part of this page's
    ''' contract.
    ''' </summary>
    Dim textTable As New DataTable

    ''' <summary>
    ''' Result table shared by the bind methods. Each query overwrites it. Some early-exit paths
    ''' bind a grid to whatever it holds at that moment, which on a fresh request is Nothing unless
    ''' an earlier method in the same request filled it.
    ''' </summary>
    Dim dt As DataTable
    ''' <summary>
    ''' Class-level loop counters. OrderByBill and the multi-staff branch of OrderByStaff use i, and
    ''' the receipt loops in OrderByStaff use j.
    ''' </summary>
    Dim i, j As Integer
    ''' <summary>
    ''' Holds the most recently built SQL text. It is overwritten by each bind or report method
    ''' before its query runs.
    ''' </summary>
    Dim pStrSQL As String


    ''' <summary>
    ''' Each call registers its script block under a fresh GUID key. Since RegisterClientScriptBlock
    ''' ignores a second block with an existing key, unique keys let several alerts raised in one
    ''' request all reach the browser.
    ''' </summary>
    Public Sub DisplayAlert(ByVal message As String)
        Me.RegisterClientScriptBlock(Guid.NewGuid.ToString(), "<script language=""JavaScript"">" & GetAlertScript(message) & "</script>")
    End Sub

    ''' <summary>
    ''' Backslashes are escaped first so the backslashes added by the later replacements are not
    ''' doubled again. For example, the message It's ok followed by a line feed becomes alert('It\'s
    ''' ok\n');.
    ''' </summary>
    Public Function GetAlertScript(ByVal message As String) As String
        Return "alert('" + message.Replace("\", "\\").Replace("'", "\'").Replace(vbCr, "\r").Replace(vbLf, "\n") + "');"
    End Function

#Region "Bind Data"
    ''' <summary>
    ''' Fills the shop selector. The first item is a placeholder with value 999, which OrderByBill,
    ''' OrderByStaff and OrderSearch treat as "no shop chosen". ProductLevelID 1 and deleted levels
    ''' are excluded. If the query returns no rows, the method alerts and returns before Clear, so
    ''' the existing items stay.
    ''' </summary>
    Sub mBindDropDownList1()

        Dim listShop As New System.Web.UI.WebControls.ListItem

        pStrSQL = "Select ProductLevelID,ProductlevelName From ProductLevel Where (IsShop = 1 And not(ProductLevelID = 1) And Deleted = 0);"
        Try
            dt = ListDataMember(pStrSQL, oConn)
            If dt.Rows.Count = 0 Then
                DisplayAlert("Data No Found!")
                Exit Sub
            Else
                DropDownList1.Items.Clear()
                ' Placeholder text comes from text row 14. The value 999 set below is the sentinel
                ' checked by the report methods.
                listShop.Text = textTable.Rows(14)("TextParamValue")
                listShop.Value = "999"
                DropDownList1.Items.Add(listShop)
                If dt.Rows.Count = 0 Then
                    Exit Sub
                Else
                    For i = 0 To dt.Rows.Count - 1
                        listShop = New System.Web.UI.WebControls.ListItem
                        With listShop
                            ' The item value is the ProductLevelID. The report queries later
                            ' append SelectedValue directly after "ot.ShopID = ".
                            .Value = dt.Rows(i)("ProductLevelID")
                            .Text = dt.Rows(i)("ProductlevelName")
                        End With
                        DropDownList1.Items.Add(listShop)
                    Next
                End If
                ' Close is called again in Finally. Calling Close on an OdbcConnection that is
                ' already closed does not throw.
                oConn.Close()
            End If
        Catch ex As Exception
            DisplayAlert(ex.Message)
        Finally
            oConn.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Fills the month selector with one entry per distinct receipt month and year among
    ''' transactions with status 5 or 8. Each entry is the month padded to two digits followed by
    ''' the year; month 3 gives "03" followed by the four-digit year. getDataDropDownList2 depends
    ''' on this fixed layout when it splits the text back apart.
    ''' </summary>
    Sub mBindDropDownList2()

        Dim tmpMonth As String
        ' Joins DocumentType for language 1 and computer 0 only to obtain the header text.
        ' DISTINCT over month, year and header yields one row per month and year for each distinct
        ' header.
        pStrSQL = "Select DISTINCT ReceiptMonth,ReceiptYear,DocumentTypeHeader From OrderTransaction ot,DocumentType dt  Where (TransactionStatusID IN (5,8) And (Deleted = 0))And dt.LangID = 1 And dt.ComputerID = 0 And ot.DocType = dt.DocumentTypeID Order By ReceiptYear,ReceiptMonth DESC"
        Try
            dt = ListDataMember(pStrSQL, oConn)
            If dt.Rows.Count = 0 Then
                DisplayAlert("Data No Found!")
                Exit Sub
            Else
                If Not dt.Rows.Count = 0 Then
                    For i = 0 To dt.Rows.Count - 1
                        tmpMonth = dt.Rows(i)("ReceiptMonth")
                        If tmpMonth.Length = 1 Then
                            tmpMonth = "0" + tmpMonth
                        End If
                        DropDownList2.Items.Add(tmpMonth & dt.Rows(i)("ReceiptYear"))
                    Next
                    ' The header box takes the DocumentTypeHeader of the first returned row only.
                    txtHeader.Text = dt.Rows(0)("DocumentTypeHeader")
                End If
            End If

        Catch ex As Exception
            DisplayAlert(ex.Message)
        Finally
            oConn.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Lists non-deleted staff other than StaffIDs 1 and 2. ClassWeb.mBindListBox binds them with
    ''' StaffID as the item value and the concatenated first and last name as the text.
    ''' </summary>
    Sub mBindListBox1()
        pStrSQL = "Select StaffID,CONCAT(StaffFirstName,' ',StaffLastName)as StaffName From Staffs Where Deleted = 0 And not(StaffID IN (1,2))"
        getUsr.mBindListBox(pStrSQL, oConn, "StaffID", "StaffName", ListBox1)
    End Sub

    ''' <summary>
    ''' Delegates to ClassWeb. OrderByStaff places the same helper's output directly after "StaffID
    ''' IN", so it must produce a parenthesized list that SQL accepts.
    ''' </summary>
    Function mSelectListBox() As String

        Return getUsr.mSelectListBox(ListBox1)
    End Function
#End Region

#Region "Select RadioButton"

    ''' <summary>
    ''' The three report-type handlers only toggle panels. RadioButton1 (by bill) shows Panel4.
    ''' RadioButton2 (by staff) shows Panels 3 and 4. RadioButton3 (single receipt) shows Panel2 and
    ''' hides the others.
    ''' </summary>
    Sub SelectRadioButton1(ByVal sender As Object, ByVal e As EventArgs)
        Panel4.Visible = True
        Panel2.Visible = False
        Panel3.Visible = False
    End Sub
    Sub SelectRadioButton2(ByVal sender As Object, ByVal e As EventArgs)
        ' The staff list is rebound every time this option is chosen, so the selection made on any
        ' earlier visit is not kept.
        mBindListBox1()
        Panel2.Visible = False
        Panel3.Visible = True
        Panel4.Visible = True
    End Sub
    Sub SelectRadioButton3(ByVal sender As Object, ByVal e As EventArgs)
        ' The month selector is filled only here. OrderSearch later reads its selected item, so
        ' this option must have been chosen before a receipt search runs.
        mBindDropDownList2()
        Panel2.Visible = True
        Panel3.Visible = False
        Panel4.Visible = False
    End Sub
    ''' <summary>
    ''' RadioButton4 and RadioButton5 select between the single-date filter (ChkDate1) and the range
    ''' filter (ChkDate2) in the report methods. These handlers only swap Panel5 and Panel6.
    ''' </summary>
    Sub SelectRadioButton4(ByVal sender As Object, ByVal e As EventArgs)
        Panel5.Visible = True
        Panel6.Visible = False
    End Sub
    Sub SelectRadioButton5(ByVal sender As Object, ByVal e As EventArgs)
        Panel5.Visible = False
        Panel6.Visible = True
    End Sub
#End Region

    ''' <summary>
    ''' Runs on every request, including postbacks, before the button and paging handlers. The
    ''' connection, captions and grid headers are therefore set before any report method runs. Only
    ''' the first request binds the shop list and sets the initial panel state.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        oConn = oMyConn.EstablishConnection()

        Dim pStrBGColor As String = GlobalParam.AdminBGColor
        If Not pStrBGColor = "" Then
            ' Drops the first character of the configured colour (for example, the # of "#336699")
            ' and prefixes &H. VB's implicit string-to-integer conversion then reads "&H336699" as
            ' the hexadecimal value passed to FromArgb.
            pStrBGColor = "&H" & Mid(pStrBGColor, 2)
            DataGrid1.HeaderStyle.BackColor = Drawing.Color.FromArgb(pStrBGColor)
            DataGrid1.FooterStyle.BackColor = Drawing.Color.FromArgb(pStrBGColor)
            DataGrid2.HeaderStyle.BackColor = Drawing.Color.FromArgb(pStrBGColor)
            DataGrid2.FooterStyle.BackColor = Drawing.Color.FromArgb(pStrBGColor)
        End If
        ' Loads the text set for page 112 in the session's language. The indexed reads below need
        ' at least 23 rows in the expected order, or they throw.
        textTable = getPageText.GetText(112, CInt(Session("LangID")), oConn)
        btnOK.Text = textTable.Rows(0)("TextParamValue")
        btnCancel.Text = textTable.Rows(1)("TextParamValue")
        Label1.Text = textTable.Rows(2)("TextParamValue")
        Label2.Text = textTable.Rows(3)("TextParamValue")
        Label3.Text = textTable.Rows(4)("TextParamValue")
        Label4.Text = textTable.Rows(5)("TextParamValue")
        Label5.Text = textTable.Rows(6)("TextParamValue")
        Label6.Text = textTable.Rows(7)("TextParamValue")
        Label7.Text = textTable.Rows(8)("TextParamValue")
        Label8.Text = textTable.Rows(9)("TextParamValue")
        RadioButton1.Text = textTable.Rows(15)("TextParamValue")
        RadioButton2.Text = textTable.Rows(16)("TextParamValue")
        RadioButton3.Text = textTable.Rows(17)("TextParamValue")
        RadioButton4.Text = textTable.Rows(18)("TextParamValue")
        RadioButton5.Text = textTable.Rows(19)("TextParamValue")

        ' DataGrid1 has five columns: receipt, staff and three amounts. DataGrid2 has no staff
        ' column, so it reuses texts 4, 20, 21 and 22 for its four columns.
        DataGrid1.Columns(0).HeaderText = textTable.Rows(4)("TextParamValue")
        DataGrid1.Columns(1).HeaderText = textTable.Rows(5)("TextParamValue")
        DataGrid1.Columns(2).HeaderText = textTable.Rows(20)("TextParamValue")
        DataGrid1.Columns(3).HeaderText = textTable.Rows(21)("TextParamValue")
        DataGrid1.Columns(4).HeaderText = textTable.Rows(22)("TextParamValue")

        DataGrid2.Columns(0).HeaderText = textTable.Rows(4)("TextParamValue")
        DataGrid2.Columns(1).HeaderText = textTable.Rows(20)("TextParamValue")
        DataGrid2.Columns(2).HeaderText = textTable.Rows(21)("TextParamValue")
        DataGrid2.Columns(3).HeaderText = textTable.Rows(22)("TextParamValue")
        ' Only on the first request is the shop list bound and are the month and staff panels
        ' hidden. On postbacks, panel visibility comes from view state and the radio handlers.
        If Not IsPostBack Then
            mBindDropDownList1()
            Panel2.Visible = False
            Panel3.Visible = False
            ' Panel5 or Panel6 is chosen from RadioButton4's initial checked state, matching what
            ' SelectRadioButton4 and SelectRadioButton5 do later.
            If Panel4.Visible = True Then
                If RadioButton4.Checked = True Then
                    Panel5.Visible = True
                    Panel6.Visible = False
                Else
                    Panel5.Visible = False
                    Panel6.Visible = True
                End If
            End If
        End If

    End Sub

    ' Closes the connection that Page_Load opened, whichever way the request went.
    Private Sub Page_Unload(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Unload
        oConn.Close()
    End Sub

#Region "Check Data"
    ''' <summary>
    ''' Maps the report-type radios to 1, 2 or 3. When none is checked, nothing is assigned and the
    ''' function returns the Integer default, 0.
    ''' </summary>
    Function ChkmyData() As Integer
        If RadioButton1.Checked = True Then
            ChkmyData = 1
        ElseIf RadioButton2.Checked = True Then
            ChkmyData = 2
        ElseIf RadioButton3.Checked = True Then
            ChkmyData = 3
        End If
    End Function
    ''' <summary>
    ''' Chooses the single-date or range fragment based on RadioButton4. Any other state, including
    ''' neither radio checked, falls through to the range check. "xxx" is the invalid-input sentinel
    ''' that callers test for.
    ''' </summary>
    Function ChkDate() As String
        If RadioButton4.Checked = True Then
            ChkDate = ChkDate1()
        Else
            ChkDate = ChkDate2()
        End If
        If ChkDate = "xxx" Then
            Return "xxx"
        Else
            Return ChkDate
        End If
    End Function
    ''' <summary>
    ''' Returns "xxx" for an empty box. For text that IsDate rejects, it also clears the box before
    ''' returning "xxx". Otherwise it returns a fragment of the form " And ot.SaleDate =" followed
    ''' by the value from ClassWeb.FormatDate, ready to append to a WHERE clause.
    ''' </summary>
    Function ChkDate1()
        If txtSelectDate1.Text = "" Then
            Return "xxx"
        ElseIf Not IsDate(txtSelectDate1.Text) Then
            txtSelectDate1.Text = ""
            Return "xxx"
        Else
            Return "  And ot.SaleDate =" & ClassWeb.FormatDate(txtSelectDate1.Text)
        End If
    End Function
    ''' <summary>
    ''' FixSelectManyDate builds the range fragment from the start and end boxes using the two given
    ''' prefixes. Callers compare its result with "xxx" and, in OrderByBill, with "" as well.
    ''' </summary>
    Function ChkDate2() As String
        Return FixSelectManyDate(txtSelectDateStart.Text, txtSelectDateEnd.Text, " And ot.SaleDate >= ", " And ot.SaleDate <= ")
    End Function
    ''' <summary>
    ''' Splits the selected month entry from mBindDropDownList2: the first two characters become
    ''' intMonth and the last four become intYear. Both are stored in ViewState, which OrderSearch
    ''' reads when it builds its query. An item must be selected, or SelectedItem is Nothing.
    ''' </summary>
    Sub getDataDropDownList2()
        Dim pStrValue As String
        pStrValue = Left(DropDownList2.SelectedItem.ToString, 2)
        ViewState("intMonth") = pStrValue
        pStrValue = Right(DropDownList2.SelectedItem.ToString, 4)
        ViewState("intYear") = pStrValue
    End Sub

    ''' <summary>
    ''' Returns "" for an empty box, the trimmed text when it is numeric, and "xxx" otherwise.
    ''' OrderSearch appends the result directly after "ot.ReceiptID = ".
    ''' </summary>
    Function ChktxtReceiptID() As String
        If txtReceiptID.Text = "" Then
            Return ""
        Else
            If IsNumeric(Trim(txtReceiptID.Text)) Then
                Return Trim(txtReceiptID.Text)
            Else
                Return "xxx"
            End If
        End If
    End Function
    ''' <summary>
    ''' Concatenates the staff-list text, or "" when nothing is selected, with the date fragment.
    ''' ChkDate is evaluated once for the check and again for the result.
    ''' </summary>
    Function ChkDataStaff() As String
        Dim pStaff As String
        If ListBox1.SelectedIndex <> -1 Then
            pStaff = getUsr.mSelectListBox(ListBox1)
        Else
            pStaff = ""
        End If
        If ChkDate() = "xxx" Then
            Return "xxx"
        Else
            Return (pStaff + ChkDate())
        End If

    End Function
    ''' <summary>
    ''' Validates by report type. Type 1 returns the date fragment or "xxx" after alerting with text
    ''' row 13. Type 2 returns the staff-plus-date text or "xxx". Type 3 and 0 return Nothing,
    ''' because no value is assigned.
    ''' </summary>
    Function ChkData() As String
        Select Case ChkmyData()
            Case 1

                If ChkDate() = "xxx" Then
                    DisplayAlert(textTable.Rows(13)("TextParamValue"))
                    Return "xxx"
                Else
                    Return ChkDate()

                End If
            Case 2
                If ChkDataStaff() = "xxx" Then
                    Return "xxx"
                Else
                    Return ChkDataStaff()
                End If
            Case 3
        End Select
    End Function
#End Region

#Region "Button"
    ''' <summary>
    ''' Resets both grids to their first page so a new search never opens on a page index left over
    ''' from an earlier, longer result.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        DataGrid1.CurrentPageIndex = 0
        DataGrid2.CurrentPageIndex = 0
        mBindData()
    End Sub
    ''' <summary>
    ''' Clears only the staff selection. Dates, shop and receipt number keep their values.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ListBox1.ClearSelection()
    End Sub
#End Region

#Region "bindDataGrid"
    ''' <summary>
    ''' Runs the report for whichever report-type radio is checked. Both grids' paging handlers also
    ''' call it to rebuild the current page.
    ''' </summary>
    Sub mBindData()
        If RadioButton2.Checked = True Then

            OrderByStaff()
        End If
        If RadioButton1.Checked = True Then
            OrderByBill()
        End If
        If RadioButton3.Checked = True Then
            ' For the receipt search, an empty or non-numeric receipt number alerts with text row
            ' 11 and runs no query.
            If txtReceiptID.Text = "" Then
                DisplayAlert(textTable.Rows(11)("TextParamValue"))
                Exit Sub
            End If
            If IsNumeric(txtReceiptID.Text) Then
                OrderSearch()
            Else
                DisplayAlert(textTable.Rows(11)("TextParamValue"))
                Exit Sub

            End If
        End If
    End Sub

    ''' <summary>
    ''' Lists voided receipts for one shop and date filter in DataGrid1. The layout is a heading row
    ''' with the shop name, one row per receipt with a link to its detail pop-up, and a red Summary
    ''' row with the three totals. All columns are strings, so amounts are shown exactly as the
    ''' query formatted them.
    ''' </summary>
    Sub OrderByBill()
        Dim tmpPrice, DiscountPrice, SalePrice As Double
        Dim DateDT As String
        Dim dt2 As New DataTable
        Dim dr As DataRow
        If DropDownList1.SelectedValue = "999" Then
            DisplayAlert(textTable.Rows(12)("TextParamValue"))
            Exit Sub
        End If
        If RadioButton4.Checked = True Then
            DateDT = ChkDate1()
        End If
        If RadioButton5.Checked = True Then
            DateDT = ChkDate2()
        End If

        ' Unlike OrderByStaff and OrderSearch, this report also rejects an empty date fragment, so
        ' a date or range must be given.
        If DateDT = "xxx" Or DateDT = "" Then
            DataGrid1.DataSource = dt
            DataGrid1.DataBind()
            DisplayAlert(textTable.Rows(13)("TextParamValue"))
            Exit Sub
        End If

        ' Every column is a string so the heading row, HTML links and pre-formatted amounts can
        ' share the same table.
        dt2.Columns.Add(New DataColumn("ReceiptNo", System.Type.GetType("System.String")))
        dt2.Columns.Add(New DataColumn("StaffName", System.Type.GetType("System.String")))
        dt2.Columns.Add(New DataColumn("TotalPrice", System.Type.GetType("System.String")))
        dt2.Columns.Add(New DataColumn("SalePrice", System.Type.GetType("System.String")))
        dt2.Columns.Add(New DataColumn("DisCountPrice", System.Type.GetType("System.String")))
        ' OrderDiscountDetail is left-joined, so receipts without discount detail rows still
        ' appear, with NULL sums that the loop shows as 0.00. Rows are grouped per receipt number,
        ' month and year. FORMAT(...,2) returns text with two decimals, which is later converted
        ' to Double for the totals.
        pStrSQL = "Select DISTINCT od.OrderStatusID,ot.TransactionStatusID,ot.TransactionID,ot.ComputerID,ReceiptMonth,ReceiptYear,ReceiptID,FORMAT(SUM(odd.TotalPrice),2)as TotalPrice,FORMAT(SUM(odd.SalePrice),2)as SalePrice,FORMAT(SUM(odd.TotalPrice-odd.SalePrice),2)as DisCountPrice,Concat(st.StaffFirstName,' ',st.StaffLastName)as StaffName From (OrderTransaction ot,OrderDetail od,Staffs st) Left Join OrderDiscountDetail odd ON od.OrderDetailID = odd.OrderDetailID And ot.ComputerID = odd.ComputerID And od.ComputerID = odd.ComputerID And ot.TransactionID = odd.TransactionID And od.TransactionID = odd.TransactionID Where (ot.TransactionStatusID IN (5,8) or (ot.TransactionStatusID = 2 And od.OrderStatusID In (3,4))) And ot.ComputerID = od.ComputerID And od.VoidStaffID = st.StaffID  And ot.ShopID = " + DropDownList1.SelectedValue + DateDT + " And ot.TransactionID = od.TransactionID Group By ReceiptID,ReceiptMonth,ReceiptYear Order By  ReceiptMonth,ReceiptID,ReceiptYear DESC"
        Try
            dt = ListDataMember(pStrSQL, oConn)

            ' Only one grid is shown at a time. This report uses DataGrid1, with its staff column.
            DataGrid2.Visible = False : DataGrid1.Visible = True
            If dt.Rows.Count = 0 Then
                DataGrid1.DataSource = dt
                DataGrid1.DataBind()
                Exit Sub
            End If

            ' The first row carries only the shop name and works as a section heading above the
            ' receipts.
            dr = dt2.NewRow
            dr("ReceiptNo") = DropDownList1.SelectedItem.Text
            dt2.Rows.Add(dr)
            For i = 0 To dt.Rows.Count - 1
                dr = dt2.NewRow
                ' The link text comes from GentCode for the transaction and computer. The target
                ' passes both IDs to Detail.aspx in a 450 by 300 pop-up.
                dr("ReceiptNo") = getUsr.getAHrefPopUp(GentCode(dt.Rows(i)("TransactionID"), dt.Rows(i)("ComputerID"), oConn), "Detail.aspx?TransactionID=" & dt.Rows(i)("TransactionID") & "&ComputerID=" & dt.Rows(i)("ComputerID"), 450, 300)
                dr("StaffName") = dt.Rows(i)("StaffName")
                ' The staff name stays only when TransactionStatusID is 5 or 8, or when it is 2
                ' and OrderStatusID is 4. A status-2 row with order status 3 is listed with a
                ' blank staff cell.
                If Not ((dt.Rows(i)("TransactionStatusID") = 5) Or (dt.Rows(i)("TransactionStatusID") = 8)) Then
                    If Not ((dt.Rows(i)("TransactionStatusID") = 2) And (dt.Rows(i)("OrderStatusID") = 4)) Then
                        dr("StaffName") = ""
                    End If
                End If
                ' A NULL sum is shown as 0.00 and adds nothing. Otherwise the text value is
                ' converted to Double and added. For example, receipts of 10.00 and 5.50 give a
                ' summary total of 15.50.
                If IsDBNull(dt.Rows(i)("TotalPrice")) = True Then
                    dr("TotalPrice") = "0.00"
                    tmpPrice = 0.00 + tmpPrice
                Else
                    dr("TotalPrice") = dt.Rows(i)("TotalPrice")
                    tmpPrice = tmpPrice + dt.Rows(i)("TotalPrice")
                End If
                If IsDBNull(dt.Rows(i)("DisCountPrice")) = True Then
                    dr("DisCountPrice") = "0.00"
                    DiscountPrice = 0.00 + DiscountPrice
                Else
                    dr("DisCountPrice") = dt.Rows(i)("DisCountPrice")
                    DiscountPrice = DiscountPrice + dt.Rows(i)("DisCountPrice")
                End If
                If IsDBNull(dt.Rows(i)("SalePrice")) = True Then
                    dr("SalePrice") = "0.00"
                    SalePrice = 0.00 + SalePrice
                Else
                    dr("SalePrice") = dt.Rows(i)("SalePrice")
                    SalePrice = SalePrice + dt.Rows(i)("SalePrice")

                End If

                dt2.Rows.Add(dr)

            Next
            ' The summary row is written with the key "DiscountPrice". DataTable column lookup is
            ' case-insensitive when only one column matches, so it fills the DisCountPrice column.
            dr = dt2.NewRow
            dr("ReceiptNo") = "<font color='#FF0000'>Summary</font>" 'Summary row
            dr("TotalPrice") = Format(tmpPrice, "##,##0.00")
            dr("DiscountPrice") = Format(DiscountPrice, "##,##0.00")
            dr("SalePrice") = Format(SalePrice, "##,##0.00")
            dt2.Rows.Add(dr)
            DataGrid1.DataSource = dt2
            DataGrid1.DataBind()
        Catch ex As Exception
            DisplayAlert(ex.Message)
        Finally
            oConn.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Lists voided receipts grouped by voiding staff in DataGrid2. The first query finds the staff
    ''' who voided in the shop, optionally limited to the list box selection. Then one receipt query
    ''' runs per staff member. An empty date fragment is allowed here, so no date filter means all
    ''' dates.
    ''' </summary>
    Sub OrderByStaff()
        Dim tmpPrice, DiscountPrice, SalePrice As Double
        Dim DateDT As String
        If DropDownList1.SelectedValue = "999" Then
            DisplayAlert(textTable.Rows(12)("TextParamValue"))
            Exit Sub
        End If
        Dim dt2 As New DataTable
        ' This report shows DataGrid2, which has no staff column. Staff names appear as heading
        ' rows instead.
        DataGrid1.Visible = False : DataGrid2.Visible = True
        If RadioButton4.Checked = True Then
            DateDT = ChkDate1()
        End If
        If RadioButton5.Checked = True Then
            DateDT = ChkDate2()
        End If
        If DateDT = "xxx" Then
            DataGrid2.DataSource = dt
            DataGrid2.DataBind()
            DisplayAlert(textTable.Rows(13)("TextParamValue"))
            Exit Sub
        End If
        Dim dtOrder As DataTable
        Dim dr As DataRow
        Dim tmpSQL, tmpSQL1 As String

        ' With no list box selection, every staff member recorded as VoidStaffID on a transaction
        ' in the shop and date range is included.
        If ListBox1.SelectedIndex = -1 Then
            tmpSQL1 = "Select DISTINCT st.StaffID,Concat(st.StaffFirstName,' ',st.StaffLastName)as staffName From Staffs st,OrderTransaction ot Where ot.VoidStaffID = st.StaffID  And ot.ShopID = " + DropDownList1.SelectedValue + DateDT
        Else
            tmpSQL1 = "Select DISTINCT st.StaffID,Concat(st.StaffFirstName,' ',st.StaffLastName)as staffName From Staffs st,OrderTransaction ot Where ot.VoidStaffID = st.StaffID And StaffID IN " + getUsr.mSelectListBox(ListBox1) + " And ot.ShopID = " + DropDownList1.SelectedValue + DateDT
        End If
        Try
            dt2.Columns.Add(New DataColumn("ReceiptNo", System.Type.GetType("System.String")))
            dt2.Columns.Add(New DataColumn("TotalPrice", System.Type.GetType("System.String")))
            dt2.Columns.Add(New DataColumn("SalePrice", System.Type.GetType("System.String")))
            dt2.Columns.Add(New DataColumn("DisCountPrice", System.Type.GetType("System.String")))
            dt = ListDataMember(tmpSQL1, oConn)
            If dt.Rows.Count = 0 Then
                DataGrid2.DataSource = dt2
                DataGrid2.DataBind()
                Exit Sub
            Else
                ' The single-staff branch adds no per-staff reset of the totals, because there is
                ' only one block.
                If dt.Rows.Count = 1 Then

                    ' A receipt matches if either the transaction or an order line names this
                    ' staff member as voider. The date fragment follows the staff condition.
                    tmpSQL = "Select DISTINCT ot.TransactionID,ot.ComputerID,ReceiptMonth,ReceiptYear,ReceiptID,FORMAT(SUM(odd.TotalPrice),2)as TotalPrice,FORMAT(SUM(odd.SalePrice),2)as SalePrice,FORMAT(SUM(odd.TotalPrice-odd.SalePrice),2)as DisCountPrice,Concat(st.StaffFirstName,' ',st.StaffLastName)as StaffName From (OrderTransaction ot,OrderDetail od,Staffs st) Left Join OrderDiscountDetail odd ON od.OrderDetailID = odd.OrderDetailID And ot.ComputerID = odd.ComputerID And od.ComputerID = odd.ComputerID And ot.TransactionID = odd.TransactionID And od.TransactionID = odd.TransactionID Where (ot.TransactionStatusID IN (5,8) or (ot.TransactionStatusID = 2 And od.OrderStatusID In (3,4))) And ot.ComputerID = od.ComputerID And od.VoidStaffID = st.StaffID And ot.TransactionID = od.TransactionID  And ot.ShopID = " + DropDownList1.SelectedValue + " And ((ot.VoidStaffID = " & dt.Rows(0)("StaffID") & ") OR ( od.VoidStaffID = " & dt.Rows(0)("StaffID") & " ))" & DateDT & " Group By ReceiptID,ReceiptMonth,ReceiptYear Order By  ReceiptMonth,ReceiptID,ReceiptYear DESC"
                    dtOrder = ListDataMember(tmpSQL, oConn)

                    If dtOrder.Rows.Count = 0 Then
                        DataGrid2.DataSource = dt2
                        DataGrid2.DataBind()
                    Else
                        dr = dt2.NewRow
                        dr("ReceiptNo") = DropDownList1.SelectedItem.Text
                        dt2.Rows.Add(dr)
                        ' Headings are the shop name and then the staff name, taken from the first
                        ' receipt row.
                        dr = dt2.NewRow
                        dr("ReceiptNo") = dtOrder.Rows(0)("StaffName")
                        dt2.Rows.Add(dr)
                        dr = dt2.NewRow
                        For j = 0 To dtOrder.Rows.Count - 1
                            dr = dt2.NewRow
                            dr("ReceiptNo") = getUsr.getAHrefPopUp(GentCode(dtOrder.Rows(j)("TransactionID"), dtOrder.Rows(j)("ComputerID"), oConn), "Detail.aspx?TransactionID=" & dtOrder.Rows(j)("TransactionID") & "&ComputerID=" & dtOrder.Rows(j)("ComputerID"), 450, 300)
                            If IsDBNull(dtOrder.Rows(j)("TotalPrice")) = True Then
                                dr("TotalPrice") = "0.00"
                                tmpPrice = 0.00 + tmpPrice
                            Else
                                dr("TotalPrice") = dtOrder.Rows(j)("TotalPrice")
                                tmpPrice = tmpPrice + dtOrder.Rows(j)("TotalPrice")
                            End If
                            If IsDBNull(dtOrder.Rows(j)("DisCountPrice")) = True Then
                                dr("DisCountPrice") = "0.00"
                                DiscountPrice = 0.00 + DiscountPrice
                            Else
                                dr("DisCountPrice") = dtOrder.Rows(j)("DisCountPrice")
                                DiscountPrice = DiscountPrice + dtOrder.Rows(j)("DisCountPrice")
                            End If
                            If IsDBNull(dtOrder.Rows(j)("SalePrice")) = True Then
                                dr("SalePrice") = "0.00"
                                SalePrice = 0.00 + SalePrice
                            Else
                                dr("SalePrice") = dtOrder.Rows(j)("SalePrice")
                                SalePrice = SalePrice + dtOrder.Rows(j)("SalePrice")

                            End If
                            dt2.Rows.Add(dr)
                        Next
                        dr = dt2.NewRow
                        dr("ReceiptNo") = "<font color='#FF0000'>Summary</font>" 'Summary row
                        dr("TotalPrice") = Format(tmpPrice, "##,##0.00")
                        dr("DiscountPrice") = Format(DiscountPrice, "##,##0.00")
                        dr("SalePrice") = Format(SalePrice, "##,##0.00")
                        dt2.Rows.Add(dr)
                        DataGrid2.DataSource = dt2
                        DataGrid2.DataBind()
                    End If
                Else
                    ' With several staff, each one gets its own block: a shop heading, a staff
                    ' heading, the receipts and a Summary row. For example, staff A with 10.00 and
                    ' 5.00 and staff B with 7.00 give summaries of 15.00 and 7.00.
                    For i = 0 To dt.Rows.Count - 1
                        ' The totals are reset for each staff member, so each Summary row covers
                        ' only that member's receipts.
                        tmpPrice = 0 : DiscountPrice = 0 : SalePrice = 0
                        tmpSQL = "Select DISTINCT ot.TransactionID,ot.ComputerID,ReceiptMonth,ReceiptYear,ReceiptID,FORMAT(SUM(odd.TotalPrice),2)as TotalPrice,FORMAT(SUM(odd.SalePrice),2)as SalePrice,FORMAT(SUM(odd.TotalPrice-odd.SalePrice),2)as DisCountPrice,Concat(st.StaffFirstName,' ',st.StaffLastName)as StaffName From (OrderTransaction ot,OrderDetail od,Staffs st) Left Join OrderDiscountDetail odd ON od.OrderDetailID = odd.OrderDetailID And ot.ComputerID = odd.ComputerID And od.ComputerID = odd.ComputerID And ot.TransactionID = odd.TransactionID And od.TransactionID = odd.TransactionID Where (ot.TransactionStatusID IN (5,8) or (ot.TransactionStatusID = 2 And od.OrderStatusID In (3,4))) And ot.ComputerID = od.ComputerID And od.VoidStaffID = st.StaffID  And ((ot.VoidStaffID = " & dt.Rows(i)("StaffID") & ") OR ( od.VoidStaffID = " & dt.Rows(i)("StaffID") & " ))" & DateDT & " And ot.ShopID = " & DropDownList1.SelectedValue & " And ot.TransactionID = od.TransactionID Group By ReceiptID,ReceiptMonth,ReceiptYear Order By  ReceiptMonth,ReceiptID,ReceiptYear DESC"
                        dtOrder = ListDataMember(tmpSQL, oConn)
                        If dtOrder.Rows.Count = 0 Then
                            DataGrid2.DataSource = dt2
                            DataGrid2.DataBind()
                            ' This staff has no voided bills here; the next staff is still reported.
                            Continue For
                        Else
                            dr = dt2.NewRow
                            dr("ReceiptNo") = DropDownList1.SelectedItem.Text
                            dt2.Rows.Add(dr)
                            dr = dt2.NewRow
                            dr("ReceiptNo") = dt.Rows(i)("StaffName")
                            dt2.Rows.Add(dr)
                            For j = 0 To dtOrder.Rows.Count - 1
                                dr = dt2.NewRow
                                dr("ReceiptNo") = getUsr.getAHrefPopUp(GentCode(dtOrder.Rows(j)("TransactionID"), dtOrder.Rows(j)("ComputerID"), oConn), "Detail.aspx?TransactionID=" & dtOrder.Rows(j)("TransactionID") & "&ComputerID=" & dtOrder.Rows(j)("ComputerID"), 450, 300)
                                If IsDBNull(dtOrder.Rows(j)("TotalPrice")) = True Then
                                    dr("TotalPrice") = "0.00"
                                    tmpPrice = 0.00 + tmpPrice
                                Else
                                    dr("TotalPrice") = dtOrder.Rows(j)("TotalPrice")
                                    tmpPrice = tmpPrice + dtOrder.Rows(j)("TotalPrice")
                                End If
                                If IsDBNull(dtOrder.Rows(j)("DisCountPrice")) = True Then
                                    dr("DisCountPrice") = "0.00"
                                    DiscountPrice = 0.00 + DiscountPrice
                                Else
                                    dr("DisCountPrice") = dtOrder.Rows(j)("DisCountPrice")
                                    DiscountPrice = DiscountPrice + dtOrder.Rows(j)("DisCountPrice")
                                End If
                                If IsDBNull(dtOrder.Rows(j)("SalePrice")) = True Then
                                    dr("SalePrice") = "0.00"
                                    SalePrice = 0.00 + SalePrice
                                Else
                                    dr("SalePrice") = dtOrder.Rows(j)("SalePrice")
                                    SalePrice = SalePrice + dtOrder.Rows(j)("SalePrice")

                                End If
                                dt2.Rows.Add(dr)
                            Next
                            dr = dt2.NewRow
                            dr("ReceiptNo") = "<font color='#FF0000'>Summary</font>" 'Summary row
                            dr("TotalPrice") = Format(tmpPrice, "##,##0.00")
                            dr("DiscountPrice") = Format(DiscountPrice, "##,##0.00")
                            dr("SalePrice") = Format(SalePrice, "##,##0.00")
                            dt2.Rows.Add(dr)
                            ' The grid is rebound after every staff block. The last bind shows all
                            ' the blocks accumulated in dt2.
                            DataGrid2.DataSource = dt2
                            DataGrid2.DataBind()
                        End If
                    Next


                End If
            End If
        Catch ex As Exception
            DisplayAlert(ex.Message)
        Finally
            oConn.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Looks up a single receipt by the month and year chosen in DropDownList2, the receipt number,
    ''' the date filter and the shop. Only the first returned row is shown in DataGrid1, under a
    ''' shop heading, with no Summary row.
    ''' </summary>
    Sub OrderSearch()

        Dim DateDT As String
        If DropDownList1.SelectedValue = "999" Then
            DisplayAlert(textTable.Rows(12)("TextParamValue"))
            Exit Sub
        End If
        Dim dt2 As New DataTable
        DataGrid2.Visible = False : DataGrid1.Visible = True
        Dim dr As DataRow
        If RadioButton4.Checked = True Then
            DateDT = ChkDate1()
        End If
        If RadioButton5.Checked = True Then
            DateDT = ChkDate2()
        End If
        If DateDT = "xxx" Then
            DataGrid1.DataSource = dt
            DataGrid1.DataBind()
            DisplayAlert(textTable.Rows(13)("TextParamValue"))
            Exit Sub
        End If
        dt2.Columns.Add(New DataColumn("ReceiptNo", System.Type.GetType("System.String")))
        dt2.Columns.Add(New DataColumn("StaffName", System.Type.GetType("System.String")))
        dt2.Columns.Add(New DataColumn("TotalPrice", System.Type.GetType("System.String")))
        dt2.Columns.Add(New DataColumn("SalePrice", System.Type.GetType("System.String")))
        dt2.Columns.Add(New DataColumn("DisCountPrice", System.Type.GetType("System.String")))
        ' This must run before the SQL is built, because it writes the ViewState month and year
        ' that the query text reads.
        getDataDropDownList2()
        ' The receipt number is appended directly after "ot.ReceiptID = ". mBindData has already
        ' required it to be non-empty and numeric, so ChktxtReceiptID returns the trimmed number
        ' here.
        pStrSQL = "Select DISTINCT ot.TransactionStatusID,od.OrderStatusID,ot.TransactionID,ot.ComputerID,ReceiptMonth,ReceiptYear,ReceiptID,FORMAT(SUM(odd.TotalPrice),2)as TotalPrice,FORMAT(SUM(odd.SalePrice),2)as SalePrice,FORMAT(SUM(odd.TotalPrice-odd.SalePrice),2)as DisCountPrice,Concat(st.StaffFirstName,' ',st.StaffLastName)as StaffName From (OrderTransaction ot,OrderDetail od,Staffs st) Left Join OrderDiscountDetail odd ON od.OrderDetailID = odd.OrderDetailID And ot.ComputerID = odd.ComputerID And od.ComputerID = odd.ComputerID And ot.TransactionID = odd.TransactionID And od.TransactionID = odd.TransactionID Where (ot.TransactionStatusID IN (5,8) or (ot.TransactionStatusID = 2 And od.OrderStatusID In (3,4))) And ot.ComputerID = od.ComputerID  And ot.ReceiptYear = " & ViewState("intYear") & " And ot.ReceiptMonth = " & ViewState("intMonth") & " And ot.ReceiptID = " & ChktxtReceiptID() & DateDT & " And ot.ShopID = " & DropDownList1.SelectedValue & " And od.VoidStaffID = st.StaffID And ot.TransactionID = od.TransactionID Group By ReceiptID,ReceiptMonth,ReceiptYear Order By  ReceiptMonth,ReceiptID,ReceiptYear DESC"
        Try
            dt = ListDataMember(pStrSQL, oConn)
            If dt.Rows.Count = 0 Then
                DataGrid1.DataSource = dt
                DataGrid1.DataBind()
                Exit Sub
            End If


            ' The heading row holds the shop name. The following row is the single receipt, built
            ' from dt.Rows(0).
            dr = dt2.NewRow
            dr("ReceiptNo") = DropDownList1.SelectedItem.Text
            dt2.Rows.Add(dr)
            dr = dt2.NewRow
            dr("ReceiptNo") = getUsr.getAHrefPopUp(GentCode(dt.Rows(0)("TransactionID"), dt.Rows(0)("ComputerID"), oConn), "Detail.aspx?TransactionID=" & dt.Rows(0)("TransactionID") & "&ComputerID=" & dt.Rows(0)("ComputerID"), 450, 300)
            dr("StaffName") = dt.Rows(0)("StaffName")
            If Not ((dt.Rows(i)("TransactionStatusID") = 5) Or (dt.Rows(0)("TransactionStatusID") = 8)) Then
                If Not ((dt.Rows(i)("TransactionStatusID") = 2) And (dt.Rows(0)("OrderStatusID") = 4)) Then
                    dr("StaffName") = ""
                End If
            End If
            ' As in the list reports, NULL sums are shown as 0.00. No totals are accumulated,
            ' because only one receipt is shown.
            If IsDBNull(dt.Rows(0)("TotalPrice")) = True Then
                dr("TotalPrice") = "0.00"

            Else
                dr("TotalPrice") = dt.Rows(0)("TotalPrice")

            End If
            If IsDBNull(dt.Rows(0)("DisCountPrice")) = True Then
                dr("DisCountPrice") = "0.00"

            Else
                dr("DisCountPrice") = dt.Rows(0)("DisCountPrice")

            End If
            If IsDBNull(dt.Rows(0)("SalePrice")) = True Then
                dr("SalePrice") = "0.00"

            Else
                dr("SalePrice") = dt.Rows(0)("SalePrice")

            End If

            dt2.Rows.Add(dr)

            DataGrid1.DataSource = dt2
            DataGrid1.DataBind()
        Catch ex As Exception
            DisplayAlert(ex.Message)
        Finally
            oConn.Close()
        End Try

    End Sub
    ''' <summary>
    ''' Paging handler for DataGrid1. It sets the new page and re-runs the whole report, because the
    ''' grid's data is not kept between requests. Heading and Summary rows count as ordinary rows
    ''' when pages are split.
    ''' </summary>
    Sub pageDataGrid(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs)
        DataGrid1.CurrentPageIndex = e.NewPageIndex
        mBindData()
    End Sub
    ''' <summary>
    ''' Paging handler for DataGrid2, the by-staff grid. It likewise re-runs the report through
    ''' mBindData.
    ''' </summary>
    Sub pageDataGrid1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs)
        DataGrid2.CurrentPageIndex = e.NewPageIndex
        mBindData()
    End Sub
#End Region
End Class
