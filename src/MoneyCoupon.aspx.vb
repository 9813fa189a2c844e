' Lists payments of pay type 7 joined to their order transactions, filtered by one sale date or a
' date range and an optional payer-name search, with a receipt number per row and a total row at
' the end. Page_Load opens the connection and sets the localized captions. The OK button and grid
' paging both call mBindData. mBindData picks ChkDate1 or ChkDate2 by the checked radio button to
' build the extra WHERE text, and treats their "xxx" result as an invalid date. The connection is
' closed after binding and again in Page_Unload.
Imports System.Data.Odbc
Imports POSMySQL.POSControl
Imports SYNClass
Imports SYNClass.ClassWeb
Public Class MoneyCoupon
    Inherits System.Web.UI.Page

    Private oConn As New OdbcConnection
    Private oMyConn As New CDBUtil
    Private getUsr As New SYNClass.ClassWeb
    Dim getPageText As New DefaultText
    ''' <summary>
    ''' Filled in Page_Load and read again by mBindData for the invalid-date alert and the total
    ''' label, so it must be loaded before any bind.
    ''' </summary>
    Dim textTable As New DataTable
    Dim dt As New DataTable

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents RadioButton1 As System.Web.UI.WebControls.RadioButton
    Protected WithEvents RadioButton2 As System.Web.UI.WebControls.RadioButton
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents txtSelectDate As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label
    Protected WithEvents Label3 As System.Web.UI.WebControls.Label
    Protected WithEvents DataGrid1 As System.Web.UI.WebControls.DataGrid
    Protected WithEvents txtSelectDateStart As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtSelectDateEnd As System.Web.UI.WebControls.TextBox
    Protected WithEvents btnOK As System.Web.UI.WebControls.Button
    Protected WithEvents btnCancel As System.Web.UI.WebControls.Button
    Protected WithEvents Label4 As System.Web.UI.WebControls.Label
    Protected WithEvents Panel2 As System.Web.UI.WebControls.Panel
    Protected WithEvents Panel3 As System.Web.UI.WebControls.Panel
    Protected WithEvents Panel1 As System.Web.UI.WebControls.Panel
    Protected WithEvents txtSearch As System.Web.UI.WebControls.TextBox

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Sub DisplayAlert(ByVal message As String)
        ' A fresh Guid key means each call registers its own script block, so several alerts in
        ' one request are all emitted rather than replacing one another.
        RegisterClientScriptBlock(Guid.NewGuid.ToString(), "<script language=""JavaScript"">" + GetAlertScript(message) + "</script>")
    End Sub
    Function GetAlertScript(ByVal message As String) As String
        ' Backslashes are escaped first so the backslashes added for quotes and line breaks are
        ' not doubled; e.g. It's becomes It\'s inside the single-quoted JavaScript literal.
        Return "alert('" & message.Replace("\", "\\").Replace("'", "\'").Replace(vbCr, "\r").Replace(vbLf, "\n") & "');"
    End Function

    Private Function EscapeSql(ByVal value As String) As String
        ' Backslash is doubled before quotes are doubled, so O'Brien becomes O''Brien and still
        ' sits inside one SQL string literal.
        Return value.Replace("\", "\\").Replace("'", "''")
    End Function

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        oConn = oMyConn.EstablishConnection
        Dim BGColor As String = GlobalParam.AdminBGColor
        If BGColor <> "" Then
            ' Drops the first character and prefixes &H so the implicit string-to-integer
            ' conversion in FromArgb reads it as hex, e.g. "#336699" becomes "&H336699".
            BGColor = "&H" & Mid(BGColor, 2)
            DataGrid1.HeaderStyle.BackColor = System.Drawing.Color.FromArgb(BGColor)
            DataGrid1.FooterStyle.BackColor = System.Drawing.Color.FromArgb(BGColor)
        End If

        ' Captions are taken by row position, so the row order of text group 111 must stay fixed;
        ' rows 11 and 12 are also read later by mBindData.
        textTable = getPageText.GetText(111, Session.Item("LangID"), oConn)
        btnOK.Text = textTable.Rows(0).Item("TextParamValue")
        btnCancel.Text = textTable.Rows(1).Item("TextParamValue")
        RadioButton1.Text = textTable.Rows(6).Item("TextParamValue")
        RadioButton2.Text = textTable.Rows(7).Item("TextParamValue")
        Label1.Text = textTable.Rows(2).Item("TextParamValue")
        Label2.Text = textTable.Rows(3).Item("TextParamValue")
        Label4.Text = textTable.Rows(5).Item("TextParamValue")
        DataGrid1.Columns(0).HeaderText = textTable.Rows(8).Item("TextParamValue")
        DataGrid1.Columns(1).HeaderText = textTable.Rows(9).Item("TextParamValue")
        DataGrid1.Columns(2).HeaderText = textTable.Rows(10).Item("TextParamValue")
        ' Visibility is set only on the first request and matches SelectRadioButton1; on postbacks
        ' the values kept in view state are left alone.
        If Not IsPostBack Then
            Panel1.Visible = True
            Label2.Visible = True
            Panel2.Visible = False
            Label3.Visible = False
            Panel3.Visible = False
            Label4.Visible = False
        End If
    End Sub

    ' Closes the connection that Page_Load opened, whichever way the request went.
    Private Sub Page_Unload(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Unload
        oConn.Close()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Returns to the first page because the new filter may produce fewer pages than the
        ' current index.
        DataGrid1.CurrentPageIndex = 0
        mBindData()
    End Sub
    Function ChkDate1() As String
        ' The trimmed value is written back, so a date of only spaces counts as empty and adds no
        ' date filter.
        txtSelectDate.Text = Trim(txtSelectDate.Text)
        Dim sDate As String
        Dim sCondition As String

        If txtSearch.Text = "" Then
            sCondition = ""
        Else
            Dim sSearch As String = EscapeSql(txtSearch.Text)
            ' Matches any payer name that contains the search text anywhere, e.g. "ann" matches
            ' "Joanne".
            sCondition = " And (pd.PaidByName Like '" & sSearch & "%' OR pd.PaidByName Like '%" & sSearch & "%' OR pd.PaidByName Like '%" & sSearch & "')"
        End If

        If txtSelectDate.Text = "" Then
            sDate = ""
        Else
            If IsDate(txtSelectDate.Text) Then
                sDate = " And ot.SaleDate = " & FormatDate(txtSelectDate.Text)
            Else
                ' "xxx" is the invalid-date signal checked by mBindData; it is returned even when
                ' a search text was given.
                Return "xxx"
            End If
        End If
        ' Each part starts with " And ", so it can be spliced after the fixed join conditions; an
        ' empty string adds no filter.
        Return sDate & sCondition
    End Function

    Function ChkDate2() As String
        txtSelectDate.Text = Trim(txtSelectDate.Text)
        Dim sCondition As String
        If txtSearch.Text = "" Then
            sCondition = ""
        Else
            Dim sSearch As String = EscapeSql(txtSearch.Text)
            sCondition = " And (pd.PaidByName Like '" & sSearch & "%' OR pd.PaidByName Like '%" & sSearch & "%' OR pd.PaidByName Like '%" & sSearch & "')"
        End If
        ' The two prefixes supply the lower and upper bound text; an "xxx" result is passed on
        ' unchanged as the invalid-date signal.
        Dim sDate As String = SelectManyDate(txtSelectDateStart.Text, txtSelectDateEnd.Text, " And ot.SaleDate >= ", " And ot.SaleDate <= ")
        If sDate = "xxx" Then
            Return "xxx"
        Else
            Return (sDate & sCondition)
        End If
    End Function

    Sub mBindData()
        Dim sdate, Cmd As String
        Dim totalRow As DataRow
        Dim Icount As Integer
        Dim iTotal As Double
        If RadioButton1.Checked = True Then
            sdate = ChkDate1()
        Else
            sdate = ChkDate2()
        End If
        If sdate = "xxx" Then
            DisplayAlert(textTable.Rows(11).Item("TextParamValue"))
            Exit Sub
        End If

        ' sdate is inserted between the join conditions. Amount comes back as text formatted to
        ' two decimals, which is why the loop below converts it with CDbl.
        Cmd = "Select ot.TransactionID,ot.ComputerID,pd.PaidByName,FORMAT(pd.Amount,2)as Amount " & _
              "From OrderTransaction ot,PayDetail pd,PayType pt " & _
              "Where (pd.PayTypeID = 7) And  pt.TypeID = pd.PayTypeID And pd.ComputerID = ot.ComputerID " & sdate & " And pd.TransactionID = ot.TransactionID"

        Try
            dt = ClassWeb.ListDataMember(Cmd, oConn)
            ' ReceiptNo is not in the query; it is filled per row by GentCode from that row's
            ' TransactionID and ComputerID.
            dt.Columns.Add(New DataColumn("ReceiptNo", System.Type.GetType("System.String")))
            ' An empty result is still bound so the grid clears the rows of the previous search.
            If dt.Rows.Count = 0 Then
                DisplayAlert("Data No Found!")
                DataGrid1.DataSource = dt
                DataGrid1.DataBind()
                Exit Sub
            End If
            For Icount = 0 To dt.Rows.Count - 1
                dt.Rows(Icount).Item("ReceiptNo") = ClassWeb.GentCode(dt.Rows(Icount).Item("TransactionID"), dt.Rows(Icount).Item("ComputerID"), oConn)
                iTotal = iTotal + CDbl(dt.Rows(Icount).Item("Amount"))
            Next
            ' Only ReceiptNo and Amount are set on the total row, e.g. amounts 10.00 and 2.50 give
            ' "12.50". It is part of the data source, so with paging it shows on the last page.
            totalRow = dt.NewRow
            totalRow("ReceiptNo") = textTable.Rows(12).Item("TextParamValue")
            totalRow("Amount") = Format(iTotal, "##,##0.00")
            dt.Rows.Add(totalRow)
            DataGrid1.DataSource = dt
            DataGrid1.DataBind()
            oConn.Close()
        Catch ex As Exception
            ' Query or conversion errors are shown as an alert instead of ending the request.
            DisplayAlert(ex.Message)
        Finally
            ' Runs on every path, including the early Exit Sub for an empty result.
            oConn.Close()
        End Try
    End Sub

    Sub pageDataGrid(ByVal source As System.Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs)
        ' The table is not kept between requests, so each page change runs the whole query again.
        DataGrid1.CurrentPageIndex = e.NewPageIndex
        mBindData()
    End Sub

    Sub SelectRadioButton1(ByVal sender As Object, ByVal e As EventArgs)
        Panel1.Visible = True
        Label2.Visible = True
        Panel2.Visible = False
        Label3.Visible = False
        Panel3.Visible = False
        Label4.Visible = False
    End Sub

    ''' <summary>
    ''' The reverse of SelectRadioButton1: hides the single-date inputs and shows the range inputs.
    ''' </summary>
    Sub SelectRadioButton2(ByVal sender As Object, ByVal e As EventArgs)
        Panel1.Visible = False
        Label2.Visible = False
        Panel2.Visible = True
        Label3.Visible = True
        Panel3.Visible = True
        Label4.Visible = True
    End Sub


    ''' <summary>
    ''' Only clears the inputs; the grid keeps its last results until OK is pressed again.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        txtSearch.Text = ""
        txtSelectDate.Text = ""
        txtSelectDateStart.Text = ""
        txtSelectDateEnd.Text = ""
    End Sub

End Class
