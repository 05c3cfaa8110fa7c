Imports System.Web

Public Class _error
    Inherits System.Web.UI.Page
    Protected WithEvents lblErrorTime As System.Web.UI.WebControls.Label

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents lblErrorPage As System.Web.UI.WebControls.Label

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    'NOTE: The following procedure is required by the Web Form Designer
    'It can be modified using the Web Form Designer.  
    'DO NOT modify it using the code editor.
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Load template to response object - this allows us to filter the response before 
        'sending it to the client.
        Response.Filter = New ResponseFilter(Response.Filter)
        PrintError()
    End Sub

    Public Sub LoadTitle()
        Dim SiteInfo As New SiteDetails
        Response.Write(SiteInfo.Title)
        SiteInfo = Nothing
    End Sub

    Public Sub PrintError()
        ' QueryString(0) takes the first value whatever its key; with no query string the page
        ' is left blank. Encoding shows the value as text rather than markup.
        If Request.QueryString.Count > 0 Then lblErrorPage.Text = Server.HtmlEncode(Request.QueryString(0).ToString)
        ' This is server local time when the page renders, not when the error occurred.
        lblErrorTime.Text = DateTime.Now.ToString
    End Sub
End Class
