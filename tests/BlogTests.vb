Imports System.Text.RegularExpressions
Imports System.Xml.Linq
Imports Xunit

' The blog's public pages: default.aspx, blogcomments.aspx, weblog.aspx, rss.aspx, profile.aspx,
' error.aspx, and the Menu and PageFooter controls
<Collection("site")>
Public Class BlogTests
    Private ReadOnly Site As SharedSite

    Public Sub New(site As SharedSite)
        Me.Site = site
    End Sub

    ' Posts an entry through admin/blog.aspx and returns its ID
    Public Shared Function AddEntry(browser As Browser, subject As String, text As String) As String
        browser.Get("admin/blog.aspx")
        browser.Post("TxtSubject", subject, "TxtText", text, "BtnSubmit", "Post")
        Assert.Contains("Your Blog Entry Posted Successfully!", browser.Html)
        browser.Get("admin/blog.aspx?a=edit")
        Return Regex.Match(browser.Html, "id=(\d+)>" & Regex.Escape(subject) & "<").Groups(1).Value
    End Function

    <Fact>
    Public Sub HomepageShowsTheLatestSixPreviewsAndOneEntryWhole()
        Dim browser As New Browser(Site)
        browser.SignIn()
        Dim mark = Guid.NewGuid().ToString("N")
        Dim id As String = ""
        For i As Integer = 1 To 7
            id = AddEntry(browser, "Home " & i & " " & mark, New String("a"c, 150) & New String("b"c, 100))
        Next
        browser.Get("default.aspx")
        Assert.Equal(6, Regex.Matches(browser.Html, "Home \d " & mark).Count)
        Assert.DoesNotContain("Home 1 " & mark, browser.Html)
        Assert.Contains(New String("a"c, 150) & New String("b"c, 50) & "...", browser.Html)
        Assert.DoesNotContain(New String("b"c, 51), browser.Html)
        Assert.Contains(">Administrator</a>", browser.Html)
        Assert.Contains("<a href=""blogcomments.aspx?BlogID=" & id & """>Comments (0)</a>", browser.Html)

        browser.Get("default.aspx?BlogID=" & id)
        Assert.Contains("Home 7 " & mark, browser.Html)
        Assert.Contains(New String("b"c, 100), browser.Html)
        Assert.DoesNotContain("Home 6 " & mark, browser.Html)
    End Sub

    ' The page's output passes through a ResponseFilter for the page, the Menu and the PageFooter, and
    ' reaches them in chunks: a long entry must come out once and whole.
    <Fact>
    Public Sub LongEntryIsShownOnceAndWhole()
        Dim browser As New Browser(Site)
        browser.SignIn()
        Dim text = "Start" & New String("é"c, 100000) & "End"
        Dim id = AddEntry(browser, "Long entry " & Guid.NewGuid().ToString("N"), text)
        browser.Get("default.aspx?BlogID=" & id)
        Assert.Equal(1, Regex.Matches(browser.Html, "Startéé").Count)
        Assert.Contains(text, browser.Html)
        Assert.Equal(1, Regex.Matches(browser.Html, "</html>").Count)
    End Sub

    <Fact>
    Public Sub CommentsAreAddedCensoredAndPagedByTen()
        Dim browser As New Browser(Site)
        Dim blogID = New Random().Next(10000, 99999).ToString()
        browser.Get("blogcomments.aspx?BlogID=" & blogID)
        browser.Post("TxtName", "Ann & Bo", "TxtEmail", "ann.o'neil@example.org", "CBShowMail", "on", "TxtSubject", "First < second", "TxtComment", "What a DARN fine day & night", "Button1", "Add Comment")
        Assert.Contains("Comment added!", browser.Html)
        Assert.Contains("First &lt; second by: <a href='mailto:ann.o&#39;neil@example.org'>Ann &amp; Bo</a>", browser.Html)
        Assert.Contains("What a d**n fine day &amp; night", browser.Html)
        For i As Integer = 2 To 11
            browser.Post("TxtName", "Bob", "TxtEmail", "bob@example.org", "TxtSubject", "", "TxtComment", "Comment " & i, "Button1", "Add Comment")
        Next
        Assert.DoesNotContain("mailto:bob@example.org", browser.Html)
        Assert.Contains("No Subject by: Bob", browser.Html)

        browser.Get("blogcomments.aspx?BlogID=" & blogID)
        Assert.Equal(10, Regex.Matches(browser.Html, " by: ").Count)
        Dim nextPage = Regex.Match(browser.Html, "id=""HLNext"" href=""([^""]*)""").Groups(1).Value
        Assert.Equal("blogcomments.aspx?BlogID=" & blogID & "&amp;Page=9", nextPage)
        browser.Get(Net.WebUtility.HtmlDecode(nextPage))
        Assert.Equal(1, Regex.Matches(browser.Html, " by: ").Count)
        Assert.Contains("Comment 11", browser.Html)
        Assert.Contains("id=""HLPrev"" href=""blogcomments.aspx?BlogID=" & blogID & "&amp;Page=-1""", browser.Html)

        Dim visitors = Enumerable.Range(1, 8).Select(Function(i) New Browser(Site)).ToList()
        For Each visitor In visitors
            visitor.Get("blogcomments.aspx?BlogID=" & blogID & "1")
        Next
        Browser.AtOnce(visitors, Sub(visitor) visitor.Post("TxtName", "Guest", "TxtComment", "At once", "Button1", "Add Comment"))
        browser.Get("blogcomments.aspx?BlogID=" & blogID & "1")
        Assert.Equal(8, Regex.Matches(browser.Html, " by: Guest").Count)
    End Sub

    <Fact>
    Public Sub WebLogCalendarLinksTheDaysEntries()
        Dim browser As New Browser(Site)
        browser.SignIn()
        Dim subject = "Day entry " & Guid.NewGuid().ToString("N")
        AddEntry(browser, subject, "Written today")
        browser.Get("weblog.aspx")
        Assert.Contains("Please select a date using the calendar", browser.Html)
        Dim day = Regex.Match(browser.Html, "<a href=weblog.aspx\?Date=([^>]*)>" & Date.Today.Day & "\((\d+)\)</a>")
        Assert.True(day.Success)

        browser.Get("weblog.aspx?Date=" & day.Groups(1).Value)
        Assert.Matches("Entries of\s+" & Regex.Escape(day.Groups(1).Value) & "\s+:\s+" & day.Groups(2).Value & "\s", browser.Html)
        Assert.Contains(subject, browser.Html)
        Assert.DoesNotContain("Please select a date", browser.Html)
    End Sub

    <Fact>
    Public Sub RssListsTheLatestEntries()
        Dim browser As New Browser(Site)
        browser.SignIn()
        Dim subject = "Feed & entry " & Guid.NewGuid().ToString("N")
        Dim id = AddEntry(browser, subject, "Fed [b]text[/b]")
        Dim title = Regex.Match(browser.Get("default.aspx"), "<title>(.*)</title>").Groups(1).Value
        Dim channel = XDocument.Parse(browser.Get("rss.aspx")).Root.Element("channel")
        Assert.Equal(title, channel.Element("title").Value)
        Assert.Equal("A personal blog and photo site", channel.Element("description").Value)
        Assert.Equal("en-us", channel.Element("language").Value)
        Dim item = channel.Elements("item").First(Function(i) i.Element("title").Value = subject)
        Assert.Equal("Fed <b>text</b>", item.Element("description").Value)
        Assert.EndsWith("/CalneLio/?blogid=" & id, item.Element("link").Value)
    End Sub

    <Fact>
    Public Sub ProfileShowsAUserOrSaysWhyNot()
        Dim browser As New Browser(Site)
        browser.Get("profile.aspx?username=admin")
        Assert.Contains("Profile of admin", browser.Text())
        Assert.Contains("Name: Administrator", browser.Text())
        Assert.Contains("Email: Email not publicly available", browser.Text())
        Assert.DoesNotContain("id=""ImageProfile""", browser.Html)
        browser.Get("profile.aspx?username=nobody")
        Assert.Contains("User not found / Multiple users exsists", browser.Html)
        Assert.DoesNotContain("Profile of", browser.Html)
        browser.Get("profile.aspx")
        Assert.Contains("Malformed URL Please Check The Link", browser.Html)
    End Sub

    <Fact>
    Public Sub FailingPageSendsTheBrowserToTheErrorPage()
        Dim browser As New Browser(Site)
        browser.Get("AlbumView.aspx?Album=NoSuchAlbum")
        Assert.Equal("/CalneLio/error.aspx", browser.Url.AbsolutePath)
        Assert.Contains("Page: /CalneLio/AlbumView.aspx", browser.Text())
        Assert.Matches("Time: \d+/\d+/\d{4} ", browser.Text())
        browser.Get("error.aspx")
        Assert.Equal("/CalneLio/error.aspx", browser.Url.PathAndQuery)
        Assert.Contains("Sorry, the page failed", browser.Html)
    End Sub

    <Fact>
    Public Sub MenuShowsAdminLinksOnlyWhenSignedInAndFooterTheVersion()
        Dim browser As New Browser(Site)
        browser.Get("weblog.aspx")
        Assert.Contains("href=""/CalneLio/AlbumView.aspx""", browser.Html)
        Assert.DoesNotContain("/CalneLio/admin/", browser.Html)
        Assert.Contains("Version 1.0.0.0 , compiled Thursday, June 3rd, 2004", browser.Text())
        browser.SignIn()
        browser.Get("weblog.aspx")
        Assert.Contains("href=""/CalneLio/admin/config.aspx""", browser.Html)
    End Sub
End Class
