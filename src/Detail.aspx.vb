' Shows the line items of one order transaction, picked by the TransactionID and ComputerID query
' values, in a grid that ends with a red summary row of totals. Page_Load opens the ODBC
' connection, colours the grid header and footer, and fills the labels and column headers from a
' localized text table. It then calls mBindData, which queries the rows, sums them and binds the
' grid. The text table and the connection are page fields shared by these methods, so Page_Load
' must run before mBindData or pageDataGrid. Errors and an empty result reach the user as a
' browser alert.
Imports SYNClass.ClassWeb
Imports POSMySQL.POSControl.DefaultText
Imports System.Data.Odbc
Imports POSMySQL.POSControl

Public Class Detail
    Inherits System.Web.UI.Page
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents DataGrid1 As System.Web.UI.WebControls.DataGrid
    ''' <summary>
    ''' Replaced by the connection from CDBUtil in Page_Load; mBindData and Page_Unload both close
    ''' it.
    ''' </summary>
    Dim oConn As OdbcConnection = New OdbcConnection
    Dim oMyConn As New CDBUtil
    Dim getUsr As New SYNClass.ClassWeb
    Dim getPageText As New DefaultText
    ''' <summary>
    ''' Localized captions, filled in Page_Load and read again by mBindData for the shop label.
    ''' </summary>
    Dim textTable As New DataTable
    Dim dt As DataTable
    Dim i, j As Integer
    Dim pStrSQL As String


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

    Public Sub DisplayAlert(ByVal message As String)
        ' A fresh GUID key gives each call its own script block, so several alerts in one request
        ' do not overwrite one another.
        Me.RegisterClientScriptBlock(System.Guid.NewGuid().ToString(), "<script language=""JavaScript"">" + GetAlertScript(message) + "</script>")
        End Sub

        Public Function GetAlertScript(ByVal message As String) As String
            ' Backslashes, single quotes and line breaks are escaped, since the message sits inside a
            ' single-quoted JavaScript string.
            Return "alert('" + message.Replace("\", "\\").Replace("'", "\'").Replace(vbCr, "\r").Replace(vbLf, "\n") + "');"
        End Function

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        oConn = oMyConn.EstablishConnection
        Dim color As String = GlobalParam.AdminBGColor
        If color <> "" Then
            ' Drops the first character and marks the rest as hex, so "#336699" becomes
            ' "&H336699", which CInt reads as 3368601.
            color = "&H" & Mid(color, 2)
            DataGrid1.HeaderStyle.BackColor = Drawing.Color.FromArgb(CInt(color))
            DataGrid1.FooterStyle.BackColor = Drawing.Color.FromArgb(CInt(color))
        End If

        ' The labels below index this table by position (rows 2, 4 and 20 to 24), so it must hold at
        ' least 25 rows.
        textTable = getPageText.GetText(112, Session("LangID"), oConn)

        Label2.Text = textTable.Rows(4)("TextParamValue") & " : " & GentCode(Request.QueryString("TransactionID"), Request.QueryString("ComputerID"), oConn)
        DataGrid1.Columns(0).HeaderText = textTable.Rows(23)("TextParamValue") 'Menu Item
        DataGrid1.Columns(1).HeaderText = textTable.Rows(24)("TextParamValue") 'Qty
        DataGrid1.Columns(2).HeaderText = textTable.Rows(20)("TextParamValue") 'Regular Price
        DataGrid1.Columns(3).HeaderText = textTable.Rows(21)("TextParamValue") ' Discount
        DataGrid1.Columns(4).HeaderText = textTable.Rows(22)("TextParamValue") 'Nett Price
        mBindData()

    End Sub

    ' Closes the connection that Page_Load opened, whichever way the request went.
    Private Sub Page_Unload(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Unload
        oConn.Close()
    End Sub

    Sub mBindData()
        Dim sum_PDiscount, sum_Amount, sum_Price, sum_Nett As Double
        Dim dr As DataRow
        Dim strTransID As String = Request.QueryString("TransactionID")
        Dim strComputerID As String = Request.QueryString("ComputerID")
        Dim lngTransID, lngComputerID As Long
        ' TryParse leaves the value at 0 when the query value is missing or not a number, and only
        ' these Long values go into the SQL text below.
        Long.TryParse(strTransID, lngTransID)
        Long.TryParse(strComputerID, lngComputerID)

        ' Groups by order detail, so each detail line gives one row. The discount is the gap
        ' between total and sale price, and ProductLevelName comes from the level matching the
        ' transaction's ShopID. FORMAT returns text with thousands separators.
        pStrSQL = "Select pt.ProductName,FORMAT(SUM(od.Amount),0)as Amount,FORMAT(od.Price,2)as Price," _
        & "FORMAT((odd.TotalPrice - odd.SalePrice),2)as DiscountPrice,FORMAT(odd.SalePrice,2)as SalePrice,pl.ProductLevelName " _
        & "From OrderDetail od,OrderTransaction ot,OrderDiscountDetail odd,Products pt,ProductLevel pl " _
        & "Where(ot.Deleted = 0) And " _
        & "od.TransactionID = " & lngTransID & " And " _
        & "od.ComputerID = " & lngComputerID & " And " _
        & "ot.ShopID = pl.ProductLevelID And " _
        & "od.ComputerID = ot.ComputerID And " _
        & "od.ComputerID = odd.ComputerID And " _
        & "ot.ComputerID = odd.ComputerID And " _
        & "od.OrderDetailID = odd.OrderDetailID And " _
        & "od.ProductID = odd.FoodID And " _
        & "od.ProductID = pt.ProductID And " _
        & "odd.FoodID = pt.ProductID And " _
        & "od.TransactionID = ot.TransactionID And " _
        & "od.TransactionID = odd.TransactionID And " _
        & "ot.TransactionID = odd.TransactionID " _
        & "Group By od.TransactionID,od.ComputerID,od.OrderDetailID"
        Try
            dt = ListDataMember(pStrSQL, oconn)
            If dt.Rows.Count = 0 Then
                DisplayAlert("Data No Found!")
                Exit Try
            End If
            ' Every row belongs to the same transaction, so the first row's ProductLevelName
            ' stands for all of them.
            Label1.Text = textTable.Rows(2)("TextParamValue") & " : " & dt.Rows(0)("ProductLevelName")
            If dt.Rows.Count = 0 Then
                DataGrid1.DataSource = dt
                DataGrid1.DataBind()
            Else
                For i = 0 To dt.Rows.Count - 1
                    ' The columns hold the formatted text from the query, which is converted to
                    ' Double as it is added.
                    sum_Amount = sum_Amount + dt.Rows(i)("Amount")
                    sum_Price = sum_Price + dt.Rows(i)("Price")
                    sum_PDiscount = sum_PDiscount + dt.Rows(i)("DiscountPrice")
                    sum_Nett = sum_Nett + dt.Rows(i)("SalePrice")
                Next
                ' The totals row is appended to the table itself, so it binds as the last grid
                ' row, and its ProductName holds HTML for a red caption. Every total uses two
                ' decimals, Amount included, so quantities 2 and 3 show as 5.00.
                dr = dt.NewRow
                dr("ProductName") = "<font color='#FF0000'>Summary</font>"
                dr("Amount") = Format((sum_Amount), "##,##0.00")
                dr("Price") = Format((sum_Price), "##,##0.00")
                dr("DiscountPrice") = Format((sum_PDiscount), "##,##0.00")
                dr("SalePrice") = Format((sum_Nett), "##,##0.00")
                dt.Rows.Add(dr)
                DataGrid1.DataSource = dt
                DataGrid1.DataBind()
            End If
        Catch ex As Exception
            DisplayAlert(ex.Message)
        Finally
            oConn.Close()
        End Try
    End Sub
    Public Sub pageDataGrid(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs)
        ' Sets the page before rebinding, because mBindData rebuilds the whole table and the grid
        ' pages over it.
        DataGrid1.CurrentPageIndex = e.NewPageIndex
        mBindData()
    End Sub
End Class
