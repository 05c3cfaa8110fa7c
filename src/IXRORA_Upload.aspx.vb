Imports System
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.IO
Imports System.Data
Imports System.Text.RegularExpressions

Public Class uploader
    Inherits System.Web.UI.Page
    Protected WithEvents Button1 As System.Web.UI.WebControls.Button
    Protected WithEvents File1 As HtmlControls.HtmlInputFile
    Protected WithEvents lblError As System.Web.UI.WebControls.Label
    Protected WithEvents DDLAlbum As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Image1 As System.Web.UI.WebControls.Image
    Protected WithEvents TxtName As System.Web.UI.WebControls.TextBox
    Protected WithEvents CBGenRandom As System.Web.UI.WebControls.CheckBox
    Protected WithEvents CBOverwrite As System.Web.UI.WebControls.CheckBox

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

        ' The current filter is passed in, so the new filter wraps the existing output chain
        ' rather than replacing it.
        Response.Filter = New ResponseFilter(Response.Filter)

        ' The album list is built only on the first request; on postback the dropdown keeps its
        ' items from view state, and the post is treated as an upload.
        If Not IsPostBack Then
            LoadAlbums()
        Else
            ProcUpload()
        End If
    End Sub
    Sub LoadTitle()
        Dim SiteTitles As New SiteDetails
        Response.Write(SiteTitles.Title)
        SiteTitles = Nothing
    End Sub
    ''' <summary>
    ''' Fills the album dropdown from the config's PhotoAlbum rows. Each album's value is its row
    ''' index (0, 1, 2 …), which GetPath later uses to look the row up again. The first item gets no
    ''' value, so its value falls back to its text, which ProcUpload compares against.
    ''' </summary>
    Sub LoadAlbums()
        Dim i As Double
        Dim LI As ListItem
        Dim ds As New DataSet

        ds.ReadXmlSchema(Server.MapPath("../config/ps_config.xsd"))
        ds.ReadXml(Server.MapPath("../config/ps_config.config"))
        DDLAlbum.Items.Clear()

        LI = New ListItem
        LI.Text = "Please Select an Album"
        DDLAlbum.Items.Add(LI)

        Dim dr As DataRow
        For Each dr In ds.Tables("PhotoAlbum").Rows
            LI = New ListItem
            LI.Selected = False
            LI.Text = dr.Item(0)
            LI.Value = i
            DDLAlbum.Items.Add(LI)
            i = i + 1
        Next
        If Not (ds Is Nothing) Then ds.Dispose()
    End Sub
    ''' <summary>
    ''' Checks the upload in order: a valid image file, a chosen album, a file name that stays
    ''' inside the album folder, and no clash unless overwrite is ticked. Only then does it save the
    ''' file and show a link and an 800-wide preview.
    ''' </summary>
    Sub ProcUpload()
        If FileCheck() = True Then
            If Not DDLAlbum.SelectedValue = "Please Select an Album" Then
                Dim FilePath As String = FileName()
                Dim AlbumPath As String = GetPath()
                ' Rejects a name that resolves outside the album folder, for example a name typed
                ' into TxtName that contains "..\" segments.
                If Not IsInsideFolder(Server.MapPath(AlbumPath), Server.MapPath(AlbumPath & FilePath)) Then
                    lblError.Text = "Please check the file name and upload again"
                    Exit Sub
                End If
                If CBOverwrite.Checked = False Then
                    If File.Exists(Server.MapPath(GetPath() & FilePath)) Then
                        lblError.Text = "File Exsists, Please check overwrite option to overwrite, else rename"
                        Exit Sub
                    End If
                End If
                ' GetPath re-reads the config file on each call, so this save makes a third read
                ' of it in this request.
                File1.PostedFile.SaveAs(Server.MapPath(GetPath() & FilePath))
                lblError.Text = "Image Uploaded <br />Preview below (scaled to 800x600 settings)<br /><a href='../picview.aspx?Album=" & Server.UrlEncode(DDLAlbum.SelectedItem.Text) & "&file=" & Server.UrlEncode(FilePath) & "' target='_blank'>View Image Page Here</a>"
                Image1.Visible = True
                Image1.ImageUrl = "../picscaler.aspx?Album=" & Server.UrlEncode(DDLAlbum.SelectedItem.Text) & "&file=" & Server.UrlEncode(FilePath) & "&res=800"
            Else
                lblError.Text = "Please select an album for the image"
            End If
        Else
            lblError.Text = "Please check the file and upload again"
        End If
    End Sub
    ''' <summary>
    ''' Resolves both paths, takes the parent directory of the target, and trims trailing separators
    ''' from both. It then compares them without regard to case, so it returns True only when the
    ''' file sits directly in the folder. For example, with folder C:\a\, the target C:\a\x.jpg
    ''' gives C:\a and matches. The target C:\a\b\x.jpg gives C:\a\b and fails.
    ''' </summary>
    Private Function IsInsideFolder(ByVal folder As String, ByVal target As String) As Boolean
        Dim baseDir As String = System.IO.Path.GetFullPath(folder).TrimEnd(System.IO.Path.DirectorySeparatorChar, System.IO.Path.AltDirectorySeparatorChar)
        Dim targetDir As String = System.IO.Path.GetDirectoryName(System.IO.Path.GetFullPath(target))
        If targetDir Is Nothing Then Return False
        targetDir = targetDir.TrimEnd(System.IO.Path.DirectorySeparatorChar, System.IO.Path.AltDirectorySeparatorChar)
        Return String.Compare(baseDir, targetDir, True) = 0
    End Function
    Private Function FileCheck() As Boolean
        If (File1.PostedFile Is Nothing) Then Return False
        If File1.PostedFile.ContentLength = 0 Then Return False
        ' The pattern takes a final dot plus 2 to 6 letters or spaces. For example, "cat.JPG"
        ' yields ".jpg" and passes, "cat.tiff" is refused, and a name with no extension fails
        ' here.
        If (Regex.IsMatch(File1.PostedFile.FileName, "\.[a-zA-Z\s]{2,6}$", RegexOptions.IgnoreCase)) Then
            Dim m As MatchCollection = Regex.Matches(File1.PostedFile.FileName, "\.[a-zA-Z\s]{2,6}$", RegexOptions.IgnoreCase)
            Dim FilePostfix As String = m(0).ToString
            FilePostfix = FilePostfix.ToLower
            Select Case FilePostfix
                Case ".jpg"
                    Return True
                Case ".jpeg"
                    Return True
                Case ".gif"
                    Return True
                Case ".png"
                    Return True
                Case ".bmp"
                    Return True
                Case Else
                    Return False
            End Select
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Uses the dropdown value as a row index. For example, the third album has value "2" and reads
    ''' Rows(2). Column 2 of that row holds the album path. The file name is appended directly to
    ''' this path, so the stored path needs a trailing separator.
    ''' </summary>
    Private Function GetPath() As String
        Dim ds As New DataSet
        Dim Path As String
        Dim dr As DataRow

        ds.ReadXmlSchema(Server.MapPath("../config/ps_config.xsd"))
        ds.ReadXml(Server.MapPath("../config/ps_config.config"))

        dr = ds.Tables("PhotoAlbum").Rows(Val(DDLAlbum.SelectedValue))
        Path = dr.Item(2)
        dr = Nothing
        If Not (ds Is Nothing) Then ds.Dispose()
        Return Path
    End Function
    Private Function FileName() As String
        Dim FilePostfix As String
        Dim m As MatchCollection
        Dim RVal As String
        Dim r As New Random
        RVal = ""
        FilePostfix = File1.PostedFile.FileName.Substring(File1.PostedFile.FileName.Length - 4, 4)

        m = Regex.Matches(File1.PostedFile.FileName, "\.[a-zA-Z\s]{2,6}$", RegexOptions.IgnoreCase)
        ' The extension found by the regex is the one kept, with its original letter case.
        FilePostfix = m(0).ToString

        If CBGenRandom.Checked = False Then
            If TxtName.Text = "" Then
                ' A backslash is prepended so the pattern also matches when the browser sends a
                ' bare name. For example, "C:\pics\cat.jpg" and "cat.jpg" both yield "\cat.jpg",
                ' and the leading backslash is then removed.
                m = Regex.Matches("\" & File1.PostedFile.FileName, "\\[^\\/]+\.[a-zA-Z\s]{2,6}$", RegexOptions.IgnoreCase)
                RVal = m(0).ToString
                RVal = RVal.Remove(0, 1)
            Else
                RVal = TxtName.Text
                ' A typed name gets the uploaded file's extension added, with each "&" turned into
                ' "-".
                RVal = RVal.Replace("&", "-")
                RVal = RVal & FilePostfix
            End If
        Else
            If CBGenRandom.Checked = True Then
                ' Appends random digits from 0 to 8 until the name has eight characters, then adds
                ' the extension, giving something like "40718326.png".
                While RVal.Length <= 7
                    RVal = RVal & r.Next(0, 9)
                End While
                RVal = RVal & FilePostfix
            End If
        End If
        Return RVal
    End Function
End Class
