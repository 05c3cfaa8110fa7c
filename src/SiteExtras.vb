Imports System.IO
Imports System.Web

Public Class SiteExtras

    Function DeleteImage(ByVal Image As String, ByVal Album As String) As String
        ' Rejects empty names and any name with a directory part, since GetFileName strips
        ' folders. For example, "sub\a.jpg" yields "a.jpg", which no longer equals the input.
        If Image Is Nothing OrElse Image = "" OrElse Not Path.GetFileName(Image) = Image Then
            Return "File Does NOT Exsist"
        End If
        Dim AlbumLoc As String = ObtainAlbumLocation(Album)
        ' An unknown album gives Nothing from ObtainAlbumLocation and is reported the same as a
        ' missing file.
        If AlbumLoc Is Nothing Then Return "File Does NOT Exsist"
        ' The album location is joined directly to the image name, so it must end with a path
        ' separator.
        Dim UpDate As System.IO.FileInfo = New System.IO.FileInfo(HttpContext.Current.Server.MapPath(AlbumLoc & Image))
        If UpDate.Exists = True Then
            ' The comment and description entries are removed before the file itself. The caller
            ' treats "0" as success and any other string as an error message.
            CleanImageDatabases(Album, Image)
            UpDate.Delete()
            Return "0"
        End If
        Return "File Does NOT Exsist"
    End Function

    Function ObtainAlbumLocation(ByVal Album As String) As String
        Dim datAlbumData As New DataSet
        datAlbumData.ReadXmlSchema(HttpContext.Current.Request.PhysicalApplicationPath & "/config/ps_config.xsd")
        datAlbumData.ReadXml(HttpContext.Current.Request.PhysicalApplicationPath & "/config/ps_config.config")
        ' Single quotes are doubled so the album name stays a literal inside the Select filter.
        ' Column 2 of the last matching PhotoAlbum row is returned, or Nothing when none matches.
        Dim FoundRows As DataRow() = datAlbumData.Tables("PhotoAlbum").Select("Name='" & Replace(Album, "'", "''") & "'")
        Dim rwID As DataRow
        Dim AlbumLoc As String
        For Each rwID In FoundRows
            AlbumLoc = rwID(2)
        Next
        If Not datAlbumData Is Nothing Then
            datAlbumData.Dispose()
            datAlbumData = Nothing
        End If
        Return AlbumLoc
    End Function

    Private Sub CleanImageDatabases(ByVal Album As String, ByVal Image As String)
        Dim ds As DataSet = New DataSet()
        ds.ReadXmlSchema(HttpContext.Current.Request.PhysicalApplicationPath & "/config/imagecomments.xsd")
        ds.ReadXml(HttpContext.Current.Request.PhysicalApplicationPath & "/config/imagecomments.config")
        ' The For Each loop supplies no index, so j counts positions alongside it to address the
        ' row for Delete.
        Dim j As Double = 0
        Dim row As DataRow
        For Each row In ds.Tables(0).Rows()
            If row(1) = Album Then
                If row(2) = Image Then
                    ' Only the first matching row is deleted. Exiting straight after Delete keeps
                    ' the loop from enumerating a changed collection.
                    ds.Tables(0).Rows(j).Delete()
                    Exit For
                End If
            End If
            j = j + 1
        Next
        ' AcceptChanges drops the deleted row so WriteXml saves the file without it.
        ds.AcceptChanges()
        ds.WriteXml(HttpContext.Current.Request.PhysicalApplicationPath & "/config/imagecomments.config")
        ' Reset clears both tables and schema so the descriptions schema can be loaded into the
        ' same DataSet.
        ds.Reset()
        ds.ReadXmlSchema(HttpContext.Current.Request.PhysicalApplicationPath & "/config/imagedescriptions.xsd")
        ds.ReadXml(HttpContext.Current.Request.PhysicalApplicationPath & "/config/imagedescriptions.config")
        j = 0
        For Each row In ds.Tables(0).Rows()
            ' Descriptions are matched on the file name in column 1 alone, with no album check,
            ' unlike the comments table above.
            If row(1) = Image Then
                ds.Tables(0).Rows(j).Delete()
                Exit For
            End If
            j = j + 1
        Next
        ds.AcceptChanges()
        ds.WriteXml(HttpContext.Current.Request.PhysicalApplicationPath & "/config/imagedescriptions.config")
        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
        row = Nothing
    End Sub

    Public Sub LogError(ByVal ex As Exception)
        If ex Is Nothing Then
            Exit Sub
        End If

        Dim log As StreamWriter
        ' "./config" is resolved against the current request's folder, so pages in subfolders
        ' write to a different log than the application-root config folder.
        If File.Exists(HttpContext.Current.Server.MapPath("./config/errorlog.log")) Then
            log = File.AppendText(HttpContext.Current.Server.MapPath("./config/errorlog.log"))
        Else
            log = File.CreateText(HttpContext.Current.Server.MapPath("./config/errorlog.log"))
        End If
        ' Writes one comma-separated line per error: the time, the requested URL, the full
        ' exception text and its source.
        log.WriteLine(DateTime.Now.ToString & "," & HttpContext.Current.Request.RawUrl & "," & ex.ToString & "," & ex.Source.ToString)
        log.Flush()
        log.Close()
    End Sub

    Function PrintPages(ByVal AlbumSize As Double, ByVal Album As String, Optional ByVal CurrPage As Double = 1, Optional ByVal IndexPage As String = "AlbumView.aspx", Optional ByVal SDate As String = "") As String
        'Setup the variables
        Dim limit As Double
        ' Pages hold 20 items, so limit is the index just past the current page's last item.
        limit = 20 * CurrPage
        Dim i As Integer
        ' Spaces become "+" so the album name survives in the query string. A search date rides
        ' along as an extra Date parameter in every page link.
        Album = Album.Replace(" ", "+")
        If Not SDate = "" Then
            Album = Album & "&Date=" & SDate
        End If
        'determine if a previous page link should be created
        PrintPages = "<p>"
        If CurrPage >= 2 Then
            PrintPages = PrintPages & "<a href=" & IndexPage & "?Album=" & Album & "&Page=" & (CurrPage - 1) & "><< Previous</a> "
        End If
        'Get the number of total pages and create links for each one
        Dim Pages As Double
        Pages = AlbumSize / 20
        Pages = Math.Ceiling(Pages)
        ' Worked example: AlbumSize 45 and CurrPage 2 give Pages = ceiling(2.25) = 3. The output
        ' is a Previous link to page 1, a link to 1, plain 2, and a link to 3. Since 40 < 45, a
        ' Next link to page 3 follows. A single page gets no number list.
        If Not Pages = 1 Then
            For i = 1 To Pages
                If i = CurrPage Then
                    If Not CurrPage = 1 Then
                        PrintPages = PrintPages & "| " & i & "</a> "
                    Else
                        PrintPages = PrintPages & " " & i & "</a> "
                    End If
                Else
                    PrintPages = PrintPages & "| <a href=" & IndexPage & "?Album=" & Album & "&Page=" & i & ">" & i & "</a> "
                End If
            Next
        End If
        'Determine if a next page link should be created
        If limit < AlbumSize Then
            PrintPages = PrintPages & "| <a href=" & IndexPage & "?Album=" & Album & "&Page=" & (CurrPage + 1) & ">Next >></a>"
        End If
        PrintPages = PrintPages & "</p>"
        If Not SDate = "" Then
            PrintPages = PrintPages & "<a href='" & IndexPage & "?Date=" & SDate & "'>Return to Search Results</a>"
        Else
            PrintPages = PrintPages & "<a href='" & IndexPage & "'>Return to Album Index</a>"
        End If
        Return PrintPages
    End Function

End Class
