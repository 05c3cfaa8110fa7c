Imports System.Web

Public Class SiteDetails

    ''' <summary>
    ''' Each call reloads ps_config from disk with its schema. It returns the Value of the last
    ''' Option row named Title, or Nothing when no row matches.
    ''' </summary>
    Function Title() As String
        Dim psData As New DataSet
        psData.ReadXmlSchema(HttpContext.Current.Request.PhysicalApplicationPath & "/config/ps_config.xsd")
        psData.ReadXml(HttpContext.Current.Request.PhysicalApplicationPath & "/config/ps_config.config")
        ' The filter uses the fixed name "Title", so no quoting of input is involved.
        Dim foundRows As DataRow() = psData.Tables("Option").Select("Name='Title'")
        Dim rwID As DataRow
        Dim OutPut As String
        For Each rwID In foundRows
            ' When several rows share a name, each one overwrites OutPut, so the last row in file
            ' order wins.
            OutPut = rwID("Value")
        Next
        If Not psData Is Nothing Then
            psData.Dispose()
            psData = Nothing
        End If
        foundRows = Nothing
        rwID = Nothing
        Return OutPut
    End Function


    ''' <summary>
    ''' Uses the same lookup as Title but selects the Option row named Description, again returning
    ''' Nothing if it is absent.
    ''' </summary>
    Function Description() As String
        Dim psData As New DataSet
        psData.ReadXmlSchema(HttpContext.Current.Request.PhysicalApplicationPath & "/config/ps_config.xsd")
        psData.ReadXml(HttpContext.Current.Request.PhysicalApplicationPath & "/config/ps_config.config")
        Dim foundRows As DataRow() = psData.Tables("Option").Select("Name='Description'")
        Dim rwID As DataRow
        Dim OutPut As String
        For Each rwID In foundRows
            OutPut = rwID("Value")
        Next
        If Not psData Is Nothing Then
            psData.Dispose()
            psData = Nothing
        End If
        foundRows = Nothing
        rwID = Nothing
        Return OutPut
    End Function


    ''' <summary>
    ''' Uses the same lookup for the Option named RSSLanguage. Because every call rereads the files,
    ''' a page calling all three parses ps_config three times.
    ''' </summary>
    Function RSSLanguage() As String
        Dim psData As New DataSet
        psData.ReadXmlSchema(HttpContext.Current.Request.PhysicalApplicationPath & "/config/ps_config.xsd")
        psData.ReadXml(HttpContext.Current.Request.PhysicalApplicationPath & "/config/ps_config.config")
        Dim foundRows As DataRow() = psData.Tables("Option").Select("Name='RSSLanguage'")
        Dim rwID As DataRow
        Dim OutPut As String
        For Each rwID In foundRows
            OutPut = rwID("Value")
        Next
        If Not psData Is Nothing Then
            psData.Dispose()
            psData = Nothing
        End If
        foundRows = Nothing
        rwID = Nothing
        Return OutPut
    End Function

End Class
