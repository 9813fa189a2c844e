Imports System.Drawing
Imports System.Web.UI.WebControls
Imports SYNClass
Imports POSMySQL.POSControl

Public Class Transaction
    Inherits System.Web.UI.Page
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents DataGrid1 As System.Web.UI.WebControls.DataGrid
    ''' <summary>
    ''' Page_Load replaces this with the connection from EstablishConnection, and every query on the
    ''' page runs on it; myBindData closes it after binding.
    ''' </summary>
    Dim oConn As New System.Data.Odbc.OdbcConnection
    Dim oMyConn As New POSMySQL.POSControl.CDBUtil
    Dim getUsr As New SYNClass.ClassWeb
    ''' <summary>
    ''' Reads the page's localized labels. Rows 11, 12, 13, 15 and 16 of the returned table are read
    ''' by position, so the row order of text set 114 must stay fixed.
    ''' </summary>
    Dim getPageText As New POSMySQL.POSControl.DefaultText
    Dim textTable As New DataTable

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region
    Sub DisplayAlert(ByVal message As String)
        ' A new Guid key per call means each message gets its own script block, so two alerts in
        ' one request do not replace each other.
        RegisterClientScriptBlock(Guid.NewGuid.ToString, "<script language=""JavaScript"">" & GetAlertScript(message) & "</script>")
    End Sub

    Function GetAlertScript(ByVal message As String) As String
        ' Backslashes are escaped first so the backslashes added by later replacements are not
        ' doubled. For example, It's becomes alert('It\'s');.
        Return "alert('" & message.Replace("\", "\\").Replace("'", "\'").Replace(vbCr, "\r").Replace(vbLf, "\n") & "');"
    End Function
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        oConn = oMyConn.EstablishConnection
        ' The language comes from the session, so the header text follows the user's chosen
        ' language.
        textTable = getPageText.GetText(114, Session("LangID"), oConn)
        DataGrid1.Columns(0).HeaderText = textTable.Rows(15)("TextParamValue")
        DataGrid1.Columns(1).HeaderText = textTable.Rows(13)("TextParamValue")
        DataGrid1.Columns(2).HeaderText = textTable.Rows(16)("TextParamValue")
        Dim BGColor As String = GlobalParam.AdminBGColor
        If BGColor <> "" Then
            ' Mid drops the first character and the &H prefix makes CInt read the rest as hex, so
            ' a value like #336699 becomes &H336699.
            BGColor = "&H" & Mid(BGColor, 2)
            DataGrid1.HeaderStyle.BackColor = Color.FromArgb(CInt(BGColor))
        End If
        ' Runs on every request, postbacks included, so a page change binds once here and again in
        ' pageDataGrid.
        myBindData()
    End Sub

    ' Closes the connection that Page_Load opened, whichever way the request went.
    Private Sub Page_Unload(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Unload
        oConn.Close()
    End Sub

    Sub myBindData()
        Dim dtgetData As DataTable
        Dim tmpDV As DataTable
        Dim RowCnt As Integer
        Dim strSQL As String
        Dim strSQLPay As String
        Dim couponDiscount, memberDiscount, otherPercentDiscount, eachProductDiscount, promotionDiscount, voucherDiscount, staffDiscount As Double
        ' The heading is built from the raw query-string values, before they are parsed to numbers
        ' below.
        Label1.Text = ClassWeb.GentCode(Request.QueryString("TransactionID"), Request.QueryString("ComputerID"), oConn)

        Dim dr As DataRow
        Dim totalsale As Double
        Dim totalamount As Integer

        Dim transactionID As Long
        Dim computerID As Long
        ' TryParse leaves the variable at 0 when the value is missing or non-numeric, so only
        ' numbers are concatenated into the SQL below.
        Long.TryParse(Request.QueryString("TransactionID"), transactionID)
        Long.TryParse(Request.QueryString("ComputerID"), computerID)

        ' Joining PayDetail repeats each order line once per payment, and DISTINCT on
        ' OrderDetailID collapses those copies. Set lines with productsettype -1 are left out.
        ' FORMAT returns text, so the loop below converts it back to numbers.
        strSQL = "select DISTINCT od.OrderDetailID,pd.ProductName,FORMAT(ot.SalePrice,2) as SalePrice, FORMAT(od.Amount,0) as Amount,TotalRetailPrice, FORMAT(ot.MemberDiscount,2) as MemberDiscount,FORMAT(ot.StaffDiscount,2) as StaffDiscount,FORMAT(ot.CouponDiscount,2) as CouponDiscount,FORMAT(ot.OtherPercentDiscount,2) as OtherPercentDiscount,FORMAT(ot.EachProductOtherDiscount,2) as EachProductOtherDiscount,FORMAT(ot.VoucherDiscount,2) as VoucherDiscount,FORMAT(ot.PricePromotionDiscount,2) as PricePromotionDiscount from orderdetail od,OrderDiscountDetail ot,Products pd,PayDetail pt where od.productsettype <> -1 and (od.transactionid = " & transactionID & " And od.ComputerID = " & computerID & ") and od.TransactionID = ot.TransactionID and od.ComputerID = ot.ComputerID and od.ProductID = pd.ProductID and  od.TransactionID = pt.TransactionID and od.ComputerID = pt.ComputerID and od.orderdetailid = ot.orderdetailid"
        ' Gives one row per payment with its pay type name. OtherAmountDiscount is selected but is
        ' never read on this page.
        strSQLPay = " select DISTINCT pt.PayDetailID,py.PayType,FORMAT(pt.Amount,2)as Amount,FORMAT(ot.OtherAmountDiscount,2)as OtherAmountDiscount from PayDetail pt,PayType py,OrderTransaction ot  where(pt.transactionid = " & transactionID & " And pt.ComputerID = " & computerID & ") and pt.PayTypeID = py.TypeID and pt.transactionid = ot.transactionid and pt.ComputerID = ot.ComputerID"

        Try
            dtgetData = ClassWeb.ListDataMember(strSQL, oConn)
            tmpDV = ClassWeb.ListDataMember(strSQLPay, oConn)

            memberDiscount = 0
            staffDiscount = 0
            couponDiscount = 0
            otherPercentDiscount = 0
            eachProductDiscount = 0
            voucherDiscount = 0
            promotionDiscount = 0
            ' Sums each detail line. For example, sale prices 10.00 and 5.50 with amounts 1 and 2
            ' give totals of 15.50 and 3.
            For RowCnt = 0 To dtgetData.Rows.Count - 1
                totalsale += dtgetData.Rows(RowCnt)("SalePrice")
                memberDiscount += CDbl(dtgetData.Rows(RowCnt)("MemberDiscount"))
                staffDiscount += CDbl(dtgetData.Rows(RowCnt)("StaffDiscount"))
                couponDiscount += CDbl(dtgetData.Rows(RowCnt)("CouponDiscount"))
                otherPercentDiscount += CDbl(dtgetData.Rows(RowCnt)("OtherPercentDiscount"))
                eachProductDiscount += CDbl(dtgetData.Rows(RowCnt)("EachProductOtherDiscount"))
                voucherDiscount += CDbl(dtgetData.Rows(RowCnt)("VoucherDiscount"))
                promotionDiscount += CDbl(dtgetData.Rows(RowCnt)("PricePromotionDiscount"))
                totalamount += CInt(dtgetData.Rows(RowCnt)("Amount"))

            Next

            ' The total row is added to the same table as the item lines, so it appears below them
            ' in the grid. Its name is text row 11, wrapped in red font markup.
            dr = dtgetData.NewRow
            dr("ProductName") = "<font color='#FF0000'>" & textTable.Rows(11)("TextParamValue") & "</font>"
            ' The ##,##0.00 format adds group separators and two decimals, so 1234.5 shows as
            ' 1,234.50.
            dr("SalePrice") = Format(totalsale, "##,##0.00")
            dr("Amount") = Format(totalamount, "##,##0")
            dtgetData.Rows.Add(dr)

            ' Adds one blue row per payment, made from text row 12, the word By and the pay type,
            ' with the paid amount shown in the price column.
            For RowCnt = 0 To tmpDV.Rows.Count - 1

                dr = dtgetData.NewRow
                dr("ProductName") = "<font color='#3300FF'>" & textTable.Rows(12)("TextParamValue") & " By  " & tmpDV.Rows(RowCnt)("PayType") & "</font>"
                dr("SalePrice") = "<font color='#3300FF'>" & tmpDV.Rows(RowCnt)("Amount") & "</font>"
                dtgetData.Rows.Add(dr)

            Next

            ' Each discount gets its own row only when its sum is not zero, always in this fixed
            ' order. Only the label and price columns are filled on these rows.
            If memberDiscount <> 0 Or couponDiscount <> 0 Or staffDiscount <> 0 Or eachProductDiscount <> 0 Or voucherDiscount <> 0 Or promotionDiscount <> 0 Or otherPercentDiscount <> 0 Then

                If memberDiscount <> 0 Then
                    dr = dtgetData.NewRow
                    dr("ProductName") = "MemberDiscount"
                    dr("SalePrice") = Format(memberDiscount, "##,##0.00")
                    dtgetData.Rows.Add(dr)
                End If
                If staffDiscount <> 0 Then
                    dr = dtgetData.NewRow
                    dr("ProductName") = "StaffDiscount"
                    dr("SalePrice") = Format(staffDiscount, "##,##0.00")
                    dtgetData.Rows.Add(dr)
                End If
                If couponDiscount <> 0 Then
                    dr = dtgetData.NewRow
                    dr("ProductName") = "CouponDiscount"
                    dr("SalePrice") = Format(couponDiscount, "##,##0.00")
                    dtgetData.Rows.Add(dr)
                End If
                If otherPercentDiscount <> 0 Then
                    dr = dtgetData.NewRow
                    dr("ProductName") = "OtherPercentDiscount"
                    dr("SalePrice") = Format(otherPercentDiscount, "##,##0.00")
                    dtgetData.Rows.Add(dr)
                End If
                If eachProductDiscount <> 0 Then
                    dr = dtgetData.NewRow
                    dr("ProductName") = "EachProductOtherDiscount"
                    dr("SalePrice") = Format(eachProductDiscount, "##,##0.00")
                    dtgetData.Rows.Add(dr)

                End If
                If voucherDiscount <> 0 Then
                    dr = dtgetData.NewRow
                    dr("ProductName") = "VoucherDiscount"
                    dr("SalePrice") = Format(voucherDiscount, "##,##0.00")
                    dtgetData.Rows.Add(dr)
                End If
                If promotionDiscount <> 0 Then
                    dr = dtgetData.NewRow
                    dr("ProductName") = "PricePromotionDiscount"
                    dr("SalePrice") = Format(promotionDiscount, "##,##0.00")
                    dtgetData.Rows.Add(dr)
                End If

            End If

            ' The grid is bound to the detail lines plus the total, payment and discount rows, so
            ' paging counts the added rows too.
            DataGrid1.DataSource = dtgetData
            DataGrid1.DataBind()


        Catch ex As Exception
            ' Any failure in the queries or the summing appears to the user as a script alert, and
            ' the grid is then left unbound.
            DisplayAlert(ex.Message)
        End Try
        ' The connection is closed here and again in Page_Unload.
        oConn.Close()

    End Sub
    ''' <summary>
    ''' Handles the grid's page change. It sets the new page index before rebinding, so the bind
    ''' shows the requested page.
    ''' </summary>
    Sub pageDataGrid(ByVal source As Object, ByVal e As DataGridPageChangedEventArgs)
        DataGrid1.CurrentPageIndex = e.NewPageIndex
        myBindData()
    End Sub
End Class
