' Builds a per-session sales report for one shop and one date from the point-of-sale database and
' shows it in a DataGrid. Page_Load opens the ODBC connection and loads localized texts into
' textTable, which the rest of the page reads by row index. On first load it also fills the shop
' list, and Page_Unload closes the connection. btnOK_Click checks the shop and date. mBindData
' then runs a session query and a per-session discount and service charge query, and for each
' session it runs a department sales query and a payment-type query, appending formatted rows to
' dt1. ChkDate and ChkDropDownList supply SQL filter fragments, and DisplayAlert reports problems
' as a browser alert.
Imports System.Drawing
Imports System.Web.UI.WebControls
Imports System.Data.Odbc
Imports POSMySQL.POSControl

''' <summary>
''' Code-behind for the session report page; all working state lives in fields of the page instance
''' created for each request.
''' </summary>
Public Class SessionReports
    Inherits System.Web.UI.Page

    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label
    Protected WithEvents DropDownList1 As System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtSelectDate As System.Web.UI.WebControls.TextBox
    Protected WithEvents DataGrid1 As System.Web.UI.WebControls.DataGrid
    Protected WithEvents btnOK As System.Web.UI.WebControls.Button
    Protected WithEvents btnCancel As System.Web.UI.WebControls.Button
    Protected WithEvents Label3 As System.Web.UI.WebControls.Label


    ''' <summary>
    ''' Page_Load replaces oConn on every request with the connection from EstablishConnection, and
    ''' every query in the page runs on it.
    ''' </summary>
    Private oConn As New OdbcConnection, oMyConn As New POSMySQL.POSControl.CDBUtil
    Private getUsr As New SYNClass.ClassWeb, getPageText As New POSMySQL.POSControl.DefaultText
    ''' <summary>
    ''' Localized page texts, read throughout the page by fixed row index up to 17, so the text set
    ''' must return its rows in that order.
    ''' </summary>
    Private textTable As New DataTable

    ''' <summary>
    ''' Working tables shared by the methods: dt holds the current query result (shops, then
    ''' sessions), dt01 and dt02 hold the per-session department and payment rows, dt1a holds the
    ''' per-session totals, dt1 is the report being built, and dr1 is the row being filled.
    ''' </summary>
    Private dt As DataTable, dt01 As DataTable, dt02 As DataTable, dt1a As DataTable, dt1 As New DataTable, dr1 As DataRow
    ''' <summary>
    ''' Loop counters kept as fields; i drives the loops of both mBindDropDownList1 and mBindData,
    ''' so neither may be called from inside the other's loop.
    ''' </summary>
    Dim i As Integer, j As Integer, k As Integer, f As Integer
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
    ''' <summary>
    ''' Each call registers under a new GUID key, so several alerts raised in one request all reach
    ''' the page instead of later ones being dropped as duplicate keys.
    ''' </summary>
    Public Sub DisplayAlert(ByVal message As String)
        RegisterClientScriptBlock(System.Guid.NewGuid().ToString(), "<script language=""JavaScript"">" & GetAlertScript(message) & "</script>")
    End Sub
    ''' <summary>
    ''' Backslashes are escaped first, because doing so after the quote step would double the
    ''' backslash just added before each quote; for example It's becomes alert('It\'s');.
    ''' </summary>
    Public Function GetAlertScript(ByVal message As String) As String
        Return "alert('" & message.Replace("\", "\\").Replace("'", "\'").Replace(vbCr, "\r").Replace(vbLf, "\n") & "');"
    End Function
    ''' <summary>
    ''' Fills the shop list with a leading all-shops entry, then one item per shop-type product
    ''' level that is not deleted and not ID 1.
    ''' </summary>
    Sub mBindDropDownList1()
        Dim listShop As ListItem = New ListItem()
        Dim strCmd As String = "Select ProductLevelID,ProductlevelName From ProductLevel Where (IsShop = 1 And not(ProductLevelID = 1) And Deleted = 0);"
        Try
            dt = SYNClass.ClassWeb.ListDataMember(strCmd, oConn)
            ' On an empty result the method alerts and returns before clearing, so the list keeps
            ' whatever items it already had.
            If dt.Rows.Count = 0 Then
                DisplayAlert("Data No Found!")
                Return
            End If
            DropDownList1.Items.Clear()
            ' The leading item's caption comes from text row 4, and its value 999 is the marker
            ' that btnOK_Click and ChkDropDownList test.
            listShop.Text = textTable.Rows(4)("TextParamValue")
            listShop.Value = "999"
            DropDownList1.Items.Add(listShop)
            If dt.Rows.Count = 0 Then Return
            For i = 0 To dt.Rows.Count - 1
                listShop = New ListItem
                With listShop
                    .Value = dt.Rows(i)("ProductLevelID")
                    .Text = dt.Rows(i)("ProductlevelName")
                End With
                DropDownList1.Items.Add(listShop)
            Next
            oConn.Close()
        Catch ex As Exception
            DisplayAlert(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Runs on every request because postbacks also need the connection and texts; the shop list is
    ''' filled only on first load, so the user's selection survives postbacks.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        oConn = oMyConn.EstablishConnection()
        Dim sColor As String
        sColor = GlobalParam.AdminBGColor
        If sColor <> "" Then
            ' AdminBGColor is read as one leading character plus hex digits; for example #FF8000
            ' becomes &HFF8000, which CInt parses as 16744448 and FromArgb takes as a packed
            ' colour value.
            sColor = "&H" & Mid(sColor, 2)
            DataGrid1.HeaderStyle.BackColor = Color.FromArgb(CInt(sColor))
            DataGrid1.FooterStyle.BackColor = Color.FromArgb(CInt(sColor))
        End If
        ' These rows label the buttons, labels and grid headers below, and mBindData and
        ' btnOK_Click read them again later, so this load must happen before either runs.
        textTable = getPageText.GetText(110, Session("LangID"), oConn)
        btnOK.Text = textTable.Rows(0)("TextParamValue")
        btnCancel.Text = textTable.Rows(1)("TextParamValue")
        Label1.Text = textTable.Rows(2)("TextParamValue")
        Label2.Text = textTable.Rows(3)("TextParamValue")
        DataGrid1.Columns(0).HeaderText = textTable.Rows(2)("TextParamValue")
        DataGrid1.Columns(1).HeaderText = textTable.Rows(5)("TextParamValue")
        DataGrid1.Columns(2).HeaderText = textTable.Rows(6)("TextParamValue")
        DataGrid1.Columns(3).HeaderText = textTable.Rows(7)("TextParamValue")
        If Not IsPostBack Then
            mBindDropDownList1()
        End If
    End Sub

    ' Closes the connection that Page_Load opened, whichever way the request went.
    Private Sub Page_Unload(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Unload
        oConn.Close()
    End Sub

    ''' <summary>
    ''' Both a real shop and a date are required. The 999 entry is refused here, so ChkDropDownList
    ''' adds a shop filter whenever it is reached through this button.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        If CDbl(DropDownList1.SelectedValue) = 999 Or txtSelectDate.Text = "" Then
            DisplayAlert(textTable.Rows(8)("TextParamValue"))
            Return
        End If
        ' A new search is shown from the first grid page instead of whatever page was open before.
        DataGrid1.CurrentPageIndex = 0
        mBindData()
    End Sub
    ''' <summary>
    ''' Returns an SQL fragment restricting the session date, an empty string when no date is
    ''' entered, or the marker xxx for unparseable text, which mBindData checks before building any
    ''' query.
    ''' </summary>
    Public Function ChkDate() As String
        If txtSelectDate.Text = "" Then
            Return ""
        End If
        If IsDate(txtSelectDate.Text) Then
            ' FormatDate's result is pasted directly after the equals sign, so it has to be a
            ' complete SQL date literal.
            Return " And ss.SessionDate = " & SYNClass.ClassWeb.FormatDate(CDate(txtSelectDate.Text))
        Else
            Return "xxx"
        End If
    End Function
    ''' <summary>
    ''' Returns an empty string for the all-shops entry; otherwise it returns a filter on the
    ''' transaction's shop using the selected value.
    ''' </summary>
    Public Function ChkDropDownList() As String
        If CDbl(DropDownList1.SelectedValue) = 999 Then
            Return ""
        End If
        Return " And ot.ShopID = " & DropDownList1.SelectedValue
    End Function
    ''' <summary>
    ''' Builds the whole report into dt1 and binds it, in this order: date check, session list,
    ''' per-session discount and charge totals, then the department and payment queries for each
    ''' session, and finally the two grand total rows.
    ''' </summary>
    Sub mBindData()
        Dim strSum As Double, dSumTotalPrice As Double, sCmd As String
        Dim strGroupName As String, ChargeSum As Double
        Dim ddTotalPrice As Double, NetValue As Double, OtherAmountDiscount1 As Double, strSumT As Double
        Dim MemberDiscount1 As Double, StaffDiscount1 As Double, CouponDiscount1 As Double, OtherPercentDiscount1 As Double
        Dim VoucherDiscount1 As Double, PricePromotionDiscount1 As Double, EachProductOtherDiscount1 As Double
        Dim ServiceCharge1 As Double, sessionRows() As DataRow
        ' Stops before any query is built when the date text could not be parsed.
        If ChkDate() = "xxx" Then
            DisplayAlert(textTable.Rows(17)("TextParamValue"))
            Return
        End If
        ' Gives one row per session on computers that have access to the chosen shop level, with
        ' the closing staff's name, time-only open and close times, the computer name and the
        ' opening float. Val turns the selected value into a number, and strCmdT is reused later
        ' for the payment query.
        Dim strCmdT As String = "Select ss.ComputerID,SessionID,pl.ProductLevelName,pl.ProductLevelID,Concat(StaffFirstName,' ',StaffLastName)as StaffName," _
        & "DATE_FORMAT(OpenSessionDateTime,'%T')as OpenSessionDateTime," _
        & "DATE_FORMAT(CloseSessionDateTime,'%T')as CloseSessionDateTime,SessionDate,cn.ComputerName,ss.OpenSessionAmount" _
        & " From ComputerAccess ca,Session ss,Staffs st,ProductLevel pl,ComputerName cn " _
        & " Where ca.ProductLevelID = " & Val(DropDownList1.SelectedValue) _
        & " And ss.ComputerID = ca.ComputerID " & ChkDate() _
        & " And ca.ComputerID = cn.ComputerID And ss.CloseStaffID = st.StaffID And ca.ProductlevelID = pl.ProductlevelID;"
        ' Every report column is a string because cells mix numbers already formatted for display
        ' with inline HTML markup.
        dt1.Columns.Add(New DataColumn("ProductLevelName", Type.GetType("System.String")))
        dt1.Columns.Add(New DataColumn("ProductGroupName", Type.GetType("System.String")))
        dt1.Columns.Add(New DataColumn("ProductDeptName", Type.GetType("System.String")))
        dt1.Columns.Add(New DataColumn("Amount", Type.GetType("System.String")))
        dt1.Columns.Add(New DataColumn("TotalPrice", Type.GetType("System.String")))

        ' This gives one row per session of the shop for the date that has bills: their other-amount discounts
        ' and service charges. Each session finds its own row by SessionID and ComputerID.
        Dim strCmdy As String = "Select ss.SessionID,ss.ComputerID,SUM(ot.OtherAmountDiscount)as OtherAmountDiscount,SUM(ot.ServiceCharge)as ServiceCharge From Session ss,Ordertransaction ot Where ss.SessionID = ot.SessionID And ss.ComputerID = ot.CloseComputerID " & ChkDate() & ChkDropDownList() & " Group By ss.SessionDate,ss.SessionID,ss.ComputerID"
        Try
            dt = SYNClass.ClassWeb.ListDataMember(strCmdT, oConn)
            ' With no sessions, the empty result is bound so the grid clears, and no total rows
            ' are produced.
            If dt.Rows.Count = 0 Then
                DataGrid1.DataSource = dt
                DataGrid1.DataBind()
                Return
            End If

            dt1a = SYNClass.ClassWeb.ListDataMember(strCmdy, oConn)
            For i = 0 To dt.Rows.Count - 1
                ' Per-session totals restart at zero. If a session has no department rows they
                ' stay zero, and its net value comes only from the other-amount discount and the
                ' service charge.
                dSumTotalPrice = 0 : MemberDiscount1 = 0 : StaffDiscount1 = 0 : CouponDiscount1 = 0 : OtherPercentDiscount1 = 0
                VoucherDiscount1 = 0 : PricePromotionDiscount1 = 0 : EachProductOtherDiscount1 = 0
                ' Per-department sales for this session, limited to transactions with status 2 and
                ' detail status 1 or 5, grouped by date and department and sorted by group name,
                ' which the group loop depends on. Amount and totalPrice come back as text from
                ' MySQL FORMAT, with each department's summed discounts beside them.
                sCmd = "Select DISTINCT pg.ProductGroupName,pd.ProductDeptName,FORMAT(SUM(od.Amount),0)as Amount,"
                sCmd = sCmd & "FORMAT(SUM(odd.totalPrice),2)as totalPrice,DATE_FORMAT(ss.OpenSessionDateTime,'%T')as OpenSessionDateTime,"
                sCmd = sCmd & "DATE_FORMAT(ss.CloseSessionDateTime,'%T')as CloseSessionDateTime,cn.ComputerName,CONCAT(st.StaffFirstName,' ',st.StaffLastName)as StaffName,"
                sCmd = sCmd & "ss.CloseSessionDateTime,pg.PrintDeptForSession,SUM(odd.MemberDiscount)As MemberDiscount,"
                sCmd = sCmd & "SUM(odd.StaffDiscount)as StaffDiscount,SUM(odd.CouponDiscount)as CouponDiscount,SUM(odd.OtherPercentDiscount)as OtherPercentDiscount,"
                sCmd = sCmd & "SUM(odd.VoucherDiscount)as VoucherDiscount,SUM(odd.PricePromotionDiscount)as PricePromotionDiscount,"
                sCmd = sCmd & "SUM(odd.EachProductOtherDiscount)as EachProductOtherDiscount"
                sCmd = sCmd & " From OrderDetail od,OrderDiscountDetail odd,Ordertransaction ot,ProductDept pd,ProductGroup pg,ProductLevel pl,Session ss,"
                sCmd = sCmd & "ComputerName cn,ComputerAccess ca,Staffs st,Products pt"
                sCmd = sCmd & " Where pl.IsShop = 1 And ot.TransactionStatusID = 2 And od.OrderStatusID in (1,5) And pl.ProductLevelID = " & dt.Rows(i)("ProductLevelID") _
                & ChkDate() & " And ss.SessionID = " & dt.Rows(i)("SessionID") & " And ss.ComputerID = " & dt.Rows(i)("ComputerID") _
                & " And ot.ShopID = pl.ProductLevelID And ca.ProductLevelID = ot.ShopID And pl.ProductLevelID = pg.ProductLevelID And ca.ProductLevelID = pl.ProductLevelID And ss.ComputerID = ot.CloseComputerID" _
                & " And ca.ComputerID = ss.ComputerID And ca.ComputerID = ot.CloseComputerID And ca.ComputerID = cn.ComputerID And ss.ComputerID = cn.ComputerID" _
                & " And ot.ComputerID = od.ComputerID And odd.ComputerID = ot.ComputerID And od.ComputerID = odd.ComputerID" _
                & " And pg.ProductGroupID = pd.ProductGroupID And ot.SessionID = ss.SessionID And st.StaffID = ss.CloseStaffID" _
                & " And od.ProductID = odd.FoodID And od.OrderDetailID = odd.OrderDetailID And pd.ProductDeptID = pt.ProductDeptID And od.ProductID = pt.ProductID" _
                & "  AND odd.FoodID = od.ProductID And ot.TransactionID = od.TransactionID And odd.TransactionID = ot.TransactionID" _
                & " And od.TransactionID = odd.TransactionID" _
                & " Group By ss.SessionDate,pd.ProductDeptID Order By pg.ProductGroupName ASC "

                ' Payment totals of this session's transactions, one row per payment type, with
                ' Amount formatted to two decimals.
                strCmdT = "Select FORMAT(SUM(pd.Amount),2)as Amount,pt.PayType,ot.ServiceCharge" _
                 & " From Session ss,OrderTransaction ot,PayDetail pd,PayType pt" _
                 & " Where " _
                 & " ss.SessionID = " & dt.Rows(i)("SessionID") & " And ss.ComputerID = " & dt.Rows(i)("ComputerID") & ChkDate() _
                 & " And ss.ComputerID = ot.CloseComputerID" _
                 & " And ss.SessionID = ot.SessionID" _
                 & " And pd.TransactionID = ot.TransactionID" _
                 & " And pd.ComputerID = ot.ComputerID" _
                 & " And pd.PaytypeID = pt.TypeID" _
                 & " Group By pt.PayType"
                ' An opening float line appears only for a nonzero float.
                If Not (dt.Rows(i)("OpenSessionAmount") = 0) Then
                    ' The opening float line is captioned by text row 9.
                    dr1 = dt1.NewRow
                    dr1("ProductGroupName") = textTable.Rows(9)("TextParamValue")
                    dr1("TotalPrice") = Format(CDbl(dt.Rows(i)("OpenSessionAmount")), "##,##0.00")
                    dt1.Rows.Add(dr1)
                End If

                ' A blank spacer row comes first, then the session heading with shop name,
                ' computer, session time range and closing staff, wrapped in underline and bold
                ' markup.
                dr1 = dt1.NewRow
                dr1("ProductGroupName") = ""
                dt1.Rows.Add(dr1)

                dr1 = dt1.NewRow
                dr1("ProductLevelName") = "<U><B>" & dt.Rows(i)("ProductLevelName") & "</U></B>"
                dr1("ProductGroupName") = "<U>" & dt.Rows(i)("ComputerName") & " Session in " & dt.Rows(i)("OpenSessionDateTime") & " - " & dt.Rows(i)("CloseSessionDateTime") & "</U>"
                dr1("Amount") = "<U><B>" & dt.Rows(i)("StaffName") & "</U></B>"


                dt1.Rows.Add(dr1)
                dt01 = SYNClass.ClassWeb.ListDataMember(sCmd, oConn)
                dt02 = SYNClass.ClassWeb.ListDataMember(strCmdT, oConn)
                strGroupName = ""
                ' The department rows arrive sorted by group name, so rows of one group are
                ' adjacent. The first row of each group adds a group total line. Every row, the
                ' first of its group too, then adds a department line when PrintDeptForSession = 1.
                For j = 0 To dt01.Rows.Count - 1
                    If dt01.Rows(j)("ProductGroupName") <> strGroupName Then
                        strSum = 0
                        strSumT = 0
                        dSumTotalPrice = 0
                        MemberDiscount1 = 0
                        PricePromotionDiscount1 = 0
                        StaffDiscount1 = 0
                        CouponDiscount1 = 0
                        VoucherDiscount1 = 0
                        OtherPercentDiscount1 = 0
                        EachProductOtherDiscount1 = 0

                        ' strGroupName holds the current group name. Because it starts as "", the first
                        ' row always opens a group.
                        strGroupName = dt01.Rows(j)("ProductGroupName")
                        dr1 = dt1.NewRow
                        dr1("ProductGroupName") = dt01.Rows(j)("ProductGroupName")
                        ' The inner scan covers every department row, not only adjacent ones.
                        ' Amount and TotalPrice add only rows of this group, but the gross total
                        ' and the seven discount totals add every row after being reset above, so
                        ' after the loop they hold whole-session sums. For example, groups A at
                        ' 10.00 and B at 5.00 give dSumTotalPrice 15.00 at both A and B.
                        For k = 0 To dt01.Rows.Count - 1
                            If dt01.Rows(j)("ProductGroupName") = dt01.Rows(k)("ProductGroupName") Then
                                strSum = strSum + dt01.Rows(k)("Amount")
                                strSumT = strSumT + dt01.Rows(k)("TotalPrice")
                            End If
                            dSumTotalPrice = dSumTotalPrice + dt01.Rows(k)("TotalPrice")


                            MemberDiscount1 = MemberDiscount1 + dt01.Rows(k)("MemberDiscount")
                            StaffDiscount1 = StaffDiscount1 + dt01.Rows(k)("StaffDiscount")
                            CouponDiscount1 = CouponDiscount1 + dt01.Rows(k)("CouponDiscount")
                            OtherPercentDiscount1 = OtherPercentDiscount1 + dt01.Rows(k)("OtherPercentDiscount")
                            VoucherDiscount1 = VoucherDiscount1 + dt01.Rows(k)("VoucherDiscount")
                            PricePromotionDiscount1 = PricePromotionDiscount1 + dt01.Rows(k)("PricePromotionDiscount")
                            EachProductOtherDiscount1 = EachProductOtherDiscount1 + dt01.Rows(k)("EachProductOtherDiscount")
                        Next
                        ' The group line shows quantity with no decimals and value with two.
                        dr1("Amount") = Format(strSum, "##,##0")
                        dr1("TotalPrice") = Format(strSumT, "##,##0.00")
                        dt1.Rows.Add(dr1)
                    End If
                    ' Department lines copy the SQL-formatted strings unchanged and appear as list
                    ' items under their group line.
                    If dt01.Rows(j)("PrintDeptForSession") = 1 Then
                        dr1 = dt1.NewRow
                        dr1("ProductGroupName") = "<li>" & dt01.Rows(j)("ProductDeptName") & "</li>"
                        dr1("Amount") = dt01.Rows(j)("Amount")
                        dr1("TotalPrice") = dt01.Rows(j)("TotalPrice")
                        dt1.Rows.Add(dr1)
                    End If
                Next
                ' The caption from text row 10 opens the session's totals block.
                dr1 = dt1.NewRow
                dr1("ProductLevelName") = textTable.Rows(10)("TextParamValue")
                dt1.Rows.Add(dr1)

                ' Looks up this session in the precomputed totals; a session with no matching row
                ' keeps zero other-amount discount and zero service charge.
                sessionRows = dt1a.Select("SessionID = " & dt.Rows(i)("SessionID") & " And ComputerID = " & dt.Rows(i)("ComputerID"))
                OtherAmountDiscount1 = 0 : ServiceCharge1 = 0
                If sessionRows.Length > 0 Then
                    OtherAmountDiscount1 = sessionRows(0)("OtherAmountDiscount")
                    ServiceCharge1 = sessionRows(0)("ServiceCharge")
                End If
                If Not (ServiceCharge1 = 0) Then
                    ' Net is gross minus every discount and the other-amount discount, plus the
                    ' service charge. For example, 35.00 - 3.00 - 2.00 + 5.00 gives 35.00.
                    NetValue = dSumTotalPrice - MemberDiscount1 - OtherAmountDiscount1 - StaffDiscount1 - CouponDiscount1 - OtherPercentDiscount1 - VoucherDiscount1 - PricePromotionDiscount1 - EachProductOtherDiscount1 + ServiceCharge1
                Else
                    NetValue = dSumTotalPrice - MemberDiscount1 - OtherAmountDiscount1 - StaffDiscount1 - CouponDiscount1 - OtherPercentDiscount1 - VoucherDiscount1 - PricePromotionDiscount1 - EachProductOtherDiscount1
                End If

                ' The gross line pairs the shop name with the session's summed department value
                ' before discounts.
                dr1 = dt1.NewRow
                dr1("ProductGroupName") = dt.Rows(i)("ProductLevelName")
                dr1("TotalPrice") = Format(dSumTotalPrice, "##,##0.00")
                dt1.Rows.Add(dr1)

                ' Each discount line appears only when nonzero and shows the amount in red inside
                ' literal parentheses; for example 3.5 shows as (3.50).
                If Not (MemberDiscount1 = 0) Then
                    dr1 = dt1.NewRow
                    dr1("ProductGroupName") = "MemberDiscount"
                    dr1("TotalPrice") = "<font color='#FF0000'>" & Format(MemberDiscount1, "(##,##0.00)") & "</font>"
                    dt1.Rows.Add(dr1)
                End If

                If Not (StaffDiscount1 = 0) Then
                    dr1 = dt1.NewRow
                    dr1("ProductGroupName") = "StaffDiscount"
                    dr1("TotalPrice") = "<font color='#FF0000'>" & Format(StaffDiscount1, "(##,##0.00)") & "</font>"
                    dt1.Rows.Add(dr1)
                End If

                If Not (CouponDiscount1 = 0) Then
                    dr1 = dt1.NewRow
                    dr1("ProductGroupName") = "CouponDiscount"
                    dr1("TotalPrice") = "<font color='#FF0000'>" & Format(CouponDiscount1, "(##,##0.00)") & "</font>"
                    dt1.Rows.Add(dr1)
                End If

                If Not (OtherPercentDiscount1 = 0) Then
                    dr1 = dt1.NewRow
                    dr1("ProductGroupName") = "OtherPercentDiscount"
                    dr1("TotalPrice") = "<font color='#FF0000'>" & Format(OtherPercentDiscount1, "(##,##0.00)") & "</font>"
                    dt1.Rows.Add(dr1)
                End If

                If Not (VoucherDiscount1 = 0) Then
                    dr1 = dt1.NewRow
                    dr1("ProductGroupName") = "VoucherDiscount"
                    dr1("TotalPrice") = "<font color='#FF0000'>" & Format(VoucherDiscount1, "(##,##0.00)") & "</font>"
                    dt1.Rows.Add(dr1)
                End If

                If Not (PricePromotionDiscount1 = 0) Then
                    dr1 = dt1.NewRow
                    dr1("ProductGroupName") = "PricePromotionDiscount"
                    dr1("TotalPrice") = "<font color='#FF0000'>" & Format(PricePromotionDiscount1, "(##,##0.00)") & "</font>"
                    dt1.Rows.Add(dr1)
                End If

                If Not (EachProductOtherDiscount1 = 0) Then
                    dr1 = dt1.NewRow
                    dr1("ProductGroupName") = "EachProductOtherDiscount"
                    dr1("TotalPrice") = "<font color='#FF0000'>" & Format(EachProductOtherDiscount1, "(##,##0.00)") & "</font>"
                    dt1.Rows.Add(dr1)
                End If


                ' The other-amount discount comes from the session totals query, not from the
                ' department rows, and text row 11 captions it.
                If Not (OtherAmountDiscount1 = 0) Then
                    dr1 = dt1.NewRow
                    dr1("ProductGroupName") = textTable.Rows(11)("TextParamValue")
                    dr1("TotalPrice") = "<font color='#FF0000'>" & Format(OtherAmountDiscount1, "(##,##0.00)") & "</font>"
                    dt1.Rows.Add(dr1)
                End If

                ' A nonzero service charge is shown without brackets because it is added to the
                ' net value rather than subtracted.
                If Not (ServiceCharge1 = 0) Then
                    dr1 = dt1.NewRow
                    dr1("ProductGroupName") = "Severice Change"
                    dr1("TotalPrice") = Format(ServiceCharge1, "##,##0.00")
                    dt1.Rows.Add(dr1)
                End If


                ' A blank row comes first, then the net value captioned by text row 12.
                dr1 = dt1.NewRow
                dr1("ProductLevelName") = ""
                dt1.Rows.Add(dr1)
                dr1 = dt1.NewRow
                dr1("ProductGroupName") = textTable.Rows(12)("TextParamValue")
                dr1("TotalPrice") = Format(NetValue, "##,##0.00")
                dt1.Rows.Add(dr1)

                Dim SumCashOpen As Double
                ' Net plus opening float; for example 120.00 + 50.00 gives 170.00. The line is
                ' shown only when nonzero, but the value is always added to ChargeSum.
                SumCashOpen = NetValue + CDbl(dt.Rows(i)("OpenSessionAmount"))

                If SumCashOpen <> 0 Then
                    dr1 = dt1.NewRow
                    dr1("ProductGroupName") = textTable.Rows(13)("TextParamValue")
                    dr1("TotalPrice") = Format(SumCashOpen, "##,##0.00")
                    dt1.Rows.Add(dr1)
                End If

                ' Both grand totals are locals that start at zero on each call and accumulate
                ' across all sessions for the two final rows.
                ddTotalPrice = ddTotalPrice + NetValue
                ChargeSum = ChargeSum + SumCashOpen

                ' The caption from text row 14 heads the payment-type lines.
                dr1 = dt1.NewRow
                dr1("ProductLevelName") = textTable.Rows(14)("TextParamValue")
                dt1.Rows.Add(dr1)
                ' This adds one line per payment type.
                For f = 0 To dt02.Rows.Count - 1
                    dr1 = dt1.NewRow
                    dr1("ProductGroupName") = dt02.Rows(f)("PayType")
                    dr1("TotalPrice") = Format(CDbl(dt02.Rows(f)("Amount")), "##,##0.00")
                    dt1.Rows.Add(dr1)
                Next
                ' Two blank rows separate this session from the next.
                dr1 = dt1.NewRow
                dr1("ProductLevelName") = ""
                dt1.Rows.Add(dr1)
                dr1 = dt1.NewRow
                dr1("ProductLevelName") = ""
                dt1.Rows.Add(dr1)
            Next
            ' After all sessions, the total net value goes under text row 15, then the total of
            ' net plus floats under text row 16.
            dr1 = dt1.NewRow
            dr1("ProductGroupName") = textTable.Rows(15)("TextParamValue")
            dr1("TotalPrice") = Format(ddTotalPrice, "##,##0.00")
            dt1.Rows.Add(dr1)

            dr1 = dt1.NewRow
            dr1("ProductGroupName") = textTable.Rows(16)("TextParamValue")
            dr1("TotalPrice") = Format(ChargeSum, "##,##0.00")
            dt1.Rows.Add(dr1)

            ' The grid displays the page chosen by CurrentPageIndex from the full rebuilt table.
            DataGrid1.DataSource = dt1
            DataGrid1.DataBind()
        Catch ex As Exception
            ' Any failure in a query or conversion is shown as an alert, and rows already added to
            ' dt1 are not bound.
            DisplayAlert(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Records the requested page and rebuilds the report from the database, because dt1 exists
    ''' only for the current request.
    ''' </summary>
    Public Sub pageDataGrid(ByVal source As Object, ByVal e As DataGridPageChangedEventArgs)
        DataGrid1.CurrentPageIndex = e.NewPageIndex
        mBindData()
    End Sub

    ''' <summary>
    ''' Only the date is cleared; the shop selection and the grid content stay as they were.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        txtSelectDate.Text = ""
    End Sub
End Class
