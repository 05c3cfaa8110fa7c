Imports System.IO
Imports System.Text.RegularExpressions
Imports Xunit

' The photo pages: AlbumView.aspx, picview.aspx, PicScaler.aspx, ImageArchive.aspx, imagecomment.aspx
<Collection("site")>
Public Class PhotoTests
    ''' <summary>
    ''' Every test in the "site" collection shares this fixture and its files, so any test that
    ''' changes config or options restores them in a Finally block.
    ''' </summary>
    Private ReadOnly Site As SharedSite

    Public Sub New(site As SharedSite)
        Me.Site = site
    End Sub

    Private Function PictureCount() As Integer
        ' Counts only .jpg files, which is the total the album page must report. Any other files
        ' in the folder are left out of the count.
        Return Directory.GetFiles(Site.PathOf("photos/sample"), "*.jpg").Length
    End Function

    ' Sets the picture options on admin/config.aspx, keeping the others
    Public Shared Sub SetPictureOptions(browser As Browser, value As String)
        ' Loads the config page before posting so the post carries that page's form state.
        ' Anti-leech, timestamp and thumbnail lock are all set to the same value.
        browser.Get("admin/config.aspx")
        browser.Post("DDLAntiLeech", value, "DDLTimeStamp", value, "DDLThumbLock", value, "BtnMainConfigApply", "Apply")
        Assert.Contains("Changes Applied!", browser.Html)
    End Sub

    <Fact>
    Public Sub AlbumViewListsAlbumsAndPagesThumbnailsByTwenty()
        ' Text files are dropped into the album so that the picture count and the paging show that
        ' files which are not pictures are ignored.
        For i As Integer = 1 To 5
            File.WriteAllText(Site.PathOf("photos/sample/notes" & i & ".txt"), "Not a picture")
        Next
        Dim browser As New Browser(Site)
        browser.Get("AlbumView.aspx")
        Assert.Contains("<a href=AlbumView.aspx?Album=Sample>Sample - Sample pictures</a>", browser.Html)
        browser.Get("AlbumView.aspx?Album=Sample")
        Dim count = PictureCount()
        Assert.Contains(count & " Pictures", browser.Html)
        Assert.Equal(20, Regex.Matches(browser.Html, "<img src='PicScaler.aspx\?Album=Sample&file=[^']*&res=85'").Count)
        Assert.Contains("<a href=AlbumView.aspx?Album=Sample&Page=2>Next >></a>", browser.Html)
        browser.Get("AlbumView.aspx?Album=Sample&Page=2")
        ' Thumbnails are paged by twenty, so page 2 holds whatever is left, up to 20; with 27
        ' pictures, Min(27 - 20, 20) = 7.
        Assert.Equal(Math.Min(count - 20, 20), Regex.Matches(browser.Html, "<img src='PicScaler.aspx").Count)
        Assert.Contains("<a href=AlbumView.aspx?Album=Sample&Page=1><< Previous</a>", browser.Html)
        ' The query parameters come in reverse order here, which checks that page 1 does not
        ' depend on their order.
        browser.Get("AlbumView.aspx?Page=1&Album=Sample")
        Assert.Equal(20, Regex.Matches(browser.Html, "<a href='picview.aspx\?Album=Sample&file=").Count)
        Assert.Contains("<a href=AlbumView.aspx?Album=Sample&Page=2>Next >></a>", browser.Html)
    End Sub

    <Fact>
    Public Sub PicViewShowsThePictureAndFollowsTheChosenResolution()
        Dim browser As New Browser(Site)
        ' The second argument is the page the request comes from. Picview echoes it back as the
        ' "Return to Album at previous location" link checked below.
        browser.Get("picview.aspx?Album=Sample&file=pic02.jpg", Site.Root & "AlbumView.aspx?Album=Sample&Page=2")
        Assert.Contains("<img src=""PicScaler.aspx?Album=Sample&file=pic02.jpg"" id=""ImageMain"" />", browser.Html)
        Assert.Contains("<strong>pic02.jpg</strong>", browser.Html)
        Assert.Contains("<a href=AlbumView.aspx?Album=Sample>Sample pictures</a>", browser.Html)
        Assert.Contains("href=""AlbumView.aspx?Album=Sample&amp;Page=2"">Return to Album at previous location", browser.Html)
        Assert.Contains("href=""imagecomment.aspx?Album=Sample&amp;file=pic02.jpg""", browser.Html)

        ' Posting back with DDLResolutions as the event target fires the dropdown's change
        ' handling. The choice is kept in the PicRes cookie, and a later plain GET then adds
        ' &res=800 and preselects that option.
        browser.Post("DDLResolutions", "800", "__EVENTTARGET", "DDLResolutions")
        Assert.Equal("800", browser.Cookies.GetCookies(New Uri(Site.Root))("PicRes").Value)
        browser.Get("picview.aspx?Album=Sample&file=pic02.jpg")
        Assert.Contains("<img src=""PicScaler.aspx?Album=Sample&file=pic02.jpg&res=800""", browser.Html)
        Assert.Contains("<option selected=""selected"" value=""800"">", browser.Html)

        ' A delete without signing in is refused and the file stays on disk.
        browser.Post("__EVENTTARGET", "LBImageDelete")
        Assert.Contains("You must be logged in to delete images", browser.Html)
        Assert.True(File.Exists(Site.PathOf("photos/sample/pic02.jpg")))
    End Sub

    <Fact>
    Public Sub PicViewDeleteRemovesThePictureWithItsCommentAndDescription()
        ' A comment and a description are added first, so the delete can be checked to remove the
        ' picture's entries from both config files.
        Site.AddPicture("sample", "doomed.jpg")
        Dim browser As New Browser(Site)
        browser.SignIn()
        browser.Get("imagecomment.aspx?Album=Sample&file=doomed.jpg")
        browser.Post("TBName", "Eve", "DDLRating", "3", "TBComment", "Going soon", "ButtSubmit", "Add Comment")
        browser.Get("admin/image.aspx?Album=Sample&file=doomed.jpg")
        browser.Post("TxtName", "Doomed", "TxtDescription", "Not for long", "BtnSave", "Save")
        browser.Get("picview.aspx?Album=Sample&file=doomed.jpg")
        browser.Post("__EVENTTARGET", "LBImageDelete")
        Assert.Contains("Image Deleted Sucessfully", browser.Html)
        Assert.False(File.Exists(Site.PathOf("photos/sample/doomed.jpg")))
        Assert.DoesNotContain("doomed.jpg", File.ReadAllText(Site.PathOf("config/imagecomments.config")))
        Assert.DoesNotContain("doomed.jpg", File.ReadAllText(Site.PathOf("config/imagedescriptions.config")))

        ' The file sits in the site root and the album name is one no config defines. The delete
        ' reports the file as missing and leaves it in place, so the path is found through the
        ' album and not from the bare file name.
        File.Copy(Site.Picture(), Site.PathOf("loose.jpg"), True)
        browser.Get("picview.aspx?Album=Gone&file=loose.jpg")
        browser.Post("__EVENTTARGET", "LBImageDelete")
        Assert.Contains("Delete Failed: File Does NOT Exsist", browser.Html)
        Assert.True(File.Exists(Site.PathOf("loose.jpg")))
    End Sub

    <Fact>
    Public Sub PicScalerScalesStampsGuardsAndFallsBack()
        Dim browser As New Browser(Site, followRedirects:=False)
        Dim picture = "PicScaler.aspx?Album=Sample&file=pic03.jpg"
        ' With the options off, the picture scales to the requested width and keeps a 2:1 shape:
        ' res=85 gives 85 x 42, because half of 85 is cut down to 42.
        Assert.Equal({320, 160}, Browser.JpegSize(browser.Fetch(picture & "&res=320")))
        ' This second fetch at 320 keeps the unstamped bytes to compare with the stamped version
        ' later.
        Dim plain = browser.Fetch(picture & "&res=320")
        Assert.Equal({85, 42}, Browser.JpegSize(browser.Fetch(picture & "&res=85")))
        ' A missing file is answered with a 302 to photos/error.gif. The browser does not follow
        ' redirects, so Status and Location show it.
        browser.Fetch("PicScaler.aspx?Album=Sample&file=missing.jpg&res=320")
        Assert.Equal(Net.HttpStatusCode.Found, browser.Status)
        Assert.EndsWith("photos/error.gif", browser.Location.ToString())

        Dim admin As New Browser(Site)
        admin.SignIn()
        SetPictureOptions(admin, "True")
        Try
            Dim own = Site.Root & "picview.aspx"
            ' With the options on and a request from the site's own page, the 85 thumbnail comes
            ' back square. The 320 picture keeps its size, but its bytes differ from the plain
            ' one. A request from another host gets a 320 x 240 image instead.
            Assert.Equal({85, 85}, Browser.JpegSize(browser.Fetch(picture & "&res=85", own)))
            Dim stamped = browser.Fetch(picture & "&res=320", own)
            Assert.Equal({320, 160}, Browser.JpegSize(stamped))
            Assert.NotEqual(plain, stamped)
            Assert.Equal({320, 240}, Browser.JpegSize(browser.Fetch(picture & "&res=320", "http://elsewhere.example/page.html")))
        Finally
            ' The options are reset even on failure, because other tests share the site.
            SetPictureOptions(admin, "False")
        End Try
    End Sub

    <Fact>
    Public Sub ImageArchiveFindsTodaysPictures()
        Site.AddPicture("sample", "archived.jpg")
        ' A name with an apostrophe and a # checks encoding: the URL must read Bob%27s+%231.jpg
        ' and the alt text &#39;.
        Site.AddPicture("sample", "Bob's #1.jpg")
        Dim browser As New Browser(Site)
        browser.Get("ImageArchive.aspx")
        ' Captures the Date value of today's day link and the picture count shown beside it.
        Dim day = Regex.Match(browser.Html, "<a href=ImageArchive.aspx\?Date=([^>]*)>" & Date.Today.Day & "\((\d+)\)</a>")
        Assert.True(day.Success)
        browser.Get("ImageArchive.aspx?Date=" & day.Groups(1).Value)
        Assert.Contains("<a href='ImageArchive.aspx?Album=Sample&Date=" & day.Groups(1).Value & "'>" & day.Groups(2).Value & " Images Viewable</a>", browser.Html)
        browser.Get("ImageArchive.aspx?Album=Sample&Date=" & day.Groups(1).Value)
        Assert.Equal(Math.Min(CInt(day.Groups(2).Value), 20), Regex.Matches(browser.Html, "<img src='PicScaler.aspx\?Album=Sample&file=").Count)
        Assert.Contains("Return to Search Results", browser.Html)
        ' The left operand is read before Get replaces Html, so pages holds page 1 followed by
        ' page 2. The new picture may be on either page.
        Dim pages = browser.Html & browser.Get("ImageArchive.aspx?Album=Sample&Date=" & day.Groups(1).Value & "&Page=2")
        Assert.Contains("<a href='picview.aspx?Album=Sample&file=Bob%27s+%231.jpg'><img src='PicScaler.aspx?Album=Sample&file=Bob%27s+%231.jpg&res=85' alt='Bob&#39;s #1.jpg'></a>", pages)
    End Sub

    <Fact>
    Public Sub ImageCommentsAreRatedAveragedAndListed()
        Site.AddPicture("sample", "rated.jpg")
        Dim browser As New Browser(Site)
        browser.Get("imagecomment.aspx?Album=Sample&file=rated.jpg")
        Assert.Contains("Comments: 0", browser.Text())
        Assert.Contains("Average rating: Not Yet Rated", browser.Text())
        browser.Post("TBName", "Ann", "DDLRating", "4", "TBComment", "Lovely [b]blue[/b]", "ButtSubmit", "Add Comment")
        Assert.Contains("Comment recorded", browser.Html)
        browser.Get("imagecomment.aspx?Album=Sample&file=rated.jpg")
        browser.Post("TBName", "Bob", "DDLRating", "1", "TBComment", "Meh", "ButtSubmit", "Add Comment")
        browser.Get("imagecomment.aspx?Album=Sample&file=rated.jpg")
        ' A rating of 0 counts as a comment but not as a rating, so three comments give two
        ' ratings and an average of (4 + 1) / 2 = 2.5.
        browser.Post("TBName", "Cy", "DDLRating", "0", "TBComment", "No opinion", "ButtSubmit", "Add Comment")
        browser.Get("imagecomment.aspx?Album=Sample&file=rated.jpg")
        Assert.Contains("Comments: 3 Ratings: 2 Average rating: 2.5", browser.Text())
        browser.Post("__EVENTTARGET", "LBViewComments")
        Assert.Contains("<p>Ann rated it 4 on ", browser.Html)
        ' The brackets are HTML-encoded, so the bracket tags show as literal text and are not
        ' turned into markup.
        Assert.Contains("Lovely &#91;b&#93;blue&#91;/b&#93;", browser.Html)
        Assert.Contains("Cy rated it 0", browser.Html)

        Dim config = Site.PathOf("config/ps_config.config")
        Dim original = File.ReadAllText(config)
        Directory.CreateDirectory(Site.PathOf("photos/other"))
        Site.AddPicture("other", "rated.jpg")
        ' Adds an album named Other, placed before the <HTML> element of ps_config. The same file
        ' name there must show no comments, so comments are kept apart by album and not by file
        ' name alone.
        File.WriteAllText(config, original.Insert(original.IndexOf("<HTML>"), "<PhotoAlbum><Name>Other</Name><Description>Others</Description><Location>~/photos/other/</Location></PhotoAlbum>"))
        Try
            browser.Get("imagecomment.aspx?Album=Other&file=rated.jpg")
            Assert.Contains("Comments: 0", browser.Text())
            browser.Post("__EVENTTARGET", "LBViewComments")
            Assert.DoesNotContain("rated it", browser.Html)
        Finally
            File.WriteAllText(config, original)
        End Try

        ' Brackets in a file name are also encoded where picview shows it.
        Site.AddPicture("sample", "photo[1].jpg")
        browser.Get("imagecomment.aspx?Album=Sample&file=photo[1].jpg")
        Assert.Contains("<strong>photo&#91;1&#93;.jpg</strong>", browser.Html)
    End Sub
End Class
