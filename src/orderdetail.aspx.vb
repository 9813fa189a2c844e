' Lists the products, amounts and sale prices of one order, selected by the transaction and
' computer ids in the query string, and adds a discount line and a closing total row. Page_Load
' opens the connection, loads the localized text, sets headers and colors, then calls myBindData,
' which builds one UNION query, sums the prices and binds the grid. pageDataGrid rebinds through
' the same method, and Page_Unload closes the shared connection.
Imports System.Data.Odbc
Imports System.Web.UI.HtmlControls
Imports POSMySQL.POSControl
Imports SYNClass
Public Class OrderDetail
    Inherits System.Web.UI.Page
    Dim oConn As OdbcConnection = New OdbcConnection
    Dim oMyConn As New CDBUtil
    Dim mDateStart As DateTime = Nothing
    Dim mDateEnd As DateTime = Nothing
    Dim mStrDateStart, mStrDateEnd As String
    Dim dt1 As DataTable
    Dim runningSum As Single = 0
    Dim mTotal As Integer
    Dim getPageText As New DefaultText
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

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        oConn = oMyConn.EstablishConnection
        ' Session("LangID") must be numeric for CInt; caption rows are read by fixed position, so
        ' GetText must keep its row order.
        textTable = getPageText.GetText(100, CInt(Session("LangID")), oConn)
        DataGrid1.Columns(0).HeaderText = textTable.Rows(22).Item("TextParamValue")
        DataGrid1.Columns(1).HeaderText = textTable.Rows(21).Item("TextParamValue")
        DataGrid1.Columns(2).HeaderText = textTable.Rows(15).Item("TextParamValue")
        Dim dgColor As String = GlobalParam.AdminBGColor
        If dgColor <> "" Then
            ' "#336699" becomes "&H336699", which CInt reads as hex; header and footer get the
            ' same color.
            dgColor = "&H" & Mid(dgColor, 2)
            DataGrid1.HeaderStyle.BackColor = System.Drawing.Color.FromArgb(CInt(dgColor))
            DataGrid1.FooterStyle.BackColor = System.Drawing.Color.FromArgb(CInt(dgColor))
        End If

        myBindData()
    End Sub

    ' Closes the connection that Page_Load opened, whichever way the request went.
    Private Sub Page_Unload(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Unload
        oConn.Close()
    End Sub

    Sub myBindData()
        Dim dt As DataTable
        Dim index As Integer = 0
        Dim TransactionID As String = Request.QueryString("TransactionID")
        Dim ComputerID As String = Request.QueryString("ComputerID")

        ' The heading passes the raw query values to GentCode, before the numeric checks below.
        Label1.Text = textTable.Rows(11).Item("TextParamValue") & " : " & ClassWeb.GentCode(TransactionID, ComputerID, oConn)
        Dim idNumber As Long
        Dim safeTransactionID As String = "0"
        Dim safeComputerID As String = "0"
        ' A non-numeric or missing id becomes 0; idNumber is reused for both parses.
        If Long.TryParse(TransactionID, idNumber) Then safeTransactionID = idNumber.ToString()
        If Long.TryParse(ComputerID, idNumber) Then safeComputerID = idNumber.ToString()
        Dim strSQL, strSQL1 As String
        ' Joins order lines with history, products and discount details on the transaction and
        ' computer pair; MySQL FORMAT returns the amounts as text.
        strSQL = "select DISTINCT od.OrderDetailID,pd.productname, FORMAT(od.amount,0) as amount, FORMAT(odis.SalePrice,2)as  SalePrice," & _
        " DATE_FORMAT(ph.HistoryDateTime,'%d %b %Y')as HistoryDateTime from orderdetail od, SmartCardhistory ph,products pd,orderdiscountdetail odis where " & _
        "od.transactionid = " & safeTransactionID & " And od.computerid = " & safeComputerID
        strSQL += " and od.transactionid = ph.transactionid And " & _
         " od.computerid = ph.computerid  and od.productid = pd.productid and " & _
         "  od.transactionid = odis.transactionid and od.computerid = odis.computerid and od.OrderDetailID = odis.OrderDetailID"
        ' LangID 1 gets a localized label for the discount line; any other value gets "Discount".
        If Session("LangID") = 1 Then
            ' Repeats the transaction's other discount once per matching order line, negated so
            ' that adding it lowers the total.
            strSQL1 = " select 0 as OrderDetailID,'ส่วนลด ' as productname,'0' as amount ,FORMAT(-ot.otheramountdiscount,2) as otheramountdiscount,' ' as HistoryDateTime from orderdetail od, ordertransaction ot where " & _
                   "od.transactionid = " & safeTransactionID & " And od.computerid = " & safeComputerID & " and od.transactionid = ot.transactionid and od.computerid = ot.computerid  and od.productsettype <> -1"

        Else
            strSQL1 = " select 0 as OrderDetailID,'Discount' as productname,'0' as amount ,FORMAT(-ot.otheramountdiscount,2) as otheramountdiscount,' ' as HistoryDateTime from orderdetail od, ordertransaction ot where" & _
                  " od.transactionid = " & safeTransactionID & _
                  " And od.computerid = " & safeComputerID & " and od.transactionid = ot.transactionid and od.computerid = ot.computerid  and od.productsettype <> -1"
        End If
        ' UNION without ALL removes duplicate rows, so the repeated discount lines collapse into
        ' one; column names come from the first query, so the discount lands in SalePrice.
        strSQL += " Union " & strSQL1
        Dim drt As DataRow
        Try
            dt = ClassWeb.ListDataMember(strSQL, oConn)
            If dt.Rows.Count = 0 Then
                DataGrid1.DataSource = dt
                DataGrid1.DataBind()
            End If
            Dim total_new As Double
            For index = 0 To dt.Rows.Count - 1
                ' The text prices are converted to Double as they are added: 120.00, 80.00 and a
                ' -20.00 discount give 180.00.
                total_new += dt.Rows(index).Item("SalePrice")
            Next
            drt = dt.NewRow()
            ' Wrapped in red markup so the grid shows the total label in red.
            drt("productname") = "<font color='#FF0000'>" & textTable.Rows(20).Item("TextParamValue") & "</font>"
            drt("SalePrice") = Format(total_new, "##,##0.00")
            dt.Rows.Add(drt)
            ' The date comes from the first row of the result.
            Label2.Text = textTable.Rows(16).Item("TextParamValue") & " : " & dt.Rows(0).Item("HistoryDateTime")
            DataGrid1.DataSource = dt
            DataGrid1.DataBind()

        Catch ex As Exception
            ' Query or conversion failures are reported as a browser alert.
            DisplayAlert(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Rebinds after setting the index; Page_Load has already bound once during this postback.
    ''' </summary>
    Public Sub pageDataGrid(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs)
        ' Set CurrentPageIndex to the page the user clicked.
        DataGrid1.CurrentPageIndex = e.NewPageIndex
        ' Rebind the data.
        myBindData()
    End Sub

    Sub DisplayAlert(ByVal message As String)


        ' A fresh GUID key keeps several alerts in one request from replacing each other.
        RegisterClientScriptBlock(System.Guid.NewGuid().ToString(), "<script language=""JavaScript"">" & GetAlertScript(message) & "</script>")


    End Sub

    Function GetAlertScript(ByVal message As String) As String
        ' Escapes backslashes first, then quotes and line breaks, so the message stays one valid
        ' JavaScript string literal.
        Return "alert('" & message.Replace("\", "\\").Replace("'", "\'").Replace(vbCr, "\r").Replace(vbLf, "\n") & "');"
    End Function

End Class
