' Renders a blog home page by filling HTML templates from XML configuration files. Page_Load
' installs a response filter, then picks a mode: with a BlogID query key it shows the article
' panel and fills it through Load_BlogEntry; otherwise Load_Blogs writes entry previews into
' lblnews. Both methods read one template row from ps_config.config's HTML table and load
' blog.config. They then run a chain of regex replacements on placeholder tokens, getting display
' names and comment counts from BlogExtras. LoadTitle writes the site title from SiteDetails
' straight into the response.
Imports System.Web

Public Class Homepage
    Inherits System.Web.UI.Page
    Protected WithEvents PanelMain As System.Web.UI.WebControls.Panel
    Protected WithEvents PanelArticle As System.Web.UI.WebControls.Panel
    Protected WithEvents lblnews As System.Web.UI.WebControls.Label

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents lblArticleFull As System.Web.UI.WebControls.Label

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    'NOTE: The following procedure is required by the Web Form Designer
    'It can be modified using the Web Form Designer.  
    'DO NOT modify it using the code editor.
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The new filter wraps the current one, so all page output passes through ResponseFilter
        ' before it is sent.
        Response.Filter = New ResponseFilter(Response.Filter)

        ' Only the key's presence matters: "?BlogID=" gives an empty string, not Nothing, so it
        ' still selects entry mode.
        If Not Request.QueryString("BlogID") Is Nothing Then
            PanelMain.Visible = False
            PanelArticle.Visible = True
            Load_BlogEntry()
        Else
            Load_Blogs()
        End If

    End Sub

    ''' <summary>
    ''' Writes at the point of the call into the response stream rather than into a control.
    ''' </summary>
    Public Sub LoadTitle()
        Dim SiteInfo As New SiteDetails
        Response.Write(SiteInfo.Title)
        SiteInfo = Nothing
    End Sub

    Private Sub Load_Blogs()
        Dim EntryHTML, Template, Strip As String
        Dim BlogEx As New BlogExtras
        ' MaxLen stays 0 if no ArticlePreMaxLength row exists. Every text then has Length >= 0, so
        ' every preview becomes just "...".
        Dim MaxLen As Double
        Dim Pattern(10) As String
        Dim iRow As DataRow
        Dim ds, ds2 As DataSet
        Dim dr() As DataRow
        Dim CurrentRecordCount As Integer
        Dim RowNumber As Integer
        Try

            ds = New DataSet
            ds.ReadXmlSchema(Server.MapPath("./config/ps_config.xsd"))
            ds.ReadXml(Server.MapPath("./config/ps_config.config"))

            ' Exactly one BlogIndex row is required. The plain Exception thrown otherwise is not a
            ' DataException, so the Catch below does not handle it.
            dr = ds.Tables("HTML").Select("Section='BlogIndex'")
            If dr.Length() < 1 Then
                Throw New Exception("Configuration Error")
            ElseIf dr.Length > 1 Then
                Throw New Exception("Configuration Error")
            Else
                For Each iRow In dr
                    Template = iRow.Item(1)
                Next
            End If

            ' If several rows match, the last one read wins.
            dr = ds.Tables("Option").Select("Name='ArticlePreMaxLength'")
            For Each iRow In dr
                MaxLen = Val(iRow.Item(1))
            Next

            ds2 = New DataSet
            ds2.ReadXmlSchema(Server.MapPath("./config/blog.xsd"))
            ds2.ReadXml(Server.MapPath("./config/blog.config"))

            ' These are regex patterns, not literal text. "\[" and "\]" match literal brackets,
            ' and "\r" matches a carriage return. Because the brackets are replaced after the
            ' subject and text are inserted, [b] in a post also becomes <b>.
            Pattern(0) = "#Poster#"         '//1
            Pattern(1) = "#Subject#"        '//2
            Pattern(2) = "#PostDate#"       '//3
            Pattern(3) = "#BlogText#"       '//4
            Pattern(4) = "\["               '//5
            Pattern(5) = "\]"               '//6
            Pattern(6) = "\r"               '//7
            Pattern(7) = "#ReadURL#"        '//8
            Pattern(8) = "#CommentCount#"   '//9
            Pattern(9) = "#CommentURL#"     '//10
            Pattern(10) = "#user#"          '//11

            ' Starts at the row count and is decremented before each use, so rows are read from
            ' the last one in the file backwards. With 3 rows, the indexes are 2, 1 and 0.
            CurrentRecordCount = ds2.Tables(0).Rows.Count
            Dim intI As Integer = 0

            For RowNumber = 0 To ds2.Tables(0).Rows.Count - 1
                CurrentRecordCount -= 1
                ' Column 4 holds the entry text. Column 1 is the date, 2 the poster and 3 the
                ' subject, as the replacements below use them.
                Strip = ds2.Tables(0).Rows(CurrentRecordCount).Item(4)
                ' Uses >= so a text of exactly MaxLen characters also gets "...". For example,
                ' with MaxLen 200, a 250-character text keeps its first 200 characters plus "...".
                If Strip.Length >= MaxLen Then
                    Strip = Strip.Remove(MaxLen, Strip.Length - MaxLen)
                    Strip += "..."
                End If

                EntryHTML = Template
                ' #Poster# gets the name from BlogExtras, while #user# below gets the raw column 2
                ' value.
                EntryHTML = System.Text.RegularExpressions.Regex.Replace(EntryHTML, Pattern(0), BlogEx.GetDisplayName(ds2.Tables(0).Rows(CurrentRecordCount).Item(2)))
                EntryHTML = System.Text.RegularExpressions.Regex.Replace(EntryHTML, Pattern(1), ds2.Tables(0).Rows(CurrentRecordCount).Item(3))
                EntryHTML = System.Text.RegularExpressions.Regex.Replace(EntryHTML, Pattern(2), ds2.Tables(0).Rows(CurrentRecordCount).Item(1))
                EntryHTML = System.Text.RegularExpressions.Regex.Replace(EntryHTML, Pattern(3), Strip)
                EntryHTML = System.Text.RegularExpressions.Regex.Replace(EntryHTML, Pattern(4), "<")
                EntryHTML = System.Text.RegularExpressions.Regex.Replace(EntryHTML, Pattern(5), ">")
                EntryHTML = System.Text.RegularExpressions.Regex.Replace(EntryHTML, Pattern(6), "<br />")
                ' Val turns the ID into a number, so the link carries only its numeric value.
                EntryHTML = System.Text.RegularExpressions.Regex.Replace(EntryHTML, Pattern(7), "?BlogID=" & Val(ds2.Tables(0).Rows(CurrentRecordCount)("ID")))
                EntryHTML = System.Text.RegularExpressions.Regex.Replace(EntryHTML, Pattern(8), BlogEx.CommCount(Val(ds2.Tables(0).Rows(CurrentRecordCount)("ID"))).ToString)
                EntryHTML = System.Text.RegularExpressions.Regex.Replace(EntryHTML, Pattern(9), "blogcomments.aspx?BlogID=" & Val(ds2.Tables(0).Rows(CurrentRecordCount)("ID")))
                EntryHTML = System.Text.RegularExpressions.Regex.Replace(EntryHTML, Pattern(10), ds2.Tables(0).Rows(CurrentRecordCount).Item(2))

                lblnews.Text += EntryHTML

                intI += 1
                ' intI counts rendered entries and the exit comes when it passes 5, so at most six
                ' previews are shown. Exit Sub still runs the Finally block.
                If intI > 5 Then Exit Sub
            Next RowNumber

        Catch ex As DataException
            ' Replaces any previews already appended with the error message.
            lblnews.Text = "<strong>Web Log unable to load.</strong><br />" & ex.Message
        Finally
            ' Runs on normal completion, on the early Exit Sub and on exceptions alike.
            EntryHTML = Nothing
            Template = Nothing
            ds = Nothing
            ds2 = Nothing
            dr = Nothing
            iRow = Nothing
            Pattern = Nothing
            Strip = Nothing
            BlogEx = Nothing
            MaxLen = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Renders full entry text with no truncation. It has no #ReadURL# token, so Pattern has ten
    ''' entries, shifted by one from Load_Blogs.
    ''' </summary>
    Public Sub Load_BlogEntry()
        Dim EntryHTML, Template As String
        Dim BlogEx As New BlogExtras
        Dim Pattern(9) As String
        Dim iRow As DataRow
        Dim ds, ds2 As DataSet
        Dim dr() As DataRow

        Try
            ds = New DataSet
            ds.ReadXmlSchema(Server.MapPath("./config/ps_config.xsd"))
            ds.ReadXml(Server.MapPath("./config/ps_config.config"))

            dr = ds.Tables("HTML").Select("Section='BlogEntry'")
            If dr.Length() < 1 Then
                Throw New Exception("Configuration Error")
            ElseIf dr.Length > 1 Then
                Throw New Exception("Configuration Error")
            Else
                For Each iRow In dr
                    Template = iRow.Item(1)
                Next
            End If

            ds2 = New DataSet
            ' No schema is read here, so column types are inferred from the XML, and ID is matched
            ' as a string in the filter below.
            ds2.ReadXml(Server.MapPath("./config/blog.config"))

            Pattern(0) = "#Poster#"         '//2
            Pattern(1) = "#Subject#"        '//3
            Pattern(2) = "#PostDate#"       '//4
            Pattern(3) = "#BlogText#"       '//5
            Pattern(4) = "\["               '//6
            Pattern(5) = "\]"               '//7
            Pattern(6) = "\r"               '//8
            Pattern(7) = "#CommentCount#"   '//9
            Pattern(8) = "#CommentURL#"     '//10
            Pattern(9) = "#user#"           '//11

            ' Val keeps only a leading number from the query value: "7abc" becomes 7 and
            ' non-numeric input becomes 0. Only digits reach the filter expression. If no row
            ' matches, the label stays empty; duplicate IDs append each match.
            dr = ds2.Tables("Blog").Select("ID='" & Val(Request.QueryString("BlogID").ToString) & "'")
            For Each iRow In dr
                EntryHTML = Template
                EntryHTML = System.Text.RegularExpressions.Regex.Replace(EntryHTML, Pattern(0), BlogEx.GetDisplayName(iRow.Item(2)))
                EntryHTML = System.Text.RegularExpressions.Regex.Replace(EntryHTML, Pattern(1), iRow.Item(3))
                EntryHTML = System.Text.RegularExpressions.Regex.Replace(EntryHTML, Pattern(2), iRow.Item(1))
                EntryHTML = System.Text.RegularExpressions.Regex.Replace(EntryHTML, Pattern(3), iRow.Item(4))
                EntryHTML = System.Text.RegularExpressions.Regex.Replace(EntryHTML, Pattern(4), "<")
                EntryHTML = System.Text.RegularExpressions.Regex.Replace(EntryHTML, Pattern(5), ">")
                EntryHTML = System.Text.RegularExpressions.Regex.Replace(EntryHTML, Pattern(6), "<br />")
                EntryHTML = System.Text.RegularExpressions.Regex.Replace(EntryHTML, Pattern(7), BlogEx.CommCount(Val(iRow.Item("ID"))).ToString)
                EntryHTML = System.Text.RegularExpressions.Regex.Replace(EntryHTML, Pattern(8), "blogcomments.aspx?BlogID=" & Val(iRow.Item("ID")))
                EntryHTML = System.Text.RegularExpressions.Regex.Replace(EntryHTML, Pattern(9), iRow.Item(2))
                lblArticleFull.Text += EntryHTML
            Next

        Catch ex As DataException
            ' Unlike Load_Blogs, this message omits the exception details.
            lblArticleFull.Text = "<strong>Unable to load Blog Entry</strong><br />"
        End Try
    End Sub

End Class
