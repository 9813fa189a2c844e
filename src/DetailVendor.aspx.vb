Imports System.text
Imports SYNClass
Imports POSMySQL.POSControl
Imports System.Data.Odbc

Public Class DetailVendor
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents label2 As System.Web.UI.WebControls.Label
    Protected WithEvents Label3 As System.Web.UI.WebControls.Label
    Protected WithEvents Label4 As System.Web.UI.WebControls.Label
    Protected WithEvents Label5 As System.Web.UI.WebControls.Label
    Protected WithEvents Label6 As System.Web.UI.WebControls.Label
    Protected WithEvents Label7 As System.Web.UI.WebControls.Label
    Protected WithEvents Label8 As System.Web.UI.WebControls.Label

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Dim oConn As New OdbcConnection
    Dim oMyConn As New CDBUtil
    Dim getUsr As New ClassWeb
    Dim getPageText As New DefaultText
    Dim textTable As New DataTable
    Dim dt As DataTable
    Dim i As Integer
    Dim mStrSQL As String

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        oConn = oMyConn.EstablishConnection
        Dim vendorID As Double
        ' If VendorID is missing or not a whole number, TryParse leaves vendorID at 0, so the
        ' query looks up VendorID 0.
        Double.TryParse(Request.QueryString("VendorID"), System.Globalization.NumberStyles.Integer, System.Globalization.CultureInfo.InvariantCulture, vendorID)
        ' The province's language is part of the join, so a vendor with no province row in this
        ' language is still found, with no province name.
        mStrSQL = "Select DISTINCT vd.VendorName," & _
                  "Concat(vd.VendorFirstName,' ',vd.VendorLastName)as VendorFirstName," & _
                  "vd.VendorAddress1,vd.VendorAddress2," & _
                  "vd.VendorCity,vd.VendorZipCode,pv.ProvinceName,vd.VendorTelephone, vd.VendorMobile " & _
                  "From  Vendors vd Left Join Provinces pv On vd.VendorProvince = pv.ProvinceID " & _
                  "And pv.LangID = " & Session("LangID") & " Where vd.VendorID = " & vendorID.ToString(System.Globalization.CultureInfo.InvariantCulture) & ";"

        Try
            dt = ClassWeb.ListDataMember(mStrSQL, oConn)
            If dt.Rows.Count = 0 Then
                DisplayAlert("Data No Found!")
                Exit Sub
            End If
            ' Captions are picked by row position, so the text rows for set 104 must keep their
            ' order; fewer than 17 rows throws and ends in the Catch alert.
            textTable = getPageText.GetText(104, CInt(Session("LangID")), oConn)
            Label1.Text = CStr(textTable.Rows(8)("TextParamValue"))
            label2.Text = CStr(textTable.Rows(15)("TextParamValue"))
            Label3.Text = CStr(textTable.Rows(10)("TextParamValue"))
            Label4.Text = CStr(textTable.Rows(16)("TextParamValue"))

            ' A null column cannot be converted to the label text and also ends in the Catch
            ' alert.
            Label5.Text = dt.Rows(0)("VendorName")
            Label6.Text = dt.Rows(0)("VendorAddress1") & "  " & dt.Rows(0)("VendorAddress2") & "  " & dt.Rows(0)("VendorCity") & "  " & dt.Rows(0)("VendorZipCode") & "  " & dt.Rows(0)("ProvinceName")
            Label7.Text = dt.Rows(0)("VendorTelephone")
            Label8.Text = dt.Rows(0)("VendorMobile")
        Catch exc As Exception
            DisplayAlert(exc.Message)
        End Try
        oConn.Close()
    End Sub

    ' Closes the connection that Page_Load opened, whichever way the request went.
    Private Sub Page_Unload(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Unload
        oConn.Close()
    End Sub

    Public Sub DisplayAlert(ByVal message As String)
        ' A fresh Guid key keeps a second alert from being skipped as an already registered block.
        RegisterClientScriptBlock(Guid.NewGuid.ToString(), "<script language=""JavaScript"">" & GetAlertScript(message) & "</script>")
    End Sub

    Public Function GetAlertScript(ByVal message As String) As String
        ' Single quotes are escaped because the message sits inside a single-quoted JavaScript
        ' string.
        Return "alert('" & message.Replace("\", "\\").Replace("'", "\'").Replace(vbCr, "\r").Replace(vbLf, "\n") & "');"
    End Function
End Class
