' Serves a vendor report page. On first load it fills a vendor-group drop-down, a vendor list and
' a product-level list. On OK it queries documents of type 2, filtered by the selected vendors,
' product levels and an optional date range, and shows one row per date and vendor with a summed
' price plus a red total row in a paged grid. ChkData builds the base query and its IN lists,
' collecting values into pParams in placeholder order; ChkTextBox adds date limits and the join
' and grouping tail; mBindData runs the query and reshapes the rows. Labels, headers and messages
' are taken by row position from a text table loaded on every request, and the class-level fields
' pStrSQL, dt, i and pParams are shared between these methods.
Imports System.Drawing
Imports System.Web.UI.WebControls
Imports System.Data.Odbc
Imports POSMySQL.POSControl
Imports SYNClass

Public Class Vendor1
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Connection used by every query on the page; Page_Load replaces it with the one from
    ''' EstablishConnection, and several methods close it when they finish.
    ''' </summary>
    Private oConn As New OdbcConnection
    Private oMyConn As New CDBUtil
    Dim pStrSQL As String
    Private getUsr As New ClassWeb
    ''' <summary>
    ''' dt holds whatever the latest query returned and each bind method overwrites it; dt1 holds
    ''' the referenced document looked up for the current report row.
    ''' </summary>
    Private dt, dt1 As DataTable
    ''' <summary>
    ''' i is a class-level loop counter reused by mBindDataGroup and both loops in mBindData.
    ''' </summary>
    Private i, j As Integer
    ''' <summary>
    ''' Values for the ? placeholders in the report query, filled by ChkData in the same order as
    ''' the placeholders and bound by mBindData.
    ''' </summary>
    Private pParams As New System.Collections.ArrayList
    Dim getPageText As New DefaultText
    ''' <summary>
    ''' Localized page text read by row position: rows 1 to 11 label the controls, row 0 labels the
    ''' total, row 12 is shown for a bad date and row 13 for an empty result.
    ''' </summary>
    Dim textTable As New DataTable

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents DropDownList1 As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label
    Protected WithEvents ListBox1 As System.Web.UI.WebControls.ListBox
    Protected WithEvents Label5 As System.Web.UI.WebControls.Label
    Protected WithEvents ListBox2 As System.Web.UI.WebControls.ListBox
    Protected WithEvents Label3 As System.Web.UI.WebControls.Label
    Protected WithEvents txtSelectStart As System.Web.UI.WebControls.TextBox
    Protected WithEvents btnSelectStart As System.Web.UI.WebControls.Button
    Protected WithEvents Label4 As System.Web.UI.WebControls.Label
    Protected WithEvents txtSelectEnd As System.Web.UI.WebControls.TextBox
    Protected WithEvents btnSelectEnd As System.Web.UI.WebControls.Button
    Protected WithEvents btnOK As System.Web.UI.WebControls.Button
    Protected WithEvents btnCancel As System.Web.UI.WebControls.Button
    Protected WithEvents Panel1 As System.Web.UI.WebControls.Panel
    Protected WithEvents DataGrid1 As System.Web.UI.WebControls.DataGrid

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

        ' Every later lookup uses a fixed row index into this table, so the rows must come back in
        ' the expected order and number at least 14.
        textTable = getPageText.GetText(102, Session("LangID"), oConn)

        Label1.Text = textTable.Rows(1)("TextParamValue")
        Label2.Text = textTable.Rows(2)("TextParamValue")
        Label3.Text = textTable.Rows(3)("TextParamValue")
        Label4.Text = textTable.Rows(4)("TextParamValue")
        Label5.Text = textTable.Rows(5)("TextParamValue")
        btnOK.Text = textTable.Rows(6)("TextParamValue")
        btnCancel.Text = textTable.Rows(7)("TextParamValue")

        DataGrid1.Columns(0).HeaderText = textTable.Rows(8)("TextParamValue")
        DataGrid1.Columns(1).HeaderText = textTable.Rows(2)("TextParamValue")
        DataGrid1.Columns(2).HeaderText = textTable.Rows(9)("TextParamValue")
        DataGrid1.Columns(3).HeaderText = textTable.Rows(10)("TextParamValue")
        DataGrid1.Columns(4).HeaderText = textTable.Rows(11)("TextParamValue")

        ' The colour is stored as hex text with one leading character: for example "#336699"
        ' becomes "&H336699", which CInt reads as the hex literal 3368601.
        Dim strCol As String = GlobalParam.AdminBGColor
        If Not (strCol = "") Then
            strCol = "&H" + Mid(strCol, 2)
            DataGrid1.HeaderStyle.BackColor = Color.FromArgb(CInt(strCol))
            DataGrid1.FooterStyle.BackColor = Color.FromArgb(CInt(strCol))

        End If

        ' Lists are filled only on the first request; on postback they keep their items and
        ' selections through view state.
        If IsPostBack = False Then

            mBindDataGroup()
            mBindProductLevel()
            SelectGroup()

        Else
        End If

        ' Event handlers such as btnOK_Click run after this point, so they start with the
        ' connection closed; OdbcDataAdapter.Fill opens a closed connection itself and closes it
        ' again.
        oConn.Close()
    End Sub

    ' Closes the connection that Page_Load opened, whichever way the request went.
    Private Sub Page_Unload(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Unload
        oConn.Close()
    End Sub

    Public Sub mBindDataGroup()
        pStrSQL = "Select VendorGroupName From VendorGroup Where Deleted = 0"
        Try

            ' "All" is added before the query, so it is item 0 and the default selection, which
            ' SelectGroup treats as no group filter; if the query fails, "All" is still there.
            DropDownList1.Items.Add("All")
            dt = ClassWeb.ListDataMember(pStrSQL, oConn)
            For i = 0 To dt.Rows.Count - 1
                DropDownList1.Items.Add(dt.Rows(i)("VendorGroupName"))
            Next
        Catch ex As Exception
            DisplayAlert(ex.Message)
        End Try
        oConn.Close()
    End Sub

    ''' <summary>
    ''' Has the event-handler signature so it can be attached to a control event, and simply reruns
    ''' SelectGroup.
    ''' </summary>
    Public Sub mySelectGroup(ByVal sender As Object, ByVal e As EventArgs)
        SelectGroup()
    End Sub

    Public Sub SelectGroup()

        Dim pStrSQLA As String = " Select vd.VendorID,vg.VendorGroupID,vd.VendorName From Vendors vd,VendorGroup vg Where vg.Deleted = 0 and vg.VendorGroupName = ? and vd.VendorGroupID = vg.VendorGroupID;"
        Dim pStrSQLB As String = " Select vd.VendorID,vg.VendorGroupID,vd.VendorName From Vendors vd,VendorGroup vg Where vg.Deleted = 0  and vd.VendorGroupID = vg.VendorGroupID;"

        ' "All" picks the unfiltered query; any other text is bound to the single ? placeholder.
        If Not DropDownList1.SelectedItem.Text = "All" Then
            pStrSQL = pStrSQLA
        Else
            pStrSQL = pStrSQLB
        End If

        Try
            If Not DropDownList1.SelectedItem.Text = "All" Then
                Dim groupCommand As New OdbcCommand(pStrSQL, oConn)
                ' ODBC binds parameters by position, so the name given here does not affect which
                ' placeholder receives the value.
                groupCommand.Parameters.Add(New OdbcParameter("VendorGroupName", DropDownList1.SelectedItem.Text))
                dt = New DataTable
                Dim groupAdapter As New OdbcDataAdapter(groupCommand)
                groupAdapter.Fill(dt)
            Else
                dt = ClassWeb.ListDataMember(pStrSQL, oConn)
            End If
            ' Returning here skips the DataBind, so ListBox1 keeps the vendors it showed before.
            If dt.Rows.Count = 0 Then
                DisplayAlert("Data No Found!")
                Exit Sub
            End If

            ListBox1.DataSource = dt
            ListBox1.DataTextField = "VendorName"
            ListBox1.DataValueField = "VendorID"
            ListBox1.DataBind()
        Catch ex As Exception
            DisplayAlert(ex.Message)
        End Try
        oConn.Close()
    End Sub

    Public Sub mBindProductLevel()
        ' Only product levels with IsInv = 1 are offered, which is the same condition the report
        ' query applies.
        pStrSQL = "Select ProductLevelID,ProductLevelName From ProductLevel  Where IsInv = 1"
        Try
            dt = ClassWeb.ListDataMember(pStrSQL, oConn)
            ListBox2.DataSource = dt
            ListBox2.DataTextField = "ProductLevelName"
            ListBox2.DataValueField = "ProductLevelID"
            ListBox2.DataBind()
        Catch ex As Exception
            DisplayAlert(ex.Message)
        End Try
        oConn.Close()
    End Sub

    Sub DisplayAlert(ByVal message As String)
        ' A new GUID key on each call lets several alerts in one request each register their own
        ' script block instead of colliding on a shared key.
        RegisterClientScriptBlock(System.Guid.NewGuid.ToString(), "<script language=""JavaScript"">" & GetAlertScript(message) & "</script>")
    End Sub

    Function GetAlertScript(ByVal message As String) As String
        ' Backslashes are escaped first so the backslashes added for quotes and line breaks are
        ' not doubled; for example "It's" becomes alert('It\'s');.
        Return "alert('" & message.Replace("\", "\\").Replace("'", "\'").Replace(vbCr, "\r").Replace(vbLf, "\n") & "');"
    End Function

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Resetting to the first page keeps a new, possibly shorter result from being shown at a
        ' page index beyond its end.
        DataGrid1.CurrentPageIndex = 0
        mBindData()
    End Sub

    Public Function ChkData() As String
        Dim pStrSQLCheckListBox As String
        Dim item As ListItem
        Dim pStrVendor, pStrProdLevel As String
        ' Only the filters appear here; the join conditions and GROUP BY are appended later by
        ' ChkTextBox, so this string is not a complete query on its own.
        Dim pStrList1 As String = "Select DISTINCT vd.VendorID,vd.VendorName,pl.ProductLevelName,dt.DocumentTypeHeader,doc.DocumentMonth,doc.DocumentYear, doc.DocumentNumber,DATE_FORMAT(doc.DocumentDate,'%d %b %Y')as DocumentDate, FORMAT(SUM(((dd.ProductAmount*dd.ProductPricePerUnit)-dd.ProductDiscount)),2) as Price, pt.YearSetting,doc.DocumentIDRef From ProductLevel pl,Document doc,Vendors vd,DocDetail dd, DocumentType dt,Property pt,VendorGroup vg Where pl.IsInv = 1 and doc.DocumentTypeID = 2"
        ' Cleared on each call, because mBindData reaches this method twice through ChkTextBox and
        ' the values must not pile up.
        pParams = New System.Collections.ArrayList
        ' SelectedIndex is -1 when nothing is selected, so the four branches cover vendors and
        ' levels, vendors only, levels only, and neither.
        If Not ListBox1.SelectedIndex = -1 And Not ListBox2.SelectedIndex = -1 Then
            For Each item In ListBox1.Items
                If item.Selected Then
                    pStrVendor += "?,"
                    pParams.Add(item.Value)
                End If
            Next

            For Each item In ListBox2.Items
                If item.Selected Then
                    pStrProdLevel += "?,"
                    pParams.Add(item.Value)
                End If
            Next

            ' Vendor values go into pParams before level values, matching the order of the
            ' placeholders; for example two vendors and one level give "in (?,?)" and "in ( ?)"
            ' with pParams holding vendor, vendor, level. Substring drops the trailing comma.
            pStrSQLCheckListBox = pStrList1 & _
                                " and vd.VendorID in (" & pStrVendor.Substring(0, pStrVendor.Length - 1) & ") and pl.ProductLevelID in ( " & _
                                pStrProdLevel.Substring(0, pStrProdLevel.Length - 1) & ")"

        ElseIf Not ListBox1.SelectedIndex = -1 And ListBox2.SelectedIndex = -1 Then
            For Each item In ListBox1.Items
                If item.Selected Then
                    pStrVendor += "?,"
                    pParams.Add(item.Value)
                End If
            Next

            pStrSQLCheckListBox = pStrList1 & " and vd.VendorID in (" & pStrVendor.Substring(0, pStrVendor.Length - 1) & ")"

        ElseIf ListBox1.SelectedIndex = -1 And Not ListBox2.SelectedIndex = -1 Then
            For Each item In ListBox2.Items
                If item.Selected Then
                    pStrProdLevel += "?,"
                    pParams.Add(item.Value)
                End If
            Next

            pStrSQLCheckListBox = pStrList1 & " and pl.ProductLevelID in ( " & _
                                    pStrProdLevel.Substring(0, pStrProdLevel.Length - 1) & ")"

        ElseIf ListBox1.SelectedIndex = -1 And ListBox2.SelectedIndex = -1 Then
            ' With nothing selected, the report covers every vendor and every inventory product
            ' level.
            pStrSQLCheckListBox = pStrList1
        Else
        End If
        Return pStrSQLCheckListBox

    End Function

    Public Function ChkTextBox() As String
        Dim pStrSQLCheckText As String
        ' This tail ends in GROUP BY, so every date condition must be placed before it; grouping
        ' by date and vendor name makes SUM produce one price per vendor per date.
        Dim pStrListJoin As String = " and vd.VendorID = doc.VendorID and doc.ProductLevelID = pl.ProductLevelID and doc.DocumentID = dd.DocumentID and doc.DocumentTypeID = dt.DocumentTypeID and vd.VendorGroupId = vg.VendorGroupId Group By doc.DocumentDate,vd.VendorName"

        ' Each filled box adds one bound: a start date gives >=, an end date gives <=, both give a
        ' range, and neither gives no date limit.
        If txtSelectStart.Text = "" And txtSelectEnd.Text = "" Then
            pStrSQLCheckText = ChkData() & pStrListJoin
        ElseIf Not txtSelectStart.Text = "" And txtSelectEnd.Text = "" Then
            If IsDate(txtSelectStart.Text) Then
                pStrSQLCheckText = ChkData() & " and doc.DocumentDate >=" & ClassWeb.FormatDate(txtSelectStart.Text) & pStrListJoin
            Else
                ' "xxx" is the signal mBindData checks to show the invalid-date message instead of
                ' running a query.
                pStrSQLCheckText = "xxx"
            End If

        ElseIf txtSelectStart.Text = "" And Not txtSelectEnd.Text = "" Then
            If IsDate(txtSelectEnd.Text) Then
                pStrSQLCheckText = ChkData() & " and doc.DocumentDate <=" & ClassWeb.FormatDate(txtSelectEnd.Text) & pStrListJoin
            Else
                pStrSQLCheckText = "xxx"
            End If
        ElseIf Not txtSelectStart.Text = "" And Not txtSelectEnd.Text = "" Then
            If IsDate(txtSelectStart.Text) And IsDate(txtSelectEnd.Text) Then
                pStrSQLCheckText = ChkData() & " and doc.DocumentDate >=" & ClassWeb.FormatDate(txtSelectStart.Text) & " and doc.DocumentDate <=" & ClassWeb.FormatDate(txtSelectEnd.Text) & pStrListJoin
            Else
                pStrSQLCheckText = "xxx"
            End If
        Else

        End If
        Return pStrSQLCheckText
    End Function

    Public Sub mBindData()
        Dim tmpTable As New DataTable
        Dim dr As DataRow
        Dim SumPriceTotal As Double
        Dim DocDateTemp As String

        ' ChkTextBox runs once for the check and once more for the SQL; the second run rebuilds
        ' pParams, so the placeholders and values still match.
        If Not ChkTextBox() = "xxx" Then
            pStrSQL = ChkTextBox()
        Else
            DisplayAlert(textTable.Rows(12)("TextParamValue"))
            Exit Sub
        End If

        Try
            Dim DocNoIn As String
            Dim listCommand As New OdbcCommand(pStrSQL, oConn)
            Dim p As Integer
            For p = 0 To pParams.Count - 1
                ' Values are added in pParams order; the "p0", "p1" names are ignored by ODBC,
                ' which matches values to ? markers by position.
                listCommand.Parameters.Add(New OdbcParameter("p" & p.ToString, CStr(pParams(p))))
            Next
            dt = New DataTable
            Dim listAdapter As New OdbcDataAdapter(listCommand)
            listAdapter.Fill(dt)
            ' ReceiptNo is added before Clone so that tmpTable's schema includes it.
            dt.Columns.Add(New DataColumn("ReceiptNo", Type.GetType("System.String")))
            If dt.Rows.Count = 0 Then
                ' Binding the empty tmpTable clears any report left in the grid from an earlier
                ' request.
                DataGrid1.DataSource = tmpTable
                DataGrid1.DataBind()
                DisplayAlert(textTable.Rows(13)("TextParamValue"))
                Exit Sub
            Else
                tmpTable = dt.Clone
                DocDateTemp = ""

                ' YearSetting is read from the first row only and decides, for the whole result,
                ' whether 543 is added to the years in both receipt numbers.
                If dt.Rows(0)("YearSetting") = 1 Then
                    For i = 0 To dt.Rows.Count - 1

                        dr = tmpTable.NewRow
                        ' Only the first row of a run of equal dates shows the date: rows dated
                        ' D1, D1, D2 display D1, blank, D2. Since only the previous row is
                        ' compared, this depends on the order the rows come back.
                        If CStr(dt.Rows(i)("DocumentDate")) = DocDateTemp Then
                            dr("DocumentDate") = "'    '"
                        Else
                            DocDateTemp = dt.Rows(i)("DocumentDate")
                            dr("DocumentDate") = dt.Rows(i)("DocumentDate")
                        End If

                        ' Looks up the document referenced by DocumentIDRef, with its type 1
                        ' header text taken from LangID 1.
                        DocNoIn = "Select dt.DocumentTypeHeader,doc.DocumentMonth, doc.DocumentYear, doc.DocumentNumber, DATE_FORMAT(doc.DocumentDate,'%d %b %Y')as DocumentDate From Document doc,DocumentType dt Where(doc.DocumentTypeID = 1 And doc.DocumentID = " & dt.Rows(i)("DocumentIDRef") & " and dt.LangID = 1) and doc.DocumentTypeID = dt.DocumentTypeID"
                        dt1 = ClassWeb.ListDataMember(DocNoIn, oConn)

                        ' The cell holds HTML: this document's number, then the referenced one
                        ' inside a list item. If the lookup finds no row, Rows(0) throws, and the
                        ' Catch shows the error without binding the grid.
                        dr("ReceiptNo") = ClassWeb.GetReceiptHeader(dt.Rows(i)("DocumentTypeHeader"), dt.Rows(i)("DocumentYear") + 543, dt.Rows(i)("DocumentMonth"), dt.Rows(i)("DocumentNumber")) + "<br><li>" + ClassWeb.GetReceiptHeader(dt1.Rows(0)("DocumentTypeHeader"), dt1.Rows(0)("DocumentYear") + 543, dt1.Rows(0)("DocumentMonth"), dt1.Rows(0)("DocumentNumber")) + "</li>"

                        dr("VendorName") = dt.Rows(i)("VendorName")
                        dr("ProductLevelName") = dt.Rows(i)("ProductLevelName")
                        dr("Price") = dt.Rows(i)("Price")
                        ' Keeps a running total for the closing row; Price arrives as text from
                        ' the query's FORMAT and is converted when added.
                        SumPriceTotal += dt.Rows(i)("Price")
                        tmpTable.Rows.Add(dr)
                    Next
                    ' The closing row fills only the label and the total, both wrapped in red font
                    ' tags; for example a total of 1234.5 shows as 1,234.50.
                    dr = tmpTable.NewRow()
                    dr("ProductLevelName") = "<font color='#FF0000'>" & textTable.Rows(0)("TextParamValue") & "</font>"
                    dr("Price") = "<font color='#FF0000'>" & Format(SumPriceTotal, "##,##0.00") & "</font>"
                    tmpTable.Rows.Add(dr)

                    DataGrid1.DataSource = tmpTable
                    DataGrid1.DataBind()
                Else

                    ' Same reshaping as the branch above, except that years are passed through
                    ' unchanged.
                    For i = 0 To dt.Rows.Count - 1

                        dr = tmpTable.NewRow
                        If CStr(dt.Rows(i)("DocumentDate")) = DocDateTemp Then
                            dr("DocumentDate") = "'    '"
                        Else
                            DocDateTemp = dt.Rows(i)("DocumentDate")
                            dr("DocumentDate") = dt.Rows(i)("DocumentDate")
                        End If


                        DocNoIn = "Select dt.DocumentTypeHeader,doc.DocumentMonth, doc.DocumentYear, doc.DocumentNumber, DATE_FORMAT(doc.DocumentDate,'%d %b %Y')as DocumentDate From Document doc,DocumentType dt Where(doc.DocumentTypeID = 1 And doc.DocumentID = " & dt.Rows(i)("DocumentIDRef") & " and dt.LangID = 1) and doc.DocumentTypeID = dt.DocumentTypeID"
                        dt1 = ClassWeb.ListDataMember(DocNoIn, oConn)

                        dr("ReceiptNo") = ClassWeb.GetReceiptHeader(dt.Rows(i)("DocumentTypeHeader"), dt.Rows(i)("DocumentYear"), dt.Rows(i)("DocumentMonth"), dt.Rows(i)("DocumentNumber")) + "<br><li>" + ClassWeb.GetReceiptHeader(dt1.Rows(0)("DocumentTypeHeader"), dt1.Rows(0)("DocumentYear"), dt1.Rows(0)("DocumentMonth"), dt1.Rows(0)("DocumentNumber")) + "</li>"

                        dr("VendorName") = dt.Rows(i)("VendorName")
                        dr("ProductLevelName") = dt.Rows(i)("ProductLevelName")
                        dr("Price") = dt.Rows(i)("Price")
                        SumPriceTotal += dt.Rows(i)("Price")
                        tmpTable.Rows.Add(dr)
                    Next

                    dr = tmpTable.NewRow()
                    dr("ProductLevelName") = "<font color='#FF0000'>" & textTable.Rows(0)("TextParamValue") & "</font>"
                    dr("Price") = "<font color='#FF0000'>" & Format(SumPriceTotal, "##,##0.00") & "</font>"
                    tmpTable.Rows.Add(dr)

                    DataGrid1.DataSource = tmpTable
                    DataGrid1.DataBind()
                End If

            End If


        Catch ex As Exception
            ' A failure at any step, including the receipt lookup, ends with an alert, and the
            ' grid keeps whatever it showed before.
            DisplayAlert(ex.Message)
        End Try
    End Sub

    Sub pageDataGrid(ByVal source As System.Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs)
        ' The grid holds no data between requests, so each page change runs the full query again
        ' with the current selections and dates.
        DataGrid1.CurrentPageIndex = e.NewPageIndex
        mBindData()
    End Sub

End Class
