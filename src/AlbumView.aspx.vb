Imports System
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.IO
Imports System.Data
Imports System.Net.Mail
Public Class view
    Inherits System.Web.UI.Page
    Protected WithEvents PanelThumbs As System.Web.UI.WebControls.Panel
    Protected WithEvents PanelAlbumList As System.Web.UI.WebControls.Panel
    Protected WithEvents lblAlbumTitle As System.Web.UI.WebControls.Label
    Protected WithEvents lblAlbumDesc As System.Web.UI.WebControls.Label
    Protected WithEvents lblAlbumCount As System.Web.UI.WebControls.Label
    Protected WithEvents lblAlbumThumbHTML As System.Web.UI.WebControls.Label
    Protected WithEvents lblAlbumListHTML As System.Web.UI.WebControls.Label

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
        If Not Request.QueryString("Album") Is Nothing Then
            PanelAlbumList.Visible = False
            PanelThumbs.Visible = True
            Load_Thumbs()
        Else
            PanelAlbumList.Visible = True
            PanelThumbs.Visible = False
            Load_Index()
        End If
    End Sub

    Sub LoadTitle()
        Dim SiteTitles As New SiteDetails
        Response.Write(SiteTitles.Title)
        SiteTitles = Nothing
    End Sub

    Sub Load_Index()
        Dim AlbumQuery As String

        Dim ds As New DataSet
        ds.ReadXmlSchema(Server.MapPath("./config/ps_config.xsd"))
        ds.ReadXml(Server.MapPath("./config/PS_Config.config"))
        Dim photoalbums As DataRow()
        photoalbums = ds.Tables("PhotoAlbum").Select("", "Name ASC")
        For Each Album_Item As DataRow In photoalbums
            AlbumQuery = Album_Item.Item(0)
            AlbumQuery = AlbumQuery.Replace(" ", "+")
            lblAlbumListHTML.Text += "<a href=AlbumView.aspx?Album=" + AlbumQuery & ">" & Album_Item.Item(0) & " - " & Album_Item.Item(1) & "</a><br />"
        Next
        If Not (ds Is Nothing) Then ds.Dispose()
    End Sub

    Sub Load_Thumbs()
        Dim SiteExtras As New SiteExtras
        Dim Counter1 As Int16
        Dim PictureCount As Int16
        Dim Rowcount As Int16 = 1
        Dim PageStart As Double
        Dim pages As Double
        Dim Path As String

        If IsNumeric(Request.QueryString("Page")) Then
            pages = Request.QueryString("Page")
            PageStart = (20 * (pages - 1))
            PageStart -= 1
        Else
            PageStart -= 1
            pages = 1
        End If

        Dim RecordPath As DataRow
        Dim PathColumn As DataColumn
        Dim ds As New DataSet
        ds.ReadXmlSchema(Server.MapPath("./config/ps_config.xsd"))
        ds.ReadXml(Server.MapPath("./config/ps_config.config"))
        Dim photoalbums As DataRow()
        photoalbums = ds.Tables("PhotoAlbum").Select("Name='" & Request.QueryString("Album").Replace("'", "''") & "'")
        If photoalbums.Length > 1 Then
            Throw New Exception("Configuration Error!")
        End If
        If photoalbums.Length < 1 Then
            Throw New Exception("Album Not in Configuration")
        End If

        For Each RecordPath In photoalbums
            For Each PathColumn In RecordPath.Table.Columns
                Path = RecordPath.Item(2)
                lblAlbumDesc.Text = RecordPath.Item(1)                              'pulls and displays the album description
                lblAlbumTitle.Text = RecordPath.Item(0)                             'pulls and displays the album title
            Next
        Next
        Dim Dir_Info As New DirectoryInfo(Server.MapPath(Path))
        Dim Files() As FileInfo = Dir_Info.GetFiles("*.*")

        For Each file_Properties As FileInfo In Files
            If Counter1 > PageStart And Counter1 < PageStart + 21 Then
                Dim file_Extension As String = file_Properties.Extension.ToLower     'gets file extension for check (in lower case)
                Dim IsPicture As Boolean = False
                Select Case file_Extension                                 'compares the extension aquired with the if conditions specified in the IF clauses.
                    Case ".jpg"
                        IsPicture = True
                    Case ".jpeg"
                        IsPicture = True
                    Case ".gif"
                        IsPicture = True
                    Case ".png"
                        IsPicture = True
                    Case ".bmp"
                        IsPicture = True
                End Select
                If IsPicture = True Then                                         'if the extension is valid then the space to show the thumbnail is printed as well as the thumbnail image and link to fullsize image.
                    lblAlbumThumbHTML.Text = lblAlbumThumbHTML.Text & "<a href='picview.aspx?Album=" & Server.UrlEncode(Request.QueryString("Album")) & "&file=" & Server.UrlEncode(file_Properties.Name) & "'><img src='PicScaler.aspx?Album=" & Server.UrlEncode(Request.QueryString("Album")) & "&file=" & Server.UrlEncode(file_Properties.Name) & "&res=85' alt='" & Server.HtmlEncode(file_Properties.Name) & "'></a>&nbsp"
                    If Rowcount = 5 Then                                            'prints a line break every time 5 pics have been displayed to stop the page from stretching too much. 
                        lblAlbumThumbHTML.Text = lblAlbumThumbHTML.Text & "<br />"
                        Rowcount = 0
                    End If
                    Rowcount = Rowcount + 1
                End If
            End If
            Dim CounterExtension As String = file_Properties.Extension.ToLower
            Select Case CounterExtension                           'compares the extension aquired with the if conditions specified in the IF clauses.
                Case ".jpg"
                    PictureCount = PictureCount + 1
                Case ".jpeg"
                    PictureCount = PictureCount + 1
                Case ".gif"
                    PictureCount = PictureCount + 1
                Case ".png"
                    PictureCount = PictureCount + 1
                Case ".bmp"
                    PictureCount = PictureCount + 1
            End Select
            Counter1 = PictureCount                                 'counts the pictures before the next file
        Next

        lblAlbumCount.Text = PictureCount & " Pictures"
        lblAlbumThumbHTML.Text = lblAlbumThumbHTML.Text & SiteExtras.PrintPages(PictureCount, Request.QueryString("Album").ToString, pages, "AlbumView.aspx", "")
        If Not (ds Is Nothing) Then ds.Dispose()
    End Sub

End Class
