' Lists the credit card payments for one card type and bank, optionally limited to a sale date
' range, with a transaction number on each row and a totals row at the end. Page_Load opens an
' ODBC connection and loads localized texts for the headers and labels. It then builds the SQL
' from query string and session values, binds the grid and closes the connection, which
' Page_Unload closes again. EscapeSql prepares the query string values for the SQL literals, and
' DisplayAlert reports empty results or errors as a browser alert.
Imports POSMySQL.POSControl
Imports SYNClass
Imports SYNClass.ClassWeb
Imports System.Data.Odbc
Imports System.Data
Imports System.Data.SqlClient
Imports System.Drawing.Color
Imports System.Web.UI

Public Class BankDetail
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Filled from the query string in Page_Load and shown, HTML-encoded, in the two labels.
    ''' </summary>
    Dim pCardType, pBankName As String

    Private oConn As New OdbcConnection
    Private oMyConn As New CDBUtil
    Private getPageText As New DefaultText
    Private textTable As New DataTable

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
    Protected WithEvents lblCard As System.Web.UI.WebControls.Label
    Protected WithEvents lblBankName As System.Web.UI.WebControls.Label
    Protected WithEvents DataGrid1 As System.Web.UI.WebControls.DataGrid

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        Dim oRsItem As DataTable
        Dim j As Integer

        Dim oRow As DataRow
        Dim pAmount As Double
        oConn = oMyConn.EstablishConnection()

        ' The texts are read by row position (19, 10, 0, 1 and 3), so the result for page 101
        ' needs at least 20 rows.
        textTable = getPageText.GetText(101, Session.Item("LangID"), oConn)

        DataGrid1.Columns(0).HeaderText = textTable.Rows(19).Item("TextParamValue")
        DataGrid1.Columns(1).HeaderText = textTable.Rows(10).Item("TextParamValue")

        Dim color As String = GlobalParam.AdminBGColor
        If color <> "" Then
            ' Drops the first character and prefixes "&H" so CInt reads the rest as hex, e.g.
            ' "#FF0000" becomes "&HFF0000", which is 16711680.
            color = "&H" & Mid(color, 2)
            DataGrid1.HeaderStyle.BackColor = FromArgb(CInt(color))
        End If


        pCardType = Request.QueryString("CreditCardType")
        pBankName = Request.QueryString("BankName")
        Dim sDateStart, sDateEnd As String
        sDateStart = Session.Item("txtSelectStart")
        sDateEnd = Session.Item("txtSelectEnd")

        ' Only rows with PayTypeID 2 and TransactionStatusID 2 are kept.
        Dim sSQL As String = "Select DISTINCT pd.PayDetailID,pd.TransactionID,pd.ComputerID,bn.BankName,FORMAT(pd.Amount,2)as Amount From PayDetail pd,BankName bn,CreditCardType cct,OrderTransaction ot Where (pd.PayTypeID = 2 And ot.TransactionStatusID = 2) and cct.CreditCardType = '" & EscapeSql(pCardType) & "' and bn.BankName = '" & EscapeSql(pBankName) & "'"
        Dim sJoin As String = " and pd.TransactionID = ot.TransactionID  and pd.ComputerID = ot.ComputerID and pd.CreditCardType = cct.CCTypeID and pd.BankName = bn.BankNameID"
        ' Exactly one of these four branches runs, and each appends sJoin, which holds the join
        ' conditions; without it the four tables would be cross-joined.
        If sDateStart = "" And sDateEnd = "" Then
            sSQL = sSQL & sJoin
        End If
        If sDateStart = "" And sDateEnd <> "" Then
            sSQL = sSQL & "and ot.saledate <=" & FormatDate(sDateEnd) & sJoin
        End If
        If sDateStart <> "" And sDateEnd = "" Then
            sSQL = sSQL & "and ot.saledate >=" & FormatDate(sDateStart) & sJoin
        End If
        If sDateStart <> "" And sDateEnd <> "" Then
            sSQL = sSQL & "and ot.saledate >=" & FormatDate(sDateStart) & "and ot.saledate <=" & FormatDate(sDateEnd) & sJoin
        End If

        Try
            oRsItem = ListDataMember(sSQL, oConn)
            ' Exiting here skips the labels and the Close below, so Page_Unload does the closing.
            If oRsItem.Rows.Count = 0 Then
                DisplayAlert("Data No Found!")
                Exit Sub
            End If
            ' TransactionNo is not in the query and is computed per row by GentCode from
            ' TransactionID and ComputerID.
            oRsItem.Columns.Add(New DataColumn("TransactionNo", Type.GetType("System.String")))

            For j = 0 To oRsItem.Rows.Count - 1
                oRsItem.Rows(j).Item("TransactionNo") = GentCode(oRsItem.Rows(j).Item("TransactionID"), oRsItem.Rows(j).Item("ComputerID"), oConn)
                ' pAmount starts at 0 and sums each row's Amount for the totals row.
                pAmount = pAmount + oRsItem.Rows(j).Item("Amount")
            Next

            ' The totals row fills only TransactionNo, with the localized label in blue markup,
            ' and Amount, e.g. 10 and 2.5 give "12.50".
            oRow = oRsItem.NewRow
            oRow.Item("TransactionNo") = "<font color='#0000FF'>" & textTable.Rows(0).Item("TextParamValue") & "</font>"
            oRow.Item("Amount") = Format(pAmount, "##,##0.00")
            oRsItem.Rows.Add(oRow)
            DataGrid1.DataSource = oRsItem
            DataGrid1.DataBind()
        Catch ex As Exception
            ' Any failure in the query, numbering or binding becomes an alert, and the labels
            ' below are still set.
            DisplayAlert(ex.Message)
        End Try

        lblCard.Text = textTable.Rows(1).Item("TextParamValue") & " : " & Server.HtmlEncode(pCardType)
        lblBankName.Text = textTable.Rows(3).Item("TextParamValue") & " : " & Server.HtmlEncode(pBankName)
        oConn.Close()
    End Sub

    ' Closes the connection that Page_Load opened, whichever way the request went.
    Private Sub Page_Unload(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Unload
        oConn.Close()
    End Sub

    Private Function EscapeSql(ByVal value As String) As String
        If value Is Nothing Then Return Nothing
        ' Quotes are doubled and backslashes doubled so neither can end or alter the quoted
        ' literal, e.g. O'Brien becomes O''Brien.
        Return value.Replace("\", "\\").Replace("'", "''")
    End Function

    Public Sub DisplayAlert(ByVal message As String)
        ' A fresh Guid key keeps several alerts in one request from replacing one another.
        RegisterClientScriptBlock(Guid.NewGuid().ToString(), "<script language=""JavaScript"">" & GetAlertScript(message) & "</script>")
    End Sub
    Public Function GetAlertScript(ByVal message As String) As String
        ' Backslashes are escaped first so the ones added for quotes and line breaks are not
        ' doubled, e.g. it's becomes alert('it\'s');.
        Return "alert('" & message.Replace("\", "\\").Replace("'", "\'").Replace(vbCr, "\r").Replace(vbLf, "\n") & "');"
    End Function
End Class
