Option Explicit On

Imports System.Web.UI.WebControls
Imports System.Data.SqlClient
Imports System.Data
Imports System.Drawing
Imports System.IO


Public Class ImageArchive
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Wraps the existing response filter before any output is written. When a "date" parameter is
    ''' present and "album" is too, the page lists the paged thumbnails of that album. With "date"
    ''' but no "album", it lists a per-album summary. With no "date", only the calendar renders.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Response.Filter = New ResponseFilter(Response.Filter)

        If Not (Request.QueryString("date") Is Nothing) Then
            If Request.QueryString("album") Is Nothing Then
                LoadArchiveDate()
            Else
                LoadAlbumArchiveDate()
            End If
            ' Moves the calendar to the month of the requested date. CType throws if the parameter
            ' is not a date the server culture can parse.
            ImageCalendar.VisibleDate = CType(Request.QueryString("Date"), Date)
        End If

    End Sub
    ''' <summary>
    ''' Writes the site title straight into the response at the point where it is called, not into a
    ''' control.
    ''' </summary>
    Sub LoadTitle()
        Dim siteInfo As New SiteDetails
        Response.Write(siteInfo.Title)
        siteInfo = Nothing
    End Sub


    ''' <summary>
    ''' Counts image files (jpg, jpeg, gif, png, bmp, matched case-insensitively) whose creation
    ''' date equals IDate. It searches every album row, or only the row whose Name equals Album.
    ''' Dates are compared as short date strings, so IDate must be in the server's short date
    ''' format. The calendar links build it with ToShortDateString, which keeps the formats
    ''' consistent. Returns 0 when nothing matches.
    ''' </summary>
    Private Function ImageDailyCount(ByVal IDate As String, Optional ByVal Album As String = "All") As Double
        Dim dscfg As DataSet
        Dim di As DirectoryInfo
        Dim aryFi() As FileInfo
        Dim fi As FileInfo
        Dim rowA As DataRow
        Dim sExt As String
        Dim rowsalCol() As System.Data.DataRow
        Dim sDate As Date
        Dim dscounter As Double = 0
        Try

            dscfg = New DataSet()
            dscfg.ReadXmlSchema(Server.MapPath("config/ps_config.xsd"))
            dscfg.ReadXml(Server.MapPath("config/ps_config.config"))

            ' The default "All" selects every PhotoAlbum row. Otherwise single quotes are doubled
            ' so the name stays a literal inside the Select filter expression.
            If Album = "All" Then
                rowsalCol = dscfg.Tables("PhotoAlbum").Select()
            Else
                rowsalCol = dscfg.Tables("PhotoAlbum").Select("Name='" & Replace(Album, "'", "''") & "'")
            End If


            For Each rowA In rowsalCol
                ' Column 2 of a PhotoAlbum row holds the album's virtual folder, which is mapped
                ' to a physical path before its files are listed.
                di = New System.IO.DirectoryInfo(Server.MapPath(rowA(2)))
                aryFi = di.GetFiles("*.*")
                For Each fi In aryFi
                    sExt = fi.Extension.ToLower
                    If sExt = ".jpg" OrElse sExt = ".jpeg" OrElse sExt = ".gif" OrElse sExt = ".png" OrElse sExt = ".bmp" Then
                        sDate = fi.CreationTime
                        If sDate.ToShortDateString() = IDate Then
                            dscounter = dscounter + 1
                        End If
                    End If
                Next
            Next

            Return dscounter

        Finally
            If dscfg Is Nothing = False Then
                dscfg.Dispose()
                dscfg = Nothing
            End If
            di = Nothing
            aryFi = Nothing
            fi = Nothing
            dscounter = Nothing
            rowsalCol = Nothing
            rowA = Nothing

        End Try

    End Function

    ''' <summary>
    ''' Runs once per visible day cell, so each render rescans every album folder for that day.
    ''' </summary>
    Private Sub ImageCalendar_DayRender(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DayRenderEventArgs) Handles ImageCalendar.DayRender

        Dim imgTTL As Double = ImageDailyCount(e.Day.Date.ToShortDateString())


        ' For a Double, Nothing is 0, so this tests for a nonzero count. For example, three images
        ' on the 12th give an orange cell reading "12(3)" that links back here with Date set.
        If imgTTL <> Nothing Then
            e.Cell.Text = "<a href=ImageArchive.aspx?Date=" + e.Day.Date.ToShortDateString + ">" + e.Day.DayNumberText & "(" & imgTTL & ")</a>"
            e.Cell.BackColor = Color.Orange
        Else
            e.Cell.Text = e.Day.DayNumberText

        End If


    End Sub
    ''' <summary>
    ''' Builds the per-album summary for the requested date, with albums sorted by name. Each entry
    ''' links with Album added to the query, so the next load goes to LoadAlbumArchiveDate.
    ''' </summary>
    Sub LoadArchiveDate()
        Dim sHTML As String
        Dim sAlbum As String
        Dim dscfg As DataSet
        Dim rowA As DataRow
        Dim rowsAls() As DataRow
        Dim imgTTL As Double
        dscfg = New DataSet
        dscfg.ReadXmlSchema(Server.MapPath("config/ps_config.xsd"))
        dscfg.ReadXml(Server.MapPath("config/ps_config.config"))
        rowsAls = dscfg.Tables("PhotoAlbum").Select("", "Name ASC")

        For Each rowA In rowsAls
            ' Column 0 is the album name, which is passed as the album filter.
            imgTTL = ImageDailyCount(Trim(Request.QueryString("date")), rowA(0))
            If Not imgTTL = Nothing Then
                sAlbum = rowA(0)
                ' Spaces become "+" so the name survives as a query string value and decodes back
                ' to a space.
                sAlbum = sAlbum.Replace(" ", "+")
                sHTML = sHTML & "<p><strong>" & rowA(0) & "</strong><br />"

                sHTML = sHTML & "<a href='ImageArchive.aspx?Album=" & sAlbum & "&Date=" & Trim(Request.QueryString("date")) & "'>" & imgTTL & " Images Viewable</a>"
            End If
            sHTML = sHTML & "</p>"
        Next

        Me.lblArchivePrint.Text = sHTML


    End Sub
    ''' <summary>
    ''' Lists one album's thumbnails for the requested date, twenty per page. It then appends the
    ''' page links that SiteExtras.PrintPages builds from the total count.
    ''' </summary>
    Sub LoadAlbumArchiveDate()

        Dim sHTML As String
        Dim dsAlbums As DataSet
        Dim di As DirectoryInfo
        Dim aryfi() As FileInfo
        Dim fi As FileInfo
        Dim counter As Double
        Dim position As Double
        Dim imgCount As Double
        Dim qdate As String = Trim(Request.QueryString("date"))
        Dim start As Double
        Dim pageNum As Double
        Dim filenames As New ArrayList
        Dim imgFile As Object
        Dim rowa As DataRow
        Dim rowsAls() As DataRow
        Dim Site As New SiteExtras

        Try
            ' start is the last position before the page. Page 3 gives 20*2-1 = 39, so positions
            ' 40 to 59 show. A missing or non-numeric Page gives start -1 and page 1, which shows
            ' positions 0 to 19.
            If IsNumeric(Request.QueryString("Page")) Then
                pageNum = CDbl(Request.QueryString("Page"))
                start = 20 * (pageNum - 1)
                start = start - 1
            Else
                start = start - 1
                pageNum = 1
            End If

            dsAlbums = New DataSet
            dsAlbums.ReadXmlSchema(Server.MapPath("config/ps_config.xsd"))
            dsAlbums.ReadXml(Server.MapPath("config/ps_config.config"))
            rowsAls = dsAlbums.Tables("PhotoAlbum").Select("Name='" & Replace(Request.QueryString("Album"), "'", "''") & "'")
            sHTML = sHTML & "<p><strong>" & Server.HtmlEncode(Request.QueryString("Album")) & "</strong><br />"
            ' Every row with this Name contributes files, so filenames and imgCount cover all of
            ' them, in folder order.
            For Each rowa In rowsAls
                di = New System.IO.DirectoryInfo(Server.MapPath(rowa(2)))
                aryfi = di.GetFiles("*.*")
                For Each fi In aryfi
                    Dim sExt As String
                    Dim sDate2 As Date
                    sExt = fi.Extension.ToLower
                    If sExt = ".jpg" OrElse sExt = ".jpeg" OrElse sExt = ".gif" OrElse sExt = ".png" OrElse sExt = ".bmp" Then
                        sDate2 = fi.CreationTime
                        If sDate2.ToShortDateString = qdate Then
                            filenames.Add(fi.Name)
                            imgCount = imgCount + 1

                        End If
                    End If

                Next
            Next


            counter = 0
            For Each imgFile In filenames
                ' position counts every matching file, shown or not, so this window picks exactly
                ' the twenty files for this page. counter adds a line break after every fifth
                ' thumbnail.
                If position > start And position < start + 21 Then
                    sHTML = sHTML & "<a href='picview.aspx?Album=" & Server.UrlEncode(Request.QueryString("Album")) & "&file=" & Server.UrlEncode(imgFile) & "'>" & "<img src='PicScaler.aspx?Album=" & Server.UrlEncode(Request.QueryString("Album")) & "&file=" & Server.UrlEncode(imgFile) & "&res=85' alt='" & Server.HtmlEncode(imgFile) & "'></a> "
                    counter = counter + 1
                    If counter = 5 Then
                        sHTML = sHTML & "<br />"
                        counter = 0
                    End If
                End If
                position = position + 1
            Next
            ' imgCount is the total across all pages. This message therefore appears only when the
            ' date has no images at all, not when the page number is past the end.
            If imgCount = 0 Then
                sHTML = sHTML & "No images added to this album on the selected date."
            End If

            sHTML = sHTML & "</p>"
            Me.lblArchivePrint.Text = sHTML
            Me.lblArchivePrint.Text = Me.lblArchivePrint.Text & Site.PrintPages(imgCount, Request.QueryString("album").ToString, pageNum, "ImageArchive.aspx", Trim(Request.QueryString("date")))
        Finally
            If dsAlbums Is Nothing = False Then
                dsAlbums.Dispose()
                dsAlbums = Nothing
            End If
            di = Nothing
            aryfi = Nothing
            fi = Nothing
            rowsAls = Nothing
            rowa = Nothing

        End Try


    End Sub


End Class
