Imports System.Diagnostics
Imports System.IO
Imports System.Net
Imports System.Net.Http
Imports System.Net.Sockets
Imports System.Text.RegularExpressions
Imports Xunit

' Serves a copy of the built site (src/) with tools/serve.sh on a free loopback port.
' The copy leaves Global.asax out, and with it the licence check, unless a test asks for it.
Public Class Site
    Implements IDisposable

    Public Shared ReadOnly Repo As String = FindRepo(AppContext.BaseDirectory)
    Public ReadOnly Folder As String
    Public ReadOnly Root As String
    Private ReadOnly Server As Process

    Public Sub New(Optional withGlobal As Boolean = False)
        Folder = Path.Combine(Path.GetTempPath(), "calnelio-" & Guid.NewGuid().ToString("N"))
        CopyFolder(Path.Combine(Repo, "src"), Folder)
        If Not withGlobal Then File.Delete(Path.Combine(Folder, "Global.asax"))
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim port As Integer = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
        Root = "http://127.0.0.1:" & port & "/CalneLio/"
        Server = Process.Start(New ProcessStartInfo("bash", {Path.Combine(Repo, "tools", "serve.sh"), Folder, port.ToString()}))
        For i As Integer = 1 To 150
            Try
                Using client As New TcpClient("127.0.0.1", port)
                    Return
                End Using
            Catch ex As SocketException
                Threading.Thread.Sleep(200)
            End Try
        Next
        Throw New TimeoutException("the site did not start")
    End Sub

    Private Shared Function FindRepo(folder As String) As String
        While Not File.Exists(Path.Combine(folder, "tools", "serve.sh"))
            folder = Path.GetDirectoryName(folder)
        End While
        Return folder
    End Function

    Private Shared Sub CopyFolder(source As String, target As String)
        Directory.CreateDirectory(target)
        For Each name In Directory.GetFiles(source)
            File.Copy(name, Path.Combine(target, Path.GetFileName(name)))
        Next
        For Each name In Directory.GetDirectories(source)
            If Path.GetFileName(name) <> "obj" Then CopyFolder(name, Path.Combine(target, Path.GetFileName(name)))
        Next
    End Sub

    Public Function PathOf(relative As String) As String
        Return Path.Combine(Folder, relative)
    End Function

    Public Function Picture() As String
        Return Path.Combine(Repo, "tests", "data", "picture.jpg")
    End Function

    Public Sub AddPicture(album As String, name As String)
        File.Copy(Picture(), PathOf(Path.Combine("photos", album, name)), True)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Server.Kill(True)
        Server.WaitForExit()
        Directory.Delete(Folder, True)
    End Sub
End Class

' The one site that the tests of the "site" collection share, with 21 pictures in its Sample album.
Public Class SharedSite
    Inherits Site

    Public Sub New()
        For i As Integer = 1 To 21
            AddPicture("sample", "pic" & i.ToString("00") & ".jpg")
        Next
    End Sub
End Class

<CollectionDefinition("site")>
Public Class SiteCollection
    Implements ICollectionFixture(Of SharedSite)
End Class

' Drives the site as a browser would: keeps cookies, and posts a page's form with its hidden fields.
Public Class Browser
    Private ReadOnly Client As HttpClient
    Public ReadOnly Cookies As New CookieContainer()
    Public Html As String
    Public Url As Uri
    Public Status As HttpStatusCode
    Public Location As Uri

    Public Sub New(site As Site, Optional followRedirects As Boolean = True)
        Dim handler As New HttpClientHandler With {.CookieContainer = Cookies, .AllowAutoRedirect = followRedirects}
        Client = New HttpClient(handler) With {.BaseAddress = New Uri(site.Root), .Timeout = TimeSpan.FromMinutes(3)}
    End Sub

    Public Function Send(request As HttpRequestMessage) As Byte()
        Using response = Client.Send(request)
            Status = response.StatusCode
            Url = response.RequestMessage.RequestUri
            Location = response.Headers.Location
            Dim body = response.Content.ReadAsByteArrayAsync().Result
            Html = System.Text.Encoding.UTF8.GetString(body)
            Return body
        End Using
    End Function

    Public Function Fetch(path As String, Optional referer As String = Nothing) As Byte()
        Dim request As New HttpRequestMessage(HttpMethod.Get, path)
        If referer IsNot Nothing Then request.Headers.Referrer = New Uri(referer, UriKind.RelativeOrAbsolute)
        Return Send(request)
    End Function

    Public Function [Get](path As String, Optional referer As String = Nothing) As String
        Fetch(path, referer)
        Return Html
    End Function

    ' The form's fields as a browser sends them: hidden and text inputs, ticked boxes, chosen options
    ' and text areas. Nothing as a value leaves a field out, as an unticked box is.
    Public Function Post(values As Dictionary(Of String, String), Optional fileField As String = Nothing, Optional fileName As String = Nothing, Optional fileContent As Byte() = Nothing) As String
        Dim fields As New Dictionary(Of String, String)
        For Each m As Match In Regex.Matches(Html, "<input[^>]*>")
            Dim name = Attribute(m.Value, "name")
            Dim type = Attribute(m.Value, "type")
            If name Is Nothing Then Continue For
            If type = "hidden" OrElse type = "text" OrElse type = "password" Then fields(name) = If(Attribute(m.Value, "value"), "")
            If type = "checkbox" AndAlso m.Value.Contains("checked=") Then fields(name) = "on"
        Next
        For Each m As Match In Regex.Matches(Html, "<select name=""([^""]*)""[\s\S]*?</select>")
            Dim chosen = Regex.Match(m.Value, "<option selected=""selected"" value=""([^""]*)""")
            If Not chosen.Success Then chosen = Regex.Match(m.Value, "<option value=""([^""]*)""")
            If chosen.Success Then fields(m.Groups(1).Value) = WebUtility.HtmlDecode(chosen.Groups(1).Value)
        Next
        For Each m As Match In Regex.Matches(Html, "<textarea[^>]*name=""([^""]*)""[^>]*>([\s\S]*?)</textarea>")
            fields(m.Groups(1).Value) = WebUtility.HtmlDecode(m.Groups(2).Value).TrimStart(ControlChars.Cr, ControlChars.Lf, ControlChars.Tab)
        Next
        For Each pair In values
            fields(pair.Key) = pair.Value
        Next
        Dim action = WebUtility.HtmlDecode(Regex.Match(Html, "<form[^>]*action=""([^""]*)""").Groups(1).Value)
        Dim request As New HttpRequestMessage(HttpMethod.Post, New Uri(Url, action))
        Dim sent = fields.Where(Function(f) f.Value IsNot Nothing)
        If fileField Is Nothing Then
            request.Content = New FormUrlEncodedContent(sent)
        Else
            Dim content As New MultipartFormDataContent()
            For Each f In sent
                content.Add(New StringContent(f.Value), f.Key)
            Next
            content.Add(New ByteArrayContent(fileContent), fileField, fileName)
            request.Content = content
        End If
        Send(request)
        Return Html
    End Function

    Public Function Post(ParamArray items As String()) As String
        Return Post(Pairs(items))
    End Function

    Public Function PostFile(fileField As String, fileName As String, content As Byte(), ParamArray items As String()) As String
        Return Post(Pairs(items), fileField, fileName, content)
    End Function

    Public Shared Function Pairs(ParamArray items As String()) As Dictionary(Of String, String)
        Dim values As New Dictionary(Of String, String)
        For i As Integer = 0 To items.Length - 1 Step 2
            values(items(i)) = items(i + 1)
        Next
        Return values
    End Function

    Private Shared Function Attribute(tag As String, name As String) As String
        Dim m = Regex.Match(tag, "\s" & name & "=""([^""]*)""")
        Return If(m.Success, WebUtility.HtmlDecode(m.Groups(1).Value), Nothing)
    End Function

    ' Runs the action for each browser at the same moment, each on a thread of its own: the thread
    ' pool of a small machine would run them nearly one after another.
    Public Shared Sub AtOnce(browsers As IEnumerable(Of Browser), action As Action(Of Browser))
        Dim threads = browsers.Select(Function(browser) New Threading.Thread(Sub() action(browser))).ToList()
        threads.ForEach(Sub(thread) thread.Start())
        threads.ForEach(Sub(thread) thread.Join())
    End Sub

    Public Sub SignIn(Optional user As String = "admin", Optional password As String = "calnelio")
        [Get]("login.aspx")
        Post("TxtUserName", user, "TxtPassword", password, "BtnSignIn", "Sign in")
    End Sub

    ' The text of the page with its tags taken out and white space folded
    Public Function Text() As String
        Return Regex.Replace(Regex.Replace(Html, "<[^>]*>", " "), "\s+", " ")
    End Function

    ' Width and height of a JPEG, from its frame header
    Public Shared Function JpegSize(data As Byte()) As Integer()
        Dim i As Integer = 2
        While i + 8 < data.Length
            Dim marker As Integer = data(i + 1)
            If marker >= &HC0 AndAlso marker <= &HC3 Then Return {data(i + 7) * 256 + data(i + 8), data(i + 5) * 256 + data(i + 6)}
            i += 2 + data(i + 2) * 256 + data(i + 3)
        End While
        Throw New InvalidDataException("no JPEG frame")
    End Function
End Class
