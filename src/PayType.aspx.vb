' Renders a payment report page: the user picks shops from a list, a payment-type choice and
' either a single sale date or a date range, and a grid shows summed amounts per shop and payment
' type. Page_Load runs on every request and opens the shared connection, puts localized captions
' from a positional text table on the controls and fills the shop list only on first load. The OK
' button and the grid's paging both call mBindData, which runs the query builder for the checked
' payment radio button. Each builder gets its date clause from ChkDate, binds the result with a
' total row, and closes the connection.
Imports System.Data
Imports System.Data.Odbc
Imports System.Math
Imports System
Imports POSMySQL.POSControl
Imports SYNClass.ClassWeb

Public Class PayType
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Opened in Page_Load on every request, then closed in each query's Finally block and again in
    ''' Page_Unload.
    ''' </summary>
    Dim oConn As New OdbcConnection
    Dim oMyConn As New CDBUtil
    Dim getUsr As New SYNClass.ClassWeb
    Dim getPageText As New DefaultText
    ''' <summary>
    ''' Filled in Page_Load before any event handler runs, so handlers can use its rows for
    ''' messages; rows are read by position, so the row order the text source returns must stay
    ''' fixed.
    ''' </summary>
    Dim textTable As New DataTable
    Dim dt As DataTable
    Dim i As Integer
    Dim pStrSQL As String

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

    Public Sub DisplayAlert(ByVal message As String)
        ' A fresh Guid key is used each time because registering a second script block under a key
        ' that is already registered is ignored, so two alerts in one request would otherwise lose
        ' the second.
        Page.RegisterClientScriptBlock(Guid.NewGuid.ToString(), "<script language=""JavaScript"">" & GetAlertScript(message) & "</script>")
    End Sub

    Public Function GetAlertScript(ByVal message As String) As String
        ' Backslashes are escaped first, so the backslashes added by the later replacements are
        ' not doubled; for example It's becomes It\'s inside the single-quoted JavaScript literal.
        Return "alert('" & message.Replace("\", "\\").Replace("'", "\'").Replace(vbCr, "\r").Replace(vbLf, "\n") & "');"
    End Function

    ''' <summary>
    ''' Shows the single-date panel and hides the date-range panel; btnCancel also calls it to
    ''' restore that layout.
    ''' </summary>
    Public Sub mSelectRadioButton5(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Panel3.Visible = True
        Panel4.Visible = False
    End Sub

    Public Sub mSelectRadioButton6(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Panel3.Visible = False
        Panel4.Visible = True
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim pBGColor As String = GlobalParam.AdminBGColor
        If pBGColor <> "" Then
            ' Drops the first character and adds the VB hex prefix, so "#336699" becomes
            ' "&H336699", which CInt reads as a hex number.
            pBGColor = "&H" & Mid(pBGColor, 2)
            DataGrid1.HeaderStyle.BackColor = System.Drawing.Color.FromArgb(CInt(pBGColor))
        End If

        pStrSQL = "Select ProductLevelID,ProductlevelName From ProductLevel " & _
            "Where (IsShop = 1 And not(ProductLevelID = 1) And Deleted = 0);"

        oConn = oMyConn.EstablishConnection
        ' Runs on postbacks too, so captions are set on every request, and it must come before the
        ' handlers that read message rows 9 to 11.
        textTable = getPageText.GetText(114, Session("LangID"), oConn)

        btnOK.Text = textTable.Rows(0).Item("TextParamValue")
        btnCancel.Text = textTable.Rows(1).Item("TextParamValue")

        Label1.Text = textTable.Rows(2).Item("TextParamValue")
        Label2.Text = textTable.Rows(3).Item("TextParamValue")
        Label3.Text = textTable.Rows(4).Item("TextParamValue")
        Label4.Text = textTable.Rows(5).Item("TextParamValue")
        Label5.Text = textTable.Rows(6).Item("TextParamValue")

        RadioButton5.Text = textTable.Rows(7).Item("TextParamValue")
        RadioButton6.Text = textTable.Rows(8).Item("TextParamValue")

        DataGrid1.Columns(0).HeaderText = textTable.Rows(2).Item("TextParamValue")
        DataGrid1.Columns(1).HeaderText = textTable.Rows(12).Item("TextParamValue")
        DataGrid1.Columns(2).HeaderText = textTable.Rows(13).Item("TextParamValue")

        ' The shop list is bound only on first load, so the user's selection survives postbacks;
        ' the range panel starts hidden to match single-date mode.
        If Not IsPostBack Then
            getUsr.mBindListBox(pStrSQL, oConn, "ProductLevelID", "ProductlevelName", ListBox1)
            Panel4.Visible = False
        End If

    End Sub

    ' Closes the connection that Page_Load opened, whichever way the request went.
    Private Sub Page_Unload(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Unload
        oConn.Close()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Each new query goes back to the first page, since the new result may have fewer pages
        ' than the page currently shown.
        DataGrid1.CurrentPageIndex = 0
        ' With no shop selected the query is not run, because the shop IN list comes from this
        ' selection.
        If ListBox1.SelectedIndex = -1 Then
            DisplayAlert(textTable.Rows(9).Item("TextParamValue"))
        Else
            mBindData()
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Resets the form to its starting state: no shops, the all-payment-types choice,
        ' single-date mode and empty date boxes; the grid is left as it was.
        ListBox1.ClearSelection()
        RadioButton4.Checked = True

        ' Back to single-date mode: its choice, with the range choice cleared, and its date box.
        RadioButton5.Checked = True
        RadioButton6.Checked = False
        mSelectRadioButton5(sender, e)
        txtSelectDate1.Text = ""
        txtSelectDateStart.Text = ""
        txtSelectDateEnd.Text = ""

    End Sub

    Public Sub mBindData()
        ' Each checked button runs its own query in this order, and each one rebinds DataGrid1, so
        ' the grid shows the result of the last query that ran.
        If RadioButton1.Checked = True Then mySelectRadioButton1()
        If RadioButton2.Checked = True Then mySelectRadioButton2()
        If RadioButton3.Checked = True Then mySelectRadioButton3()
        If RadioButton4.Checked = True Then mySelectRadioButton4()
    End Sub

    Public Sub mySelectRadioButton1()
        Dim myDr As DataRow
        Dim myAmount As Double
        ' "xxx" is the marker for a date the user typed but that could not be parsed; the query is
        ' skipped and message row 10 is shown.
        Dim myDateFilter As String = ChkDate()
        If myDateFilter = "xxx" Then
            DisplayAlert(textTable.Rows(10).Item("TextParamValue"))
            Exit Sub
        End If
        myAmount = 0
        ' Joins transactions to payment details on both TransactionID and ComputerID, keeps only
        ' payment type ID 2, and groups by payment type and shop, giving one row per shop; the
        ' text from mSelectListBox is placed right after IN, so it must be a SQL value list.
        pStrSQL = "Select pl.ProductLevelID,pl.ProductLevelName,pt.PayType,pd.PayTypeID," & _
            "FORMAT(Sum(pd.Amount),2)as Amount " & _
            "From OrderTransaction ot,PayDetail pd,PayType pt,ProductLevel pl " & _
            "Where ((ot.deleted = 0)And(pt.deleted = 0))And pd.PayTypeID = 2 " & _
            "And ot.ShopID IN " & getUsr.mSelectListBox(ListBox1) & myDateFilter & _
            " And ot.ShopID = pl.ProductLevelID And pd.PayTypeID = pt.typeID " & _
            "And pd.TransactionID = ot.TransactionID " & _
            "And pd.ComputerID = ot.ComputerID Group By pd.PayTypeID,ot.ShopID " & _
            "Order By ot.ShopID"

        Try
            dt = ListDataMember(pStrSQL, oConn)
            ' An empty result is bound as is, with no total row.
            If dt.Rows.Count = 0 Then
                DataGrid1.DataSource = dt
                DataGrid1.DataBind()
                Exit Sub
            End If

            For i = 0 To dt.Rows.Count - 1
                ' Turns the payment type name into a popup link to PayDetail.aspx for this shop
                ' and type; this popup is 470 by 400, while the other three queries use 450 by
                ' 500.
                dt.Rows(i).Item("PayType") = getUsr.getAHrefPopUp(dt.Rows(i).Item("PayType"), "PayDetail.aspx?ProductLevelID=" & dt.Rows(i).Item("ProductLevelID") & "&PayTypeID=" & dt.Rows(i).Item("PayTypeID"), 470, 400)
                ' Amount arrives already formatted by SQL FORMAT, so it is converted back to a
                ' number here; rows of 100.00 and 250.50 give 350.5.
                myAmount += dt.Rows(i).Item("Amount")
            Next
            myDr = dt.NewRow
            ' Appends a total row labelled in red with text row 11; its PayType and ID columns
            ' stay empty. With the sum above, Amount shows as 350.50.
            myDr("ProductLevelName") = "<font color='#FF0000'> " & textTable.Rows(11).Item("TextParamValue") & " </font>"
            myDr("Amount") = Format(myAmount, "##,##0.00")
            dt.Rows.Add(myDr)

            DataGrid1.DataSource = dt
            DataGrid1.DataBind()

        Catch ex As Exception
            DisplayAlert(ex.Message)
        Finally   'Make sure the connection is closed.
            ' Runs on every path, including the early exit for an empty result.
            oConn.Close()
        End Try
    End Sub

    Public Sub mySelectRadioButton2()
        Dim myDr As DataRow
        Dim myAmount As Double
        Dim myDateFilter As String = ChkDate()
        If myDateFilter = "xxx" Then
            DisplayAlert(textTable.Rows(10).Item("TextParamValue"))
            Exit Sub
        End If
        myAmount = 0
        pStrSQL = "Select pl.ProductLevelID,pl.ProductLevelName,pt.PayType,pd.PayTypeID," & _
            "FORMAT(Sum(pd.Amount),2)as Amount " & _
            "From OrderTransaction ot,PayDetail pd,PayType pt,ProductLevel pl " & _
            "Where ((ot.deleted = 0)And(pt.deleted = 0))And pd.PayTypeID =3 " & _
            "And ot.ShopID IN " & getUsr.mSelectListBox(ListBox1) & myDateFilter & _
            " And ot.ShopID = pl.ProductLevelID And pd.PayTypeID = pt.typeID " & _
            "And pd.TransactionID = ot.TransactionID " & _
            "And pd.ComputerID = ot.ComputerID Group By pd.PayTypeID,ot.ShopID " & _
            "Order By ot.ShopID"

        Try
            dt = ListDataMember(pStrSQL, oConn)
            If dt.Rows.Count = 0 Then
                DataGrid1.DataSource = dt
                DataGrid1.DataBind()
                Exit Sub
            End If

            For i = 0 To dt.Rows.Count - 1
                dt.Rows(i).Item("PayType") = getUsr.getAHrefPopUp(dt.Rows(i).Item("PayType"), "PayDetail.aspx?ProductLevelID=" & dt.Rows(i).Item("ProductLevelID") & "&PayTypeID=" & dt.Rows(i).Item("PayTypeID"), 450, 500)
                myAmount += dt.Rows(i).Item("Amount")
            Next
            myDr = dt.NewRow
            myDr("ProductLevelName") = "<font color='#FF0000'> " & textTable.Rows(11).Item("TextParamValue") & " </font>"
            myDr("Amount") = Format(myAmount, "##,##0.00")
            dt.Rows.Add(myDr)

            DataGrid1.DataSource = dt
            DataGrid1.DataBind()

        Catch ex As Exception
            DisplayAlert(ex.Message)
        Finally   'Make sure the connection is closed.
            oConn.Close()
        End Try
    End Sub

    Public Sub mySelectRadioButton3()
        Dim myDr As DataRow
        Dim myAmount As Double
        Dim myDateFilter As String = ChkDate()
        If myDateFilter = "xxx" Then
            DisplayAlert(textTable.Rows(10).Item("TextParamValue"))
            Exit Sub
        End If
        myAmount = 0
        pStrSQL = "Select pl.ProductLevelID,pl.ProductLevelName,pt.PayType,pd.PayTypeID," & _
            "FORMAT(Sum(pd.Amount),2)as Amount " & _
            "From OrderTransaction ot,PayDetail pd,PayType pt,ProductLevel pl " & _
            "Where ((ot.deleted = 0)And(pt.deleted = 0))And pd.PayTypeID = 9 " & _
            "And ot.ShopID IN " & getUsr.mSelectListBox(ListBox1) & myDateFilter & _
            " And ot.ShopID = pl.ProductLevelID And pd.PayTypeID = pt.typeID " & _
            "And pd.TransactionID = ot.TransactionID " & _
            "And pd.ComputerID = ot.ComputerID Group By pd.PayTypeID,ot.ShopID " & _
            "Order By ot.ShopID"

        Try
            dt = ListDataMember(pStrSQL, oConn)
            If dt.Rows.Count = 0 Then
                DataGrid1.DataSource = dt
                DataGrid1.DataBind()
                Exit Sub
            End If

            For i = 0 To dt.Rows.Count - 1
                dt.Rows(i).Item("PayType") = getUsr.getAHrefPopUp(dt.Rows(i).Item("PayType"), "PayDetail.aspx?ProductLevelID=" & dt.Rows(i).Item("ProductLevelID") & "&PayTypeID=" & dt.Rows(i).Item("PayTypeID"), 450, 500)
                myAmount += dt.Rows(i).Item("Amount")
            Next
            myDr = dt.NewRow
            myDr("ProductLevelName") = "<font color='#FF0000'> " & textTable.Rows(11).Item("TextParamValue") & " </font>"
            myDr("Amount") = Format(myAmount, "##,##0.00")
            dt.Rows.Add(myDr)

            DataGrid1.DataSource = dt
            DataGrid1.DataBind()

        Catch ex As Exception
            DisplayAlert(ex.Message)
        Finally   'Make sure the connection is closed.
            oConn.Close()
        End Try
    End Sub

    Public Sub mySelectRadioButton4()
        Dim myDr As DataRow
        Dim myAmount As Double
        Dim myDateFilter As String = ChkDate()
        If myDateFilter = "xxx" Then
            DisplayAlert(textTable.Rows(10).Item("TextParamValue"))
            Exit Sub
        End If
        myAmount = 0
        pStrSQL = "Select pl.ProductLevelID,pl.ProductLevelName,pt.PayType,pd.PayTypeID," & _
            "FORMAT(Sum(pd.Amount),2)as Amount " & _
            "From OrderTransaction ot,PayDetail pd,PayType pt,ProductLevel pl " & _
            "Where ((ot.deleted = 0)And(pt.deleted = 0))And pd.PayTypeID in (2,3,9) " & _
            "And ot.ShopID IN " & getUsr.mSelectListBox(ListBox1) & myDateFilter & _
            " And ot.ShopID = pl.ProductLevelID And pd.PayTypeID = pt.typeID " & _
            "And pd.TransactionID = ot.TransactionID " & _
            "And pd.ComputerID = ot.ComputerID Group By pd.PayTypeID,ot.ShopID " & _
            "Order By ot.ShopID"

        Try
            dt = ListDataMember(pStrSQL, oConn)
            If dt.Rows.Count = 0 Then
                DataGrid1.DataSource = dt
                DataGrid1.DataBind()
                Exit Sub
            End If

            For i = 0 To dt.Rows.Count - 1
                dt.Rows(i).Item("PayType") = getUsr.getAHrefPopUp(dt.Rows(i).Item("PayType"), "PayDetail.aspx?ProductLevelID=" & dt.Rows(i).Item("ProductLevelID") & "&PayTypeID=" & dt.Rows(i).Item("PayTypeID"), 450, 500)
                myAmount += dt.Rows(i).Item("Amount")
            Next
            myDr = dt.NewRow
            myDr("ProductLevelName") = "<font color='#FF0000'> " & textTable.Rows(11).Item("TextParamValue") & " </font>"
            myDr("Amount") = Format(myAmount, "##,##0.00")
            dt.Rows.Add(myDr)

            DataGrid1.DataSource = dt
            DataGrid1.DataBind()

        Catch ex As Exception
            DisplayAlert(ex.Message)
        Finally   'Make sure the connection is closed.
            oConn.Close()
        End Try
    End Sub


    Function ChkDate() As String
        ' RadioButton5 is single-date mode; if it is not checked, the start and end boxes are
        ' used.
        If RadioButton5.Checked Then
            ChkDate = ChkDate1()
        Else
            ChkDate = ChkDate2()
        End If
    End Function

    Function ChkDate1() As String
        ' A blank date adds no date condition at all, so the report covers every sale date.
        If txtSelectDate1.Text = "" Then
            Return ""
        ElseIf IsDate(txtSelectDate1.Text) Then
            ' For a parsed date, only sales on exactly that SaleDate match; FormatDate produces
            ' the SQL literal.
            Return " And ot.SaleDate = " & FormatDate(CDate(txtSelectDate1.Text))
        Else
            Return "xxx"
        End If
    End Function

    Function ChkDate2() As String
        ' The result is a clause on ot.SaleDate built from the two range boxes, and callers check
        ' it against the same "xxx" marker as single-date mode.
        Return SelectManyDate(txtSelectDateStart.Text, txtSelectDateEnd.Text, _
            " And ot.SaleDate >= ", " And ot.SaleDate <= ")
    End Function

    Public Sub pageDataGrid(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs)
        ' Paging runs the full query again for the new page index, because the grid keeps no data
        ' between postbacks.
        DataGrid1.CurrentPageIndex = e.NewPageIndex
        mBindData()
    End Sub
End Class
