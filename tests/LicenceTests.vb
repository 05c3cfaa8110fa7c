Imports System.IO
Imports Xunit

' The licence check of Global.asax, on copies of the site that keep it
Public Class LicenceTests

    ''' <summary>
    ''' The shipped copy answers both a public page and an admin page with the same bare text, so
    ''' the licence check decides the response before either page's own content appears.
    ''' </summary>
    <Fact>
    Public Sub ShippedSiteAnswersInvalidLicense()
        Using site As New Site(withGlobal:=True)
            Dim browser As New Browser(site)
            Assert.Equal("Invalid License", browser.Get("default.aspx"))
            Assert.Equal("Invalid License", browser.Get("admin/blog.aspx"))
        End Using
    End Sub

    <Fact>
    Public Sub MissingLicenseFailsTheRequestAndIsLogged()
        Using site As New Site(withGlobal:=True)
            ' Deleting the licence file has to fail the request and not just change the body.
            ' Redirects are off so that Status holds the first response and not whatever a
            ' redirect would lead to. The log must record both the requested path and the missing
            ' file's name.
            File.Delete(site.PathOf("config/License.config"))
            Dim browser As New Browser(site, followRedirects:=False)
            browser.Get("weblog.aspx")
            Assert.NotEqual(Net.HttpStatusCode.OK, browser.Status)
            Dim log = File.ReadAllText(site.PathOf("config/errorlog.log"))
            Assert.Contains("/CalneLio/weblog.aspx", log)
            Assert.Contains("License.config", log)
        End Using
    End Sub
End Class
