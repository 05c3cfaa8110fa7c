Option Explicit On

Imports System.Data
Public Class Profile
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub
#End Region

    ''' <summary>
    ''' The current filter is wrapped before any output is rendered, so all later page output passes
    ''' through ResponseFilter.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'set filter up 
        Response.Filter = New ResponseFilter(Response.Filter)
        ' With no username parameter, the page shows the error label instead of loading a profile.
        If IsNothing(Request.QueryString("username")) = True Then
            PanelProfile.Visible = False
            lblError.Visible = True
            lblError.Text = "Malformed URL Please Check The Link"
        Else

            LoadProfile()

        End If


    End Sub
    ''' <summary>
    ''' Writes the Title of a new SiteDetails straight into the response at the point where it is
    ''' called.
    ''' </summary>
    Public Sub LoadTitle()
        Dim SD As New SiteDetails
        Response.Write(SD.Title)
        SD = Nothing
    End Sub
    ''' <summary>
    ''' Loads the users file into a DataSet, selects the row whose UserName equals the query
    ''' parameter, and fills the labels from fixed column positions.
    ''' </summary>
    Public Sub LoadProfile()
        Dim DR As DataRow
        Dim DS As DataSet
        Dim DRResults As DataRow()

        Try

            DS = New DataSet
            ' The schema is read first, so the tables and columns it defines are in place before
            ' the data is loaded.
            DS.ReadXmlSchema(Server.MapPath("./config/users.xsd"))
            DS.ReadXml(Server.MapPath("./config/users.config"))
            ' Single quotes are doubled so the name stays inside the quoted filter literal, so
            ' O'Brien becomes 'O''Brien'.
            DRResults = DS.Tables(0).Select("UserName='" & Trim(Replace(Request.QueryString("username").ToString, "'", "''") & "'"))
            ' Both zero matches and more than one match lead to the same error message.
            If DRResults.Length <> 1 Then
                PanelProfile.Visible = False
                lblError.Visible = True
                lblError.Text = "User not found / Multiple users exsists"
            Else
                For Each DR In DRResults
                    ' Column 13 holds the image URL, and the value "N/A" hides the image.
                    If DR(13) = "N/A" Then
                        ImageProfile.Visible = False
                    Else
                        ImageProfile.Visible = True
                        ImageProfile.ImageUrl = CStr(DR(13))
                    End If
                    lblUser.Text = Server.HtmlEncode(CStr(DR(0)))
                    lblName.Text = Server.HtmlEncode(CStr(DR(1)))
                    lblOccupation.Text = Server.HtmlEncode(CStr(DR(3)))
                    lblLocation.Text = Server.HtmlEncode(CStr(DR(4)))
                    lblIntrests.Text = Server.HtmlEncode(CStr(DR(5)))

                    ' Column 7 must equal "True" for the address in column 6 to be shown.
                    If DR(7) = "True" Then
                        lblEmail.Text = Server.HtmlEncode(CStr(DR(6)))
                    Else
                        lblEmail.Text = "Email not publicly available"
                    End If
                    lblBIO.Text = Server.HtmlEncode(CStr(DR(8)))
                    'Instant Messangers
                    lblAIM.Text = Server.HtmlEncode(CStr(DR(9)))
                    lblMSN.Text = Server.HtmlEncode(CStr(DR(10)))
                    lblICQ.Text = Server.HtmlEncode(CStr(DR(11)))
                    lblYahoo.Text = Server.HtmlEncode(CStr(DR(12)))

                    lblError.Visible = False
                    PanelProfile.Visible = True
                Next
            End If

        Catch ex As DataException
            PanelProfile.Visible = False
            lblError.Visible = True
            lblError.Text = "Error Occured: " & ex.Message
        Finally
            ' Runs whether or not the lookup succeeded, so the DataSet is disposed on every path.
            If Not DS Is Nothing Then DS.Dispose()
        End Try
    End Sub

End Class
