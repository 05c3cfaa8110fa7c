Imports System
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web.Mail

Public Class Menu
    Inherits System.Web.UI.UserControl
    Protected WithEvents PanelUser As System.Web.UI.WebControls.Panel
    Protected WithEvents PanelAdmin As System.Web.UI.WebControls.Panel

#Region " Web Form Designer Generated Code "

    'This call is required by the ASP.NET Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Response.Filter = New ResponseFilter(Response.Filter)

        If (Me.Page.User.Identity.IsAuthenticated) Then
            PanelUser.Visible = True
            PanelAdmin.Visible = True
        Else
            PanelUser.Visible = True
            PanelAdmin.Visible = False
        End If


    End Sub

End Class
