Imports System.Data
Imports System.Data.OleDb
Imports System.Data.Odbc
Imports System.Web.UI.WebControls
Imports System.Drawing
Imports POSMySQL.POSControl
Imports SYNClass.ClassWeb

''' <summary>
''' Searches order lines whose ProductID is 0, under fixed status filters, and lists them with shop,
''' quantity, staff, date and price. On the first request Page_Load fills the shop list box and
''' shows the single-date panel. The two radio buttons switch between a single date (Panel1) and a
''' date range (Panel2). btnOK resets paging and calls mBindData, which appends filter strings from
''' ChkDataPanel1 or ChkDataPanel2 to a fixed query. The date helpers return the marker "xxx" for an
''' unusable date, and mBindData checks for it before any SQL runs, showing a localized message
''' instead.
''' </summary>
Public Class OtherFood1
    Inherits System.Web.UI.Page
    Dim oConn As New OdbcConnection
    Dim oMyConn As New CDBUtil
    Dim getUsr As New SYNClass.ClassWeb
    Dim getPageText As New DefaultText
    Dim textTable As New DataTable
    ''' <summary>
    ''' Shared by mBindListBox1 and mBindData; each overwrites it with its own query result.
    ''' </summary>
    Dim dt As New DataTable
#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents RadioButton1 As System.Web.UI.WebControls.RadioButton
    Protected WithEvents RadioButton2 As System.Web.UI.WebControls.RadioButton
    Protected WithEvents ListBox1 As System.Web.UI.WebControls.ListBox
    Protected WithEvents Panel1 As System.Web.UI.WebControls.Panel
    Protected WithEvents Panel2 As System.Web.UI.WebControls.Panel
    Protected WithEvents Panel3 As System.Web.UI.WebControls.Panel
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label
    Protected WithEvents Label3 As System.Web.UI.WebControls.Label
    Protected WithEvents Label4 As System.Web.UI.WebControls.Label
    Protected WithEvents Label5 As System.Web.UI.WebControls.Label
    Protected WithEvents DataGrid1 As System.Web.UI.WebControls.DataGrid
    Protected WithEvents btnOK As System.Web.UI.WebControls.Button
    Protected WithEvents btnCancel As System.Web.UI.WebControls.Button
    Protected WithEvents txtSelectDate As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtSelectStart As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtSelectEnd As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtSearch As System.Web.UI.WebControls.TextBox
    Private designerPlaceholderDeclaration As System.Object

    'NOTE: The following procedure is required by the Web Form Designer
    'It can be modified using the Web Form Designer.  
    'Do not modify it using the code editor.
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region
    Sub DisplayAlert(ByVal message As String)
        ' A new Guid key on each call, so that several alerts are not dropped as duplicates.
        RegisterClientScriptBlock(Guid.NewGuid().ToString(), "<script language=""JavaScript"">" & GetAlertScript(message) & "</script>")
    End Sub

    Function GetAlertScript(ByVal message As String) As String
        Return "alert('" & message.Replace("\", "\\").Replace("'", "\'").Replace(vbCr, "\r").Replace(vbLf, "\n") & "');"
    End Function

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        oConn = oMyConn.EstablishConnection()
        ' All captions below are read by row position from this localized table, and row 13 is the
        ' bad-date message in mBindData, so the table's row order must stay fixed.
        textTable = getPageText.GetText(105, Session("LangID"), oConn)
        btnOK.Text = textTable.Rows(0)("TextParamValue")
        btnCancel.Text = textTable.Rows(1)("TextParamValue")
        RadioButton1.Text = textTable.Rows(11)("TextParamValue")
        RadioButton2.Text = textTable.Rows(12)("TextParamValue")
        DataGrid1.Columns(0).HeaderText = textTable.Rows(2)("TextParamValue")   'OtherFood
        DataGrid1.Columns(1).HeaderText = textTable.Rows(7)("TextParamValue") 'Place
        DataGrid1.Columns(2).HeaderText = textTable.Rows(8)("TextParamValue") 'Qty
        DataGrid1.Columns(3).HeaderText = textTable.Rows(9)("TextParamValue") 'Staff
        DataGrid1.Columns(4).HeaderText = textTable.Rows(4)("TextParamValue") 'Date
        DataGrid1.Columns(5).HeaderText = textTable.Rows(10)("TextParamValue") 'Price
        Label1.Text = textTable.Rows(2)("TextParamValue")
        Label2.Text = textTable.Rows(3)("TextParamValue")
        Label3.Text = textTable.Rows(4)("TextParamValue")
        Label4.Text = textTable.Rows(5)("TextParamValue")
        Label5.Text = textTable.Rows(6)("TextParamValue")
        Dim pColor As String
        pColor = GlobalParam.AdminBGColor
        If pColor <> "" Then
            ' Same conversion as the header color: the first character is dropped and the rest is
            ' read as hex.
            pColor = "&H" & Mid(pColor, 2)
            DataGrid1.HeaderStyle.BackColor = Color.FromArgb(CInt(pColor))
            DataGrid1.FooterStyle.BackColor = Color.FromArgb(CInt(pColor))
        End If
        ' The list box is bound only on the first request; on postbacks ListBox1 keeps its items
        ' and selection through view state.
        If IsPostBack = False Then
            Panel1.Visible = True
            Panel2.Visible = False
            Panel3.Visible = False
            mBindListBox1()
        End If
    End Sub

    ' Closes the connection that Page_Load opened, whichever way the request went.
    Private Sub Page_Unload(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Unload
        oConn.Close()
    End Sub

    Sub SelectRadioButton1(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Single-date mode: Label3, the date caption, is shown together with Panel1.
        Panel2.Visible = False
        Panel1.Visible = True
        Label3.Visible = True
    End Sub
    Sub SelectRadioButton2(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Panel1.Visible = False
        Label3.Visible = False
        Panel2.Visible = True
    End Sub
    Function ChkDatePanel1() As String
        ' An empty box gives no condition and a parseable date gives an equality on SaleDate;
        ' anything else, such as "abc", gives the "xxx" marker.
        If txtSelectDate.Text <> "" Then
            If IsDate(txtSelectDate.Text) Then
                Return " And ot.SaleDate = " & SYNClass.ClassWeb.FormatDate(CDate(txtSelectDate.Text))
            Else
                Return "xxx"
            End If
        Else : Return ""
        End If
    End Function
    Function ChkDatePanel2() As String
        ' Passes both range boxes and the SQL prefixes to SelectManyDate; ChkDataPanel2 treats an
        ' "xxx" result as an unusable range.
        Return SelectManyDate(txtSelectStart.Text, txtSelectEnd.Text, " And ot.SaleDate >= ", " And ot.SaleDate <= ")
    End Function
    Function ChkDataPanel1() As String
        ' Each piece starts with " And", so any combination, including none, can be appended after
        ' the fixed WHERE clause in mBindData.
        Dim condDate, condShop, condOtherFoodName As String
        If txtSearch.Text = "" Then
            condOtherFoodName = ""
        Else
            ' Backslashes and quotes are doubled so the search text stays inside the literal
            ' (Tom's becomes Tom''s), and the trailing % makes it a prefix match.
            condOtherFoodName = " And od.OtherFoodName Like '" & txtSearch.Text.Replace("\", "\\").Replace("'", "''") & "%'"
        End If
        ' The "xxx" marker is passed through here unchecked; mBindData tests ChkDatePanel1 itself
        ' before calling this.
        condDate = ChkDatePanel1()
        If ListBox1.SelectedIndex = -1 Then
            condShop = ""
        Else
            condShop = " And ot.ShopID  = " & mSelectListBox(ListBox1)
        End If
        Return condDate & condShop & condOtherFoodName
    End Function

    Function ChkDataPanel2() As String
        Dim condDate, condShop, condOtherFoodName As String

        If txtSearch.Text = "" Then
            condOtherFoodName = ""
        Else
            condOtherFoodName = " And od.OtherFoodName Like '" & txtSearch.Text.Replace("\", "\\").Replace("'", "''") & "%'"
        End If
        If ListBox1.SelectedIndex = -1 Then
            condShop = ""
        Else
            condShop = " And ot.ShopID  = " & mSelectListBox(ListBox1)
        End If
        condDate = ChkDatePanel2()
        ' Only the marker is returned, so mBindData never receives a partial condition for an
        ' unusable range.
        If condDate = "xxx" Then
            Return "xxx"
        Else
            condDate = ChkDatePanel2()
            Return condDate & condShop & condOtherFoodName
        End If
    End Function

    Sub mBindListBox1()
        Dim sql As String, row As DataRow
        ' Excludes ProductLevelID 1 and lists only undeleted shops; the item values become the IDs
        ' used in the ShopID filter.
        sql = "Select ProductLevelID,ProductLevelName From ProductLevel Where " & _
           "(Not (ProductLevelID = 1) And IsShop = 1) And Deleted   = 0;"
        Try
            dt = ListDataMember(sql, oConn)
            If dt.Rows.Count = 0 Then
                ' With no shops the list stays empty and the user gets an alert.
                DisplayAlert("Data No Found!")
                Exit Sub
            End If
            ListBox1.DataSource = dt
            ListBox1.DataTextField = "ProductLevelName"
            ListBox1.DataValueField = "ProductLevelID"
            ListBox1.DataBind()
            oConn.Close()
        Catch ex As Exception
            DisplayAlert(ex.Message)
        Finally
            oConn.Close()
        End Try
    End Sub
    '**************************************************************
    'Check  Selected of ListBox  
    'Parameter  ListBox
    '**************************************************************
    Function mSelectListBox(ByVal pListBox As ListBox) As String
        ' Joins the values of all selected items; for example, items 3 and 5 selected give
        ' "(3,5)". At least one item must be selected, because with none strCmp stays Nothing and
        ' .Length throws, so both callers check SelectedIndex first.
        Dim li As ListItem, strCmp As String
        For Each li In pListBox.Items
            If li.Selected Then
                strCmp = strCmp & li.Value & ","
            End If
        Next
        strCmp = Left(strCmp, strCmp.Length - 1)
        Return "(" & strCmp & ")"
    End Function
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Starts at the first page so that a new filter with fewer rows doesn't land past the last
        ' page.
        DataGrid1.CurrentPageIndex = 0
        mBindData()
    End Sub
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Only clears the inputs; the grid keeps its last results until OK is pressed again.
        txtSearch.Text = ""
        txtSelectDate.Text = ""
        txtSelectStart.Text = ""
        txtSelectEnd.Text = ""
        ListBox1.ClearSelection()
    End Sub
    Sub mBindData()
        Dim sql, hdSQL, order As String
        ' The order string begins with the join on TransactionID, so the filter strings must sit
        ' between hdSQL and order.
        hdSQL = "Select pl.ProductLevelName,od.OtherFoodName, FORMAT(od.Amount,0)as Amount, FORMAT(od.Price,2)as Price,DATE_FORMAT(ot.SaleDate,'%d %b %Y')as SaleDate1,Concat(OpenS.StaffFirstName,' ',OpenS.StaffLastName)as StaffName From OrderDetail od, OrderTransaction ot, Staffs OpenS,ProductLevel pl Where(Not (ProductLevelID = 1) And od.ProductID = 0 And od.OrderStatusID = 1 And ot.TransactionStatusID = 2) And pl.IsShop = 1 And pl.Deleted = 0 And ot.ShopID = pl.ProductLevelID AND ot.ComputerID = od.ComputerID And od.OrderStaffID = OpenS.StaffID"
        order = " AND ot.TransactionID = od.TransactionID Order by SaleDate, OpenTime, OtherFoodName ASC;"
        ' Any state other than RadioButton1 being checked takes the date-range path.
        If RadioButton1.Checked = True Then
            ' The date is checked before the SQL is built, so an unusable date shows text row 13
            ' and no query runs.
            If ChkDatePanel1() = "xxx" Then DisplayAlert(textTable.Rows(13)("TextParamValue")) : Exit Sub
            sql = hdSQL & ChkDataPanel1() & order
        Else
            If ChkDataPanel2() = "xxx" Then
                DisplayAlert(textTable.Rows(13)("TextParamValue"))
                Exit Sub
            Else
                sql = hdSQL & ChkDataPanel2() & order
            End If
        End If

        Try
            dt = ListDataMember(sql, oConn)
            ' Panel3 is shown after any query that doesn't throw, even one with no rows.
            Panel3.Visible = True
            DataGrid1.DataSource = dt
            DataGrid1.DataBind()
        Catch ex As Exception
            DisplayAlert(ex.Message)
        Finally
            oConn.Close()
        End Try
    End Sub
    Sub pageDataGrid(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs)
        ' Re-runs the query with the current filters for the new page, since the rows aren't kept
        ' between requests.
        DataGrid1.CurrentPageIndex = e.NewPageIndex
        mBindData()
    End Sub
End Class
