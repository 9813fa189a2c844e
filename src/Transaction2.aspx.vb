' Shows one sale's item lines and payments in a grid, picked by the TransactionID and ComputerID
' query-string values. Page_Load opens an ODBC connection, loads localized labels into textTable,
' colors the grid header and calls myBindData. myBindData runs two queries and adds a total row,
' one row per payment and an optional discount row before binding. Every method uses the
' connection Page_Load opened, and Page_Unload closes it.
Imports System.Data.Odbc
Imports System
Imports System.Web.UI
Imports System.Web.UI.WebControls

Imports System.Drawing.Color
Imports POSMySQL.POSControl
Imports SYNClass.ClassWeb
Public Class Transaction2
    Inherits System.Web.UI.Page
    Dim oConn As OdbcConnection = New OdbcConnection
    Dim oMyConn As CDBUtil = New CDBUtil
    Dim getPageText As DefaultText = New DefaultText
    ''' <summary>
    ''' Localized strings for page 101, read by fixed row position (11–15, 19, 20), so that row
    ''' order must hold.
    ''' </summary>
    Dim textTable As DataTable = New DataTable

#Region " Web Form Designer Generated Code "
    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'Placeholder declaration used by the Web Form Designer.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub
#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        oConn = oMyConn.EstablishConnection
        textTable = getPageText.GetText(101, CInt(Session("LangID")), oConn)
        Label1.Text = textTable.Rows(19).Item("TextParamValue")
        DataGrid1.Columns(0).HeaderText = CStr(textTable.Rows(12).Item("TextParamValue"))
        DataGrid1.Columns(1).HeaderText = CStr(textTable.Rows(13).Item("TextParamValue"))
        DataGrid1.Columns(2).HeaderText = CStr(textTable.Rows(11).Item("TextParamValue"))
        Dim strBGColor As String = GlobalParam.AdminBGColor
        If strBGColor <> "" Then
            ' Drops the first character of the setting and adds "&H", so CInt parses the rest as
            ' hex, e.g. "#3366CC" becomes "&H3366CC".
            strBGColor = "&H" & Mid(strBGColor, 2)
            DataGrid1.HeaderStyle.BackColor = FromArgb(CInt(strBGColor))
        End If
        myBindData()
    End Sub

    ' Closes the connection that Page_Load opened, whichever way the request went.
    Private Sub Page_Unload(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Unload
        oConn.Close()
    End Sub

    Sub myBindData()
        Dim strSQL, strSQL2 As String
        Dim i As Integer
        Dim dt, dt2 As DataTable
        Dim drNew As DataRow
        Dim dblSum2 As Double
        ' Both ids pass through QueryNumber, so a missing or non-numeric id becomes NULL, nothing
        ' matches and dt comes back empty.
        strSQL = "select DISTINCT od.OrderDetailID,pd.ProductName,FORMAT(ot.SalePrice,2) as SalePrice, FORMAT(od.Amount,0) as Amount,TotalRetailPrice" & _
                 " from orderdetail od,OrderDiscountDetail ot,Products pd,PayDetail pt where od.productsettype <> -1 and (od.transactionid = " & QueryNumber("TransactionID") & _
                 " And od.ComputerID = " & QueryNumber("ComputerID") & _
                 ") and od.TransactionID = ot.TransactionID and od.ComputerID = ot.ComputerID" & _
                 " and od.ProductID = pd.ProductID and  od.TransactionID = pt.TransactionID and od.ComputerID = pt.ComputerID and od.orderdetailid = ot.orderdetailid"
        strSQL2 = " select DISTINCT pt.PayDetailID,py.PayType,FORMAT(pt.Amount,2)as Amount,FORMAT(ot.OtherAmountDiscount,2)as OtherAmountDiscount from PayDetail pt,PayType py,OrderTransaction ot " & _
                  " where(pt.transactionid = " & QueryNumber("TransactionID") & _
                  " And pt.ComputerID = " & QueryNumber("ComputerID") & _
                  ") and pt.PayTypeID = py.TypeID and pt.transactionid = ot.transactionid and pt.ComputerID = ot.ComputerID"

        Try
            dt = ListDataMember(strSQL, oConn)
            dt2 = ListDataMember(strSQL2, oConn)

            Label1.Text = GentCode(Request.QueryString("TransactionID"), Request.QueryString("ComputerID"), oConn)
            ' Sums the formatted SalePrice text through implicit conversion to Double, e.g. 120.00
            ' and 35.50 give a total row of 155.50.
            For i = 0 To dt.Rows.Count - 1
                dblSum2 += dt.Rows(i).Item("SalePrice")
            Next
            drNew = dt.NewRow
            drNew("ProductName") = "<font color='#FF0000'>" & textTable.Rows(14).Item("TextParamValue") & "</font>"
            drNew("SalePrice") = Format(dblSum2, "##,##0.00")
            dt.Rows.Add(drNew)
            For i = 0 To dt2.Rows.Count - 1
                drNew = dt.NewRow
                ' Payment rows reuse the SalePrice column for the paid amount so they line up
                ' under the item prices.
                drNew("ProductName") = "<font color='#3300FF'>" & textTable.Rows(15).Item("TextParamValue") & dt2.Rows(i).Item("PayType") & "</font>"
                drNew("SalePrice") = "<font color='#3300FF'>" & dt2.Rows(i).Item("Amount") & "</font>"
                dt.Rows.Add(drNew)
            Next
            ' Only the first payment row is checked because OtherAmountDiscount comes from
            ' OrderTransaction and repeats on every payment row. With no payments, Rows(0) throws
            ' and the Catch shows an alert instead of the grid.
            If CDbl(dt2.Rows(0).Item("OtherAmountDiscount")) <> 0 Then
                drNew = dt.NewRow
                drNew("ProductName") = "<font color='#3300FF'>" & textTable.Rows(20).Item("TextParamValue") & "</font>"
                drNew("SalePrice") = "<font color='#3300FF'>" & dt2.Rows(0).Item("OtherAmountDiscount") & "</font>"
                dt.Rows.Add(drNew)
            End If

            DataGrid1.DataSource = dt
            DataGrid1.DataBind()
        Catch ex As Exception
            DisplayAlert(ex.Message)
        End Try
        oConn.Close()
    End Sub

    Private Function QueryNumber(ByVal name As String) As String
        Dim value As Long
        ' Returns the parsed number as text for the SQL. Any other input becomes the literal NULL,
        ' so query-string text never reaches the SQL.
        If Long.TryParse(Request.QueryString(name), value) Then Return value.ToString()
        Return "NULL"
    End Function

    Sub DisplayAlert(ByVal message As String)
        ' A fresh Guid key each time keeps several alerts in one request from replacing each
        ' other.
        RegisterClientScriptBlock(Guid.NewGuid().ToString(), "<script language=""JavaScript"">" & _
              GetAlertScript(message) & "</script>")
    End Sub

    Function GetAlertScript(ByVal message As String) As String
        ' Backslashes are escaped first so the backslashes added for quotes and line breaks are
        ' not doubled. The message then fits inside a single-quoted JavaScript string.
        Return "alert('" + message.Replace("\", "\\").Replace("'", "\'").Replace(vbCr, "\r").Replace(vbLf, "\n") + "');"
    End Function

    Sub pageDataBind(ByVal source As Object, ByVal e As DataGridPageChangedEventArgs)
        ' Sets the new page before rebuilding, so the rebind shows that page of the full table.
        DataGrid1.CurrentPageIndex = e.NewPageIndex
        myBindData()
    End Sub
End Class
