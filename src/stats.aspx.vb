Imports System.Data
Imports System.IO

Partial Class stats
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' All five counters are rebuilt on every request, postbacks included; read errors are not
    ''' caught here and propagate out of Page_Load.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Wraps the existing output filter in ResponseFilter before the page renders.
        Response.Filter = New ResponseFilter(Response.Filter)
        LoadBlogStats()
        LoadImageCommStats()
        LoadBlogCommStats()
        LoadImageDescStats()
        LoadPhotoAlbumStats()
    End Sub
    ''' <summary>
    ''' Writes the SiteDetails title straight into the response at the point where it is called.
    ''' </summary>
    Public Sub LoadTitle()
        Dim SiteDetails As SiteDetails = New SiteDetails
        Response.Write(SiteDetails.Title)
        SiteDetails = Nothing
    End Sub
    ''' <summary>
    ''' Divides by 1024 at most twice and formats with "N" (two decimals): 500 gives "500.00 Bytes",
    ''' and 1572864 gives 1536, then "1.50 MB"; anything larger stays in MB.
    ''' </summary>
    Private Function FileSize(ByVal Size As Double) As String
        If Size >= 1024 Then
            Size = Size / 1024
            If Size >= 1024 Then
                Size = Size / 1024
                Return Size.ToString("N") & " MB"
            Else
                Return Size.ToString("N") & " KB"
            End If
        Else
            Return Size.ToString("N") & " Bytes"
        End If
    End Function
    ''' <summary>
    ''' Counts the rows in the first table of the blog store and reports the config file's size on
    ''' disk; the next three methods do the same for their own files.
    ''' </summary>
    Public Sub LoadBlogStats()
        Dim DS As DataSet = New DataSet
        DS.ReadXmlSchema(Server.MapPath("../config/blog.xsd"))
        DS.ReadXml(Server.MapPath("../config/blog.config"))
        lblBlogItem.Text = DS.Tables(0).Rows.Count
        Dim fi As FileInfo
        fi = New FileInfo(Server.MapPath("../config/blog.config"))
        ' FileInfo.Length is the byte count passed to FileSize, so 20480 bytes shows as "20.00
        ' KB".
        lblBlogSize.Text = FileSize(fi.Length)
        DS.Dispose()
        fi = Nothing
    End Sub
    Public Sub LoadImageCommStats()
        Dim DS As DataSet = New DataSet
        DS.ReadXmlSchema(Server.MapPath("../config/imagecomments.xsd"))
        DS.ReadXml(Server.MapPath("../config/imagecomments.config"))
        lblImageCommItem.Text = DS.Tables(0).Rows.Count
        Dim fi As FileInfo
        fi = New FileInfo(Server.MapPath("../config/imagecomments.config"))
        lblImageCommSize.Text = FileSize(fi.Length)
        DS.Dispose()
        fi = Nothing
    End Sub
    Public Sub LoadBlogCommStats()
        Dim DS As DataSet = New DataSet
        DS.ReadXmlSchema(Server.MapPath("../config/blogcomments.xsd"))
        DS.ReadXml(Server.MapPath("../config/blogcomments.config"))
        lblBlogCommItem.Text = DS.Tables(0).Rows.Count
        Dim fi As FileInfo
        fi = New FileInfo(Server.MapPath("../config/blogcomments.config"))
        lblBlogCommSize.Text = FileSize(fi.Length)
        DS.Dispose()
        fi = Nothing
    End Sub
    Public Sub LoadImageDescStats()
        Dim DS As DataSet = New DataSet
        DS.ReadXmlSchema(Server.MapPath("../config/imagedescriptions.xsd"))
        DS.ReadXml(Server.MapPath("../config/imagedescriptions.config"))
        lblImageDescItem.Text = DS.Tables(0).Rows.Count
        Dim fi As FileInfo
        fi = New FileInfo(Server.MapPath("../config/imagedescriptions.config"))
        lblImageDescSize.Text = FileSize(fi.Length)
        DS.Dispose()
        fi = Nothing
    End Sub
    Public Sub LoadPhotoAlbumStats()
        Dim DS As DataSet = New DataSet
        Dim DR As DataRow
        DS.ReadXmlSchema(Server.MapPath("../config/ps_config.xsd"))
        DS.ReadXml(Server.MapPath("../config/ps_config.config"))
        Dim matchCollect As DataRow()
        Dim dblAlbums As Double

        ' Select with no filter returns every PhotoAlbum row, so the album count is the table's
        ' row count.
        matchCollect = DS.Tables("PhotoAlbum").Select()
        dblAlbums = matchCollect.Length

        Dim dirPhotoInfo As DirectoryInfo
        Dim filInfo As FileInfo
        Dim filInfoCollection() As FileInfo
        Dim strFileExt As String
        ' These Doubles hold the running image count and byte total across all albums.
        Dim dblImages As Double = 0
        Dim dblPicSize As Double = 0

        For Each DR In matchCollect
            ' Column 2 holds a virtual path that MapPath turns into the album's folder; "*.*"
            ' lists every file directly in it, not in subfolders, and the filter below decides
            ' what counts.
            dirPhotoInfo = New DirectoryInfo(Server.MapPath(DR(2)))
            filInfoCollection = dirPhotoInfo.GetFiles("*.*")
            For Each filInfo In filInfoCollection
                ' Only the same five image extensions accepted for profile uploads are counted and
                ' summed, with case ignored by lowering first.
                strFileExt = filInfo.Extension.ToLower
                Select Case strFileExt
                    Case ".jpg", ".jpeg", ".gif", ".png", ".bmp"
                        dblPicSize = dblPicSize + filInfo.Length
                        dblImages += 1
                End Select
            Next
        Next
        ' Reads like "3 Albums, 42 Photos"; the total size goes through FileSize.
        lblAlbumItem.Text = dblAlbums & " Albums, " & dblImages & " Photos"
        lblAlbumSize.Text = FileSize(dblPicSize)
        DS.Dispose()
        matchCollect = Nothing
        DR = Nothing
        dirPhotoInfo = Nothing
    End Sub
End Class
