Imports System.Data
Imports System.Data.OleDb
Imports System.Data.Odbc
Imports POSMySQL.POSControl
Imports System.Web.UI.WebControls
Imports System.Drawing
Imports SYNClass.ClassWeb

''' <summary>
''' Shows the payments of one pay type at one shop as a grid of date, receipt number and amount,
''' followed by a red total row. Page_Load opens the connection, loads the page's localized text
''' table, sets the grid captions and calls mBindData. mBindData queries with the PayTypeID and
''' ProductLevelID taken from the query string. It then gives each row a generated receipt code
''' wrapped in a pop-up link to Transaction.aspx. Paging re-runs the whole query.
''' </summary>
Public Class PayDetail
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Replaced in Page_Load by the connection that EstablishConnection returns, so the New
    ''' instance here is not the one queried.
    ''' </summary>
    Dim oConn As New OdbcConnection
    Dim oMyConn As New CDBUtil
    Dim getUsr As New SYNClass.ClassWeb
    Dim getPageText As New DefaultText
    ''' <summary>
    ''' Localized strings for this page. Every caption is read by row position (2, 4, 11, 12, 14,
    ''' 16), so the row order of GetText's result must stay fixed.
    ''' </summary>
    Dim textTable As New DataTable
    Dim dt As DataTable
    Dim i As Integer
    Dim pStrSQL As String
#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents DataGrid1 As System.Web.UI.WebControls.DataGrid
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

    ''' <summary>
    ''' Backslashes are escaped first so the backslashes added for quotes and line breaks aren't
    ''' doubled again; for example It's becomes It\'s inside the single-quoted alert.
    ''' </summary>
    Function GetAlertScript(ByVal message As String) As String
        Return "alert('" & message.Replace("\", "\\").Replace("'", "\'").Replace(vbCr, "\r").Replace(vbLf, "\n") & "');"
    End Function

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim pColor As String
        pColor = GlobalParam.AdminBGColor
        If pColor <> "" Then
            ' Drops the first character and prefixes &H so CInt reads the rest as hex; for example
            ' "#336699" becomes &H336699, which is 3368601.
            pColor = "&H" & Mid(pColor, 2)
            DataGrid1.HeaderStyle.BackColor = Color.FromArgb(CInt(pColor))
        End If
        oConn = oMyConn.EstablishConnection()
        textTable = getPageText.GetText(114, Session("LangID"), oConn)
        DataGrid1.Columns(0).HeaderText = textTable.Rows(4)("TextParamValue") 'date
        DataGrid1.Columns(1).HeaderText = textTable.Rows(14)("TextParamValue") 'receipt no
        DataGrid1.Columns(2).HeaderText = textTable.Rows(16)("TextParamValue") 'total
        mBindData()
    End Sub

    ' Closes the connection that Page_Load opened, whichever way the request went.
    Private Sub Page_Unload(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Unload
        oConn.Close()
    End Sub

    Public Sub mBindData()
        'Declare---------------------------------------------------------------------------------------------------------
        Dim dt2 As New DataTable
        Dim row As DataRow, total As Double
        total = 0
        ''------------------------------------------------------------------------------------------------------------------------------------
        pStrSQL = "Select ot.TransactionID,ot.ComputerID,DATE_FORMAT(ot.SaleDate,'%d %b %Y')as SaleDate,pl.ProductLevelName,pt.PayType,FORMAT(pd.Amount,2)as Amount From OrderTransaction ot,PayDetail pd,PayType pt,ProductLevel pl Where ((ot.deleted = 0)And(pt.deleted = 0))And pd.PayTypeID = " & Val(Request.QueryString("PayTypeID")) & " And ot.ShopID = " & Val(Request.QueryString("ProductLevelID")) & " And ot.ShopID = pl.ProductLevelID And pd.PayTypeID = pt.typeID And pd.TransactionID = ot.TransactionID And pd.ComputerID = ot.ComputerID  Order By ot.ShopID"
        Try
            dt = ListDataMember(pStrSQL, oConn)
            ' With no rows the empty table is still bound so the grid clears, and Label1 keeps its
            ' markup text.
            If dt.Rows.Count = 0 Then
                DataGrid1.DataSource = dt
                DataGrid1.DataBind()
                Exit Sub
            End If
            Label1.Text = textTable.Rows(2)("TextParamValue") & " " & dt.Rows(0)("ProductLevelName") & "<BR>" & textTable.Rows(12)("TextParamValue") & " " & dt.Rows(0)("PayType")
            ' dt2 is a copy, so its rows line up index for index with dt; the loop below fills the
            ' extra ReceiptNo column.
            dt2 = dt.Copy
            dt2.Columns.Add(New DataColumn("ReceiptNo", Type.GetType("System.String")))
            For i = 0 To dt.Rows.Count - 1
                dt2.Rows(i).Item("ReceiptNo") = SYNClass.ClassWeb.GentCode(dt.Rows(i).Item("TransactionID"), dt.Rows(i).Item("ComputerID"), oConn)
                dt2.Rows(i).Item("ReceiptNo") = getUsr.getAHrefPopUp(dt2.Rows(i)("ReceiptNo"), "Transaction.aspx?TransactionID=" & dt2.Rows(i)("TransactionID") & "&ComputerID=" & dt2.Rows(i)("ComputerID"), 380, 450)
                ' Amount comes back from FORMAT as text, so it is converted implicitly when added
                ' to the Double.
                total = total + dt.Rows(i).Item("Amount")
            Next i
            'Add Group Total------------------------------------------------------------------------------------------------------------------------------------------
            row = dt2.NewRow
            ' The total row carries only a red label in SaleDate and the sum in Amount (1234.5
            ' shows as 1,234.50); its other columns stay empty.
            row("SaleDate") = "<font color='#FF0000'> " & textTable.Rows(11)("TextParamValue") & " </font>"
            row("Amount") = Format(total, "##,##0.00")
            dt2.Rows.Add(row)
            DataGrid1.DataSource = dt2
            DataGrid1.DataBind()
        Catch ex As Exception
            DisplayAlert(ex.Message)
        Finally
            oConn.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Re-runs the query for the new page, since the rows aren't kept between requests.
    ''' </summary>
    Sub pageDataGrid(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs)
        DataGrid1.CurrentPageIndex = e.NewPageIndex
        mBindData()
    End Sub
End Class
