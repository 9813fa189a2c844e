Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data.Odbc
Imports System.Drawing
Imports SYNClass
Imports SYNClass.ClassWeb
Imports Microsoft.VisualBasic
Imports System.Data
Imports POSMySQL.POSControl

Public Class Search
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Replaced in Page_Load by the connection from EstablishConnection, so each request works on
    ''' its own connection. The binding and button methods close it in their Finally blocks, and
    ''' Page_Unload closes it again.
    ''' </summary>
    Dim oConn As New OdbcConnection
    Dim oMyConn As New CDBUtil
    Dim getUsr As New ClassWeb
    Dim getPageText As New DefaultText
    ''' <summary>
    ''' Localized captions and messages for page 115, loaded in Page_Load before any click handler
    ''' runs. Handlers pick their alert text by row index, for example row 17 for a rejected date
    ''' range and rows 13 to 15 for missing input.
    ''' </summary>
    Dim textTable As New DataTable
    Dim dt As New DataTable
    Dim pStrSQL As String
    Dim i As Integer

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        InitializeComponent()
    End Sub

    Sub DisplayAlert(ByVal message As String)
        ' A fresh GUID is used as the script key because RegisterClientScriptBlock ignores a
        ' second block with the same key. That way several alerts raised in one request are all
        ' emitted.
        RegisterClientScriptBlock(System.Guid.NewGuid.ToString(), "<script language=""JavaScript"">" & GetAlertScript(message) & "</script>")
    End Sub

    Function GetAlertScript(ByVal message As String) As String
        ' The backslash is escaped first so the backslashes added for quotes and line breaks are
        ' not doubled afterwards. For example, It's becomes alert('It\'s');.
        Return ("alert('" & message.Replace("\", "\\").Replace("'", "\'").Replace(vbCr, "\r").Replace(vbLf, "\n") & "');")
    End Function

    ''' <summary>
    ''' Rebuilds the Link column that the search query produced, HTML-encoding both the id in the
    ''' URL and the displayed name. Rows whose Link is DBNull are left as they are. MySQL's Concat
    ''' yields NULL when any part is NULL, so a row with no first or last name keeps no link.
    ''' </summary>
    Private Sub EncodeLinkNames(ByVal table As DataTable)
        Dim row As DataRow
        For Each row In table.Rows
            If Not IsDBNull(row.Item("Link")) Then
                row.Item("Link") = "<A HREF='Search.aspx?AppointmentID=" & Server.HtmlEncode(Convert.ToString(row.Item("AppointmentID"))) & "'>" & _
                    Server.HtmlEncode(Convert.ToString(row.Item("FirstName")) & " " & Convert.ToString(row.Item("LastName"))) & "</a>"
            End If
        Next
    End Sub

    ''' <summary>
    ''' Prepares a value for a quoted MySQL string literal, where a backslash is an escape
    ''' character. For example, O'Brien becomes O''Brien and a\b becomes a\\b. Nothing becomes an
    ''' empty string.
    ''' </summary>
    Private Function EscapeSql(ByVal value As String) As String
        If value Is Nothing Then Return ""
        Return value.Replace("\", "\\").Replace("'", "''")
    End Function

    ''' <summary>
    ''' Builds the WHERE condition from the three search boxes. A filled box adds a Like test on its
    ''' column, and the three Like patterns together match any value containing the text. For
    ''' example, "ann" matches "Joanne". Filled boxes are joined with And, and the leading " And "
    ''' is dropped from the first one used.
    ''' </summary>
    Public Function ChkData() As String
        Dim strFirstName, strLastName, strTelephone, strSearch As String
        Dim strNameValue As String = EscapeSql(txtName.Text)
        Dim strLastValue As String = EscapeSql(txtLast.Text)
        Dim strTelValue As String = EscapeSql(txtTel.Text)

        ' The emptiness tests use the raw box text, while the SQL fragments use the escaped copies
        ' built above.
        If txtName.Text = "" Then
            strFirstName = ""
        Else
            strFirstName = " And ((FirstName Like '" + strNameValue + "%') OR (FirstName Like '%" + strNameValue + "') OR (FirstName Like '%" + strNameValue + "%'))"
        End If
        If txtLast.Text = "" Then
            strLastName = ""
        Else
            strLastName = " And ((LastName Like '" + strLastValue + "%') OR (LastName Like '%" + strLastValue + "') OR (LastName Like '%" + strLastValue + "%'))"
        End If
        If txtTel.Text = "" Then
            strTelephone = ""
        Else
            strTelephone = " And ((Telephone Like '" + strTelValue + "%') OR (Telephone Like '%" + strTelValue + "') OR (Telephone Like '%" + strTelValue + "%'))"
        End If

        ' The eight If blocks cover every filled or empty combination of the three boxes, so
        ' exactly one of them assigns strSearch.
        If strFirstName = "" And strLastName = "" And strTelephone = "" Then
            ' No name, last name or phone: every appointment, within the insert dates when given.
            strSearch = " 1=1"
        End If
        If strFirstName <> "" And strLastName = "" And strTelephone = "" Then
            strSearch = "((FirstName Like '" + strNameValue + "%') OR (FirstName Like '%" + strNameValue + "') OR (FirstName Like '%" + strNameValue + "%'))"
        End If

        If strFirstName <> "" And strLastName <> "" And strTelephone = "" Then
            strSearch = "((FirstName Like '" + strNameValue + "%') OR (FirstName Like '%" + strNameValue + "') OR (FirstName Like '%" + strNameValue + "%'))" + strLastName
        End If
        If strFirstName <> "" And strLastName <> "" And strTelephone <> "" Then
            strSearch = "((FirstName Like '" + strNameValue + "%') OR (FirstName Like '%" + strNameValue + "') OR (FirstName Like '%" + strNameValue + "%'))" + strLastName + strTelephone
        End If

        If strFirstName <> "" And strLastName = "" And strTelephone <> "" Then
            strSearch = "((FirstName Like '" + strNameValue + "%') OR (FirstName Like '%" + strNameValue + "') OR (FirstName Like '%" + strNameValue + "%'))" + strTelephone
        End If
        If strFirstName = "" And strLastName <> "" And strTelephone <> "" Then
            strSearch = "((LastName Like '" + strLastValue + "%') OR (LastName Like '%" + strLastValue + "') OR (LastName Like '%" + strLastValue + "%'))" + strTelephone
        End If

        If strFirstName = "" And strLastName <> "" And strTelephone = "" Then
            strSearch = "((LastName Like '" + strLastValue + "%') OR (LastName Like '%" + strLastValue + "') OR (LastName Like '%" + strLastValue + "%'))"
        End If
        If strFirstName = "" And strLastName = "" And strTelephone <> "" Then
            strSearch = "((Telephone Like '" + strTelValue + "%') OR (Telephone Like '%" + strTelValue + "') OR (Telephone Like '%" + strTelValue + "%'))"
        End If

        ' The result is appended straight after "Where" with no space. That works because each
        ' branch starts with "(" or, for the empty case, a space.
        Return strSearch
    End Function

    ''' <summary>
    ''' Loads one appointment chosen by the AppointmentID query-string value into the three search
    ''' boxes and hides the result list.
    ''' </summary>
    Public Sub mBindDataQueryString()

        If txtCode.Text = "" Then
            pStrSQL = "Select AppointmentID,FirstName,LastName,Telephone From MemberAppointment Where " + _
            "AppointmentID = '" & EscapeSql(Request.QueryString("AppointmentID")) & "'"
        Else
        End If

        Try
            ' When no row matches, dt.Rows(0) throws and the exception message is shown as an
            ' alert instead.
            dt = ListDataMember(pStrSQL, oConn)
            Panel2.Visible = False
            If IsDBNull(dt.Rows(0).Item("FirstName")) Then
                txtName.Text = ""
            Else
                txtName.Text = dt.Rows(0).Item("FirstName")
            End If
            If IsDBNull(dt.Rows(0).Item("LastName")) Then
                txtLast.Text = ""
            Else
                txtLast.Text = dt.Rows(0).Item("LastName")
            End If
            If IsDBNull(dt.Rows(0).Item("Telephone")) Then
                txtTel.Text = ""
            Else
                txtTel.Text = dt.Rows(0).Item("Telephone")
            End If
        Catch ex As Exception
            DisplayAlert(ex.Message)
        Finally

            oConn.Close()

        End Try

    End Sub

    ''' <summary>
    ''' Runs on every request: it opens the connection, applies localized captions by fixed row
    ''' positions in textTable, applies the admin colour, and binds data only on the first load.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        oConn = oMyConn.EstablishConnection

        ' Every caption below depends on the row order of this table. For example, row 3 labels
        ' btnApp and row 23 heads grid column 1.
        textTable = getPageText.GetText(115, Session("LangID"), oConn)

        btnApp.Text = textTable.Rows(3).Item("TextParamValue")
        btnUpdate.Text = textTable.Rows(4).Item("TextParamValue")
        Label1.Text = textTable.Rows(5).Item("TextParamValue")
        Label2.Text = textTable.Rows(6).Item("TextParamValue")
        Label3.Text = textTable.Rows(7).Item("TextParamValue")
        Label4.Text = textTable.Rows(8).Item("TextParamValue")
        Label5.Text = textTable.Rows(25).Item("TextParamValue")
        Label6.Text = textTable.Rows(26).Item("TextParamValue")
        Label7.Text = textTable.Rows(12).Item("TextParamValue")

        DataGrid1.Columns(1).HeaderText = textTable.Rows(23).Item("TextParamValue")
        DataGrid1.Columns(2).HeaderText = textTable.Rows(21).Item("TextParamValue")
        DataGrid1.Columns(3).HeaderText = textTable.Rows(22).Item("TextParamValue")
        DataGrid1.Columns(4).HeaderText = textTable.Rows(10).Item("TextParamValue")

        Dim bg As String
        ' The colour is expected in "#RRGGBB" form. Mid drops the first character and the "&H"
        ' prefix lets CInt read the rest as hexadecimal, so "#336699" becomes 3368601.
        bg = GlobalParam.AdminBGColor
        If (bg <> "") Then
            bg = "&H" + Mid(bg, 2)
            DataGrid1.HeaderStyle.BackColor = System.Drawing.Color.FromArgb(CInt(bg))
            DataGrid1.FooterStyle.BackColor = System.Drawing.Color.FromArgb(CInt(bg))

            DataGrid2.HeaderStyle.BackColor = System.Drawing.Color.FromArgb(CInt(bg))
            DataGrid2.FooterStyle.BackColor = System.Drawing.Color.FromArgb(CInt(bg))
        End If

        bg = GlobalParam.AdminBGColor
        If (bg <> "") Then
            bg = "&H" + Mid(bg, 2)
            DataGrid1.HeaderStyle.BackColor = System.Drawing.Color.FromArgb(CInt(bg))
            DataGrid2.HeaderStyle.BackColor = System.Drawing.Color.FromArgb(CInt(bg))
        End If

        ' A first visit with an AppointmentID in the URL, which comes from a link in the search
        ' results, prefills the search boxes with that appointment.
        If Not IsPostBack And Request.QueryString("AppointmentID") <> "" Then
            mBindDataQueryString()
        End If

        ' The pending-appointment list is bound only on the first load, and postbacks rebind it
        ' from the handlers that need it.
        If Not IsPostBack Then
            mBindDataOnPageLoad()
        End If

        ' Returning the value of confirm_delete from onclick lets the browser cancel the postback
        ' when that function returns false.
        btnUpdate.Attributes.Add("onclick", "return confirm_delete();")

    End Sub

    ' Closes the connection that Page_Load opened, whichever way the request went.
    Private Sub Page_Unload(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Unload
        oConn.Close()
    End Sub

    ''' <summary>
    ''' Searches appointments by the name and phone boxes plus an optional InsertDate range. Results
    ''' are handled three ways: zero rows bind an empty grid, one row fills the boxes, and more rows
    ''' fill DataGrid2 with links.
    ''' </summary>
    Private Sub ImageButton1_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ImageButton1.Click
        DataGrid2.CurrentPageIndex = 0
        Dim strChkDate As String
        ' The code treats "xxx" from SelectManyDate as a rejected range and "" as no date filter.
        ' Any other value is an extra And clause appended after the name conditions.
        strChkDate = SelectManyDate(txtSelectDateStart.Text, txtSelectDateEnd.Text, " And InsertDate >= ", " And Date(InsertDate) <= ")

        If strChkDate = "xxx" Then
            txtSelectDateStart.Text = ""
            txtSelectDateEnd.Text = ""
            DisplayAlert(textTable.Rows(17).Item("TextParamValue"))
        Else
            If strChkDate = "" Then
                pStrSQL = "Select AppointmentID,FirstName,LastName,Concat(FirstName,' ',LastName)as MemberName,Telephone,Concat('<A HREF=\'Search.aspx\?AppointmentID=',AppointmentID,'\'>',FirstName,' ',LastName,'</a>')as Link From MemberAppointment " + _
                "Where" + ChkData()
            Else
                pStrSQL = "Select AppointmentID,FirstName,LastName,Concat(FirstName,' ',LastName)as MemberName,Telephone,Concat('<A HREF=\'Search.aspx\?AppointmentID=',AppointmentID,'\'>',FirstName,' ',LastName,'</a>')as Link From MemberAppointment " + _
                "Where" + ChkData() + strChkDate
            End If

            Try
                dt = ListDataMember(pStrSQL, oConn)
                Panel1.Visible = False
                Panel2.Visible = True
                ' An empty result still binds DataGrid2 so that any earlier rows are cleared from
                ' view.
                If dt.Rows.Count = 0 Then
                    Panel2.Visible = True
                    DataGrid2.DataSource = dt
                    DataGrid2.DataBind()
                Else
                    ' A single match is loaded into the boxes instead of being listed, and its
                    ' AppointmentID is not kept.
                    If dt.Rows.Count = 1 Then
                        Panel2.Visible = False
                        If IsDBNull(dt.Rows(0).Item("FirstName")) Then
                            txtName.Text = ""
                        Else
                            txtName.Text = dt.Rows(0).Item("FirstName")
                        End If
                        If IsDBNull(dt.Rows(0).Item("LastName")) Then
                            txtLast.Text = ""
                        Else
                            txtLast.Text = dt.Rows(0).Item("LastName")
                        End If
                        If IsDBNull(dt.Rows(0).Item("Telephone")) Then
                            txtTel.Text = ""
                        Else
                            txtTel.Text = dt.Rows(0).Item("Telephone")
                        End If
                    Else
                        ' The table is read again and its SQL-built Link values are replaced by
                        ' the HTML-encoded ones before binding.
                        dt = ListDataMember(pStrSQL, oConn)
                        EncodeLinkNames(dt)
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
        End If
    End Sub

    ''' <summary>
    ''' Inserts a new appointment from the boxes after checking in order that the note, first name
    ''' and last name are filled. Each missing field gets its own message and stops the insert.
    ''' </summary>
    Private Sub btnApp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApp.Click
        DataGrid1.CurrentPageIndex = 0
        Dim strName, strLast As String
        Dim oTrans As OdbcTransaction

        Panel1.Visible = True
        Panel2.Visible = False

        ' An empty txtCode records the appointment with MemberID "0".
        If txtCode.Text = "" Then
            ViewState("MemberID") = "0"
        End If

        If txtNote.Text = "" Then
            DisplayAlert(textTable.Rows(13).Item("TextParamValue"))
        Else
            If txtName.Text = "" Then
                DisplayAlert(textTable.Rows(14).Item("TextParamValue"))
            Else
                strName = Trim(txtName.Text)
                If txtLast.Text = "" Then
                    DisplayAlert(textTable.Rows(15).Item("TextParamValue"))
                Else
                    strLast = txtLast.Text

                    ' Status '0' marks the appointment as pending, which is what the list in
                    ' mBindDataOnPageLoad filters on. AppointDate and InsertDate both take the
                    ' server's NOW().
                    pStrSQL = "Insert INTO MemberAppointment " + _
                                   "(MemberID,Telephone,FirstName,LastName,AppointDate,Note,Status,InsertDate,InputBy) " + _
                                   "Values ('" & ViewState("MemberID") & "','" & EscapeSql(txtTel.Text) & "','" & EscapeSql(strName) & "','" & EscapeSql(strLast) & "',NOW(),'" & EscapeSql(txtNote.Text) & "','0',NOW(),'" & Session("StaffID") & "')"

                    ' A failure in the insert rolls back and shows the error, and the success
                    ' message only follows a commit.
                    oTrans = oConn.BeginTransaction(IsolationLevel.RepeatableRead)
                    Try
                        InsertDataMember(pStrSQL, oConn, oTrans)
                        oTrans.Commit()
                        DisplayAlert(textTable.Rows(18).Item("TextParamValue"))
                    Catch ex As Exception
                        DisplayAlert(ex.Message)
                        oTrans.Rollback()
                    Finally
                        oConn.Close()
                    End Try
                    ' The list is rebound after both success and failure.
                    mBindDataOnPageLoad()
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Fills DataGrid1 with pending appointments, shown as a popup link to Comment.aspx per member
    ''' plus an Update link column.
    ''' </summary>
    Sub mBindDataOnPageLoad()
        Dim dt_point As New DataTable

        ' The inner join means an appointment is listed only once it has at least one
        ' MemberComment row. Group By collapses several comments into one line per appointment,
        ' and the oldest AppointDate comes first.
        pStrSQL = "Select ma.AppointmentID,Concat(ma.FirstName,' ',LastName)as MemberName,ma.Telephone,DATE_FORMAT(ma.AppointDate,'%d %b %y') as AppointDate " + _
        "From MemberComment mc,MemberAppointment ma " + _
        "Where ma.Status = 0 And mc.AppointmentID = ma.AppointmentID " + _
        "/*And mc.AppointmentID = 4*/ Group By ma.AppointmentID Order By ma.AppointDate ASC"

        Try
            Panel1.Visible = True
            Panel2.Visible = False
            dt = ListDataMember(pStrSQL, oConn)

            If dt.Rows.Count = 0 Then
                DataGrid1.DataSource = dt
                DataGrid1.DataBind()
            Else
                ' The copy is taken before the loop so the loop can read the original name while
                ' writing the link into dt_point. The added mStatus column holds the Update link.
                dt_point = dt.Copy()
                dt_point.Columns.Add(New System.Data.DataColumn("mStatus", System.Type.GetType("System.String")))

                For i = 0 To dt.Rows.Count - 1
                    ' The name is HTML-encoded before it is wrapped in the popup link. The
                    ' AppointmentID goes into the Comment.aspx query string.
                    dt_point.Rows(i).Item("MemberName") = getUsr.getAHrefPopUp(Server.HtmlEncode(dt.Rows(i).Item("MemberName")), "Comment.aspx?AppointmentID=" & dt.Rows(i).Item("AppointmentID"), 550, 580)
                    dt_point.Rows(i).Item("mStatus") = "<A HREF='#'>Update</A>"
                Next
            End If

            DataGrid1.DataSource = dt_point
            DataGrid1.DataBind()
        Catch ex As Exception
            DisplayAlert(ex.Message)
        Finally

            oConn.Close()

        End Try


    End Sub

    ''' <summary>
    ''' Collects the AppointmentID shown in Label9 of every checked DataGrid1 row and sets those
    ''' appointments to Status '1'. That takes them out of the Status = 0 list built in
    ''' mBindDataOnPageLoad.
    ''' </summary>
    Private Sub btnUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdate.Click
        Dim myCheckbox As CheckBox
        Dim strMemberID As String
        Dim i As Integer
        Dim strID As String
        Dim strUpd As String
        Dim oTrans As OdbcTransaction

        Panel1.Visible = True
        Panel2.Visible = True

        ' Only rows on the grid's current page are present in Items, so only those can be
        ' selected.
        For i = 0 To DataGrid1.Items.Count - 1
            myCheckbox = CType(DataGrid1.Items(i).FindControl("CheckBox1"), CheckBox)
            If myCheckbox.Checked = True Then
                strMemberID = CType(DataGrid1.Items(i).FindControl("Label9"), Label).Text
                strID = strID + strMemberID + ","
            End If
        Next

        ' With nothing checked the method returns before any SQL is built. Otherwise ids 4 and 7
        ' give "4,7," and then "(4,7)" after the trailing comma is removed.
        If strID = "" Then Exit Sub
        strID = Left(strID, strID.Length - 1)
        strID = "(" + strID + ")"


        ' *********************************************** Update *********************************************** '

        strUpd = "Update MemberAppointment Set Status = '1' Where AppointmentID IN " + strID

        ' The update runs in a transaction, so a failure rolls back every selected row together.
        oTrans = oConn.BeginTransaction(IsolationLevel.RepeatableRead)
        Try
            InsertDataMember(strUpd, oConn, oTrans)
            oTrans.Commit()
            DisplayAlert("Update Complete!")
        Catch ex As Exception
            DisplayAlert(ex.Message)
            oTrans.Rollback()
        Finally
            oConn.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Page-change handler for DataGrid1: it stores the requested page index and rebinds, because a
    ''' DataGrid shows the new page only after DataBind.
    ''' </summary>
    Public Sub pageDataGrid(ByVal source As System.Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs)

        DataGrid1.CurrentPageIndex = e.NewPageIndex
        mBindDataOnPageLoad()

    End Sub

End Class
