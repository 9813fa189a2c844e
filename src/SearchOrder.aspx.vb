' Searches stored documents of type 2 by material and document date and shows vendor, material,
' price and a built document number in a sortable, paged grid. Page_Load opens an ODBC connection
' and fills every caption from a localized text table on each request; on the first load it also
' fills the material group list. Choosing a group fills the department list, and choosing a
' department fills the material list box. One radio mode filters by group, department and selected
' materials, the other by material-name text; btnOK, sorting and paging all rebuild the same query
' through ChkData and mBindData. Sort column and direction are carried between posts in ViewState.
Imports System.Drawing
Imports System.Web.UI.WebControls
Imports System.Data.Odbc
Imports POSMySQL.POSControl
Public Class SearchOrder
    Inherits System.Web.UI.Page
    Protected WithEvents RadioButton1 As System.Web.UI.WebControls.RadioButton
    Protected WithEvents DropDownList1 As System.Web.UI.WebControls.DropDownList
    Protected WithEvents DropDownList2 As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ListBox1 As System.Web.UI.WebControls.ListBox
    Protected WithEvents RadioButton2 As System.Web.UI.WebControls.RadioButton
    Protected WithEvents DataGrid1 As System.Web.UI.WebControls.DataGrid
    Protected WithEvents txtSearch As System.Web.UI.WebControls.TextBox
    Protected WithEvents Panel1 As System.Web.UI.WebControls.Panel
    Protected WithEvents Panel2 As System.Web.UI.WebControls.Panel
    Protected WithEvents txtSelectStart As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtSelectEnd As System.Web.UI.WebControls.TextBox
    Protected WithEvents btnOK As System.Web.UI.WebControls.Button
    Protected WithEvents btnCancel As System.Web.UI.WebControls.Button
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' Each Page_Load replaces this with a newly opened connection; the binders and mBindData close
    ''' it after use, and Page_Unload closes it again.
    ''' </summary>
    Dim oConn As New OdbcConnection
    Dim oMyConn As New CDBUtil
    Dim getUsr As New SYNClass.ClassWeb
    Dim getPageText As New DefaultText
    ''' <summary>
    ''' Captions for this page are read by row position, so the rows returned for text page 104 must
    ''' keep the order the indexes below rely on.
    ''' </summary>
    Dim textTable As New DataTable
    ''' <summary>
    ''' dt and i are shared by every binder and by mBindData, so each call overwrites what the
    ''' previous one left here.
    ''' </summary>
    Dim dt As DataTable
    Dim i As Integer

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following procedure is required by the Web Form Designer
    'It can be modified using the Web Form Designer.
    'Do not modify it using the code editor.
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' A new GUID is used as the script key, so several alerts raised in one request each get their
    ''' own block instead of replacing one another.
    ''' </summary>
    Public Sub DisplayAlert(ByVal message As String)
        RegisterClientScriptBlock(Guid.NewGuid.ToString(), _
            "<script language=""JavaScript"">" + GetAlertScript(message) + "</script>")
    End Sub

    ''' <summary>
    ''' Backslashes are doubled first, so the backslashes added for quotes and line breaks are not
    ''' doubled again; for example, It's becomes alert('It\'s');.
    ''' </summary>
    Public Function GetAlertScript(ByVal message As String) As String
        Return "alert('" + message.Replace("\", "\\").Replace("'", "\'").Replace(vbCr, "\r").Replace(vbLf, "\n") + "');"
    End Function

#End Region

    ''' <summary>
    ''' Runs on every request, including postbacks, so captions and header colors are rebuilt before
    ''' any event handler queries the database.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        oConn = oMyConn.EstablishConnection
        textTable = getPageText.GetText(104, Session("LangID"), oConn)

        btnOK.Text = textTable.Rows(0).Item("TextParamValue")
        btnCancel.Text = textTable.Rows(1).Item("TextParamValue")
        Label1.Text = textTable.Rows(14).Item("TextParamValue")
        Label2.Text = textTable.Rows(17).Item("TextParamValue")
        RadioButton1.Text = textTable.Rows(2).Item("TextParamValue")
        RadioButton2.Text = textTable.Rows(3).Item("TextParamValue")
        DataGrid1.Columns(0).HeaderText = textTable.Rows(8).Item("TextParamValue")
        DataGrid1.Columns(1).HeaderText = textTable.Rows(9).Item("TextParamValue")
        DataGrid1.Columns(2).HeaderText = textTable.Rows(10).Item("TextParamValue")
        DataGrid1.Columns(3).HeaderText = textTable.Rows(11).Item("TextParamValue")
        DataGrid1.Columns(4).HeaderText = textTable.Rows(12).Item("TextParamValue")
        DataGrid1.Columns(5).HeaderText = textTable.Rows(13).Item("TextParamValue")

        DataGrid1.Columns(0).HeaderStyle.Font.Underline = True
        DataGrid1.Columns(4).HeaderStyle.Font.Underline = True
        DataGrid1.Columns(6).HeaderStyle.Font.Underline = True
        DataGrid1.Columns(0).HeaderStyle.ForeColor = Color.White
        DataGrid1.Columns(4).HeaderStyle.ForeColor = Color.White
        DataGrid1.Columns(6).HeaderStyle.ForeColor = Color.White

        ' The setting is read as a hex color with one leading character. For example, "#336699"
        ' becomes "&H336699", and CInt parses that as a hex integer for Color.FromArgb. An empty
        ' setting keeps the grid's own colors.
        Dim strColor As String = GlobalParam.AdminBGColor
        If strColor <> "" Then
            strColor = "&H" & Mid(strColor, 2)
            DataGrid1.HeaderStyle.BackColor = Color.FromArgb(CInt(strColor))
            DataGrid1.FooterStyle.BackColor = Color.FromArgb(CInt(strColor))
        End If
        ' On postbacks the lists keep their items and enabled state from view state, so they are
        ' filled only on the first load.
        If Not IsPostBack Then
            txtSearch.Enabled = False
            DropDownList2.Enabled = False
            mBindDropDownList1()
        End If
    End Sub

    ' Closes the connection that Page_Load opened, whichever way the request went.
    Private Sub Page_Unload(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Unload
        oConn.Close()
    End Sub

    ''' <summary>
    ''' Switches to list mode. The search text is cleared so ChkData, which reads RadioButton1, is
    ''' not affected by a leftover name filter.
    ''' </summary>
    Public Sub SelectGroup(ByVal sender As Object, ByVal e As EventArgs)
        txtSearch.Enabled = False
        txtSearch.Text = ""
        DropDownList1.Enabled = True
        DropDownList2.Enabled = True
        ListBox1.Enabled = True
    End Sub

    ''' <summary>
    ''' Switches to text mode. The list box selection is cleared so a hidden material choice cannot
    ''' come back if the user switches back.
    ''' </summary>
    Public Sub SelectLevel(ByVal sender As Object, ByVal e As EventArgs)
        DropDownList1.Enabled = False
        DropDownList2.Enabled = False
        ListBox1.Enabled = False
        ListBox1.ClearSelection()
        txtSearch.Enabled = True
    End Sub

    ''' <summary>
    ''' Rebinds the department list for the newly chosen group; mBindDropDownList2 reads
    ''' DropDownList1.SelectedValue directly.
    ''' </summary>
    Public Sub mSelectDropDownList1(ByVal sender As Object, ByVal e As EventArgs)
        DropDownList2.Enabled = True
        mBindDropDownList2()
    End Sub

    Public Sub mSelectDropDownList2(ByVal sender As Object, ByVal e As EventArgs)
        mBindListBox1()
    End Sub

    ''' <summary>
    ''' Fills the group list with an "all" entry followed by every group not marked deleted. If the
    ''' query returns no rows, the alert is shown and the old items stay.
    ''' </summary>
    Public Sub mBindDropDownList1()
        Dim lst As New ListItem
        Dim strsql As String = "Select MaterialGroupID,MaterialGroupName From MaterialGroup Where Deleted = 0;"
        Try
            dt = SYNClass.ClassWeb.ListDataMember(strsql, oConn)
            If dt.Rows.Count = 0 Then
                DisplayAlert("Data No Found!")
            Else
                DropDownList1.Items.Clear()
                lst.Text = textTable.Rows(4).Item("TextParamValue") '"ทั้งหมด"
                ' "999" is the "all" value that ChkDropDownList1 and mBindDropDownList2 test for
                ' to skip the group filter.
                lst.Value = "999"
                DropDownList1.Items.Add(lst)
                If dt.Rows.Count = 0 Then Exit Sub
                For i = 0 To dt.Rows.Count - 1
                    lst = New ListItem
                    With lst
                        .Value = dt.Rows(i).Item("MaterialGroupID")
                        .Text = dt.Rows(i).Item("MaterialGroupName")
                    End With
                    DropDownList1.Items.Add(lst)
                Next
                oConn.Close()
            End If
        Catch ex As Exception
            DisplayAlert(ex.Message)
        End Try
    End Sub

    Public Sub mBindDropDownList2()
        Dim lst As New ListItem
        ' With the "all" group chosen there is no group to list departments of: the list keeps only
        ' its "all" entry, so no department of an earlier group stays behind as a filter.
        If DropDownList1.SelectedValue = "999" Then
            DropDownList2.Items.Clear()
            lst.Text = textTable.Rows(5).Item("TextParamValue")
            lst.Value = "999"
            DropDownList2.Items.Add(lst)
            Exit Sub
        End If
        Try
            ' SqlNumber throws for a non-numeric selected value, so only a parsed integer is
            ' placed in the SQL text; the throw lands in the Catch and becomes an alert.
            Dim strsql As String = "Select MaterialDeptID,MaterialDeptName From MaterialDept md,MaterialGroup mg Where md.MaterialGroupID =" & SqlNumber(DropDownList1.SelectedValue) & " And md.MaterialGroupID = mg.MaterialGroupID;"
            dt = SYNClass.ClassWeb.ListDataMember(strsql, oConn)
            If dt.Rows.Count = 0 Then
                DisplayAlert("Data No Found!")
            Else
                DropDownList2.Items.Clear()
                lst.Text = textTable.Rows(5).Item("TextParamValue")
                lst.Value = "999"
                DropDownList2.Items.Add(lst)
                If dt.Rows.Count = 0 Then Exit Sub
                For i = 0 To dt.Rows.Count - 1
                    lst = New ListItem
                    With lst
                        .Value = dt.Rows(i).Item("MaterialDeptID")
                        .Text = dt.Rows(i).Item("MaterialDeptName")
                    End With
                    DropDownList2.Items.Add(lst)
                Next
                oConn.Close()
            End If
        Catch ex As Exception
            DisplayAlert(ex.Message)
        End Try
    End Sub

    Public Sub mBindListBox1()
        ' "All departments" ("999") leaves the list box as it is, with no query. CDbl needs a
        ' numeric value, which every item added to this list has.
        If CDbl(DropDownList2.SelectedValue) = 999 Then Exit Sub

        Dim strsql As String = "Select MaterialID,MaterialName From MaterialDept md,Materials mt Where mt.MaterialDeptID = " & SqlNumber(DropDownList2.SelectedValue) & " And mt.MaterialDeptID = md.MaterialDeptID;"
        Try
            dt = SYNClass.ClassWeb.ListDataMember(strsql, oConn)
            If dt.Rows.Count = 0 Then
                DisplayAlert("Data No Found!")
                Exit Sub
            End If
            ListBox1.DataSource = dt
            ListBox1.DataTextField = "MaterialName"
            ListBox1.DataValueField = "MaterialID"
            ListBox1.DataBind()
            oConn.Close()
        Catch ex As Exception
            DisplayAlert(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' A new search always starts on page 0 and sorts by document date. It flips the stored
    ''' direction, so the first click sorts ascending (the ViewState entry is still empty) and the
    ''' next click sorts descending.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        DataGrid1.CurrentPageIndex = 0
        ViewState("SortExprValue") = "dm.DocumentDate"
        If Me.ViewState("OrderBy") = " ASC" Then
            Me.ViewState("OrderBy") = " DESC"
        Else
            Me.ViewState("OrderBy") = " ASC"
        End If
        mBindData(Me.ViewState("SortExprValue").ToString, Me.ViewState("OrderBy"))
    End Sub

    Public Function ChkDropDownList1() As String
        If DropDownList1.SelectedValue = "999" Then
            ChkDropDownList1 = ""
        Else
            ChkDropDownList1 = " And  md.MaterialGroupID = " & SqlNumber(DropDownList1.SelectedValue)
        End If
    End Function

    Public Function ChkDropDownList2() As String
        If DropDownList2.SelectedValue = "999" Then
            ChkDropDownList2 = ""
        Else
            ChkDropDownList2 = " And m.MaterialDeptID = " & SqlNumber(DropDownList2.SelectedValue)
        End If
    End Function

    ''' <summary>
    ''' Only the first selected item's value is tested against "999"; otherwise every selected
    ''' material goes into an IN list.
    ''' </summary>
    Public Function ChkDataRadioButton1() As String
        If CDbl(ListBox1.SelectedValue) = 999 Then
            ChkDataRadioButton1 = ""
        Else
            ChkDataRadioButton1 = " And m.MaterialID in " & mSelectListBox(ListBox1)
        End If
    End Function

    Public Function ChkDataRadioButton2() As String
        If txtSearch.Text = "" Then
            ChkDataRadioButton2 = ""
        Else
            ' Backslashes and quotes are escaped for a MySQL string literal. The text is trimmed
            ' here, but the empty check above uses the untrimmed text.
            Dim ss As String = Trim(txtSearch.Text).Replace("\", "\\").Replace("'", "''")
            ' The same text is matched as a prefix, a substring and a suffix. For example, bolt
            ' gives 'bolt%', '%bolt%' and '%bolt'.
            ChkDataRadioButton2 = " And (m.MaterialName Like '" & ss & "%' Or m.MaterialName Like '%" & ss & "%' Or m.MaterialName Like '%" & ss & "')"
        End If
    End Function

    ''' <summary>
    ''' Needs at least one selected item, which ChkData ensures through SelectedIndex. For example,
    ''' selected values 12 and 40 build "12,40," and the last comma is cut, giving "(12,40)".
    ''' </summary>
    Public Function mSelectListBox(ByVal pListBox As ListBox) As String
        Dim item As ListItem
        Dim strSub As String
        For Each item In pListBox.Items
            If item.Selected Then
                strSub &= SqlNumber(item.Value) & ","
            End If
        Next
        strSub = Microsoft.VisualBasic.Left(strSub, strSub.Length - 1)
        Return "(" & strSub & ")"
    End Function

    ''' <summary>
    ''' CLng parses with the current culture and throws on text that is not a number, and the result
    ''' is written with invariant digits. For example, "12" stays "12".
    ''' </summary>
    Private Function SqlNumber(ByVal value As String) As String
        Return CLng(value).ToString(System.Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Clears only the material selection and the search text; the group, department and date
    ''' fields keep their values.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ListBox1.ClearSelection()
        txtSearch.Text = ""
    End Sub

    ''' <summary>
    ''' Returns "xxx" when ChkDate rejects the date range, "xxx1" when the active mode has no
    ''' criterion (no material selected, or empty text), and otherwise the full SQL up to Group By,
    ''' without Order By.
    ''' </summary>
    Public Function ChkData() As String
        If ChkDate() = "xxx" Then
            Return "xxx"
        Else
            ' The base query keeps document type 2 on product levels with IsInv = 1 and joins
            ' vendors, detail lines, materials and the Property row that mBindData reads
            ' YearSetting from.
            Dim strSql As String = "Select DISTINCT vd.VendorID,vd.VendorName,pl.ProductLevelName,Concat(vd.VendorFirstName,' ',vd.VendorLastName)as VendorFirstName,m.MaterialName,vd.VendorTelephone,vd.VendorMobile,DATE_FORMAT(dm.DocumentDate,'%d %b %Y')as DocumentDate1,dm.DocumentDate,FORMAT(dd.ProductPricePerUnit,2)as ProductPricePerUnit,dt.DocumentTypeHeader,dm.DocumentMonth,dm.DocumentYear,dm.DocumentNumber, pp.YearSetting From VendorGroup vg, Vendors vd, ProductLevel pl,DocDetail dd,Materials m,Document dm,DocumentType dt,Property pp,MaterialDept md Where (pl.IsInv = 1 And dm.DocumentTypeID = 2) And dm.ProductLevelID = pl.ProductLevelID And dd.DocumentID = dm.DocumentID And vg.VendorGroupID = vd.VendorGroupID And dm.VendorID = vd.VendorID And dm.VendorID = vd.VendorID And dm.DocumentTypeID = dt.DocumentTypeID"
            ' The material join and Group By must follow every filter fragment, so they are
            ' appended last.
            Dim strGroup As String = " And m.MaterialDeptID = md.MaterialDeptID And dd.ProductID = m.MaterialID Group By vd.VendorName,m.MaterialName "
            If RadioButton1.Checked = True Then
                If ListBox1.SelectedIndex = -1 Then
                    Return "xxx1"
                Else
                    Return strSql & ChkDropDownList1() & ChkDropDownList2() & ChkDataRadioButton1() & ChkDate() & strGroup
                End If
            Else
                If txtSearch.Text = "" Then
                    Return "xxx1"
                Else
                    Return strSql & ChkDataRadioButton2() & ChkDate() & strGroup
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Shared by btnOK, paging and sorting. pOrder must be a column expression of the query, and
    ''' pOrderBy is " ASC" or " DESC".
    ''' </summary>
    Public Sub mBindData(ByVal pOrder As String, ByVal pOrderBy As String)
        ' ChkData is rebuilt on each call here, so the date check runs again before the query is
        ' built.
        If ChkData() = "xxx" Then
            DisplayAlert(textTable.Rows(6).Item("TextParamValue"))
            Exit Sub
        ElseIf ChkData() = "xxx1" Then
            DisplayAlert(textTable.Rows(7).Item("TextParamValue"))
            Exit Sub
        End If
        Dim strSql As String = ChkData() & " Order By " & pOrder & pOrderBy & ";"
        Try
            dt = SYNClass.ClassWeb.ListDataMember(strSql, oConn)
            ' PONo is added after the query, so it exists even for an empty result; an empty table
            ' is still bound so the grid clears.
            dt.Columns.Add(New DataColumn("PONo", Type.GetType("System.String")))
            If dt.Rows.Count = 0 Then
                DataGrid1.DataSource = dt
                DataGrid1.DataBind()
            Else
                ' YearSetting comes from the first row and is applied to all rows.
                If dt.Rows(0).Item("YearSetting") = 1 Then
                    For i = 0 To dt.Rows.Count - 1
                        ' The year is changed before PONo is built, so the number uses the
                        ' adjusted year; for example, 2020 becomes 2563.
                        dt.Rows(i).Item("DocumentYear") = CInt(dt.Rows(i).Item("DocumentYear")) + 543
                        dt.Rows(i).Item("PONo") = SYNClass.ClassWeb.GetReceiptHeader(dt.Rows(i).Item("DocumentTypeHeader"), dt.Rows(i).Item("DocumentYear"), dt.Rows(i).Item("DocumentMonth"), dt.Rows(i).Item("DocumentNumber"))
                        ' VendorName is replaced by the markup getAHrefPopUp returns, which
                        ' carries this row's VendorID into DetailVendor.aspx.
                        dt.Rows(i).Item("VendorName") = getUsr.getAHrefPopUp(dt.Rows(i).Item("VendorName"), "DetailVendor.aspx?VendorID=" & dt.Rows(i).Item("VendorID"), 450, 200)
                    Next
                Else
                    For i = 0 To dt.Rows.Count - 1
                        dt.Rows(i).Item("PONo") = SYNClass.ClassWeb.GetReceiptHeader(dt.Rows(i).Item("DocumentTypeHeader"), dt.Rows(i).Item("DocumentYear"), dt.Rows(i).Item("DocumentMonth"), dt.Rows(i).Item("DocumentNumber"))
                        dt.Rows(i).Item("VendorName") = getUsr.getAHrefPopUp(dt.Rows(i).Item("VendorName"), "DetailVendor.aspx?VendorID=" & dt.Rows(i).Item("VendorID"), 450, 200)
                    Next
                End If

                DataGrid1.DataSource = dt
                DataGrid1.DataBind()
            End If
        Catch ex As Exception
            DisplayAlert(ex.Message)
        End Try
        ' Sits outside the Try, so the connection is closed after both success and a caught error.
        oConn.Close()
    End Sub

    ''' <summary>
    ''' Reruns the whole query for the new page, using the sort stored in ViewState by btnOK or
    ''' SortDataGrid.
    ''' </summary>
    Public Sub pageDataGrid(ByVal source As Object, ByVal e As DataGridPageChangedEventArgs)
        DataGrid1.CurrentPageIndex = e.NewPageIndex
        mBindData(Me.ViewState("SortExprValue").ToString, Me.ViewState("OrderBy"))
    End Sub

    ''' <summary>
    ''' The direction is shared with btnOK and flips on every sort, whichever column is clicked. The
    ''' page index is not reset.
    ''' </summary>
    Public Sub SortDataGrid(ByVal source As Object, ByVal e As DataGridSortCommandEventArgs)
        Me.ViewState("SortExprValue") = e.SortExpression
        If Me.ViewState("OrderBy") = " ASC" Then
            Me.ViewState("OrderBy") = " DESC"
        Else
            Me.ViewState("OrderBy") = " ASC"
        End If
        mBindData(e.SortExpression, Me.ViewState("OrderBy"))
    End Sub

    Public Function ChkDate() As String
        Dim ss As String
        ' The date texts are passed together with the SQL prefixes to compare dm.DocumentDate
        ' against; ChkData treats a "xxx" result as an invalid range.
        ss = SYNClass.ClassWeb.SelectManyDate(txtSelectStart.Text, txtSelectEnd.Text, " And dm.DocumentDate >=", "  And dm.DocumentDate <=")
        If ss = "xxx" Then
            Return "xxx"
        Else
            Return ss
        End If
    End Function
End Class
