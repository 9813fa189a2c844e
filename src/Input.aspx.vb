#Region " Imports "

Imports System
Imports System.Data
Imports System.Math
Imports System.Data.SqlClient
Imports System.Drawing
Imports System.Web
Imports System.Web.Mail
Imports POSMySQL
Imports SYNClass
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.DateAndTime
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Data.Odbc
#End Region

''' <summary>
''' Renders a page for booking member appointments: staff look up a member by name, telephone or
''' member code, the matching member fills the form, and the appointment is saved as one row.
''' Page_Load runs before the click handlers, opening oConn and loading textTable with captions for
''' text id 115 in the session language. The lookups store the chosen member's id in
''' ViewState("MemberID"), which btnSave_Click writes into the appointment. Every query method
''' closes oConn in its Finally block, and Page_Unload closes it again at the end of the request.
''' btnSave_Click reads its alert messages from textTable by row position, so the order of those
''' text rows matters.
''' </summary>
Public Class input
    Inherits System.Web.UI.Page
#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

#End Region

    Protected WithEvents DataGrid1 As System.Web.UI.WebControls.DataGrid
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents ImageButton1 As System.Web.UI.WebControls.ImageButton
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label
    Protected WithEvents Label3 As System.Web.UI.WebControls.Label
    Protected WithEvents Label4 As System.Web.UI.WebControls.Label
    Protected WithEvents Label5 As System.Web.UI.WebControls.Label
    Protected WithEvents Label6 As System.Web.UI.WebControls.Label
    Protected WithEvents txtSelectDate As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label7 As System.Web.UI.WebControls.Label
    Protected WithEvents Label8 As System.Web.UI.WebControls.Label
    Protected WithEvents Panel1 As System.Web.UI.WebControls.Panel
    Protected WithEvents Panel2 As System.Web.UI.WebControls.Panel
    Protected WithEvents DataGrid2 As System.Web.UI.WebControls.DataGrid
    Protected WithEvents btnSearch As System.Web.UI.WebControls.Button
    Protected WithEvents btnSave As System.Web.UI.WebControls.Button
    Protected WithEvents DropDownList1 As System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtCode As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtName As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtLast As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtTel As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtReTel As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtTime As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNote As System.Web.UI.WebControls.TextBox

    ''' <summary>
    ''' Page_Load replaces this with the connection from EstablishConnection, so every handler works
    ''' on that connection rather than the one created here.
    ''' </summary>
    Dim oConn As New OdbcConnection  'new Odbc Connection
    Dim oMyConn As New POSControl.CDBUtil       'CDBUtil  Class
    Dim getUsr As New ClassWeb         'ClassWeb  Class
    Dim getPageText As New POSControl.DefaultText
    ''' <summary>
    ''' Rows are read by position: 0, 1, 5 to 12 and 20 to 22 are captions, while 13 to 17 and 24
    ''' are validation messages, so adding or reordering text rows for id 115 shifts every caption.
    ''' </summary>
    Dim textTable As New DataTable
    ''' <summary>
    ''' Holds the result of the most recent member query in this request, and the one-row branches
    ''' read the member's fields from it.
    ''' </summary>
    Dim dt As New DataTable
    Dim pStrSQL As String

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) _
     Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' Each call registers its script under a fresh GUID key, so several alerts raised in one
    ''' request all render instead of being dropped as duplicate keys.
    ''' </summary>
    Public Sub DisplayAlert(ByVal message As String)
        Page.RegisterClientScriptBlock(Guid.NewGuid().ToString(), "<script language=""JavaScript"">" + GetAlertScript(message) + "</script>")
    End Sub

    ''' <summary>
    ''' Backslashes are escaped first so the backslashes added for quotes are not doubled again; for
    ''' example It's becomes alert('It\'s'); and line breaks become \r and \n so the JavaScript
    ''' string stays on one line.
    ''' </summary>
    Public Function GetAlertScript(ByVal message As String) As String
        Return "alert('" + message.Replace("\", "\\").Replace("'", "\'").Replace(vbCr, "\r").Replace(vbLf, "\n") + "');"
    End Function

    ''' <summary>
    ''' Doubles single quotes and backslashes so user text can sit inside a single-quoted SQL
    ''' literal; O'Neil becomes O''Neil, and Nothing is returned unchanged.
    ''' </summary>
    Private Function SqlText(ByVal value As String) As String
        If value Is Nothing Then Return value
        Return value.Replace("\", "\\").Replace("'", "''")
    End Function

    ''' <summary>
    ''' The query returns Link as only an opening anchor tag, and this appends the HTML-encoded full
    ''' name and a closing tag; for example a Link for member 7 plus John and Smith becomes the
    ''' anchor text John Smith followed by &lt;/a&gt;. If the link or either name is null, the whole
    ''' Link is set to null.
    ''' </summary>
    Private Sub AddMemberLinkText(ByVal table As DataTable)
        Dim row As DataRow
        For Each row In table.Rows
            If IsDBNull(row("Link")) OrElse IsDBNull(row("MemberFirstName")) OrElse IsDBNull(row("MemberLastName")) Then
                row("Link") = DBNull.Value
            Else
                row("Link") = CStr(row("Link")) & HttpUtility.HtmlEncode(CStr(row("MemberFirstName")) & " " & CStr(row("MemberLastName"))) & "</a>"
            End If
        Next
    End Sub

    ''' <summary>
    ''' Runs on every request, postbacks included, so the connection and captions are set up again
    ''' before any click handler uses them.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        oConn = oMyConn.EstablishConnection
        ' If the session holds no LangID, CInt(Nothing) gives 0 and that language id is requested.
        textTable = getPageText.GetText(115, CInt(Session("LangID")), oConn)
        btnSearch.Text = textTable.Rows(0)("TextParamValue")
        btnSave.Text = textTable.Rows(1)("TextParamValue")
        Label1.Text = textTable.Rows(5)("TextParamValue")
        Label2.Text = textTable.Rows(6)("TextParamValue")
        Label3.Text = textTable.Rows(7)("TextParamValue")
        Label4.Text = textTable.Rows(8)("TextParamValue")
        Label5.Text = textTable.Rows(9)("TextParamValue")
        Label6.Text = textTable.Rows(10)("TextParamValue")
        Label7.Text = textTable.Rows(11)("TextParamValue")
        Label8.Text = textTable.Rows(12)("TextParamValue")
        DataGrid2.Columns(0).HeaderText = textTable.Rows(20)("TextParamValue")
        DataGrid2.Columns(1).HeaderText = textTable.Rows(21)("TextParamValue")
        DataGrid2.Columns(2).HeaderText = textTable.Rows(22)("TextParamValue")

        ' A colour such as #336699 loses its first character through Mid, becomes &H336699, and
        ' CInt parses that hex literal to 3368601 for Color.FromArgb. An empty setting leaves the
        ' grid styles untouched.
        Dim pStrBGColor As String = GlobalParam.AdminBGColor
        If pStrBGColor <> "" Then
            pStrBGColor = "&H" & Mid(pStrBGColor, 2)
            DataGrid1.HeaderStyle.BackColor = Color.FromArgb(CInt(pStrBGColor))
            DataGrid1.FooterStyle.BackColor = Color.FromArgb(CInt(pStrBGColor))
            DataGrid2.HeaderStyle.BackColor = Color.FromArgb(CInt(pStrBGColor))
            DataGrid2.FooterStyle.BackColor = Color.FromArgb(CInt(pStrBGColor))
        End If

        ' Only a first, non-postback request that carries a MemberID, as the result links produce,
        ' loads that member into the form.
        If Not IsPostBack And Request.QueryString("MemberID") <> "" Then
            mBindDataQueryString()
        End If


        ' The dropdown is filled only once; on postbacks its items come back from view state, and
        ' filling it again would duplicate them.
        If Not IsPostBack Then
            PrepareTime()
        End If
    End Sub

    ' Closes the connection that Page_Load opened, whichever way the request went.
    Private Sub Page_Unload(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Unload
        oConn.Close()
    End Sub

#Region "GridSearch"
    ''' <summary>
    ''' Lists every row of Members, deleted ones included, into DataGrid1 with the same link column
    ''' that AddMemberLinkText finishes.
    ''' </summary>
    Sub mSearchData()
        pStrSQL = "Select MemberCode,MemberFirstName,MemberLastName,Concat(MemberFirstName,' ',MemberLastName)as MemberName,MemberTelephone,Concat('<A HREF=\'Input.aspx\?MemberID=',MemberID,'\'>')as Link From Members"
        Dim dtSearch As DataTable = ClassWeb.ListDataMember(pStrSQL, oConn)
        AddMemberLinkText(dtSearch)
        DataGrid1.DataSource = dtSearch
        DataGrid1.DataBind()
    End Sub
#End Region

#Region "Check Data Search"
    ''' <summary>
    ''' Builds one AND clause for each non-empty field; for example the name Ann adds
    ''' MemberFirstName Like 'Ann%', '%Ann' or '%Ann%'. With all three fields empty it returns an
    ''' empty string, so the caller lists every non-deleted member.
    ''' </summary>
    Function ChkData() As String
        Dim pFname, pLname, pTel As String
        If txtName.Text = "" Then
            pFname = ""
        Else
            pFname = " And ((MemberFirstName Like '" & SqlText(txtName.Text) & "%') OR (MemberFirstName Like '%" & SqlText(txtName.Text) & "') OR (MemberFirstName Like '%" & SqlText(txtName.Text) & "%'))"
        End If
        If txtLast.Text = "" Then
            pLname = ""
        Else
            pLname = " And ((MemberLastName Like '" & SqlText(txtLast.Text) & "%') OR (MemberLastName Like '%" & SqlText(txtLast.Text) & "') OR (MemberLastName Like '%" & SqlText(txtLast.Text) & "%'))"
        End If
        If txtTel.Text = "" Then
            pTel = ""
        Else
            pTel = " And ((MemberTelephone Like '" & SqlText(txtTel.Text) & "%') OR (MemberTelephone Like '%" & SqlText(txtTel.Text) & "') OR (MemberTelephone Like '%" & SqlText(txtTel.Text) & "%'))"
        End If


        ' Every clause begins with " And", so the result must follow an existing WHERE condition
        ' such as Deleted = 0.
        ChkData = pFname & pLname & pTel
    End Function
#End Region

    ''' <summary>
    ''' Clicking the image button runs the member-code lookup.
    ''' </summary>
    Private Sub ImageButton1_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ImageButton1.Click
        mBindDataMemberCode()
    End Sub

    ''' <summary>
    ''' With zero rows the empty grid is shown, with one row the form is filled and the grid is not
    ''' rebound, and with more rows the grid lists the matches with their links.
    ''' </summary>
    Private Sub btnSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        pStrSQL = "Select MemberID,MemberCode,MemberFirstName,MemberLastName,Concat(MemberFirstName,' ',MemberLastName)as MemberName,MemberTelephone,Concat('<A HREF=\'Input.aspx\?MemberID=',MemberID,'\'>')as Link From Members Where Deleted = 0 " & ChkData()
        Try
            dt = ClassWeb.ListDataMember(pStrSQL, oConn)
            AddMemberLinkText(dt)
            Panel2.Visible = True
            If dt.Rows.Count = 0 Then
                DataGrid2.DataSource = dt
                DataGrid2.DataBind()
            ElseIf dt.Rows.Count = 1 Then
                If IsDBNull(dt.Rows(0)("MemberCode")) Then
                    txtCode.Text = ""
                Else
                    txtCode.Text = dt.Rows(0)("MemberCode")
                End If
                If IsDBNull(dt.Rows(0)("MemberFirstName")) Then
                    txtName.Text = ""
                Else
                    txtName.Text = dt.Rows(0)("MemberFirstName")
                End If
                If IsDBNull(dt.Rows(0)("MemberLastName")) Then
                    txtLast.Text = ""
                Else
                    txtLast.Text = dt.Rows(0)("MemberLastName")
                End If
                If IsDBNull(dt.Rows(0)("MemberTelephone")) Then
                    txtTel.Text = ""
                Else
                    txtTel.Text = dt.Rows(0)("MemberTelephone")
                End If
                ' btnSave_Click uses this value as the appointment's MemberID.
                ViewState("MemberID") = dt.Rows(0)("MemberID")
                ' Leaving here still runs the Finally block, so the connection is closed on this
                ' path too.
                Exit Sub
            Else
                DataGrid2.DataSource = dt
                DataGrid2.DataBind()
            End If
        Catch ex As Exception
            DisplayAlert(ex.Message)
        Finally
            oConn.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Loads the member named by the MemberID query string into the form; either branch builds the
    ''' same lookup. When no row matches, Rows(0) throws and the error is shown as an alert.
    ''' </summary>
    Sub mBindDataQueryString()
        If txtCode.Text = "" Then
            pStrSQL = "Select MemberID,MemberCode,MemberFirstName,MemberLastName,MemberTelephone From Members Where Deleted = 0  And MemberID ='" & SqlText(Request.QueryString("MemberID")) & "'"
        Else
            pStrSQL = "Select MemberID,MemberCode,MemberFirstName,MemberLastName,MemberTelephone From Members Where Deleted = 0  And MemberID ='" & SqlText(Request.QueryString("MemberID")) & "'"
        End If
        Try
            dt = ClassWeb.ListDataMember(pStrSQL, oConn)
            ' The results grid is hidden, since one member is being edited directly.
            Panel2.Visible = False
            If IsDBNull(dt.Rows(0)("MemberFirstName")) Then
                txtName.Text = ""
            Else
                txtName.Text = dt.Rows(0)("MemberFirstName")
            End If
            If IsDBNull(dt.Rows(0)("MemberLastName")) Then
                txtLast.Text = ""
            Else
                txtLast.Text = dt.Rows(0)("MemberLastName")
            End If
            If IsDBNull(dt.Rows(0)("MemberTelephone")) Then
                txtTel.Text = ""
            Else
                txtTel.Text = dt.Rows(0)("MemberTelephone")
            End If
            ViewState("MemberID") = dt.Rows(0)("MemberID")
            ' MemberCode is converted without a null check, so a null code throws after the other
            ' fields are already filled, and the catch shows it as an alert.
            txtCode.Text = dt.Rows(0)("MemberCode")
        Catch ex As Exception
            DisplayAlert(ex.Message)
        Finally
            oConn.Close()
        End Try
    End Sub

#Region "Get Data"
    ''' <summary>
    ''' The query is built only when a code was typed, and the code matching uses the same three
    ''' LIKE patterns as ChkData. Zero rows shows an empty grid, one row fills the form and hides
    ''' the grid, and several rows list the matches.
    ''' </summary>
    Sub mBindDataMemberCode()
        If txtCode.Text <> "" Then
            pStrSQL = "Select MemberID,MemberCode,MemberFirstName,MemberLastName,MemberTelephone,Concat('<A HREF=\'Input.aspx\?MemberID=',MemberID,'\'>')as Link From Members Where Deleted = 0 " & _
            " And ((MemberCode Like '" & SqlText(txtCode.Text) & "%') OR (MemberCode Like '%" & SqlText(txtCode.Text) & "') OR (MemberCode Like '%" & SqlText(txtCode.Text) & "%'))"
        End If
        Try
            dt = ClassWeb.ListDataMember(pStrSQL, oConn)
            AddMemberLinkText(dt)
            If dt.Rows.Count = 0 Then
                Panel2.Visible = True
                DataGrid2.DataSource = dt
                DataGrid2.DataBind()
            Else
                If dt.Rows.Count = 1 Then
                    Panel2.Visible = False

                    If IsDBNull(dt.Rows(0)("MemberFirstName")) Then
                        txtName.Text = ""
                    Else
                        txtName.Text = dt.Rows(0)("MemberFirstName")
                    End If
                    If IsDBNull(dt.Rows(0)("MemberLastName")) Then
                        txtLast.Text = ""
                    Else
                        txtLast.Text = dt.Rows(0)("MemberLastName")
                    End If
                    If IsDBNull(dt.Rows(0)("MemberTelephone")) Then
                        txtTel.Text = ""
                    Else
                        txtTel.Text = dt.Rows(0)("MemberTelephone")
                    End If
                    ViewState("MemberID") = dt.Rows(0)("MemberID")
                    txtCode.Text = dt.Rows(0)("MemberCode")
                Else
                    ' Runs the same query again and binds that fresh result with its links
                    ' completed.
                    dt = ClassWeb.ListDataMember(pStrSQL, oConn)
                    AddMemberLinkText(dt)
                    Panel2.Visible = True
                    DataGrid2.DataSource = dt
                    DataGrid2.DataBind()
                End If
            End If
        Catch ex As Exception
            DisplayAlert(ex.Message)
        Finally
            oConn.Close()
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Checks are made in a fixed order (note, first name, last name, date, then time), and the
    ''' first failure shows its localized message and stops before any database work.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        ' An empty member code means no member was picked, so the appointment is stored with
        ' MemberID 0.
        If txtCode.Text = "" Then
            ViewState("MemberID") = "0"
        End If

        Dim pLastName As String
        Dim pNote As String
        Dim pFirstName As String
        Dim pTelephone As String
        Dim oTrans As OdbcTransaction
        Dim pTime As String
        Dim pStrDateTime As String
        Dim pDate As String

        If txtNote.Text = "" Then
            DisplayAlert(textTable.Rows(13)("TextParamValue"))
            Exit Sub
        Else
            pNote = Trim(txtNote.Text)
        End If

        If txtName.Text = "" Then
            DisplayAlert(textTable.Rows(14)("TextParamValue"))
            Exit Sub
        Else
            pFirstName = Trim(txtName.Text)
        End If

        If txtLast.Text = "" Then
            DisplayAlert(textTable.Rows(15)("TextParamValue"))
            Exit Sub
        Else
            pLastName = txtLast.Text
        End If

        ' A retyped telephone number takes precedence over the one filled in by a lookup.
        If txtReTel.Text = "" Then
            If txtTel.Text = "" Then
                pTelephone = ""
            Else
                pTelephone = Trim(txtTel.Text)
            End If
        Else
            pTelephone = txtReTel.Text
        End If

        If txtSelectDate.Text = "" Then
            DisplayAlert(textTable.Rows(16)("TextParamValue"))
            Exit Sub
        Else
            ' IsDate and the CDate call below both parse using the server's current culture.
            If IsDate(txtSelectDate.Text) Then
                pDate = Trim(txtSelectDate.Text)
            Else
                DisplayAlert(textTable.Rows(17)("TextParamValue"))
                Exit Sub
            End If
        End If

        ' The "--" choice means no hour was picked and becomes midnight. Otherwise minutes from 0
        ' to 59 are padded to two digits, so hour 09 with minute 5 gives 09:05. Non-numeric or
        ' empty minutes give the whole hour, 09:00:00.
        If DropDownList1.SelectedItem.ToString = "--" Then
            pTime = "00:00:00"
        Else
            If IsNumeric(Trim(txtTime.Text)) Then
                If CInt(Trim(txtTime.Text)) >= 0 And CInt(Trim(txtTime.Text)) <= 59 Then
                    If DropDownList1.SelectedItem.ToString.Length = 1 Then
                        If txtTime.Text.Length = 1 Then
                            pTime = DropDownList1.SelectedItem.ToString & ":" & "0" & Trim(txtTime.Text)
                        Else
                            pTime = DropDownList1.SelectedItem.ToString & ":" & Trim(txtTime.Text)
                        End If
                    Else

                        If txtTime.Text.Length = 1 Then
                            pTime = DropDownList1.SelectedItem.ToString & ":" & "0" & Trim(txtTime.Text)
                        Else
                            pTime = DropDownList1.SelectedItem.ToString & ":" & Trim(txtTime.Text)
                        End If

                    End If
                Else
                    ' Numeric minutes outside 0 to 59, such as 75, are rejected with text row 24.
                    DisplayAlert(textTable.Rows(24)("TextParamValue"))
                    Exit Sub
                End If
            Else
                pTime = DropDownList1.SelectedItem.ToString & ":00:00"
            End If

        End If

        ' The date and time are joined with a space and parsed with CDate. The formatted value
        ' goes into the SQL without added quotes, so FormatDateTime's result must already be a
        ' valid SQL value.
        pStrDateTime = ClassWeb.FormatDateTime(CDate(pDate & " " & pTime))

        ' The row is saved with Status '0', the server's NOW() as InsertDate and the session's
        ' StaffID as InputBy.
        pStrSQL = "Insert INTO MemberAppointment (MemberID,Telephone,FirstName,LastName,AppointDate,Note,Status,InsertDate,InputBy) " & _
               "Values ('" & ViewState("MemberID") & "','" & SqlText(pTelephone) & "','" & SqlText(pFirstName) & "','" & SqlText(pLastName) & "'," & pStrDateTime & ",'" & SqlText(pNote) & "','0',NOW(),'" & Session("StaffID") & "')"
        ' The transaction needs the connection that Page_Load opened. It is committed before the
        ' success alert, and on failure it is rolled back after the error is shown.
        oTrans = oConn.BeginTransaction(IsolationLevel.Serializable)
        Try
            ClassWeb.InsertDataMember(pStrSQL, oConn, oTrans)
            oTrans.Commit()
            DisplayAlert("Insert Complete!")
            Exit Sub
        Catch ex As Exception
            DisplayAlert(ex.Message)
            oTrans.Rollback()
        Finally
            oConn.Close()
        End Try
    End Sub

#Region "Preparing Time "
    ''' <summary>
    ''' Adds "--" and then the hours 01 to 23, each padded to two digits, so midnight can only be
    ''' chosen through "--", which btnSave_Click turns into 00:00:00.
    ''' </summary>
    Sub PrepareTime()
        DropDownList1.Items.Add("--")
        For i As Integer = 1 To 23
            If i.ToString.Length = 1 Then
                DropDownList1.Items.Add("0" & CStr(i))
            Else
                DropDownList1.Items.Add(CStr(i))
            End If
        Next i
    End Sub
#End Region

End Class
