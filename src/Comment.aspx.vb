Imports System.Web.UI
Imports POSMySQL.POSControl
Imports System.Data
Imports System.Drawing
Imports System.Data.Odbc
Imports SYNClass
Imports System.Web.UI.WebControls

Public Class Comment
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents Panel1 As System.Web.UI.WebControls.Panel
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents TextBox1 As System.Web.UI.WebControls.TextBox
    Protected WithEvents DataGrid1 As System.Web.UI.WebControls.DataGrid
    Protected WithEvents btnInsert As System.Web.UI.WebControls.Button
    Protected WithEvents txtComment As System.Web.UI.WebControls.TextBox

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region
    ''' <summary>
    ''' Replaced in Page_Load by the connection from EstablishConnection, and that connection stays
    ''' open for the click handler, which runs after Page_Load in the same request.
    ''' </summary>
    Private oConn As New OdbcConnection
    Private oMyConn As New CDBUtil

    Private getUsr As New ClassWeb
    Private getPageText As New DefaultText
    ''' <summary>
    ''' Filled on each load with the page text for set 115 in the session language; rows are read by
    ''' position, with row 1 the button caption, row 12 the label and grid header, row 18 the alert
    ''' text and row 27 the prefix of each listed comment.
    ''' </summary>
    Private textTable As New DataTable
    Private dt As New DataTable
    Private pStrSQL As String
    Private i As Integer
#Region "DisplayAlert"
    ''' <summary>
    ''' A new GUID is used as the key on each call, so two alerts raised in one request are both
    ''' registered and neither replaces the other.
    ''' </summary>
    Public Sub DisplayAlert(ByVal message As String)
        RegisterClientScriptBlock(System.Guid.NewGuid().ToString(), "<script language=""JavaScript"">" & GetAlertScript(message) & "</script>")
    End Sub
    Public Function GetAlertScript(ByVal message As String) As String
        ' Backslashes are escaped first, so the backslashes added for quotes and line breaks are
        ' not doubled again; for example, It's becomes alert('It\'s');.
        Return "alert('" + message.Replace("\", "\\").Replace("'", "\'").Replace(vbCr, "\r").Replace(vbLf, "\n") + "');"
    End Function
#End Region

    ''' <summary>
    ''' Doubles backslashes, then single quotes, so O'Brien becomes O''Brien inside the quoted
    ''' literal; a Nothing result from CStr yields an empty string.
    ''' </summary>
    Private Function EscapeSql(ByVal value As Object) As String
        Dim text As String = CStr(value)
        If text Is Nothing Then Return ""
        Return text.Replace("\", "\\").Replace("'", "''")
    End Function

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim dtComment As New DataTable
        Dim drComment As DataRow
        Dim tmp As String


        dtComment.Columns.Add(New DataColumn("Comment", Type.GetType("System.String")))

        ' Opened before GetText because GetText and the comment listing both take this same
        ' connection.
        oConn = oMyConn.EstablishConnection

        textTable = getPageText.GetText(115, Session("LangID"), oConn)

        btnInsert.Text = textTable.Rows(1).Item("TextParamValue")

        Label1.Text = textTable.Rows(12).Item("TextParamValue")

        DataGrid1.Columns(0).HeaderText = textTable.Rows(12).Item("TextParamValue")

        If Not tmp = "" Then
            tmp = "&H" & Mid(tmp, 2)
            DataGrid1.HeaderStyle.BackColor = Color.FromArgb(tmp)
        End If

        ' Copied from the query string on every load, including postbacks, and then read from
        ' ViewState by both queries and by the insert.
        ViewState("AppointmentID") = Request.QueryString("AppointmentID")

        ' The MySQL DATE_FORMAT pattern gives day, short month name, year and a 12-hour time with
        ' seconds.
        pStrSQL = "Select Comment,DATE_FORMAT(CommentDate,'%d %b %Y %r') as CommentDate From MemberComment Where AppointmentID = '" & EscapeSql(ViewState("AppointmentID")) & "'"

        Try
            dt = ClassWeb.ListDataMember(pStrSQL, oConn)

            dtComment.Clear()

            ' Each grid row is the row-27 prefix, the zero-based row index, the HTML-encoded
            ' comment and the date, so the first comment is numbered 0; the date is not encoded.
            For i = 0 To dt.Rows.Count - 1
                drComment = dtComment.NewRow

                drComment.Item("Comment") = textTable.Rows(27).Item("TextParamValue") & i & "<BR>" & Server.HtmlEncode(Convert.ToString(dt.Rows(i).Item("Comment"))) & "<BR>" & dt.Rows(i).Item("CommentDate")
                dtComment.Rows.Add(drComment)
            Next
            DataGrid1.DataSource = dtComment
            DataGrid1.DataBind()

        Catch ex As Exception
            ' On failure the grid is left unbound and the exception message is shown as an alert.
            DisplayAlert(ex.Message)

        End Try

    End Sub

    ' Closes the connection that Page_Load opened, whichever way the request went.
    Private Sub Page_Unload(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Unload
        oConn.Close()
    End Sub

    Private Sub btnInsert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInsert.Click
        Dim oTrans As OdbcTransaction
        Dim drComment As DataRow
        Dim dtComment As New DataTable

        ' Text that is empty or only whitespace is rejected before any transaction is started.
        If Trim(txtComment.Text) = "" Then
            DisplayAlert(textTable.Rows(18).Item("TextParamValue"))
            Exit Sub
        Else
            pStrSQL = "Insert INTO MemberComment (AppointmentID,Comment,CommentDate,InputBy) VALUES ('" & EscapeSql(ViewState("AppointmentID")) & "','" & EscapeSql(Trim(txtComment.Text)) & "',NOW(),'" & Session("StaffID") & "')"
        End If
        ' The transaction runs on the connection opened in Page_Load, so the insert and the reload
        ' below share it.
        oTrans = oConn.BeginTransaction(IsolationLevel.Serializable)

        Try


            ClassWeb.InsertDataMember(pStrSQL, oConn, oTrans)
            oTrans.Commit()

            ' This reload formats the date without the time, unlike the list built in Page_Load.
            pStrSQL = "Select Comment,DATE_FORMAT(CommentDate,'%d %b %Y') as CommentDate From MemberComment Where AppointmentID = '" & EscapeSql(ViewState("AppointmentID")) & "'"


            dt = ClassWeb.ListDataMember(pStrSQL, oConn)
            dtComment.Columns.Add(New DataColumn("Comment", Type.GetType("System.String")))

            For i = 0 To dt.Rows.Count - 1
                drComment = dtComment.NewRow

                drComment.Item("Comment") = textTable.Rows(27).Item("TextParamValue") & i & "<BR>" & Server.HtmlEncode(Convert.ToString(dt.Rows(i).Item("Comment"))) & "<BR>" & dt.Rows(i).Item("CommentDate")
                dtComment.Rows.Add(drComment)
            Next
            DataGrid1.DataSource = dtComment
            DataGrid1.DataBind()


            ' The alert text comes from text row 18.
            DisplayAlert(textTable.Rows(18).Item("TextParamValue"))

        Catch ex As Exception
            DisplayAlert(ex.Message)
            ' A committed transaction has no connection left and nothing to roll back.
            If oTrans.Connection IsNot Nothing Then oTrans.Rollback()
        Finally
            ' The connection is closed here whether the insert worked or failed; Page_Unload calls
            ' Close on it again afterward.
            oConn.Close()
        End Try

    End Sub

End Class
