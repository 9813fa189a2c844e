' Stand-in for the POS maker's POSMySQL.POSControl.CDBUtil, which can't be had: opens the
' database connection described by the web.config setting "ConnectionString".
Imports System.Configuration

Namespace POSMySQL.POSControl
    Public Class CDBUtil
        Public Function EstablishConnection() As OdbcConnection
            Dim conn As New OdbcConnection(ConfigurationManager.AppSettings("ConnectionString"))
            conn.Open()
            Return conn
        End Function
    End Class
End Namespace
