#Region "Import Class"
Imports System.Data.Odbc
Imports POSMySQL.POSControl
Imports SYNClass
#End Region 

#Region "Namespace"
#End Region 

''' <summary>
''' Lists smart cards with their member details and remaining balance in a paged grid, either all
''' cards or only those matching prefix searches on member fields. Page_Load opens the ODBC
''' connection and loads the language texts for every control on each request, and Page_Unload
''' closes that connection. The Select button either runs the show-all query or unlocks the search
''' boxes, and the Show button builds a filtered query from those boxes. Both hand their SQL to
''' myBindData, which turns each balance into a pop-up link before binding. Paging reruns whichever
''' query the checked radio button implies.
''' </summary>
Public Class SmartCard
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "


    ''' <summary>
    ''' Opened by Page_Load and closed by Page_Unload, so it is open for every handler that runs
    ''' between them; myBindData queries through it.
    ''' </summary>
    Dim oConn As New OdbcConnection
    Dim oMyConn As New CDBUtil
    Dim getUsr As New ClassWeb
    Dim getPageText As New DefaultText
    ''' <summary>
    ''' Language texts for text set 108 in the session's language. Page_Load reads it by row
    ''' position up to row 23, so the set must have at least 24 rows in that order.
    ''' </summary>
    Dim textTable As New DataTable
    Dim dt As New DataTable
    ''' <summary>
    ''' Holds the SQL for the current request only, since a new page object serves each request;
    ''' ChkData and ShowAllSql declare their own local of the same name.
    ''' </summary>
    Dim mString As String

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

#Region "Alert and Message Online"
    Sub DisplayAlert(ByVal message As String)
        ' A fresh GUID as the key keeps a second alert in the same request from being dropped as a
        ' duplicate key registration.
        RegisterClientScriptBlock(System.Guid.NewGuid().ToString(), "<script language=""JavaScript"">" + GetAlertScript(message) + "</script>")
    End Sub

    Function GetAlertScript(ByVal message As String) As String
        ' Backslashes are doubled before the other replacements add their own, so a message like
        ' it's becomes alert('it\'s'). Without this escaping, a quote in an exception message
        ' would break the script.
        Return "alert('" + message.Replace("\", "\\").Replace("'", "\'").Replace(vbCr, "\r").Replace(vbLf, "\n") + "');"
    End Function
#End Region 

    ''' <summary>
    ''' Locks the search boxes, their labels and Show while show-all mode is chosen; EnableTextBox
    ''' undoes exactly the same set.
    ''' </summary>
    Sub DisableTextBox()
        txtByName.Enabled = False
        txtByLastName.Enabled = False
        txtByPhone.Enabled = False
        txtByMobile.Enabled = False
        txtByMemberCode.Enabled = False
        txtByCardNo.Enabled = False

        '*** Disable btn
        btnShow.Enabled = False

        '*** disable lbl
        Label1.Enabled = False
        Label2.Enabled = False
        Label3.Enabled = False
        Label4.Enabled = False
        Label5.Enabled = False
        Label6.Enabled = False
    End Sub

    Sub EnableTextBox()
        txtByName.Enabled = True
        txtByLastName.Enabled = True
        txtByPhone.Enabled = True
        txtByMobile.Enabled = True
        txtByMemberCode.Enabled = True
        txtByCardNo.Enabled = True

        '*** Enable btn
        btnShow.Enabled = True

        '*** Enable lbl
        Label1.Enabled = True
        Label2.Enabled = True
        Label3.Enabled = True
        Label4.Enabled = True
        Label5.Enabled = True
        Label6.Enabled = True
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim pnlColor As String = GlobalParam.AdminBGColor
        If pnlColor <> "" Then
            ' Drops the first character and prefixes &H so CInt parses the rest as hex, e.g.
            ' #336699 becomes &H336699, that is 3368601.
            pnlColor = "&H" + Mid(pnlColor, 2)
            Me.DataGrid1.HeaderStyle.BackColor = System.Drawing.Color.FromArgb(CInt(pnlColor))
        End If

        'Check for open connection
        oConn = oMyConn.EstablishConnection()
        ' The texts come from the database on every request, including postbacks, so the control
        ' captions follow the session language.
        textTable = getPageText.GetText(108, Session("LangID"), oConn)

        RadioButton1.Text = textTable.Rows(1).Item("TextParamValue")
        RadioButton2.Text = textTable.Rows(2).Item("TextParamValue")
        ' The Select button reuses row 2, the same text as the second radio button.
        btnSelect.Text = textTable.Rows(2).Item("TextParamValue")


        Label1.Text = textTable.Rows(3).Item("TextParamValue")
        Label2.Text = textTable.Rows(4).Item("TextParamValue")
        Label3.Text = textTable.Rows(5).Item("TextParamValue")
        Label4.Text = textTable.Rows(6).Item("TextParamValue")
        Label5.Text = textTable.Rows(7).Item("TextParamValue")
        Label6.Text = textTable.Rows(8).Item("TextParamValue")

        ' The grid headers reuse the label texts: column 0 shares row 5 with Label3, column 1 row
        ' 8 with Label6, column 2 row 3 with Label1, column 3 row 4 with Label2 and column 4 row 7
        ' with Label5.
        DataGrid1.Columns(0).HeaderText = textTable.Rows(5).Item("TextParamValue")
        DataGrid1.Columns(1).HeaderText = textTable.Rows(8).Item("TextParamValue")
        DataGrid1.Columns(2).HeaderText = textTable.Rows(3).Item("TextParamValue")
        DataGrid1.Columns(3).HeaderText = textTable.Rows(4).Item("TextParamValue")
        DataGrid1.Columns(4).HeaderText = textTable.Rows(7).Item("TextParamValue")
        DataGrid1.Columns(5).HeaderText = textTable.Rows(9).Item("TextParamValue")
        DataGrid1.Columns(6).HeaderText = textTable.Rows(23).Item("TextParamValue")
        DataGrid1.Columns(7).HeaderText = textTable.Rows(10).Item("TextParamValue")

        '**get back lang   
        'Option Show 
        btnShow.Text = textTable.Rows(17).Item("TextParamValue")
    End Sub

    ' Closes the connection that Page_Load opened, whichever way the request went.
    Private Sub Page_Unload(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Unload
        oConn.Close()
    End Sub

#Region "Select Radio"
    Private Sub btnSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelect.Click
        ' Resetting to page 0 keeps an index left over from an earlier, longer result from
        ' pointing past the new result's last page.
        DataGrid1.CurrentPageIndex = 0
        '------------------ Disalbe Command text box ------------------'
        If RadioButton1.Checked = True Then 'Show All
            DisableTextBox()
            Panel1.Visible = True

            mString = ShowAllSql()
            myBindData(mString)

        Else 'Not select Radio
            ' Any other choice only unlocks the search boxes; nothing is queried until Show is
            ' pressed.
            EnableTextBox()
        End If
    End Sub
#End Region 
    Private Sub btnShow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShow.Click
        DataGrid1.CurrentPageIndex = 0
        ' ChkData also makes Panel1 visible, so a search shows both panels.
        mString = ChkData()

        Panel2.Visible = True
        myBindData(mString)
    End Sub
#Region "Bind DataGrid1"

    Function SqlText(ByVal value As String) As String
        If value Is Nothing Then Return ""
        ' Doubles backslashes first, then quotes, so O'Brien becomes O''Brien inside the quoted
        ' literal. The characters % and _ are left as typed and keep their LIKE meaning.
        Return value.Replace("\", "\\").Replace("'", "''")
    End Function

    Function ChkData() As String
        Dim mStr As String
        Dim mString As String

        Panel1.Visible = True

        ' Joins each card to its member by MemberID and left-joins every history row of the same
        ' card and product level, so SUM(c.Amount) can total them per card. Cards with MemberID 0
        ' are excluded here.
        mString = "Select pf.CardID, FORMAT(CurrentAmountMoney,2) as CurrentAmountMoney, DATE_FORMAT(ExpireDate,'%d %b %Y')as ExpireDate" &
                  ", pf.MemberID, CONCAT(MemberFirstName, ' ', MemberLastName) as FirstName, m.MemberTelephone, m.MemberMobile,m.MemberCode" &
                  " , FORMAT(SUM(c.Amount),2) As RemainingAmount From (SmartCardInfo  pf, Members m) left outer join SmartCardHistory c on pf.CardID=c.CardID" &
                  " AND pf.ProductLevelID=c.ProductLevelID Where(pf.Deleted = 0 And pf.MemberID = m.MemberID And pf.MemberID <> 0)"

        'Get Txt Command
        'Search by Name----------------- 
        If Me.txtByName.Text <> "" Then
            ' Each filled box adds a starts-with condition joined by And, so name Jo and phone 08
            ' give MemberFirstName Like 'Jo%' And m.MemberTelephone Like '08%'. Empty boxes add
            ' nothing, and with all boxes empty every member card is listed.
            mStr = " And MemberFirstName Like '" & SqlText(txtByName.Text) & "%'"
            mString = mString & mStr
        End If

        'Search by LastName-----------------
        If Me.txtByLastName.Text <> "" Then
            mStr = " And MemberLastName Like '" & SqlText(txtByLastName.Text) & "%'"
            mString = mString & mStr
        End If

        'Search by Telephone-----------------
        If Me.txtByPhone.Text <> "" Then
            mStr = " And m.MemberTelephone Like '" & SqlText(txtByPhone.Text) & "%'"
            mString = mString & mStr
        End If

        'Search by Mobile-----------------
        If Me.txtByMobile.Text <> "" Then
            mStr = " And  m.MemberMobile Like '" & SqlText(txtByMobile.Text) & "%'"
            mString = mString & mStr
        End If

        'Search by MemberCode-----------------
        If Me.txtByMemberCode.Text <> "" Then
            mStr = " And m.MemberCode Like '" & SqlText(txtByMemberCode.Text) & "%'"
            mString = mString & mStr
        End If

        'Search by Card No-----------------
        If Me.txtByCardNo.Text <> "" Then
            mStr = " And pf.CardID Like '" & SqlText(txtByCardNo.Text) & "%'"
            mString = mString & mStr
        End If


        ' The grouping has to follow every Where condition, which is why it is appended only after
        ' all filters.
        ChkData = mString & " Group By pf.CardID; "
    End Function

#End Region

#Region "Bind data"
    Sub myBindData(ByVal pStrSQL As String)
        Dim mdt As New DataTable
        Dim intj As Integer

        Try
            ' Any failure while querying or building the links is caught below and shown as an
            ' alert with the exception's message.
            mdt = ClassWeb.ListDataMember(pStrSQL, oConn)

            ' On an empty result the grid is not rebound and the method returns after the alert.
            If mdt.Rows.Count = 0 Then
                DisplayAlert("Data No Found!")
                Exit Sub
            End If

            For intj = 0 To mdt.Rows.Count - 1
                ' Replaces the formatted balance with the text from getAHrefPopUp, pointing at
                ' CardDetail.aspx for that card and member, with 750 and 600 as the last
                ' arguments. For cards without a member, the MemberID in the link is the 'xxx'
                ' placeholder from ShowAllSql.
                mdt.Rows(intj).Item("RemainingAmount") = getUsr.getAHrefPopUp(mdt.Rows(intj).Item("RemainingAmount"), "CardDetail.aspx?CardID=" & mdt.Rows(intj).Item("CardID") & "&MemberID=" & mdt.Rows(intj).Item("MemberID"), 750, 600)
            Next

            If mdt.Rows.Count = 0 Then

                DataGrid1.DataSource = mdt
                DataGrid1.DataBind()
            Else
                DataGrid1.DataSource = mdt
                DataGrid1.DataBind()
            End If
        Catch ex As Exception
            DisplayAlert(ex.Message)

        End Try
    End Sub
#End Region

#Region "DataGrid Page Changed"
    Sub pageDataGrid1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs)

        ' The query is rebuilt from the current radio choice and search boxes and run again, so
        ' the new page index is applied to fresh results.
        DataGrid1.CurrentPageIndex = e.NewPageIndex
        ' Anything other than RadioButton2 being checked falls to the show-all query.
        If RadioButton2.Checked = True Then
            mString = ChkData()
            myBindData(mString)
        Else
            Panel1.Visible = True
            mString = ShowAllSql()

            myBindData(mString)
        End If
    End Sub

    ' "Show all", on every page of the grid: the member cards, then the cards with no member (MemberID 0 or less),
    ' each once with its own remaining amount.
    Function ShowAllSql() As String
        Dim mString As String
        mString = "Select pf.CardID,  FORMAT(CurrentAmountMoney,2) as CurrentAmountMoney, DATE_FORMAT(ExpireDate,'%d %b %Y')as ExpireDate" &
                  ", pf.MemberID, CONCAT(m.MemberFirstName, ' ', m.MemberLastName) as FirstName, m.MemberTelephone, m.MemberMobile" &
                  ", m.MemberCode, FORMAT(SUM(c.Amount),2) As RemainingAmount From (SmartCardInfo  pf, Members m) left outer join" &
                  " SmartCardHistory c on pf.CardID=c.CardID AND pf.ProductLevelID=c.ProductLevelID Where(pf.Deleted = 0 And pf.MemberID = m.MemberID" &
                  " And pf.MemberID <> 0) Group By pf.CardID"

        ' The second half lists cards whose MemberID is 0 or less, without the Members table. It
        ' fills the member columns with 'xxx', an empty expiry date and NoMember as the name so
        ' its columns line up with the first half. UNION also drops rows that are identical in
        ' every column.
        mString = mString & " UNION Select pf.CardID, FORMAT(CurrentAmountMoney,2) as CurrentAmountMoney, '' as ExpireDate" &
                  ", 'xxx' as MemberID,CONCAT('NoMember', ' ', ' ') as FirstName, 'xxx' as MemberTelephone,'xxx' as MemberMobile,'xxx' as MemberCode, FORMAT(SUM(c.Amount),2) As RemainingAmount From SmartCardInfo  pf left outer join SmartCardHistory c on pf.CardID=c.CardID" &
                  " AND pf.ProductLevelID=c.ProductLevelID Where(pf.Deleted = 0 And pf.MemberID <= 0) Group By pf.CardID"
        Return mString
    End Function

#End Region
End Class
