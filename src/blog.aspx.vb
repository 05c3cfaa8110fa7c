Imports System
Imports System.Data
Imports System.Text.RegularExpressions
Imports System.Web.UI.WebControls

''' <summary>
''' Manages blog entries kept as rows of the first table of an XML-backed DataSet, read from
''' blog.config with its schema from blog.xsd, so admins can add, list, edit, delete and preview
''' them. Every action reloads the file from disk, changes rows in memory, accepts the changes and
''' rewrites the whole file, so no entry state is kept on the page between requests. Column
''' positions are fixed throughout: 0 id, 1 time, 2 poster, 3 subject, 4 text. The query string
''' picks the mode: its first value chooses add or edit, and its second value is the entry id that
''' the edit, update and delete steps rely on. Deleting an entry also removes its comments from
''' blogcomments.config.
''' </summary>
Public Class AdminNews
    Inherits System.Web.UI.Page

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' All output of this page passes through a ResponseFilter that wraps the filter already on
        ' the response.
        Response.Filter = New ResponseFilter(Response.Filter)

        lblUser.Text = User.Identity.Name
        ' Panels are chosen only on the first request; on postbacks the event handlers set them.
        If Not IsPostBack Then
            If Request.QueryString.HasKeys Then
                ' QueryString(0) is the value of the first key, whatever its name, so
                ' blog.aspx?a=edit yields "edit".
                If Request.QueryString(0) = "add" Then
                    PanelEdit.Visible = False
                    PanelAdd.Visible = True
                End If
                If Request.QueryString(0) = "edit" Then
                    PanelAdd.Visible = False
                    PanelEdit.Visible = True
                    ' With no second value the entry list is drawn; blog.aspx?a=edit&id=5 opens
                    ' entry 5 for editing instead.
                    If Request.QueryString.Count < 2 Then
                        LoadEdit()
                    Else
                        DrawEdit()
                    End If
                End If
            Else
                ' A bare blog.aspx with no query string opens the add form.
                PanelEdit.Visible = False
                PanelAdd.Visible = True
            End If
        End If
    End Sub

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object
#End Region

    ''' <summary>
    ''' Writes the site title straight into the response at the point where it is called, ahead of
    ''' any control output.
    ''' </summary>
    Public Sub LoadTitle()
        Dim SiteInfo As SiteDetails
        SiteInfo = New SiteDetails
        Response.Write(SiteInfo.Title)
        SiteInfo = Nothing
    End Sub

    Private Sub AddNews()
        Dim twAdd As DataRow
        Dim xmladd As DataSet

        Try
            xmladd = New DataSet
            ' The schema is read before the data so the columns get their declared types.
            xmladd.ReadXmlSchema(Server.MapPath("../config/blog.xsd"))
            xmladd.ReadXml(Server.MapPath("../config/blog.config"))
            twAdd = xmladd.Tables(0).NewRow
            ' Starts at row count plus one, then rises past every larger id; e.g. ids 1, 2, 7 give
            ' a start of 4, and the row with 7 raises it to 8.
            twAdd.Item(0) = xmladd.Tables(0).Rows.Count + 1
            For Each Row As DataRow In xmladd.Tables(0).Rows
                If Val(Row(0)) >= Val(twAdd.Item(0)) Then twAdd.Item(0) = Val(Row(0)) + 1
            Next
            ' The time is stored as text in the server's current culture format.
            twAdd.Item(1) = DateTime.Now.ToString
            twAdd.Item(2) = User.Identity.Name
            twAdd.Item(3) = TxtSubject.Text
            twAdd.Item(4) = TxtText.Text
            xmladd.Tables(0).Rows.Add(twAdd)
            xmladd.AcceptChanges()
            xmladd.WriteXml(Server.MapPath("../config/blog.config"))
            lblError.Visible = True
            lblError.Text = "<br />" & "Your Blog Entry Posted Successfully!"
        Catch ex As DataException
            lblError.Text = "<br />" & ex.Message
            lblError.Visible = True
        End Try
    End Sub

    Private Sub LoadEdit()
        Dim xmledit As DataSet
        Dim dr As DataRow
        Dim foundrows As DataRow()
        Try
            xmledit = New DataSet
            xmledit.ReadXmlSchema(Server.MapPath("../config/blog.xsd"))
            xmledit.ReadXml(Server.MapPath("../config/blog.config"))
            ' An empty filter keeps every row; rows are sorted by the Time column, newest first.
            foundrows = xmledit.Tables(0).Select("", "Time DESC")
            For Each dr In foundrows
                ' Each link carries the entry id back as the second query value, which DrawEdit
                ' reads; cells show subject, poster and time.
                lblEditLinks.Text &= "<tr><td nowrap='nowrap'><a href=blog.aspx?a=edit&id=" & dr(0) & ">" & dr(3) & "</a></td><td>" & dr(2) & "</td><td nowrap='nowrap'>" & dr(1) & "</td>"
            Next
        Catch ex As DataException
            lblError.Text = "<br />" & ex.Message
        End Try
    End Sub

    Private Sub DrawEdit()
        Dim rowvar As Integer
        Dim xmldraw As DataSet
        Try
            xmldraw = New DataSet
            xmldraw.ReadXmlSchema(Server.MapPath("../config/blog.xsd"))
            xmldraw.ReadXml(Server.MapPath("../config/blog.config"))
            For rowvar = 0 To xmldraw.Tables(0).Rows.Count - 1
                ' Val turns the id text into a number; e.g. "5" matches the row whose column 0 is
                ' 5. If several rows match, the last one fills the boxes, and if none does, the
                ' boxes stay empty.
                If Val(Request.QueryString(1)) = xmldraw.Tables(0).Rows(rowvar).Item(0) Then
                    TxtUpdateSubject.Text = xmldraw.Tables(0).Rows(rowvar).Item(3)
                    TxtUpdateText.Text = xmldraw.Tables(0).Rows(rowvar).Item(4)
                End If
            Next
            ' The editor is shown even when no row matched.
            PanelEdit.Visible = False
            PanelEditText.Visible = True
        Catch ex As DataException
            lblError.Text = "<br />" & ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' Saves the edited subject and text. It relies on the postback URL still holding the entry id
    ''' as its second query value.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim rowvar As Integer
        Dim xmlupdate As DataSet
        Try
            xmlupdate = New DataSet
            xmlupdate.ReadXmlSchema(Server.MapPath("../config/blog.xsd"))
            xmlupdate.ReadXml(Server.MapPath("../config/blog.config"))
            For rowvar = 0 To xmlupdate.Tables(0).Rows.Count - 1
                If Val(Request.QueryString(1)) = xmlupdate.Tables(0).Rows(rowvar).Item(0) Then
                    xmlupdate.Tables(0).Rows(rowvar).Item(3) = TxtUpdateSubject.Text
                    xmlupdate.Tables(0).Rows(rowvar).Item(4) = TxtUpdateText.Text
                    ' Only the first matching row is changed and saved; if nothing matches, the
                    ' file is not rewritten and no message appears.
                    xmlupdate.AcceptChanges()
                    xmlupdate.WriteXml(Server.MapPath("../config/blog.config"))
                    lblError.Text = "<br />Update Done!"
                    lblError.Visible = True
                    Exit Sub
                End If
            Next
        Catch ex As DataException
            lblError.Text = "<br />" & ex.Message
        End Try
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim rowvar As Integer
        Dim xmldelete As DataSet
        Try
            xmldelete = New DataSet
            xmldelete.ReadXmlSchema(Server.MapPath("../config/blog.xsd"))
            xmldelete.ReadXml(Server.MapPath("../config/blog.config"))
            ' Counting down keeps the indexes of rows still to be visited valid if Delete removes
            ' a row at once; every row with the id is deleted.
            For rowvar = xmldelete.Tables(0).Rows.Count - 1 To 0 Step -1
                If Val(Request.QueryString(1)) = xmldelete.Tables(0).Rows(rowvar).Item(0) Then
                    xmldelete.Tables(0).Rows(rowvar).Delete()
                End If
            Next
            xmldelete.AcceptChanges()
            xmldelete.WriteXml(Server.MapPath("../config/blog.config"))
            ' The id text is converted to Double for the comment cleanup, which runs after the
            ' entries file is saved.
            CleanBlogComments(Request.QueryString(1))
            ' Redirecting to the bare page ends this response and reopens the add form.
            Response.Redirect("blog.aspx")
        Catch ex As DataException
            lblError.Text = "<br />" & ex.Message
        End Try
    End Sub

    Private Sub ButtonPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonPreview.Click

        Dim news As DataRow
        Dim ds As DataSet
        Dim foundrows As DataRow()
        Dim tmpHTML As String
        Dim tmpstr(6) As String

        ds = New DataSet
        ' The preview template comes from the HTML table of ps_config.config.
        ds.ReadXmlSchema(Server.MapPath("../config/ps_config.xsd"))
        ds.ReadXml(Server.MapPath("../config/ps_config.config"))
        foundrows = ds.Tables("HTML").Select("Section='BlogEntry'")

        ' Exactly one BlogEntry row is required; none or several raise an exception.
        If foundrows.Length < 1 Then
            Throw New Exception("Configuration Error")
        Else
            If foundrows.Length > 1 Then
                Throw New Exception("Configuration Error")
            Else
                For Each news In foundrows
                    tmpHTML = news(1)
                Next
            End If
        End If

        ' The entries are regex patterns, so [ and ] are escaped. The template stores [ and ] in
        ' place of < and >, and carriage returns become line breaks.
        tmpstr(0) = "#Poster#"
        tmpstr(1) = "#Subject#"
        tmpstr(2) = "#PostDate#"
        tmpstr(3) = "#BlogText#"
        tmpstr(4) = "\[" 'if you use [ as a query string to pass to the browser instead of creating query parameters you have to use \ before
        tmpstr(5) = "\]" 'if you use ] as a query string to pass to the browser instead of creating query parameters you have to use \ before
        tmpstr(6) = "\r"

        ' Placeholders are filled before the brackets are converted, so a [b] typed into the
        ' subject or text also becomes <b>.
        tmpHTML = Regex.Replace(tmpHTML, tmpstr(0), User.Identity.Name)
        tmpHTML = Regex.Replace(tmpHTML, tmpstr(1), TxtSubject.Text)
        tmpHTML = Regex.Replace(tmpHTML, tmpstr(2), DateTime.Now.ToString)
        tmpHTML = Regex.Replace(tmpHTML, tmpstr(3), TxtText.Text)
        tmpHTML = Regex.Replace(tmpHTML, tmpstr(4), "<")
        tmpHTML = Regex.Replace(tmpHTML, tmpstr(5), ">")
        tmpHTML = Regex.Replace(tmpHTML, tmpstr(6), "<br />")
        lblPreview.Text = tmpHTML
        PanelPreview.Visible = True
    End Sub

    ''' <summary>
    ''' BtnBlogAdd and BtnSubmit do the same thing: they save the entry, then hide the preview and
    ''' add panels.
    ''' </summary>
    Private Sub BtnBlogAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnBlogAdd.Click
        AddNews()
        PanelPreview.Visible = False
        PanelAdd.Visible = False
    End Sub

    Private Sub BtnSubmit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSubmit.Click
        AddNews()
        PanelPreview.Visible = False
        PanelAdd.Visible = False
    End Sub

    Public Sub CleanBlogComments(ByVal BID As Double)
        Dim rowvar As Integer
        Dim xmldelete As DataSet
        Try
            xmldelete = New DataSet
            xmldelete.ReadXmlSchema(Server.MapPath("../config/blogcomments.xsd"))
            xmldelete.ReadXml(Server.MapPath("../config/blogcomments.config"))
            For rowvar = xmldelete.Tables(0).Rows.Count - 1 To 0 Step -1
                ' Column 1 of a comment row holds the id of its entry; every matching comment is
                ' deleted.
                If BID = xmldelete.Tables(0).Rows(rowvar).Item(1) Then
                    xmldelete.Tables(0).Rows(rowvar).Delete()
                End If
            Next
            xmldelete.AcceptChanges()
            xmldelete.WriteXml(Server.MapPath("../config/blogcomments.config"))
        Catch ex As DataException
            lblError.Text = "<br />" & ex.Message
        Finally
            ' The DataSet is Nothing here if it was never created, so it is disposed only when
            ' present.
            If Not xmldelete Is Nothing Then
                xmldelete.Dispose()
                xmldelete = Nothing
            End If
        End Try
    End Sub

End Class
