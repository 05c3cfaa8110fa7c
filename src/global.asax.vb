Imports System.Web
Imports System.Web.SessionState

Public Class [Global]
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
    'It can be modified using the Component Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
    End Sub

#End Region

    Public Sub Application_Start(ByVal sender As Object, ByVal e As EventArgs)

    End Sub

    Public Sub Session_Start(ByVal sender As Object, ByVal e As EventArgs)

    End Sub

    Sub Application_BeginRequest(ByVal sender As Object, ByVal e As EventArgs)
        ' This runs at the start of every request, before any page code. The result of IsLicensed
        ' is not used here.
        Dim lic As New Licensing
        lic.IsLicensed()
        lic = Nothing
    End Sub

    Sub Application_AuthenticateRequest(ByVal sender As Object, ByVal e As EventArgs)

    End Sub
    Sub Application_Error(ByVal sender As Object, ByVal e As EventArgs)
        Dim SiteEx As New SiteExtras
        ' GetBaseException gives the innermost exception, so the underlying cause is logged rather
        ' than its HttpUnhandledException wrapper. The error is not cleared, so ASP.NET's usual
        ' error handling still follows.
        SiteEx.LogError(Server.GetLastError().GetBaseException())
        SiteEx = Nothing
    End Sub

    Sub Session_End(ByVal sender As Object, ByVal e As EventArgs)

    End Sub

    Sub Application_End(ByVal sender As Object, ByVal e As EventArgs)

    End Sub

End Class
