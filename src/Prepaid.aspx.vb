' Lists prepaid cards of pay type 9 with their balances and expiry dates, either all at once or
' filtered by member details typed into search boxes. Page_Load opens one ODBC connection and
' fills every caption from a text table read by row position, and Page_Unload closes that
' connection. btnShow_Click picks the mode from the two radio buttons, btnSubmit1_Click runs the
' filtered search that ChkData builds, and pageDataGrid1 rebuilds the current mode's query on each
' page change. All three pass their SQL to myBindData, which turns each balance into a popup link
' and appends a total row before binding DataGrid1.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data.Odbc
Imports POSMySQL.POSControl

Public Class Prepaid
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Replaced in Page_Load by the connection from oMyConn, then shared by every query made during
    ''' the request.
    ''' </summary>
    Dim oConn As New OdbcConnection
    Dim oMyConn As New CDBUtil
    Dim mDateStart As Date = Nothing
    Dim mDateEnd As Date = Nothing

    ''' <summary>
    ''' Holds the SQL for the current request only; each postback and page change builds it again.
    ''' </summary>
    Dim mString As String
    Dim getUsr As New SYNClass.ClassWeb
    Dim getPageText As New DefaultText
    ''' <summary>
    ''' Rows are read by position, not by key. Row 0 is the total caption used by myBindData, and
    ''' this works because Load runs before the click and paging events.
    ''' </summary>
    Dim textTable As New DataTable

    Protected WithEvents DataGrid2 As System.Web.UI.WebControls.DataGrid
    Protected WithEvents Panel3 As System.Web.UI.WebControls.Panel
    Protected WithEvents DataGrid1 As System.Web.UI.WebControls.DataGrid
    Protected WithEvents Panel1 As System.Web.UI.WebControls.Panel
    Protected WithEvents btnSubmit1 As System.Web.UI.WebControls.Button
    Protected WithEvents txtByCardNo As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtByMemberCode As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label3 As System.Web.UI.WebControls.Label
    Protected WithEvents txtByMobile As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtByPhone As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label
    Protected WithEvents txtByLastName As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtByName As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents Panel2 As System.Web.UI.WebControls.Panel
    Protected WithEvents btnShow As System.Web.UI.WebControls.Button
    Protected WithEvents RadioButton2 As System.Web.UI.WebControls.RadioButton
    Protected WithEvents RadioButton1 As System.Web.UI.WebControls.RadioButton
    Protected WithEvents Label4 As System.Web.UI.WebControls.Label
    Protected WithEvents Label5 As System.Web.UI.WebControls.Label
    Protected WithEvents Label6 As System.Web.UI.WebControls.Label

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
        oConn = oMyConn.EstablishConnection()

        ' Fetches the captions for page 100 in the session's language.
        textTable = getPageText.GetText(100, Session("LangID"), oConn)


        RadioButton1.Text = textTable.Rows(1).Item("TextParamValue")
        RadioButton2.Text = textTable.Rows(2).Item("TextParamValue")
        btnShow.Text = textTable.Rows(2).Item("TextParamValue") ' search

        Label1.Text = textTable.Rows(3).Item("TextParamValue") 'firstname
        Label2.Text = textTable.Rows(4).Item("TextParamValue") 'mobile
        Label3.Text = textTable.Rows(5).Item("TextParamValue") 'phone
        Label4.Text = textTable.Rows(6).Item("TextParamValue") 'lastname
        Label5.Text = textTable.Rows(7).Item("TextParamValue") 'code
        Label6.Text = textTable.Rows(8).Item("TextParamValue") 'card no

        DataGrid1.Columns(0).HeaderText = textTable.Rows(5).Item("TextParamValue") ' phone
        DataGrid1.Columns(1).HeaderText = textTable.Rows(8).Item("TextParamValue") ' card no
        DataGrid1.Columns(2).HeaderText = textTable.Rows(3).Item("TextParamValue") ' name
        DataGrid1.Columns(3).HeaderText = textTable.Rows(4).Item("TextParamValue") 'mobile
        DataGrid1.Columns(4).HeaderText = textTable.Rows(7).Item("TextParamValue") ' code 

        DataGrid1.Columns(5).HeaderText = textTable.Rows(9).Item("TextParamValue") 'amount
        DataGrid1.Columns(6).HeaderText = textTable.Rows(10).Item("TextParamValue") 'exp date
        btnSubmit1.Text = textTable.Rows(17).Item("TextParamValue") 'search
        ' The panels are reset on every request, postbacks included. Load runs before the click
        ' and paging handlers, and those handlers show Panel1 again, so the grid appears only on
        ' requests that bind new data.
        Panel1.Visible = False
        Panel2.Visible = True
        Panel3.Visible = False
        ' Add Background 
        Dim BgColor As String

        BgColor = GlobalParam.AdminBGColor

        If BgColor <> "" Then
            ' A value such as "#336699" becomes "&H336699", which CInt reads as the hex number
            ' 3368601.
            BgColor = "&H" & Mid(BgColor, 2)
            DataGrid1.HeaderStyle.BackColor = System.Drawing.Color.FromArgb(CInt(BgColor))
        End If

    End Sub

    ' Closes the connection that Page_Load opened, whichever way the request went.
    Private Sub Page_Unload(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Unload
        oConn.Close()
    End Sub

    Private Sub btnShow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShow.Click
        ' A new result set may have fewer pages than the old one, so paging starts again from the
        ' first page.
        DataGrid1.CurrentPageIndex = 0
        ' List-all mode: the search boxes are disabled, and every card of pay type 9 is shown.
        If RadioButton1.Checked = True Then
            DisableTextBox()
            Panel1.Visible = True

            ' The first half joins each card to its member row. MemberID 0 is excluded here, and
            ' the UNION's second half picks it up.
            mString = "Select CardID, PayTypeID, CardNo, FORMAT(CurrentAmountMoney,2) as CurrentAmountMoney, " & _
                        "DATE_FORMAT(ExpireDate,'%d %b %Y')" & _
                        "as ExpireDate, pf.MemberID, " & _
                        " CONCAT(m.MemberFirstName, ' ', m.MemberLastName) as FirstName, m.MemberTelephone, m.MemberMobile, " & _
                        " m.MemberCode From PrepaidCardInfo pf, Members m Where pf.Deleted = 0 AND pf.MemberID = m.MemberID" & _
                        " AND pf.MemberID <> 0 AND PayTypeID = 9 "

            ' Cards with MemberID 0 or below get fixed placeholder values. The columns must match
            ' the first SELECT in count and order for the UNION to run, and the ORDER BY sorts the
            ' whole union, so "NoMember" rows sort among the real names.
            mString = mString & " UNION Select CardID, PayTypeID, CardNo, FORMAT(CurrentAmountMoney,2) as CurrentAmountMoney, " & _
                        "'' as ExpireDate, 'xxx' as MemberID, " & _
                        " CONCAT('NoMember', ' ', ' ') as FirstName, 'xxx' as MemberTelephone,'xxx' as MemberMobile,'xxx' as MemberCode " & _
                        " From PrepaidCardInfo " & _
                        " Where Deleted = 0 AND MemberID <= 0 AND PayTypeID = 9 " & _
                        " Order by FirstName, " & _
                        " CardNo "

            myBindData(mString)
        Else
            ' Search mode only unlocks the boxes here; no query runs until btnSubmit1 is clicked.
            EnableTextBox()
        End If


    End Sub

    ''' <summary>
    ''' Loads pStrSQL into a table, rewrites each balance as a link to CardDetail2.aspx for that
    ''' card, and appends one total row before binding DataGrid1.
    ''' </summary>
    Sub myBindData(ByVal pStrSQL As String)

        Try
            Dim vDT As DataTable
            vDT = getUsr.ListDataMember(pStrSQL, oConn)

            Dim i As Integer
            Dim myRows As DataRow
            Dim dblTotalAmount As Double
            ' An empty result is bound as it is, so no total row is added.
            If (vDT.Rows.Count() = 0) Then
                DataGrid1.DataSource = vDT
                DataGrid1.DataBind()
                Exit Sub
            End If
            For i = 0 To vDT.Rows.Count() - 1
                ' The amount is summed before the next line replaces it with link markup. Swapping
                ' the two lines would make the sum read HTML instead of a number.
                dblTotalAmount += vDT.Rows(i).Item("CurrentAmountMoney")
                ' For rows without a member, MemberID is the placeholder "xxx", and the link
                ' passes it on as it is.
                vDT.Rows(i).Item("CurrentAmountMoney") = getUsr.getAHrefPopUp(vDT.Rows(i).Item("CurrentAmountMoney"), "CardDetail2.aspx?CardID=" & vDT.Rows(i).Item("CardID") & "&MemberID=" & vDT.Rows(i).Item("MemberID"), 750, 600)
            Next
            If (vDT.Rows.Count() <> 0) Then
                myRows = vDT.NewRow
                ' Only CardNo and CurrentAmountMoney are filled, so the other columns stay empty.
                ' The total covers every returned row, not just the visible page, and as the last
                ' row it shows at the end of the last page.
                myRows.Item("CardNo") = "<font color='#FF0000'>" & textTable.Rows(0).Item("TextParamValue") & "</font>"
                ' A total of 1234.5 is shown as "1,234.50".
                myRows.Item("CurrentAmountMoney") = Format(dblTotalAmount, "##,##0.00")
                vDT.Rows.Add(myRows)
                DataGrid1.DataSource = vDT
                DataGrid1.DataBind()
            Else
                DataGrid1.DataSource = vDT
                DataGrid1.DataBind()
            End If
        Catch ex As Exception
            ' Any failure in the query or the binding reaches the user as a browser alert instead
            ' of an error page.
            DisplayAlert(ex.Message)
        End Try

    End Sub

    Private Function SqlText(ByVal value As String) As String
        ' Prepares text for a single-quoted MySQL literal, so "O'Brien" becomes "O''Brien" and
        ' each backslash is doubled.
        Return value.Replace("\", "\\").Replace("'", "''")
    End Function

    ''' <summary>
    ''' Builds the search query. Unlike list-all mode it has no UNION, so cards without a member
    ''' never appear in search results, and it has no ORDER BY.
    ''' </summary>
    Function ChkData() As String
        Panel1.Visible = True

        Dim mStrSQL As String = "Select CardID, PayTypeID, CardNo, FORMAT(CurrentAmountMoney,2) as CurrentAmountMoney, " & _
                    "DATE_FORMAT(ExpireDate,'%d %b %Y')" & _
                    "as ExpireDate, pf.MemberID,  " & _
                    " CONCAT(MemberFirstName, ' ', MemberLastName) as FirstName, m.MemberTelephone, m.MemberMobile, " & _
                    " m.MemberCode From PrepaidCardInfo pf, Members m Where pf.Deleted = 0 AND pf.MemberID = m.MemberID" & _
                    " AND pf.MemberID <> 0 AND PayTypeID = 9 "


        Dim mTemp1 As String

        ' Each non-empty box adds a prefix match joined with AND. Name "Jo" with card "12" adds
        ' MemberFirstName Like 'Jo%' And pf.CardNo Like '12%'. A % or _ typed by the user still
        ' acts as a LIKE wildcard.
        If txtByName.Text <> "" Then
            mTemp1 = " And MemberFirstName Like '" & SqlText(txtByName.Text) & "%'"
            mStrSQL += mTemp1
        End If
        If txtByLastName.Text <> "" Then
            mTemp1 = " And MemberLastName Like '" & SqlText(txtByLastName.Text) & "%'"
            mStrSQL += mTemp1
        End If
        If txtByPhone.Text <> "" Then
            mTemp1 = " And m.MemberTelephone Like '" & SqlText(txtByPhone.Text) & "%'"
            mStrSQL += mTemp1
        End If
        If txtByMobile.Text <> "" Then
            mTemp1 = " And  m.MemberMobile Like '" & SqlText(txtByMobile.Text) & "%'"
            mStrSQL += mTemp1
        End If
        If txtByMemberCode.Text <> "" Then
            mTemp1 = " And m.MemberCode Like '" & SqlText(txtByMemberCode.Text) & "%'"
            mStrSQL += mTemp1
        End If
        If txtByCardNo.Text <> "" Then
            mTemp1 = " And pf.CardNo Like '" & SqlText(txtByCardNo.Text) & "%'"
            mStrSQL += mTemp1
        End If


        Return mStrSQL

    End Function

    ''' <summary>
    ''' Used in list-all mode so the search fields and their button cannot be used while every card
    ''' is listed.
    ''' </summary>
    Sub DisableTextBox()
        txtByName.Enabled = False
        txtByLastName.Enabled = False
        txtByPhone.Enabled = False
        txtByMobile.Enabled = False
        txtByMemberCode.Enabled = False
        txtByCardNo.Enabled = False
        btnSubmit1.Enabled = False

    End Sub

    ''' <summary>
    ''' Re-enables the search fields when search mode is chosen; btnShow_Click calls it.
    ''' </summary>
    Sub EnableTextBox()
        txtByName.Enabled = True
        txtByLastName.Enabled = True
        txtByPhone.Enabled = True
        txtByMobile.Enabled = True
        txtByMemberCode.Enabled = True
        txtByCardNo.Enabled = True
        btnSubmit1.Enabled = True
    End Sub

    ''' <summary>
    ''' The grid's data is not kept between requests, so each page change runs the query for the
    ''' current mode again from scratch. When RadioButton2 is unchecked, the list-all query is used,
    ''' the same one btnShow_Click builds.
    ''' </summary>
    Sub pageDataGrid1(ByVal source As Object, ByVal e As DataGridPageChangedEventArgs)
        DataGrid1.CurrentPageIndex = e.NewPageIndex

        If RadioButton2.Checked = True Then
            ' The filter comes from the boxes as they are now, so text edited since the last
            ' search changes which rows are paged.
            mString = ChkData()
            myBindData(mString)
        Else
            Panel1.Visible = True
            mString = "Select CardID, PayTypeID, CardNo, FORMAT(CurrentAmountMoney,2) as CurrentAmountMoney, " & _
                        "DATE_FORMAT(ExpireDate,'%d %b %Y')" & _
                        "as ExpireDate, pf.MemberID, " & _
                        " CONCAT(m.MemberFirstName, ' ', m.MemberLastName) as FirstName, m.MemberTelephone, m.MemberMobile, " & _
                        " m.MemberCode From PrepaidCardInfo pf, Members m Where pf.Deleted = 0 AND pf.MemberID = m.MemberID" & _
                        " AND pf.MemberID <> 0 AND PayTypeID = 9 "

            mString = mString & " UNION Select CardID, PayTypeID, CardNo, FORMAT(CurrentAmountMoney,2) as CurrentAmountMoney, " & _
                        "'' as ExpireDate, 'xxx' as MemberID, " & _
                        " CONCAT('NoMember', ' ', ' ') as FirstName, 'xxx' as MemberTelephone,'xxx' as MemberMobile,'xxx' as MemberCode " & _
                        " From PrepaidCardInfo " & _
                        " Where Deleted = 0 AND MemberID <= 0 AND PayTypeID = 9 " & _
                        " Order by FirstName, " & _
                        " CardNo "

            myBindData(mString)

        End If
    End Sub

    Public Sub DisplayAlert(ByVal message As String)
        ' A new Guid key on each call keeps two alerts in one request from colliding, because a
        ' block registered under a key that is already used is ignored.
        RegisterClientScriptBlock(Guid.NewGuid().ToString(), _
          "<script language=""JavaScript"">" + GetAlertScript(message) + "</script>")
    End Sub
    Public Function GetAlertScript(ByVal message As String) As String
        ' Backslashes, single quotes and line breaks are escaped, so the message fits inside the quoted
        ' JavaScript string.
        Return "alert('" + message.Replace("\", "\\").Replace("'", "\'").Replace(vbCr, "\r").Replace(vbLf, "\n") + "');"
    End Function

    Public Sub DisplayPopup(ByVal url As String, ByVal options As String)
        ' Registered as a startup script, so it runs after the rendered form has loaded in the
        ' browser.
        RegisterStartupScript(Guid.NewGuid().ToString(), _
         "<script language=""JavaScript"">" + GetPopupScript(url, options) + _
         "</script>")
    End Sub
    Public Function GetPopupScript(ByVal url As String, ByVal options As String) As String
        ' The url and options are inserted unchanged inside double-quoted JavaScript strings, so
        ' neither may contain a double quote.
        Return "var w = window.open(""" + url + """, null, """ + options + """);"
    End Function


    Private Sub btnSubmit1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSubmit1.Click
        ' In list-all mode this button is disabled, and the check also stops a search from running
        ' in that mode.
        If RadioButton2.Checked = True Then
            DataGrid1.CurrentPageIndex = 0
            mString = ChkData()
            myBindData(mString)
        End If
    End Sub
End Class
