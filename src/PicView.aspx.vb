Imports System.IO
Imports System.Data
Imports System.Web
Imports System.Text.RegularExpressions

Partial Public Class PicView
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Holds the file name taken from the second query-string value; Page_Load sets it before
    ''' ImageLoad, DescPrint and the postback event handlers read it.
    ''' </summary>
    Dim CleanFileName As String

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.ID = "Form1"

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        Response.Filter = New ResponseFilter(Response.Filter)

        ' Album and file are read by position (index 0 and 1), not by key, so any request without
        ' at least two query values is sent back to the start page; Response.Redirect ends the
        ' response here.
        If Request.QueryString.HasKeys = False Then
            Response.Redirect("default.aspx")
        ElseIf Request.QueryString.Keys.Count < 2 Then
            Response.Redirect("default.aspx")
        End If

        ' For "?Album=Trip&file=a.jpg" this takes "a.jpg" whatever the second key is called.
        CleanFileName = Request.QueryString(1).ToString()

        'Strip known bad characters
        CleanFileName = CleanFileName.Replace("..", Nothing)
        ' Applied in order: "..\pics\a.jpg" loses ".." to give "\pics\a.jpg", then the backslashes
        ' are removed to give "picsa.jpg".
        CleanFileName = CleanFileName.Replace("/", Nothing)
        CleanFileName = CleanFileName.Replace("\", Nothing)

        ' Must run after CleanFileName is set, because every image URL built there uses it.
        ImageLoad()

        If Not Request.UrlReferrer Is Nothing Then
            ' TrimEnd keeps the compare right for a root application: ApplicationPath "/" becomes
            ' "" so the target is "/albumview.aspx", while "/Pics" gives "/pics/albumview.aspx";
            ' the compare ignores case.
            If Request.UrlReferrer.AbsolutePath.ToLower = Request.ApplicationPath.TrimEnd("/"c).ToLower + "/albumview.aspx" Then
                ' Reusing the referrer's query string returns the album view to the place the user
                ' came from.
                HLBack.NavigateUrl = "AlbumView.aspx" + Request.UrlReferrer.Query
                HLBack.Text = "Return to Album at previous location"
            Else
                HLBack.Visible = False
            End If
        End If
        ' The admin page gets the same album and file query values as this page.
        HLDescAdd.NavigateUrl = "admin/image.aspx" + Request.Url.Query
        DescPrint()
        Load_Index()

    End Sub

    ''' <summary>
    ''' Writes the site title straight into the response stream at the point where it is called.
    ''' </summary>
    Sub LoadTitle()
        Dim SiteInfo As New SiteDetails
        Response.Write(SiteInfo.Title)
        SiteInfo = Nothing
    End Sub

    Sub ImageLoad()
        ' With no PicRes cookie no res parameter is sent, so PicScaler picks the size itself.
        If Request.Cookies("PicRes") Is Nothing Then
            ImageMain.Src = "PicScaler.aspx?Album=" + Server.UrlEncode(Request.QueryString(0).ToString) + "&file=" + Server.UrlEncode(CleanFileName)
        Else
            ' Val reads the leading number, so "800" takes this branch and "2000" takes the else
            ' branch, which drops the res parameter.
            If Val(Request.Cookies("PicRes").Value) <= 1600 Then
                ImageMain.Src = "PicScaler.aspx?Album=" + Server.UrlEncode(Request.QueryString(0).ToString) + "&file=" + Server.UrlEncode(CleanFileName) + "&res=" + Request.Cookies("PicRes").Value
                ' On a postback the dropdown already holds the user's new pick, and the change
                ' handler must see that pick rather than the old cookie value.
                If Not IsPostBack Then
                    DDLResolutions.SelectedValue = Request.Cookies("PicRes").Value
                End If
            Else
                ImageMain.Src = "PicScaler.aspx?Album=" + Server.UrlEncode(Request.QueryString(0).ToString) + "&file=" + Server.UrlEncode(CleanFileName)
                ImageMain.Alt = CleanFileName
            End If
        End If
        HLComment.NavigateUrl = "imagecomment.aspx" + Request.Url.Query
    End Sub

    ''' <summary>
    ''' Builds the description HTML: base text from ImgDetails, then the ImageDescPrint template
    ''' rows from PS_Config, then placeholders filled from the image's row in ImageDescriptions.
    ''' </summary>
    Sub DescPrint()
        Dim objImageDetails As New ImageComments
        Dim Name As String
        Dim StrDetails As String
        Dim TempHTML As String
        ' Here the album is read by the "Album" key, while the other methods use position 0.
        Name = objImageDetails.ImgDetails(CleanFileName, Request.QueryString("Album").ToString)
        StrDetails = Name

        Dim objDS As New Data.DataSet

        objDS.ReadXmlSchema(Server.MapPath("./config/ps_config.xsd"))
        objDS.ReadXml(Server.MapPath("./config/PS_Config.config"))


        Dim DRs As DataRow() = objDS.Tables("HTML").Select("Section='ImageDescPrint'")
        Dim DR As DataRow

        For Each DR In DRs
            ' Column 1 of each matching template row is appended in the order Select returns the
            ' rows.
            StrDetails = StrDetails + DR.Item(1)
        Next

        DRs = Nothing
        ' Reset drops the first schema and tables so the same DataSet can load the description
        ' files.
        objDS.Reset()

        'Now reset it for the image description
        objDS.ReadXmlSchema(Server.MapPath("./config/ImageDescriptions.xsd"))
        objDS.ReadXml(Server.MapPath("./config/ImageDescriptions.config"))

        ' Quotes are doubled for the filter syntax: O'Neil.jpg becomes 'O''Neil.jpg'.
        DRs = objDS.Tables("Image").Select("FileName='" + CleanFileName.Replace("'", "''") + "'")

        ' Zero rows or more than one row means only the base text is shown and the template is
        ' dropped.
        If DRs.Length <> 1 Then
            'If this happens they description file or program is malformed
            lblDescPrint.Text = Name
            Return
        End If
        ' Eight patterns, indices 0 to 7, used as regular expressions; the last two are escaped so
        ' "[b]" in the text becomes "<b>".
        Dim DescVars(7) As String
        Dim ImgName As String

        DescVars(0) = "#Name#"
        DescVars(1) = "#PostDate#"
        DescVars(2) = "#OrigPoster#"
        DescVars(3) = "#Updated#"
        DescVars(4) = "#LastPoster#"
        DescVars(5) = "#Description#"
        DescVars(6) = "\["
        DescVars(7) = "\]"

        For Each DR In DRs
            'Does the image have a nice title? If so use it, if not revert to filename
            If Not IsDBNull(DR.Item(2)) Then
                ' Column 2 is the display title; a DBNull or Nothing title falls back to the file
                ' name in column 1.
                If DR.Item(2) Is Nothing Then
                    'No nice name revert to filename
                    ImgName = DR.Item(1)
                Else
                    'Nice name use it
                    ImgName = DR.Item(2)
                End If
            Else
                'Nice name not there, revert to filename
                ImgName = DR.Item(1)
            End If

            'Check for a listing of the image in the description file
            If Not IsDBNull(DR.Item(6)) Then
                ' Column 6 fills #Updated# and column 5 fills #LastPoster#; both become "N/A" when
                ' the last poster is missing, and if only column 6 is null while column 5 has a
                ' value, both placeholders are left as they are.
                If IsDBNull(DR.Item(5)) OrElse DR.Item(5) = Nothing Then
                    'Not in the file listed with comments removing those variables
                    StrDetails = Regex.Replace(StrDetails, DescVars(3), "N/A")
                    StrDetails = Regex.Replace(StrDetails, DescVars(4), "N/A")
                Else
                    StrDetails = Regex.Replace(StrDetails, DescVars(3), DR.Item(6))
                    StrDetails = Regex.Replace(StrDetails, DescVars(4), DR.Item(5))
                End If
            Else
                If IsDBNull(DR.Item(5)) Then
                    StrDetails = Regex.Replace(StrDetails, DescVars(3), "N/A")
                    StrDetails = Regex.Replace(StrDetails, DescVars(4), "N/A")
                End If
            End If
            StrDetails = Regex.Replace(StrDetails, DescVars(0), ImgName)
            StrDetails = Regex.Replace(StrDetails, DescVars(1), DR.Item(3))
            StrDetails = Regex.Replace(StrDetails, DescVars(2), DR.Item(4))
            ' Convert.ToString turns a DBNull description into an empty string.
            StrDetails = Regex.Replace(StrDetails, DescVars(5), Convert.ToString(DR.Item(7)))
            ' The brackets are converted after the fields are filled in, so brackets inside a
            ' title or description also become angle brackets.
            StrDetails = Regex.Replace(StrDetails, DescVars(6), "<")
            StrDetails = Regex.Replace(StrDetails, DescVars(7), ">")
        Next
        lblDescPrint.Text = StrDetails

        If Not objImageDetails Is Nothing Then
            objImageDetails = Nothing
        End If
        If Not objDS Is Nothing Then
            objDS.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Lists every album from PS_Config sorted by Name; an empty filter selects all rows.
    ''' </summary>
    Sub Load_Index()
        Dim AlbumQuery As Object
        Dim DR As DataRow
        Dim objDS As New Data.DataSet

        objDS.ReadXmlSchema(Server.MapPath("./config/ps_config.xsd"))
        objDS.ReadXml(Server.MapPath("./config/PS_Config.config"))

        Dim DRs As DataRow() = objDS.Tables("PhotoAlbum").Select("", "Name ASC")

        lblAlbumListHTML.Text = Nothing
        For Each DR In DRs
            AlbumQuery = DR.Item(0)
            ' "Summer Trip" becomes "Summer+Trip", which a query string decodes back to a space;
            ' column 1 supplies the link text.
            AlbumQuery = AlbumQuery.Replace(" ", "+")
            lblAlbumListHTML.Text += "<a href=AlbumView.aspx?Album=" & AlbumQuery & ">" & DR.Item(1) & "</a><br />"
        Next

        If Not objDS Is Nothing Then
            objDS.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' This runs after Page_Load, so it replaces the image URL that ImageLoad built with one that
    ''' uses the new size.
    ''' </summary>
    Private Sub DDLResolutions_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DDLResolutions.SelectedIndexChanged
        Dim PicRes As HttpCookie

        If Request.Cookies("PicRes") Is Nothing Then
            PicRes = New HttpCookie("PicRes")
        Else
            ' The incoming cookie is reused and sent back with a new value and a 90-day expiry.
            PicRes = Request.Cookies("PicRes")
        End If

        PicRes.Value = DDLResolutions.SelectedValue
        PicRes.Expires = DateTime.Now.AddDays(90)
        Response.Cookies.Add(PicRes)

        ImageMain.Src = "PicScaler.aspx?Album=" + Server.UrlEncode(Request.QueryString(0).ToString) + "&file=" + Server.UrlEncode(CleanFileName) + "&res=" + DDLResolutions.SelectedValue

    End Sub

    Private Sub LBImageDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LBImageDelete.Click
        If User.Identity.IsAuthenticated Then
            Dim DBImage As New SiteExtras
            Dim DeleteResult As String
            ' The album comes from query position 0 and is stripped the same way as the file name.
            Dim CleanAlbum As String = Request.QueryString(0).ToString
            CleanAlbum = CleanAlbum.Replace("..", Nothing)
            CleanAlbum = CleanAlbum.Replace("/", Nothing)
            CleanAlbum = CleanAlbum.Replace("\", Nothing)
            DeleteResult = DBImage.DeleteImage(CleanFileName, CleanAlbum)
            ' DeleteImage returns "0" on success; any other string is shown to the user as the
            ' failure reason.
            If DeleteResult = "0" Then
                ImageMain.Visible = False
                lblError.Visible = True
                lblError.Text = "Image Deleted Sucessfully"
            Else
                lblError.Visible = True
                lblError.Text = "Delete Failed: " + DeleteResult + "<br />"
            End If
        Else
            lblError.Text = "You must be logged in to delete images<br />"
            lblError.Visible = True
        End If

    End Sub
End Class
