Option Explicit On

Imports System.Web.UI.WebControls
Imports System.Configuration
Imports System.Data.SqlClient
Imports System.Data
Imports System.Web.Mail
Imports System.Web.UI
Imports System.Text.RegularExpressions

Public Class imagecomment
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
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
    ''' Redirects to AlbumView.aspx on a first request that lacks Album or File, unless an A
    ''' parameter is present. Details load on every request, including postbacks.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Response.Filter = New ResponseFilter(Response.Filter)

        If IsPostBack = False AndAlso Request.QueryString("A") Is Nothing Then
            If Request.QueryString("Album") Is Nothing Then
                Response.Redirect("AlbumView.aspx")
            ElseIf Request.QueryString("File") Is Nothing Then
                Response.Redirect("AlbumView.aspx")
            End If
        End If
        Dim Details As New ImageComments
        Try
            lblDetails.Text = Details.ImgDetails(Request.QueryString("file").ToString, Request.QueryString("Album").ToString)
            ' Request.Url.Query already starts with "?", so the link to the full image keeps the
            ' same Album and File parameters.
            HLOrigImg.NavigateUrl = "picview.aspx" + Request.Url.Query
        Finally
            Details = Nothing
        End Try

    End Sub
    ''' <summary>
    ''' Writes the site title directly into the response where it is called.
    ''' </summary>
    Sub LoadTitle()
        Dim siteInfo As New SiteDetails
        Response.Write(siteInfo.Title)
        siteInfo = Nothing
    End Sub


    ''' <summary>
    ''' Switches to view mode. It hides the add panel, shows the comments and swaps which toggle
    ''' link is visible. LBCAdd_Click does the reverse.
    ''' </summary>
    Private Sub LBViewComments_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LBViewComments.Click
        PanelCAdd.Visible = False
        PanelCView.Visible = True
        LBViewComments.Visible = False
        LBCAdd.Visible = True
        ShowComment()
    End Sub

    Private Sub LBCAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LBCAdd.Click
        PanelCAdd.Visible = True
        PanelCView.Visible = False
        LBViewComments.Visible = True
        LBCAdd.Visible = False

    End Sub

    Private Sub ButtSubmit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtSubmit.Click
        AddComment()
    End Sub
    ''' <summary>
    ''' Shared by all requests to this page in the application, so only one AddComment at a time
    ''' reads, appends to and rewrites the comments file. Without it, two concurrent posts could
    ''' each write back a copy missing the other's comment.
    ''' </summary>
    Private Shared ReadOnly CommentsLock As New Object
    Public Sub AddComment()

        Dim Drow As DataRow
        Dim ps_image As DataSet
        System.Threading.Monitor.Enter(CommentsLock)
        Try
            ps_image = New DataSet
            ps_image.ReadXmlSchema(Server.MapPath("./config/ImageComments.xsd"))
            ps_image.ReadXml(Server.MapPath("./config/ImageComments.config"))

            ' Columns 1 to 6 hold album, file, rating, poster name, post time and comment text.
            ' ShowComment reads these same indexes. Column 0 is not set here.
            Drow = ps_image.Tables("Image").NewRow

            Drow(1) = Request.QueryString("album").ToString
            Drow(2) = Request.QueryString("file").ToString
            Drow(3) = Me.DDLRating.SelectedValue
            Drow(4) = Me.TBName.Text
            Drow(5) = DateTime.Now.ToString
            Drow(6) = Me.TBComment.Text
            ps_image.Tables("Image").Rows.Add(Drow)
            ps_image.AcceptChanges()
            ps_image.WriteXml(Server.MapPath("./config/imagecomments.config"))
            Me.lblResult.Visible = True
            Me.lblResult.Text = "Comment recorded" & "<br />"

            PanelCAdd.Visible = False
            PanelCView.Visible = False
            LBCAdd.Visible = False
            LBViewComments.Visible = True

        Catch ex As System.Data.DataException
            Response.Write(ex.Message)
        Finally
            If ps_image Is Nothing = False Then
                ps_image.Dispose()
            End If
            System.Threading.Monitor.Exit(CommentsLock)
        End Try
    End Sub


    ''' <summary>
    ''' Renders the comments for the current Album and File by repeating one HTML template per
    ''' comment. The template comes from the HTML row whose Section is ImageCommentPrint. Zero or
    ''' several such rows throw.
    ''' </summary>
    Public Sub ShowComment()
        Dim temps(7) As String
        Dim dsCfg As New DataSet
        Dim dr As DataRow

        dsCfg.ReadXmlSchema(Server.MapPath("./config/ps_config.xsd"))
        dsCfg.ReadXml(Server.MapPath("./config/ps_config.config"))
        ' Need to single out the special case for this form layout
        ' obviously other jobs could be needed with other sections
        Dim drs() As DataRow = dsCfg.Tables("HTML").Select("Section='ImageCommentPrint'")
        If drs.Length <> 1 Then Throw New Exception("Configuration Error")
        Dim listing As String
        For Each dr In drs
            listing = dr(1)
        Next

        Dim sReturn As String

        ' Reset clears both the tables and the schema, so the comments schema can load into the
        ' same DataSet.
        dsCfg.Reset()
        dsCfg.ReadXmlSchema(Server.MapPath("./config/imagecomments.xsd"))
        dsCfg.ReadXml(Server.MapPath("./config/imagecomments.config"))

        temps(0) = "#PostDate#"
        temps(1) = "#Poster#"
        temps(2) = "#Rating#"
        temps(3) = "#Comment#"
        temps(4) = "#ReadURL#"
        ' These entries are regex patterns, so the brackets are escaped. The template writes tags
        ' with [ and ], which become < and > after the fields are filled. For example,
        ' "[b]#Poster#[/b]" becomes "<b>", the encoded name, then "</b>".
        temps(5) = "\["
        temps(6) = "\]"

        drs = dsCfg.Tables("Image").Select("FileName='" & Replace(Request.QueryString("file").ToString, "'", "''") & "' AND Album='" & Replace(Request.QueryString("Album").ToString, "'", "''") & "'")
        For Each dr In drs
            ' Each pass appends a fresh template copy, and earlier copies are already filled, so
            ' the replacements change only the new one. With no matching comments, sReturn stays
            ' Nothing and the label is empty.
            sReturn = sReturn & listing
            sReturn = Regex.Replace(sReturn, temps(0), ImageComments.EncodeField(dr.Item(5)))
            sReturn = Regex.Replace(sReturn, temps(1), ImageComments.EncodeField(dr.Item(4)))
            sReturn = Regex.Replace(sReturn, temps(2), ImageComments.EncodeField(dr.Item(3)))
            sReturn = Regex.Replace(sReturn, temps(3), ImageComments.EncodeField(dr.Item(6)))
            sReturn = Regex.Replace(sReturn, temps(4), "#")
            sReturn = Regex.Replace(sReturn, temps(5), "<")
            sReturn = Regex.Replace(sReturn, temps(6), ">")
        Next

        Me.LblMessageView.Visible = True
        Me.LblMessageView.Text = sReturn


        If dsCfg Is Nothing = False Then
            dsCfg.Dispose()
        End If
    End Sub
End Class
