Imports System.Globalization
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Xml.Linq
Imports Xunit

' Sign-in and the pages under admin/
<Collection("site")>
Public Class AdminTests
    Private ReadOnly Site As SharedSite

    Public Sub New(site As SharedSite)
        Me.Site = site
    End Sub

    <Fact>
    Public Sub SignInChecksThePasswordAndGuardsTheAdminPages()
        Dim browser As New Browser(Site)
        browser.Get("admin/stats.aspx")
        Assert.Equal("/CalneLio/login.aspx", browser.Url.AbsolutePath)
        browser.Post("TxtUserName", "admin", "TxtPassword", "wrong", "BtnSignIn", "Sign in")
        Assert.Contains("Wrong user name or password", browser.Html)
        browser.Post("TxtUserName", "admin", "TxtPassword", "calnelio", "BtnSignIn", "Sign in")
        Assert.Equal("/CalneLio/admin/stats.aspx", browser.Url.AbsolutePath)
    End Sub

    <Fact>
    Public Sub BlogEntriesArePreviewedAddedEditedAndDeletedWithTheirComments()
        Dim browser As New Browser(Site)
        browser.SignIn()
        Dim subject = "Admin entry " & Guid.NewGuid().ToString("N")
        browser.Get("admin/blog.aspx")
        browser.Post("TxtSubject", subject, "TxtText", "Some [i]words[/i]", "ButtonPreview", "Preview")
        Assert.Contains("<h3>" & subject & "</h3><p>Some <i>words</i></p>", browser.Html)
        browser.Post("BtnBlogAdd", "Post this entry")
        Assert.Contains("Your Blog Entry Posted Successfully!", browser.Html)
        browser.Get("default.aspx")
        Assert.Contains(subject, browser.Html)
        Assert.Contains(">Administrator</a>", browser.Html)

        browser.Get("admin/blog.aspx?a=edit")
        Dim id = Regex.Match(browser.Html, "<a href=blog.aspx\?a=edit&id=(\d+)>" & subject & "</a></td><td>admin</td>").Groups(1).Value
        Assert.NotEqual("", id)
        browser.Get("blogcomments.aspx?BlogID=" & id)
        browser.Post("TxtName", "Ann", "TxtComment", "Doomed comment", "Button1", "Add Comment")
        Dim later = BlogTests.AddEntry(browser, "Later entry " & Guid.NewGuid().ToString("N"), "Stays")
        browser.Get("blogcomments.aspx?BlogID=" & later)
        browser.Post("TxtName", "Bo", "TxtComment", "Kept comment", "Button1", "Add Comment")
        browser.Get("admin/blog.aspx?a=edit&id=" & id)
        Assert.Contains("value=""" & subject & """", browser.Html)
        browser.Post("TxtUpdateSubject", subject & " edited", "TxtUpdateText", "New words", "Button2", "Update")
        Assert.Contains("Update Done!", browser.Html)
        browser.Get("default.aspx?BlogID=" & id)
        Assert.Contains(subject & " edited", browser.Html)
        Assert.Contains("New words", browser.Html)

        browser.Get("admin/blog.aspx?a=edit&id=" & id)
        browser.Post("Button3", "Delete")
        Assert.DoesNotContain(subject, File.ReadAllText(Site.PathOf("config/blog.config")))
        Assert.DoesNotContain("Doomed comment", File.ReadAllText(Site.PathOf("config/blogcomments.config")))
        Assert.Contains("Kept comment", File.ReadAllText(Site.PathOf("config/blogcomments.config")))
        Assert.NotEqual(later, BlogTests.AddEntry(browser, "Newer entry " & Guid.NewGuid().ToString("N"), "After the delete"))
    End Sub

    <Fact>
    Public Sub UploadNamesThePictureAndRefusesWhatItShould()
        Dim browser As New Browser(Site)
        browser.SignIn()
        Dim picture = File.ReadAllBytes(Site.Picture())
        Dim name = "up" & Guid.NewGuid().ToString("N").Substring(0, 8)
        browser.Get("admin/IXRORA_Upload.aspx")
        Assert.Contains("<option value=""0"">Sample</option>", browser.Html)
        browser.PostFile("File1", name & ".jpg", picture, "DDLAlbum", "0", "Button1", "Upload")
        Assert.Contains("Image Uploaded", browser.Html)
        Assert.Contains("src=""../picscaler.aspx?Album=Sample&amp;file=" & name & ".jpg&amp;res=800""", browser.Html)
        Assert.True(File.Exists(Site.PathOf("photos/sample/" & name & ".jpg")))
        browser.PostFile("File1", name & ".jpg", picture, "DDLAlbum", "0", "Button1", "Upload")
        Assert.Contains("File Exsists, Please check overwrite option", browser.Html)
        browser.PostFile("File1", name & ".jpg", picture, "DDLAlbum", "0", "CBOverwrite", "on", "Button1", "Upload")
        Assert.Contains("Image Uploaded", browser.Html)
        browser.PostFile("File1", "x.jpg", picture, "DDLAlbum", "0", "CBOverwrite", Nothing, "TxtName", name & "typed", "Button1", "Upload")
        Assert.True(File.Exists(Site.PathOf("photos/sample/" & name & "typed.jpg")))
        Dim before = Directory.GetFiles(Site.PathOf("photos/sample")).Length
        browser.PostFile("File1", "x.jpg", picture, "DDLAlbum", "0", "TxtName", "", "CBGenRandom", "on", "Button1", "Upload")
        Assert.Matches("file=\d{8}\.jpg", browser.Html)
        Assert.Equal(before + 1, Directory.GetFiles(Site.PathOf("photos/sample")).Length)
        browser.PostFile("File1", name & " (1).jpg", picture, "DDLAlbum", "0", "CBGenRandom", Nothing, "Button1", "Upload")
        Assert.Contains("src=""../picscaler.aspx?Album=Sample&amp;file=" & name & "+(1).jpg&amp;res=800""", browser.Html)
        browser.PostFile("File1", "x.jpg", picture, "DDLAlbum", "0", "TxtName", name & "'s #2", "Button1", "Upload")
        Assert.Contains("<a href='../picview.aspx?Album=Sample&file=" & name & "%27s+%232.jpg' target='_blank'>", browser.Html)
        Assert.True(File.Exists(Site.PathOf("photos/sample/" & name & "'s #2.jpg")))
        browser.PostFile("File1", "notes.txt", picture, "DDLAlbum", "0", "CBGenRandom", Nothing, "Button1", "Upload")
        Assert.Contains("Please check the file and upload again", browser.Html)
        browser.PostFile("File1", "y.jpg", picture, "DDLAlbum", "Please Select an Album", "Button1", "Upload")
        Assert.Contains("Please select an album for the image", browser.Html)
        Assert.False(File.Exists(Site.PathOf("photos/sample/y.jpg")))
    End Sub

    <Fact>
    Public Sub ConfigChangesOptionsAlbumsAndUsers()
        Dim browser As New Browser(Site)
        browser.SignIn()
        browser.Get("admin/config.aspx")
        Dim title = Regex.Match(browser.Html, "value=""([^""]*)"" name=""TxtSiteTitle""").Groups(1).Value
        browser.Post("TxtSiteTitle", "Renamed site", "BtnMainConfigApply", "Apply")
        Assert.Contains("<title>Renamed site</title>", browser.Get("weblog.aspx"))
        browser.Get("admin/config.aspx")
        browser.Post("TxtSiteTitle", title, "BtnMainConfigApply", "Apply")

        Dim album = "Album" & Guid.NewGuid().ToString("N").Substring(0, 8)
        browser.Get("admin/config.aspx")
        browser.Post("__EVENTTARGET", "LBPhotoConfig")
        browser.Post("TxtNewName", album, "TxtNewDesc", "New one", "TxtNewLoc", "~/photos/" & album & "/", "BtnPhotoAdd", "Add album")
        Assert.Contains("Album Added", browser.Html)
        Assert.True(Directory.Exists(Site.PathOf("photos/" & album)))
        Dim index = Regex.Match(browser.Html, "<option value=""(\d+)"">" & album & "</option>").Groups(1).Value
        browser.Post("DDLAlbum", index, "__EVENTTARGET", "DDLAlbum")
        Assert.Contains("value=""New one"" name=""TxtUpDesc""", browser.Html)
        browser.Post("TxtUpDesc", "Changed one", "BtnPhotoUpdate", "Update album")
        Assert.Contains("Changes Saved", browser.Html)
        Assert.Contains(album & " - Changed one", browser.Get("AlbumView.aspx"))
        browser.Get("admin/config.aspx")
        browser.Post("__EVENTTARGET", "LBPhotoConfig")
        browser.Post("DDLAlbum", index, "__EVENTTARGET", "DDLAlbum")
        browser.Post("CBDelete", "on", "__EVENTTARGET", "CBDelete")
        Assert.DoesNotContain(album, browser.Get("AlbumView.aspx"))

        Dim user = "user" & Guid.NewGuid().ToString("N").Substring(0, 8)
        browser.Get("admin/config.aspx")
        browser.Post("__EVENTTARGET", "LBUserConfig")
        browser.Post("TxtNewUser", user, "TxtNewDisplay", "New User", "TxtNewPass", "pass1", "BtnNewUser", "Add user")
        Assert.Contains("User Added", browser.Html)
        Dim profile As New Browser(Site)
        profile.Get("profile.aspx?username=" & user)
        Assert.Contains("Name: New User", profile.Text())
        Assert.Contains("Occupation: Location:", profile.Text())
        index = Regex.Match(browser.Html, "<option value=""(\d+)"">" & user & "</option>").Groups(1).Value
        browser.Post("DDLUsers", index, "__EVENTTARGET", "DDLUsers")
        browser.Post("TxtUpDisplay", "Renamed User", "TxtUpPassword", "pass2", "BtnUserUpdate", "Update user")
        Assert.Contains("Changes Saved", browser.Html)
        Dim visitor As New Browser(Site)
        visitor.SignIn(user, "pass1")
        Assert.Contains("Wrong user name or password", visitor.Html)
        visitor.SignIn(user, "pass2")
        Assert.Contains("href=""/CalneLio/admin/config.aspx""", visitor.Html)
        browser.Get("admin/config.aspx")
        browser.Post("__EVENTTARGET", "LBUserConfig")
        browser.Post("DDLUsers", index, "__EVENTTARGET", "DDLUsers")
        browser.Post("CBUserDelete", "on", "__EVENTTARGET", "CBUserDelete")
        Assert.Contains("User Deleted", browser.Html)
        Assert.DoesNotContain(user, File.ReadAllText(Site.PathOf("config/users.config")))
    End Sub

    <Fact>
    Public Sub ProfileIsEditedWithAPicture()
        Dim browser As New Browser(Site)
        browser.SignIn()
        browser.Get("admin/proProfileImage.aspx")
        Assert.Contains("value=""Administrator"" name=""TBName""", browser.Html)
        Dim picture = File.ReadAllBytes(Site.Picture())
        browser.PostFile("ProfileImage", "notes.txt", picture, "TBOccupation", "Thief", "ButtonUpdate", "Update")
        Assert.Contains("Error Occured: Please check the file and upload again", browser.Html)
        browser.Get("admin/proProfileImage.aspx")
        browser.PostFile("ProfileImage", "me.jpg", picture, "TBOccupation", "Photographer", "TBLocation", "R&D < QA", "TBEmail", "admin@example.org", "CBDisplayEmail", "on", "ButtonUpdate", "Update")
        Assert.Contains("Changes Successful", browser.Html)
        Dim src = Regex.Match(browser.Html, "<img id=""ImageProfile"" src=""(/CalneLio/photos/profileimages/\d{8}\.jpg)""").Groups(1).Value
        Assert.NotEqual("", src)
        Assert.True(File.Exists(Site.PathOf(src.Substring("/CalneLio/".Length))))
        Dim visitor As New Browser(Site)
        visitor.Get("profile.aspx?username=admin")
        Assert.Contains("Occupation: Photographer", visitor.Text())
        Assert.Contains("Email: admin@example.org", visitor.Text())
        Assert.Contains("src=""" & src & """", visitor.Html)
        Assert.Contains("Location: R&amp;D &lt; QA", visitor.Text())

        Dim editors = Enumerable.Range(1, 8).Select(Function(i) New Browser(Site)).ToList()
        For Each editor In editors
            editor.SignIn()
            editor.Get("admin/proProfileImage.aspx")
        Next
        Browser.AtOnce(editors, Sub(editor) editor.PostFile("ProfileImage", "me.jpg", picture, "TBICQ", "At once", "ButtonUpdate", "Update"))
        Assert.All(editors, Sub(editor) Assert.Contains("Changes Successful", editor.Html))
    End Sub

    <Fact>
    Public Sub StatsMatchTheDataFilesAndAlbums()
        Dim browser As New Browser(Site)
        browser.SignIn()
        browser.Get("admin/stats.aspx")
        For Each row In {"Blog|blog|Blog", "Blog comments|blogcomments|Comment", "Image comments|imagecomments|Image", "Image descriptions|imagedescriptions|Image"}
            Dim part = row.Split("|"c)
            Dim file = Site.PathOf("config/" & part(1) & ".config")
            Dim items = XDocument.Load(file).Root.Elements(part(2)).Count()
            Assert.Contains("<td>" & part(0) & "</td><td> " & items & " </td><td> " & Size(New FileInfo(file).Length) & " </td>", browser.Html)
        Next
        Dim pictures = Directory.GetFiles(Site.PathOf("photos/sample"), "*.jpg")
        Assert.Contains("1 Albums, " & pictures.Length & " Photos", browser.Html)
        Assert.Contains(Size(pictures.Sum(Function(p) New FileInfo(p).Length)), browser.Html)
    End Sub

    Private Shared Function Size(bytes As Double) As String
        If bytes < 1024 Then Return bytes.ToString("N", CultureInfo.InvariantCulture) & " Bytes"
        If bytes < 1024 * 1024 Then Return (bytes / 1024).ToString("N", CultureInfo.InvariantCulture) & " KB"
        Return (bytes / 1024 / 1024).ToString("N", CultureInfo.InvariantCulture) & " MB"
    End Function

    <Fact>
    Public Sub ImageDescriptionIsSavedAndShown()
        Site.AddPicture("sample", "described.jpg")
        Dim browser As New Browser(Site)
        browser.SignIn()
        browser.Get("admin/image.aspx?Album=Sample&file=described.jpg")
        browser.Post("TxtName", "Harbour", "TxtDescription", "Boats at [i]dawn[/i]", "BtnSave", "Save")
        Assert.Contains("Description Saved", browser.Html)
        browser.Get("picview.aspx?Album=Sample&file=described.jpg")
        Assert.Contains("<strong>Harbour</strong><br />Boats at <i>dawn</i><br />Posted ", browser.Html)
        Assert.Contains("by admin, updated N/A by N/A", browser.Html)
        browser.Get("imagecomment.aspx?Album=Sample&file=described.jpg")
        Assert.Contains("<strong>Harbour</strong>", browser.Html)

        browser.Get("admin/image.aspx?Album=Sample&file=described.jpg")
        Assert.Contains("value=""Harbour"" size=""50"" name=""TxtName""", browser.Html)
        browser.Post("TxtName", "Harbour at dawn", "BtnSave", "Save")
        browser.Get("picview.aspx?Album=Sample&file=described.jpg")
        Assert.Contains("<strong>Harbour at dawn</strong><br />Boats at <i>dawn</i>", browser.Html)
        Assert.Matches("updated \d+/\d+/\d{4} [^<]* by admin", browser.Html)

        Site.AddPicture("sample", "bare.jpg")
        Dim descriptions = XDocument.Load(Site.PathOf("config/imagedescriptions.config"))
        descriptions.Root.Add(New XElement("Image", New XElement("FileName", "bare.jpg"), New XElement("PostDate", "1/2/2026"), New XElement("OrigPoster", "admin"), New XElement("Updated", "3/4/2026"), New XElement("Album", "Sample")))
        descriptions.Save(Site.PathOf("config/imagedescriptions.config"))
        browser.Get("picview.aspx?Album=Sample&file=bare.jpg")
        Assert.Contains("<strong>bare.jpg</strong><br /><br />Posted 1/2/2026 by admin, updated N/A by N/A", browser.Html)
        browser.Get("imagecomment.aspx?Album=Sample&file=bare.jpg")
        Assert.Contains("<strong>bare.jpg</strong>", browser.Html)
    End Sub
End Class
