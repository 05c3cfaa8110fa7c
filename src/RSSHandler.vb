Imports System.Web

Public Class RSSHandler
    Implements System.Web.IHttpHandler

    Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
        Dim dataUnit As DataSet
        Dim counter As Double

        Dim strOutput As String
        Dim mainrow As DataRow

        Dim siteInfo As New SiteDetails
        Dim v As New VersionInfo
        Try
            dataUnit = New DataSet
            dataUnit.ReadXmlSchema(System.Web.HttpContext.Current.Request.PhysicalApplicationPath + "/config/blog.xsd")
            dataUnit.ReadXml(System.Web.HttpContext.Current.Request.PhysicalApplicationPath + "/config/blog.config")
            ' Channel header; pubDate uses "zz" for the signed hour offset followed by a literal
            ' 00, so UTC+2 prints "+0200".
            strOutput = "<?xml version=""1.0"" encoding=""utf-8"" ?><rss version=""2.0""><channel><title>" + siteInfo.Title + "</title><link>http://" & System.Web.HttpContext.Current.Request.ServerVariables("SERVER_NAME") & System.Web.HttpContext.Current.Request.ApplicationPath & "</link><description>" + siteInfo.Description + "</description><language>" + siteInfo.RSSLanguage + "</language><pubDate>" & DateTime.Now.ToString("ddd, d MMM yyyy HH:mm:ss zz00") & "</pubDate><generator>IXRORA Personal Site BETA Version: " + v.GetVersion + "</generator><docs>http://blogs.law.harvard.edu/tech/rss</docs><ttl>60</ttl>"
            ' An empty filter with sort "Time DESC" returns every entry, newest first.
            For Each mainrow In dataUnit.Tables(0).Select("", "Time DESC")
                ' counter starts at 0 and the test is <= 10, so the feed holds at most the 11
                ' newest entries; later rows are still iterated but skipped.
                If counter <= 10 Then
                    ' Column 0 is the entry id used in both links, 3 the title, 4 the body and 1
                    ' the date.
                    strOutput = strOutput & "<item><title>" & HttpUtility.HtmlEncode(mainrow(3).ToString) & "</title><link>http://" & System.Web.HttpContext.Current.Request.ServerVariables("SERVER_NAME") & System.Web.HttpContext.Current.Request.ApplicationPath & "/?blogid=" & mainrow(0) & "</link><description><![CDATA[" & BlogDescShrink(CStr(mainrow(4))) & "]]></description><comments>http://" & System.Web.HttpContext.Current.Request.ServerVariables("SERVER_NAME") & System.Web.HttpContext.Current.Request.ApplicationPath & "/blogcomments.aspx?blogid=" & mainrow(0) & "</comments><pubDate>" & BlogDate(CStr(mainrow(1))) & "</pubDate></item>"
                End If
                counter = counter + 1
            Next
            strOutput = strOutput + "</channel></rss>"
            context.Response.ContentType = "application/xml"
            context.Response.Write(strOutput)
        Catch myDataException As DataException
            context.Response.Write(myDataException.Message)
        Finally
            If Not dataUnit Is Nothing Then dataUnit.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Cuts text of 500 or more characters to the first 500 plus "...", so 620 characters become
    ''' 503. It then turns [ and ] into &lt; and &gt; and each carriage return into &lt;br /&gt;.
    ''' Cutting happens first, so the limit counts the bracket form.
    ''' </summary>
    Function BlogDescShrink(ByVal blogtext As String)
        If blogtext.Length >= 500 Then
            blogtext = blogtext.Remove(500, blogtext.Length - 500)
            blogtext = blogtext + "..."
        End If
        blogtext = System.Text.RegularExpressions.Regex.Replace(blogtext, "\[", "<")
        blogtext = System.Text.RegularExpressions.Regex.Replace(blogtext, "\]", ">")
        blogtext = System.Text.RegularExpressions.Regex.Replace(blogtext, "\r", "<br />")
        Return blogtext
    End Function

    ''' <summary>
    ''' CDate parses the stored text with the server's current culture before it is reformatted the
    ''' same way as the channel pubDate.
    ''' </summary>
    Function BlogDate(ByVal bdate As String)
        Dim thedate As New Date
        thedate = CDate(bdate)
        Return thedate.ToString("ddd, d MMM yyyy HH:mm:ss zz00")
    End Function

    Public ReadOnly Property IsReusable() As Boolean Implements IHttpHandler.IsReusable
        Get
            Return True
        End Get
    End Property

End Class
