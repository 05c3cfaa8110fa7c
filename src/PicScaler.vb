Imports System.Web
Imports System.IO
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D

Public Class PicScaler
    Implements System.Web.IHttpHandler

    ''' <summary>
    ''' Reads settings from the Option table and applies the referrer check. It then finds the album
    ''' folder in the PhotoAlbum table and writes the loaded picture as a resized JPEG. The Finally
    ''' block releases every GDI object and DataSet on each way out, including the early Exit Sub
    ''' paths.
    ''' </summary>
    Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
        Dim dataUnit As DataSet
        Dim mainrow As DataRow
        Dim mainrows() As DataRow

        Dim CustomThumb As Boolean
        Dim ShowTimeStamp As Boolean
        Dim AntiLeech As Boolean
        Dim DefaultPicRes As Int16
        Dim PicHeight As Int16

        Dim LoadPic As System.Drawing.Bitmap
        Dim ThumbnailPic As System.Drawing.Bitmap
        Dim FromImage As System.Drawing.Graphics
        Dim PicPath As String
        Dim PicScale As Double
        Dim myCallback As Image.GetThumbnailImageAbort

        Dim dataUnit2 As DataSet

        Dim Font1 As New Font("Trebuchet MS", 12)

        Try
            'Get inital settings.
            dataUnit = New DataSet
            dataUnit.ReadXml(HttpContext.Current.Request.PhysicalApplicationPath & "/config/ps_config.config")
            ' Each of AntiLeech, FixedThumbSize and ImageTimeStamp must match exactly one row;
            ' zero or duplicate rows write "Configuration Error" as plain text and stop. The value
            ' comes from the second column, converted implicitly to Boolean.
            mainrows = dataUnit.Tables.Item("Option").Select("Name='AntiLeech'")
            If mainrows.Length <> 1 Then
                context.Response.Write("Configuration Error")
                Exit Sub
            Else
                For Each mainrow In mainrows
                    AntiLeech = mainrow(1)
                Next
            End If
            mainrows = dataUnit.Tables.Item("Option").Select("Name='FixedThumbSize'")
            If mainrows.Length <> 1 Then
                context.Response.Write("Configuration Error")
                Exit Sub
            Else
                For Each mainrow In mainrows
                    CustomThumb = mainrow(1)
                Next
            End If
            mainrows = dataUnit.Tables.Item("Option").Select("Name='ImageTimeStamp'")
            If mainrows.Length <> 1 Then
                context.Response.Write("Configuration Error")
                Exit Sub
            Else
                For Each mainrow In mainrows
                    ShowTimeStamp = mainrow(1)
                Next
            End If
            ' Unlike the other options, DefaultPicRes is not count-checked: when absent it stays
            ' 0, and with duplicates the last row wins.
            mainrows = dataUnit.Tables.Item("Option").Select("Name='DefaultPicRes'")
            For Each mainrow In mainrows
                DefaultPicRes = mainrow(1)
            Next
            'Check if Anti-Leech
            If AntiLeech = True Then
                'Where are we being copied from.
                If Not context.Request.UrlReferrer Is Nothing Then
                    'Referred by another site.
                    If context.Request.UrlReferrer.Host = context.Request.Url.Host Then
                        'same server.
                        'Sure lets show the pic then.
                    Else
                        'different server
                        LoadPic = Bitmap.FromFile(context.Server.MapPath("./photos/leech.jpg"))
                        ' Referrers from another host get the fixed leech.jpg picture instead of
                        ' the requested one.
                        context.Response.ContentType = "image/jpeg"
                        LoadPic.Save(context.Response.OutputStream, ImageFormat.Jpeg)
                        LoadPic.Dispose()
                        'outy
                        Exit Sub
                    End If
                Else
                    ' With no referrer at all the request is redirected to picview.aspx with the
                    ' same query string; Redirect ends the response, so nothing below runs.
                    context.Response.Redirect(HttpContext.Current.Request.ApplicationPath.TrimEnd("/"c) & "/picview.aspx" & context.Request.Url.Query)
                End If
            End If
            If Not dataUnit Is Nothing Then dataUnit.Dispose()
            'Done with initial Configuration settings
            dataUnit2 = New DataSet
            ' The same configuration file is read again into a second DataSet to reach the
            ' PhotoAlbum table.
            dataUnit2.ReadXml(HttpContext.Current.Request.PhysicalApplicationPath & "./config/ps_config.config")
            'get album info.
            mainrows = dataUnit2.Tables.Item("PhotoAlbum").Select("Name='" & context.Request.QueryString("Album").ToString.Replace("'", "''") & "'")
            ' An album name with no matching row raises an exception that the
            ' FileNotFoundException handler does not catch.
            If mainrows.Length < 1 Then
                Throw New Exception("Configuration Error")
            Else
                If mainrows.Length < 1 Then
                    Throw New Exception("Album Not Found")
                End If
            End If
            ' The third column holds the album's virtual folder; if several rows match, the last
            ' one's path is used.
            For Each mainrow In mainrows
                PicPath = mainrow(2)
            Next
            'load image.
            LoadPic = Image.FromFile(ResolveAlbumFile(context, PicPath, context.Request.QueryString.Item(1)))

            ' A res value overrides the configured width only when Val gives 50 to 1600 inclusive;
            ' anything else, including text Val reads as 0, is ignored.
            If Not context.Request.QueryString("res") Is Nothing Then
                If Val(context.Request.QueryString("res").ToString) <= 1600 And Val(context.Request.QueryString("res").ToString) >= 50 Then
                    DefaultPicRes = Val(context.Request.QueryString("res"))
                End If
            End If
            ' Only pictures wider than the target are shrunk, with height scaled by the same
            ' factor. A 1600x1200 picture with target 800 gives PicScale 2, so 800x600, while a
            ' 640x480 picture keeps its size. Results are rounded into the Int16 variables.
            If Not LoadPic.Width <= DefaultPicRes Then
                'Resample to default resolution.
                PicScale = LoadPic.Width / DefaultPicRes
                DefaultPicRes = LoadPic.Width / PicScale
                PicHeight = LoadPic.Height / PicScale
            Else
                'keep setting as is.
                DefaultPicRes = LoadPic.Width
                PicHeight = LoadPic.Height
            End If
            'Generate thumbnail if the DefaultPicRes <= 100
            If DefaultPicRes <= 100 Then
                'Generate thumbnail
                If CustomThumb Then
                    ' With FixedThumbSize on, final widths of 100 or less produce a square
                    ' thumbnail that ignores the aspect ratio, e.g. 80x80 from any source.
                    ThumbnailPic = LoadPic.GetThumbnailImage(DefaultPicRes, DefaultPicRes, myCallback, IntPtr.Zero)
                Else
                    ' Otherwise the thumbnail keeps the scaled height, e.g. 80x60 for a 4:3
                    ' picture.
                    ThumbnailPic = LoadPic.GetThumbnailImage(DefaultPicRes, PicHeight, myCallback, IntPtr.Zero)
                End If
            Else
                'Generate scaled picture.
                ThumbnailPic = New Bitmap(LoadPic, DefaultPicRes, PicHeight)
                ' The timestamp is only drawn on scaled pictures wider than 100 pixels, in the
                ' top-left corner, using the server's current time.
                If ShowTimeStamp = True Then
                    'Time stamped pics.
                    FromImage = Graphics.FromImage(ThumbnailPic)
                    FromImage.DrawString("Generated: " & System.DateTime.Now.ToString, Font1, System.Drawing.Brushes.WhiteSmoke, 0.0, 0.0)
                End If
            End If
            'Show the respective image.
            context.Response.ContentType = "image/jpeg"
            ThumbnailPic.Save(context.Response.OutputStream, ImageFormat.Jpeg)

        Catch FileNotFound As FileNotFoundException
            ' Missing files, including names rejected by ResolveAlbumFile, redirect to error.gif
            ' relative to the request path; other exceptions propagate.
            System.Web.HttpContext.Current.Response.Redirect("./photos/error.gif")
        Finally
            ' Each object is checked for Nothing because an early exit or exception can leave any
            ' of them unassigned.
            If Not dataUnit2 Is Nothing Then dataUnit2.Dispose()
            If Not dataUnit Is Nothing Then dataUnit.Dispose()
            If Not Font1 Is Nothing Then Font1.Dispose()
            If Not LoadPic Is Nothing Then LoadPic.Dispose()
            If Not ThumbnailPic Is Nothing Then ThumbnailPic.Dispose()
            If Not FromImage Is Nothing Then FromImage.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Maps the album folder, and the folder plus file name, to full physical paths. It returns the
    ''' file path only if it lies strictly inside the folder, compared case-insensitively. A name
    ''' like "../other/a.jpg", or an empty name, resolves outside or to the folder itself and raises
    ''' FileNotFoundException.
    ''' </summary>
    Private Function ResolveAlbumFile(ByVal context As HttpContext, ByVal albumPath As String, ByVal fileName As String) As String
        ' The trailing separator is trimmed and re-added once so a sibling folder such as "trip2"
        ' cannot pass the prefix test for "trip".
        Dim baseDir As String = Path.GetFullPath(context.Server.MapPath(albumPath)).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) & Path.DirectorySeparatorChar
        Dim fullPath As String = Path.GetFullPath(context.Server.MapPath(albumPath & fileName))
        If fullPath.Length <= baseDir.Length OrElse String.Compare(fullPath, 0, baseDir, 0, baseDir.Length, True) <> 0 Then
            Throw New FileNotFoundException("Image not found", fileName)
        End If
        Return fullPath
    End Function

    ''' <summary>
    ''' The handler keeps no fields, so one instance can serve many requests; all per-request state
    ''' lives in ProcessRequest's locals.
    ''' </summary>
    Public ReadOnly Property IsReusable() As Boolean Implements IHttpHandler.IsReusable
        Get
            Return True
        End Get
    End Property

End Class
