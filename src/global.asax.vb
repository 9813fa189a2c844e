Imports System.Web
Imports System.Web.SessionState
''' <summary>
''' Fields are Shared, so one copy serves every request and session in the application domain;
''' assigning one at runtime changes it for all users until the application restarts.
''' </summary>
Public Class GlobalParam
    Inherits System.Web.HttpApplication

#Region " Component Designer Generated Code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.  Do not modify it
    'using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
    End Sub

#End Region

    Public Shared AdminBGColor As String = "#507093"
    Public Shared AdminTableWidth As String = "90%"
    ''' <summary>
    ''' The leading space lets this be appended straight after "&lt;body" without merging into the
    ''' tag name.
    ''' </summary>
    Public Shared BodyProp As String = " bgcolor=""C8D3DC"" topmargin=""0"" leftmargin=""0"" marginheight=""0"" marginwidth=""0"" link=""003399"" vlink=""997799"" alink=""339900"""
    'Set the background color and properties of the ASP CSS 
    Public Shared BodyProp1 As String = " link=""003399"" vlink=""997799"" alink=""339900"""
    'Set the background color and properties of the ASP CSS 
 
    Public Shared DisabledTextColor As String = "#ececec"
    Public Shared YearType As Integer = 1
    'TO define whether the system is using Buddhist or Gregorian year.
    ' 1 = Gregorian year
    ' 2 = Buddhist year
    Public Shared CompanyHeader As String = "Serenity Wellness"
    Public Shared AllowSelectReserveStaff As Boolean = True
    Public Shared AllowSelectReserveRoom As Boolean = False
    ''' <summary>
    ''' ASP.NET binds these handlers by their names, so renaming one makes it stop firing without
    ''' any error.
    ''' </summary>
    Sub Application_Start(ByVal sender As Object, ByVal e As EventArgs)
        ' Fires when the application is started
    End Sub

    Sub Session_Start(ByVal sender As Object, ByVal e As EventArgs)
        ' Fires when the session is started
        ' Stand-in for the back office's sign-in, which is not part of this site: the language and
        ' the staff member come from web.config.
        Session("LangID") = CInt(System.Configuration.ConfigurationManager.AppSettings("LangID"))
        Session("StaffID") = CInt(System.Configuration.ConfigurationManager.AppSettings("StaffID"))
    End Sub

    Sub Application_BeginRequest(ByVal sender As Object, ByVal e As EventArgs)
        ' Fires at the beginning of each request
    End Sub

    Sub Application_AuthenticateRequest(ByVal sender As Object, ByVal e As EventArgs)
        ' Fires upon attempting to authenticate the use
    End Sub

    Sub Application_Error(ByVal sender As Object, ByVal e As EventArgs)
        ' Fires when an error occurs
    End Sub

    ''' <summary>
    ''' Fires only with in-process session state.
    ''' </summary>
    Sub Session_End(ByVal sender As Object, ByVal e As EventArgs)
        ' Fires when the session ends
    End Sub

    Sub Application_End(ByVal sender As Object, ByVal e As EventArgs)
        ' Fires when the application ends
    End Sub

End Class
