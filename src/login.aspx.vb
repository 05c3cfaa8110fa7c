Imports System.Web.Security

Public Class SignIn
    Inherits System.Web.UI.Page
    Protected WithEvents TxtUserName As System.Web.UI.WebControls.TextBox
    Protected WithEvents TxtPassword As System.Web.UI.WebControls.TextBox
    Protected WithEvents BtnSignIn As System.Web.UI.WebControls.Button
    Protected WithEvents lblError As System.Web.UI.WebControls.Label

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Response.Filter = New ResponseFilter(Response.Filter)
    End Sub

    Public Sub LoadTitle()
        Dim SiteInfo As New SiteDetails
        Response.Write(SiteInfo.Title)
        SiteInfo = Nothing
    End Sub

    'Checks the name and the password's hash against users.config
    Private Sub BtnSignIn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSignIn.Click
        Dim DMD5 As New IXRORA.DataHash.MD5
        Dim userDS As New DataSet
        userDS.ReadXmlSchema(Server.MapPath("./config/users.xsd"))
        userDS.ReadXml(Server.MapPath("./config/users.config"))
        Dim userDR As DataRow
        For Each userDR In userDS.Tables("User").Rows
            If userDR(0) = Trim(TxtUserName.Text) AndAlso DMD5.Verify(TxtPassword.Text, userDR(2)) Then
                userDS.Dispose()
                FormsAuthentication.RedirectFromLoginPage(userDR(0), False)
                Exit Sub
            End If
        Next
        userDS.Dispose()
        lblError.Text = "Wrong user name or password"
    End Sub
End Class
