' Builds a report of prepaid card amount entries per shop. Page_Load opens an ODBC connection and
' loads the page's localized texts by row position. On first load it also fills ListBox1 with
' shops and puts today's date in both date boxes. btnOK_Click and paging both call mBindData,
' which turns the date boxes into a SQL filter through ChkDate and queries card history rows with
' TransactionID 0 for the chosen or sole shop. It then builds a string table with a status,
' bracketed negative amounts and a closing total row for DataGrid1, and a shop ID kept in
' ViewState takes precedence over the list selection.
Imports POSMySQL.POSControl
Imports SYNClass.ClassWeb
Imports System.Data.Odbc
Imports System.Web.UI.WebControls

Public Class PrePaidFill
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents ListBox1 As System.Web.UI.WebControls.ListBox
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label
    Protected WithEvents txtSelectDateStart As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label3 As System.Web.UI.WebControls.Label
    Protected WithEvents txtSelectDateEnd As System.Web.UI.WebControls.TextBox
    Protected WithEvents btnOK As System.Web.UI.WebControls.Button
    Protected WithEvents btnCancel As System.Web.UI.WebControls.Button
    Protected WithEvents DataGrid1 As System.Web.UI.WebControls.DataGrid

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Page_Load replaces this with the connection from EstablishConnection on each request, and
    ''' mBindListBox1, mBindData and Page_Unload all close it.
    ''' </summary>
    Dim oConn As New OdbcConnection
    Dim oMyConn As New CDBUtil
    Dim getUsr As New SYNClass.ClassWeb
    Dim getPageText As New DefaultText
    ''' <summary>
    ''' Filled in Page_Load on every request and read by position later in mBindData for alerts,
    ''' status texts and the total label.
    ''' </summary>
    Dim textTable As New DataTable
    ''' <summary>
    ''' Holds the raw query result of mBindData; mBindListBox1 uses its own local table of the same
    ''' name instead.
    ''' </summary>
    Dim dt As New DataTable

    Sub DisplayAlert(ByVal message As String)
        ' A new Guid key for each call lets several alerts in one request register their own
        ' script blocks, so a later alert is not dropped under a reused key.
        RegisterClientScriptBlock(Guid.NewGuid().ToString(), "<script language=""JavaScript"">" + GetAlertScript(message) + "</script>")
    End Sub

    Function GetAlertScript(ByVal message As String) As String
        ' Backslashes are escaped first so the backslashes added for quotes and line breaks are
        ' not doubled; for example, It's becomes alert('It\'s');.
        Return "alert('" & message.Replace("\", "\\").Replace("'", "\'").Replace(vbCr, "\r").Replace(vbLf, "\n") & "');"
    End Function

    Sub mBindListBox1()

        Dim dt As DataTable
        dt = New DataTable

        pStrSQL = "Select ProductLevelID,ProductlevelName From ProductLevel Where (IsShop = 1 And not(ProductLevelID = 1) And Deleted = 0);"
        Try
            dt = ListDataMember(pStrSQL, oConn)
            ListBox1.Items.Clear()
            ' With no shops the alert is shown and the list stays empty, and the Finally block
            ' still closes the connection.
            If dt.Rows.Count() = 0 Then
                DisplayAlert("Not Found Shop!")
                Exit Sub
            ElseIf dt.Rows.Count() = 1 Then
                ' Storing the sole shop's ID makes mBindData filter by it directly, so the user
                ' never has to select the single list entry.
                ViewState("ProductLevelID") = dt.Rows(0).Item("ProductLevelID")
                ListBox1.DataSource = dt
                ListBox1.DataTextField = "ProductlevelName"
                ListBox1.DataValueField = "ProductLevelID"
                ListBox1.DataBind()
            Else
                ListBox1.DataSource = dt
                ListBox1.DataTextField = "ProductlevelName"
                ListBox1.DataValueField = "ProductLevelID"
                ListBox1.DataBind()
            End If
        Catch ex As Exception
            DisplayAlert(ex.Message)
        Finally
            oConn.Close()
        End Try
    End Sub

    Sub pageDataGrid(ByVal source As Object, ByVal e As DataGridPageChangedEventArgs)
        ' The grid shows a new page only after it is bound again, so the whole report is rebuilt
        ' from the database with the new index.
        DataGrid1.CurrentPageIndex = e.NewPageIndex
        mBindData()
    End Sub

    ''' <summary>
    ''' Returns "" for no date filter, "xxx" for invalid input or an end date alone, and otherwise a
    ''' SQL fragment starting with " And ". IsDate and CDate parse with the current culture.
    ''' </summary>
    Function ChkDate() As String
        ' Catches a reversed range early when both boxes hold dates, before the branches below
        ' look at which boxes are empty.
        If IsDate(txtSelectDateStart.Text) And IsDate(txtSelectDateEnd.Text) Then
            If CDate(txtSelectDateStart.Text) > CDate(txtSelectDateEnd.Text) Then
                Return "xxx"
            End If
        End If

        If txtSelectDateStart.Text = "" And txtSelectDateEnd.Text = "" Then
            Return ""
        ElseIf txtSelectDateStart.Text <> "" And txtSelectDateEnd.Text = "" Then
            ' Start date only: the filter runs from that date to the date plus one day, with both
            ' ends inclusive.
            If IsDate(txtSelectDateStart.Text) = True Then
                Return " And prepaidcardinfo.CreateDate >= " & SYNClass.ClassWeb.FormatDate(CDate(txtSelectDateStart.Text)) & " And prepaidcardinfo.CreateDate <= " & SYNClass.ClassWeb.FormatDate(CDate(txtSelectDateStart.Text).AddDays(1))
            Else
                Return "xxx"
            End If
        ElseIf txtSelectDateStart.Text = txtSelectDateEnd.Text Then '11/11/2007 = 11/11/2007
            ' Both boxes empty was handled above, so equal text here means the same non-empty
            ' value, treated like a single day.
            If IsDate(txtSelectDateStart.Text) = False Then Return "xxx"
            Return " And prepaidcardinfo.CreateDate >= " & SYNClass.ClassWeb.FormatDate(CDate(txtSelectDateStart.Text)) & " And prepaidcardinfo.CreateDate <= " & SYNClass.ClassWeb.FormatDate(CDate(txtSelectDateStart.Text).AddDays(1))
        ElseIf txtSelectDateStart.Text <> "" And txtSelectDateEnd.Text <> "" Then
            If IsDate(txtSelectDateStart.Text) = False Then
                Return "xxx"
            Else
                If IsDate(txtSelectDateEnd.Text) = False Then
                    Return "xxx"
                Else
                    If CDate(txtSelectDateStart.Text) > CDate(txtSelectDateEnd.Text) Then '11/11/2007 >14/11/2007
                        Return "xxx"
                    Else
                        ' The end bound is one day past the end date so rows created during the
                        ' end day itself fall inside the range.
                        Return " And prepaidcardinfo.CreateDate >= " & SYNClass.ClassWeb.FormatDate(CDate(txtSelectDateStart.Text)) & " And prepaidcardinfo.CreateDate <= " & SYNClass.ClassWeb.FormatDate(CDate(txtSelectDateEnd.Text).AddDays(1))
                    End If
                End If
            End If
        Else
            ' An end date with no start date is refused.
            Return "xxx"
        End If
    End Function
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim strBackgroundColor As String = GlobalParam.AdminBGColor
        If strBackgroundColor <> "" Then
            ' Drops the first character and reads the rest as hexadecimal; for example "#336699"
            ' becomes "&H336699", which CInt turns into 3368601.
            strBackgroundColor = "&H" & Right(strBackgroundColor, Len(strBackgroundColor) - 1)
            DataGrid1.HeaderStyle.BackColor = System.Drawing.Color.FromArgb(CInt(strBackgroundColor))
        End If

        oConn = oMyConn.EstablishConnection()

        ' Runs on every request, postbacks included, so textTable is ready before btnOK_Click or
        ' paging reads it in mBindData. Rows are taken by position, so the table needs at least 15
        ' rows.
        textTable = getPageText.GetText(116, Session("LangID"), oConn)
        btnOK.Text = textTable.Rows(0).Item("TextParamValue")
        btnCancel.Text = textTable.Rows(1).Item("TextParamValue")
        Label1.Text = textTable.Rows(2).Item("TextParamValue")
        Label2.Text = textTable.Rows(3).Item("TextParamValue")
        Label3.Text = textTable.Rows(4).Item("TextParamValue")
        ' Column headers reuse text rows; column 0 shares row 2 with Label1.
        DataGrid1.Columns(0).HeaderText = textTable.Rows(2).Item("TextParamValue")
        DataGrid1.Columns(1).HeaderText = textTable.Rows(14).Item("TextParamValue")
        DataGrid1.Columns(2).HeaderText = textTable.Rows(8).Item("TextParamValue")
        DataGrid1.Columns(3).HeaderText = textTable.Rows(9).Item("TextParamValue")
        DataGrid1.Columns(4).HeaderText = textTable.Rows(10).Item("TextParamValue")
        DataGrid1.Columns(5).HeaderText = textTable.Rows(11).Item("TextParamValue")

        ' The shop list and default dates are set only on first load, so a postback keeps the
        ' user's selection and edited dates.
        If Not IsPostBack Then
            ' Dates are written day first without zero padding, and ChkDate parses these boxes
            ' with the current culture.
            txtSelectDateStart.Text = Day(Now()) & "/" & Month(Now()) & "/" & Year(Now())
            txtSelectDateEnd.Text = Day(Now()) & "/" & Month(Now()) & "/" & Year(Now())
            'Binding ListBox1
            mBindListBox1()
        End If
    End Sub

    ' Closes the connection that Page_Load opened, whichever way the request went.
    Private Sub Page_Unload(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Unload
        oConn.Close()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Restarting at page 0 means a new search does not keep a page index left over from paging
        ' an earlier, possibly longer result.
        DataGrid1.CurrentPageIndex = 0
        mBindData()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        'clear ListBox1 and set txtSelectDate = ""
        ListBox1.ClearSelection()
        ' ViewState("ProductLevelID") is left as it is and the grid keeps its last data; with both
        ' boxes empty, the next search has no date filter.
        txtSelectDateStart.Text = ""
        txtSelectDateEnd.Text = ""

    End Sub

    ''' <summary>
    ''' pStrSQL is reused by mBindListBox1 and mBindData, and i is the row counter in mBindData.
    ''' </summary>
    Dim pStrSQL As String
    Dim i As Integer
    Sub mBindData()
        Dim dr As DataRow
        Dim dblTotalAmount As Double
        Dim dtReport As New DataTable
        ' Every report column is a string, so bracketed negative amounts and the markup in the
        ' total row fit alongside plain values.
        dtReport.Columns.Add(New DataColumn("ProductLevelName", Type.GetType("System.String")))
        dtReport.Columns.Add(New DataColumn("Status", Type.GetType("System.String")))
        dtReport.Columns.Add(New DataColumn("MemberCode", Type.GetType("System.String")))
        dtReport.Columns.Add(New DataColumn("CardID", Type.GetType("System.String")))
        dtReport.Columns.Add(New DataColumn("Amount", Type.GetType("System.String")))
        dtReport.Columns.Add(New DataColumn("Membername", Type.GetType("System.String")))
        dtReport.Columns.Add(New DataColumn("CreateDate", Type.GetType("System.String")))

        ' A list selection is required only when no single-shop ID is stored; when one is stored,
        ' the selection is ignored.
        If ViewState("ProductLevelID") Is Nothing Then
            If ListBox1.SelectedIndex = -1 Then
                DisplayAlert(textTable.Rows(6).Item("TextParamValue"))
                Exit Sub
            End If
        End If

        Dim strDate As String
        strDate = ChkDate()
        ' ChkDate's "xxx" marks any rejected date input, and an empty result means no date
        ' condition is appended.
        If strDate = "xxx" Then
            DisplayAlert("Invalid Date!")
            Exit Sub
        End If

        If ViewState("ProductLevelID") Is Nothing Then
            ' Several shops: the IN list comes from getUsr.mSelectListBox for ListBox1.
            pStrSQL = "SELECT productlevel.ProductLevelName,members.MemberCode,prepaidcardinfo.CardID,FORMAT(prepaidcardhistory.Amount,2)as Amount," & _
                "CONCAT(MemberFirstName,' ',MemberLastName)as Membername," & _
                "CONCAT(DAYOFMONTH(prepaidcardinfo.CreateDate),' ',MONTHNAME(prepaidcardinfo.CreateDate),' ',(YEAR(prepaidcardinfo.CreateDate))+543)as CreateDate " & _
                "FROM (((productlevel INNER JOIN prepaidcardinfo ON productlevel.ProductLevelID = prepaidcardinfo.ProductLevelID) INNER JOIN prepaidcardhistory ON prepaidcardinfo.CardID = prepaidcardhistory.CardID AND productlevel.ProductLevelID = prepaidcardhistory.ProductLevelID) LEFT OUTER JOIN members ON prepaidcardinfo.MemberID = members.MemberID) " & _
                "WHERE (prepaidcardhistory.TransactionID = 0) " & _
                strDate & " And prepaidcardhistory.InsertProductLevelID IN " & getUsr.mSelectListBox(ListBox1)
        Else
            ' Single shop: filters on the ID stored by mBindListBox1.
            pStrSQL = "SELECT productlevel.ProductLevelName,members.MemberCode,prepaidcardinfo.CardID,FORMAT(prepaidcardhistory.Amount,2)as Amount," & _
                "CONCAT(MemberFirstName,' ',MemberLastName)as Membername," & _
                "CONCAT(DAYOFMONTH(prepaidcardinfo.CreateDate),' ',MONTHNAME(prepaidcardinfo.CreateDate),' ',(YEAR(prepaidcardinfo.CreateDate))+543)as CreateDate " & _
                "FROM (((productlevel INNER JOIN prepaidcardinfo ON productlevel.ProductLevelID = prepaidcardinfo.ProductLevelID) INNER JOIN prepaidcardhistory ON prepaidcardinfo.CardID = prepaidcardhistory.CardID AND productlevel.ProductLevelID = prepaidcardhistory.ProductLevelID) LEFT OUTER JOIN members ON prepaidcardinfo.MemberID = members.MemberID) " & _
                "WHERE (prepaidcardhistory.TransactionID = 0) " & _
                strDate & " And prepaidcardhistory.InsertProductLevelID = " & ViewState("ProductLevelID")
        End If

        Try
            dt = ListDataMember(pStrSQL, oConn)
            ' An empty result is bound as it is, so no total row appears.
            If dt.Rows.Count() = 0 Then
                DataGrid1.DataSource = dt
                DataGrid1.DataBind()
            Else
                For i = 0 To dt.Rows.Count - 1
                    ' Negative amounts are shown as their absolute value in brackets with the
                    ' status text from row 13, so -250.5 becomes (250.50). Other amounts keep the
                    ' query's FORMAT text and take the status from row 12.
                    If dt.Rows(i).Item("Amount") < 0 Then

                        dr = dtReport.NewRow
                        dr.Item("ProductLevelName") = dt.Rows(i).Item("ProductLevelName")
                        dr.Item("MemberCode") = dt.Rows(i).Item("MemberCode")
                        dr.Item("CardID") = dt.Rows(i).Item("CardID")
                        dr.Item("Membername") = dt.Rows(i).Item("Membername")
                        dr.Item("CreateDate") = dt.Rows(i).Item("CreateDate")
                        dr.Item("Status") = textTable.Rows(13).Item("TextParamValue")

                        dr.Item("Amount") = Format(Math.Abs(CDbl(dt.Rows(i).Item("Amount"))), "(##,##0.00)")

                        dtReport.Rows.Add(dr)
                    Else
                        dr = dtReport.NewRow
                        dr.Item("ProductLevelName") = dt.Rows(i).Item("ProductLevelName")
                        dr.Item("MemberCode") = dt.Rows(i).Item("MemberCode")
                        dr.Item("CardID") = dt.Rows(i).Item("CardID")
                        dr.Item("Amount") = dt.Rows(i).Item("Amount")
                        dr.Item("Membername") = dt.Rows(i).Item("Membername")
                        dr.Item("CreateDate") = dt.Rows(i).Item("CreateDate")
                        dr.Item("Status") = textTable.Rows(12).Item("TextParamValue")
                        dtReport.Rows.Add(dr)
                    End If
                    ' The total adds signed values, so it is a net figure: amounts 100 and -250.5
                    ' give -150.50 in the total row.
                    dblTotalAmount += CDbl(dt.Rows(i).Item("Amount"))
                Next

                ' The closing row fills only MemberCode, with the row 5 text in red, and Amount;
                ' its other cells stay empty.
                dr = dtReport.NewRow
                dr.Item("MemberCode") = "<font color='#FF0000'>" & textTable.Rows(5).Item("TextParamValue") & "</font>"
                dr.Item("Amount") = Format(dblTotalAmount, "##,##0.00")
                dtReport.Rows.Add(dr)

                DataGrid1.DataSource = dtReport
                DataGrid1.DataBind()
            End If
        Catch ex As Exception
            DisplayAlert(ex.Message)
        Finally
            oConn.Close()
        End Try
    End Sub

End Class
