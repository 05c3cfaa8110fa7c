Imports System.Web
Imports System.Text.RegularExpressions

Public Class ImageComments

    Function ImgDetails(ByVal FileName As String, ByVal Album As String) As String
        Dim datLayout As DataSet = New DataSet()
        datLayout.ReadXml(HttpContext.Current.Server.MapPath("./config/ps_config.config"))
        datLayout.ReadXmlSchema(HttpContext.Current.Server.MapPath("./config/ps_config.xsd"))
        Dim foundRows As DataRow() = datLayout.Tables("HTML").Select("Section='ImageDetailsPrint'")
        Dim rwID As DataRow
        Dim Template As String
        ' The template comes from column 1 of the single HTML row whose Section is
        ' ImageDetailsPrint. Zero or several such rows are treated as a configuration error.
        If foundRows.Length <> 1 Then
            Throw New Exception("Configuration Error: PS_Config.Config")
        End If
        For Each rwID In foundRows
            Template = rwID(1)
        Next
        Dim AlbumLoc As String
        foundRows = datLayout.Tables("PhotoAlbum").Select("Name='" & Replace(Album, "'", "''") & "'")
        For Each rwID In foundRows
            AlbumLoc = rwID(2)
        Next
        datLayout.Reset()
        datLayout.ReadXmlSchema(HttpContext.Current.Server.MapPath("./config/imagedescriptions.xsd"))
        datLayout.ReadXml(HttpContext.Current.Server.MapPath("./config/imagedescriptions.config"))
        Dim ImageDesc As String
        Dim tblDescTable As DataTable
        Dim foundRows2 As DataRow()
        tblDescTable = datLayout.Tables("Image")
        foundRows2 = tblDescTable.Select("FileName='" & Replace(FileName, "'", "''") & "' AND Album='" & Replace(Album, "'", "''") & "'")
        ' Duplicate entries for the same file and album throw. With no entry at all, the
        ' HTML-encoded file name is shown instead.
        If foundRows2.Length > 1 Then
            Throw New Exception("Configuration Error: ImageDescriptions.config")
        End If
        If foundRows2.Length = 1 Then
            Dim rwID2 As DataRow
            For Each rwID2 In foundRows2
                ' Column 2 is preferred, and column 1 is used only when column 2 is DBNull.
                If IsDBNull(rwID2(2)) Then
                    ImageDesc = rwID2(1)
                Else
                    ImageDesc = rwID2(2)
                End If
            Next
        End If
        If ImageDesc = Nothing Then
            ImageDesc = EncodeField(FileName)
        End If
        datLayout.Reset()
        Dim Sum, Count As Double
        Dim Avg As Double = 0
        Dim tblTable As DataTable
        datLayout.ReadXmlSchema(HttpContext.Current.Server.MapPath("./config/ImageComments.xsd"))
        datLayout.ReadXml(HttpContext.Current.Server.MapPath("./config/ImageComments.config"))
        tblTable = datLayout.Tables("Image")
        foundRows2 = tblTable.Select("FileName='" & Replace(FileName, "'", "''") & "' AND Album='" & Replace(Album, "'", "''") & "'")
        For Each rwID2 As DataRow In foundRows2
            Count = Count + 1
            ' Count tallies every comment, while Sum tallies only comments with a nonzero rating,
            ' and Avg first totals those ratings. For example, ratings 4, 0 and 5 give Count 3,
            ' Sum 2 and Avg 9/2 = 4.5.
            If Not IsDBNull(rwID2(3)) AndAlso Not (rwID2(3) Is Nothing) AndAlso Not rwID2(3) = 0 Then
                Sum = Sum + 1
                Avg = Avg + rwID2(3)
            End If
        Next
        Avg = Avg / Sum
        Dim AvgString As String = Avg.ToString
        If AvgString.Length > 4 Then
            ' The average is cut to four characters, so 4.333333 becomes "4.33". With no ratings,
            ' 0/0 gives NaN, which is shown as "Not Yet Rated".
            AvgString = AvgString.Remove(4, AvgString.Length - 4)
        End If
        If AvgString = "NaN" Then
            AvgString = "Not Yet Rated"
        End If

        Dim UpDate As System.IO.FileInfo = New System.IO.FileInfo(HttpContext.Current.Server.MapPath(AlbumLoc & FileName))
        ' The displayed date is the creation time of the image file on disk, not a stored value.
        Dim CreatedDate As Date = UpDate.CreationTime
        Dim includes(6) As String
        includes(0) = "#ImageName#"
        includes(1) = "#ImageDate#"
        includes(2) = "#ImageComments#"
        includes(3) = "#ImageRating#"
        includes(4) = "#ImageAvRating#"
        includes(5) = "\["
        includes(6) = "\]"
        ' Placeholders are filled first, and then [ and ] become < and >, so the template writes
        ' tags with square brackets. Any brackets in inserted values would also turn into tags,
        ' which is why EncodeField escapes them as entities.
        Template = Regex.Replace(Template, includes(0), ImageDesc)
        Template = Regex.Replace(Template, includes(1), CreatedDate.ToString)
        Template = Regex.Replace(Template, includes(2), Count.ToString)
        Template = Regex.Replace(Template, includes(3), Sum.ToString)
        Template = Regex.Replace(Template, includes(4), AvgString)
        Template = Regex.Replace(Template, includes(5), "<")
        Template = Regex.Replace(Template, includes(6), ">")
        Return Template
    End Function

    'HTML-encodes a value and keeps its square brackets as text, so templates don't turn them into tags
    Public Shared Function EncodeField(ByVal value As Object) As String
        Return HttpUtility.HtmlEncode(Convert.ToString(value)).Replace("[", "&#91;").Replace("]", "&#93;")
    End Function


End Class
