' Stand-in for the POS maker's SYNClass.ClassWeb, which can't be had: the data, date, receipt-number
' and list-box helpers that the report pages call, with only the members they use.
Imports System.Globalization
Imports System.Web.UI.WebControls

Namespace SYNClass
    Public Class ClassWeb

        ' Runs a command, opening its connection first when a page has closed it, and leaving the
        ' connection as it found it.
        Friend Shared Function Fill(ByVal cmd As OdbcCommand) As DataTable
            Dim table As New DataTable
            Dim wasClosed As Boolean = cmd.Connection.State <> ConnectionState.Open
            If wasClosed Then cmd.Connection.Open()
            Try
                Dim adapter As New OdbcDataAdapter(cmd)
                adapter.Fill(table)
            Finally
                If wasClosed Then cmd.Connection.Close()
            End Try
            Return table
        End Function

        Public Shared Function ListDataMember(ByVal sql As String, ByVal conn As OdbcConnection) As DataTable
            Return Fill(New OdbcCommand(sql, conn))
        End Function

        Public Shared Function InsertDataMember(ByVal sql As String, ByVal conn As OdbcConnection, ByVal trans As OdbcTransaction) As Integer
            Dim cmd As New OdbcCommand(sql, conn, trans)
            Return cmd.ExecuteNonQuery()
        End Function

        ' The receipt number of a sale: its document type's header, then month, year and number.
        Public Shared Function GentCode(ByVal transactionID As Object, ByVal computerID As Object, ByVal conn As OdbcConnection) As String
            Dim cmd As New OdbcCommand("Select dt.DocumentTypeHeader, ot.ReceiptYear, ot.ReceiptMonth, ot.ReceiptID " & _
                "From OrderTransaction ot Left Join DocumentType dt On dt.DocumentTypeID = ot.DocType And dt.LangID = 1 And dt.ComputerID = 0 " & _
                "Where ot.TransactionID = ? And ot.ComputerID = ?", conn)
            cmd.Parameters.AddWithValue("TransactionID", Val(transactionID))
            cmd.Parameters.AddWithValue("ComputerID", Val(computerID))
            Dim table As DataTable = Fill(cmd)
            If table.Rows.Count = 0 Then Return ""
            Dim row As DataRow = table.Rows(0)
            Return GetReceiptHeader(row("DocumentTypeHeader"), row("ReceiptYear"), row("ReceiptMonth"), row("ReceiptID"))
        End Function

        Public Shared Function GetReceiptHeader(ByVal header As Object, ByVal year As Object, ByVal month As Object, ByVal number As Object) As String
            Return Convert.ToString(header) & CInt(month).ToString("00") & CInt(year).ToString() & "/" & CInt(number).ToString("0000")
        End Function

        ' A date as a complete SQL literal.
        Public Shared Function FormatDate(ByVal value As Date) As String
            Return "'" & value.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture) & "'"
        End Function

        Public Shared Function FormatDateTime(ByVal value As Date) As String
            Return "'" & value.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture) & "'"
        End Function

        ' A date-range condition from two typed dates: "" when both are blank, "xxx" when a date is
        ' not a date or the range runs backwards.
        Public Shared Function SelectManyDate(ByVal startDate As String, ByVal endDate As String, ByVal geText As String, ByVal leText As String) As String
            startDate = Trim(startDate)
            endDate = Trim(endDate)
            If (startDate <> "" And Not IsDate(startDate)) Or (endDate <> "" And Not IsDate(endDate)) Then Return "xxx"
            If startDate <> "" And endDate <> "" Then
                If CDate(startDate) > CDate(endDate) Then Return "xxx"
            End If
            Dim condition As String = ""
            If startDate <> "" Then condition &= geText & FormatDate(CDate(startDate))
            If endDate <> "" Then condition &= leText & FormatDate(CDate(endDate))
            Return condition
        End Function

        ' As SelectManyDate, but both dates are required.
        Public Shared Function FixSelectManyDate(ByVal startDate As String, ByVal endDate As String, ByVal geText As String, ByVal leText As String) As String
            If Trim(startDate) = "" Or Trim(endDate) = "" Then Return "xxx"
            Return SelectManyDate(startDate, endDate, geText, leText)
        End Function

        ' A link that opens url in a popup window of the given size.
        Public Function getAHrefPopUp(ByVal text As Object, ByVal url As String, ByVal width As Integer, ByVal height As Integer) As String
            Return "<a href=""" & url & """ onclick=""window.open(this.href,'_blank','width=" & width & ",height=" & height & _
                ",scrollbars=yes,resizable=yes');return false;"">" & Convert.ToString(text) & "</a>"
        End Function

        Public Sub mBindListBox(ByVal sql As String, ByVal conn As OdbcConnection, ByVal valueField As String, ByVal textField As String, ByVal listBox As ListBox)
            listBox.DataSource = ListDataMember(sql, conn)
            listBox.DataValueField = valueField
            listBox.DataTextField = textField
            listBox.DataBind()
        End Sub

        ' The selected values as an SQL list: "(v1,v2,...)".
        Public Function mSelectListBox(ByVal listBox As ListBox) As String
            Dim values As New List(Of String)
            For Each item As ListItem In listBox.Items
                If item.Selected Then values.Add(item.Value)
            Next
            Return "(" & String.Join(",", values.ToArray()) & ")"
        End Function
    End Class
End Namespace
