Imports System.Web
Imports System.Text.RegularExpressions

Public Class BlogExtras

    Function CommCount(ByVal BlogID As Double) As Double
        Dim datCommData As New DataSet
        datCommData.ReadXml(HttpContext.Current.Server.MapPath("./config/blogcomments.config"))
        datCommData.ReadXmlSchema(HttpContext.Current.Server.MapPath("./config/blogcomments.xsd"))
        ' BlogID is compared as text. For example, 5 becomes "5", which matches rows stored with
        ' that exact string.
        Dim foundComment As DataRow() = datCommData.Tables(0).Select("BlogID='" & CType(BlogID, String) & "'")
        CommCount = foundComment.Length
        If Not datCommData Is Nothing Then
            datCommData.Dispose()
        End If
        foundComment = Nothing
    End Function

    Function GetDisplayName(ByVal username As String) As String
        Dim datUserData As New DataSet
        datUserData.ReadXml(HttpContext.Current.Server.MapPath("./config/users.config"))
        datUserData.ReadXmlSchema(HttpContext.Current.Server.MapPath("./config/users.xsd"))
        Dim foundRows As DataRow() = datUserData.Tables(0).Select("UserName='" & Replace(username, "'", "''") & "'")
        Dim rwID As DataRow
        Dim displayName As String
        For Each rwID In foundRows
            ' Column 1 is used unless it holds "N/A", in which case column 0 is used. The last
            ' matching user wins, and an unknown name returns Nothing.
            If Not rwID(1) = "N/A" Then
                displayName = rwID(1)
            Else
                displayName = rwID(0)
            End If
        Next
        If Not datUserData Is Nothing Then
            datUserData.Dispose()
        End If
        Return displayName
    End Function

    Function CensorPost(ByVal post As String) As String
        Dim psData As New DataSet
        psData.ReadXmlSchema(HttpContext.Current.Server.MapPath("./config/ps_config.xsd"))
        psData.ReadXml(HttpContext.Current.Server.MapPath("./config/ps_config.config"))
        Dim DataRow As DataRow
        For Each DataRow In psData.Tables("Censor").Rows
            ' Column 0 of each Censor row is a regex pattern, and column 1 is its replacement.
            ' Rules run in table order, so later rules see the output of earlier ones.
            post = Regex.Replace(post, DataRow(0), DataRow(1), RegexOptions.IgnoreCase)
        Next
        If Not psData Is Nothing Then
            psData.Dispose()
        End If
        Return post
    End Function
End Class
