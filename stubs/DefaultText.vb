' Stand-in for the POS maker's POSMySQL.POSControl.DefaultText, which can't be had: reads a page's
' captions from the PageText table, one row per caption, in the order of TextID.
Namespace POSMySQL.POSControl
    Public Class DefaultText
        Public Function GetText(ByVal pageID As Integer, ByVal langID As Object, ByVal conn As OdbcConnection) As DataTable
            Dim cmd As New OdbcCommand("Select TextParamValue From PageText Where PageID = ? And LangID = ? Order By TextID", conn)
            cmd.Parameters.AddWithValue("PageID", pageID)
            cmd.Parameters.AddWithValue("LangID", CInt(langID))
            Return SYNClass.ClassWeb.Fill(cmd)
        End Function
    End Class
End Namespace
