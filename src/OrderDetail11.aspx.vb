' Lists the order lines of one transaction, chosen by the TransactionID and ComputerID query
' string values, followed by a discount row and a total row. Page_Load opens the ODBC connection,
' loads the page texts for the session language, sets the grid headers and the header and footer
' colour, then calls myBindData. myBindData labels the transaction code, runs a union query of
' order lines and discount, sums SalePrice into an appended total row and binds the grid.
' pageDataGrid rebinds after a page change, and Page_Unload closes the connection shared through
' oConn.
Imports System.Data.Odbc
Imports SYNClass
Imports POSMySQL.POSControl
Imports System.Data.SqlClient
Imports System.Drawing
Imports System.Text.RegularExpressions

Public Class OrderDetail11
    Inherits System.Web.UI.Page
    Protected WithEvents DataGrid1 As System.Web.UI.WebControls.DataGrid
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    'CODEGEN: This method call is required by the Web Form Designer
    'Do not modify it using the code editor.
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region
    ''' <summary>
    ''' Replaced in Page_Load by the connection EstablishConnection returns.
    ''' </summary>
    Dim oConn As New System.Data.Odbc.OdbcConnection

    Dim oMyConn As New POSMySQL.POSControl.CDBUtil

    Dim mDateStart As Date = Nothing
    Dim mDateEnd As Date = Nothing
    Dim mStrDateStart As String
    Dim mStrDateEnd As String
    Dim dt1 As DataTable
    Dim runningSum As Single = 0
    Dim mTotal As Integer
    Dim getPageText As New POSMySQL.POSControl.DefaultText
    Dim textTable As New DataTable
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        oConn = oMyConn.EstablishConnection

        ' Must run before myBindData, which reads rows 11, 16 and 20 of this table by position.
        textTable = getPageText.GetText(100, Session("LangID"), oConn)
        ' Put user code to initialize the page here

        DataGrid1.Columns(0).HeaderText = textTable.Rows(22).Item("TextParamValue")
        DataGrid1.Columns(1).HeaderText = textTable.Rows(21).Item("TextParamValue")
        DataGrid1.Columns(2).HeaderText = textTable.Rows(15).Item("TextParamValue")

        Dim AdminBGColor As String = GlobalParam.AdminBGColor
        If AdminBGColor <> "" Then
            ' "#336699" becomes "&H336699", which CInt reads as 3368601 for both the header and
            ' the footer colour.
            AdminBGColor = "&H" & Mid(AdminBGColor, 2)
            DataGrid1.HeaderStyle.BackColor = Color.FromArgb(CInt(AdminBGColor))
            DataGrid1.FooterStyle.BackColor = Color.FromArgb(CInt(AdminBGColor))
        End If

        myBindData()


    End Sub

    ' Closes the connection that Page_Load opened, whichever way the request went.
    Private Sub Page_Unload(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Unload
        oConn.Close()
    End Sub

    ''' <summary>
    ''' Builds the order-line rows, appends a total row and binds them. The total row is also added
    ''' when the query returns no lines.
    ''' </summary>
    Sub myBindData()
        Dim dt As DataTable
        Dim i As Integer
        Dim SQLSTR1 As String
        Dim SQLSTR11 As String
        Dim dRow As DataRow
        Dim TransactionID As String = Request.QueryString("TransactionID")
        Dim Computerid As String = Request.QueryString("ComputerID")
        ' GentCode gets the raw query string values. This line runs outside the Try, so an
        ' exception from it is not turned into an alert.
        Label1.Text = textTable.Rows(11).Item("TextParamValue") & " : " & ClassWeb.GentCode(TransactionID, Computerid, oConn)
        ' From here on, any id that is not a plain integer is "0" before it is put into SQL.
        TransactionID = ToSqlNumber(TransactionID)
        Computerid = ToSqlNumber(Computerid)
        SQLSTR1 = "select DISTINCT od.OrderDetailID,pd.productname, FORMAT(od.amount,0) as amount, FORMAT(odis.SalePrice,2)as  SalePrice, DATE_FORMAT(ph.HistoryDateTime,'%d %b %Y')as HistoryDateTime from orderdetail od, prepaidcardhistory ph,products pd,orderdiscountdetail odis where od.transactionid = " & TransactionID & " And od.computerid = " & Computerid & " and od.transactionid = ph.transactionid And  od.computerid = ph.computerid  and od.productid = pd.productid and   od.transactionid = odis.transactionid and od.computerid = odis.computerid and od.OrderDetailID = odis.OrderDetailID"

        ' Only the product name text depends on LangID. The discount select gives one row per
        ' order line with productsettype other than -1, all identical, so UNION keeps one. Its
        ' fourth column lands under SalePrice, the name taken from the first select.
        If Session("LangID") = 1 Then
            SQLSTR11 = " select 0 as OrderDetailID,'ส่วนลด ' as productname,'0' as amount ,FORMAT(-ot.otheramountdiscount,2) as otheramountdiscount,' ' as HistoryDateTime from orderdetail od, ordertransaction ot where od.transactionid = " & TransactionID & " And od.computerid = " & Computerid & " and od.transactionid = ot.transactionid and od.computerid = ot.computerid  and od.productsettype <> -1"
        Else
            SQLSTR11 = " select 0 as OrderDetailID,'Discount' as productname,'0' as amount ,FORMAT(-ot.otheramountdiscount,2) as otheramountdiscount,' ' as HistoryDateTime from orderdetail od, ordertransaction ot where od.transactionid = " & TransactionID & " And od.computerid = " & Computerid & " and od.transactionid = ot.transactionid and od.computerid = ot.computerid  and od.productsettype <> -1"
        End If

        SQLSTR1 = SQLSTR1 + " Union " + SQLSTR11
        Try
            dt = ClassWeb.ListDataMember(SQLSTR1, oConn)
            If dt.Rows.Count = 0 Then
            Else

            End If
            ' The discount row carries the negated discount, so the sum is net. For example,
            ' 120.00 and 80.00 with a 50 discount give 150.00.
            Dim sum As Double
            For i = 0 To dt.Rows.Count - 1
                sum += dt.Rows(i).Item("SalePrice")
            Next
            dRow = dt.NewRow()
            ' Only productname and SalePrice are set on the total row; its other columns stay
            ' empty.
            dRow.Item("productname") = "<font color='#FF0000'>" & textTable.Rows(20).Item("TextParamValue") & "</font>"
            dRow.Item("SalePrice") = Format(sum, "##,##0.00")
            dt.Rows.Add(dRow)
            ' The date comes from dt row 0; the discount row holds a single space in that column.
            Label2.Text = textTable.Rows(16).Item("TextParamValue") & " : " & dt.Rows(0).Item("HistoryDateTime")
            DataGrid1.DataSource = dt

            DataGrid1.DataBind()
        Catch eSQL As Exception
            DisplayAlert(eSQL.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The data source is not kept between requests, so a page change queries and binds again.
    ''' </summary>
    Sub pageDataGrid(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs)

        DataGrid1.CurrentPageIndex = e.NewPageIndex


        myBindData()
    End Sub


    Public Sub DisplayAlert(ByVal message As String)
        ' A new GUID key per call keeps several alerts in one request from replacing each other.
        Me.RegisterClientScriptBlock(System.Guid.NewGuid().ToString(), "<script language=""JavaScript"">" + GetAlertScript(message) + "</script>")
    End Sub
    Public Function GetAlertScript(ByVal message As String) As String
        ' Backslashes are doubled before quotes are escaped so the added backslashes stay single,
        ' and line breaks become \r and \n so the script string stays on one line.
        Return "alert('" + message.Replace("\", "\\").Replace("'", "\'").Replace(vbCr, "\r").Replace(vbLf, "\n") + "');"
    End Function

    ''' <summary>
    ''' Returns the trimmed text when it is an optional minus and digits only, otherwise "0", so
    ''' "15" stays "15" and "15;" gives "0".
    ''' </summary>
    Private Function ToSqlNumber(ByVal value As String) As String
        value = Trim(value)
        If Regex.IsMatch(value, "\A-?[0-9]+\z") Then
            Return value
        End If
        Return "0"
    End Function

End Class
