Option Explicit On

Imports System.Data
Imports System.IO
Imports System.Xml
Imports System.Text.RegularExpressions

Public Class WebLog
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

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Response.Filter = New ResponseFilter(Response.Filter)
        If IsDate(Request.QueryString("Date")) Then
            LoadArchiveDate()
            lblDate.Text = Server.HtmlEncode(Request.QueryString("Date"))
            lblCount.Text() = CStr(GetWebLogEntryCount(Request.QueryString("Date")))
            Calendar1.VisibleDate = CDate(Request.QueryString("Date"))
            lblError.Visible = False
            Panel1.Visible = True
        Else
            lblError.Text = "Please select a date using the calendar"
            lblError.Visible = True
            Panel1.Visible = False
        End If
    End Sub

    Public Sub LoadTitle()
        Dim SD As New SiteDetails
        Response.Write(SD.Title)
        SD = Nothing
    End Sub

    Private Sub Calendar1_DayRender(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DayRenderEventArgs) Handles Calendar1.DayRender
        Dim NewCount As Double


        NewCount = Me.GetWebLogEntryCount(e.Day.Date.ToShortDateString())
        If NewCount <> 0 Then
            e.Cell.Text = "<a href=weblog.aspx?Date=" & e.Day.Date.ToShortDateString() & ">" & e.Day.DayNumberText & "(" & NewCount & ")</a>"
        Else
            e.Cell.Text = e.Day.DayNumberText
        End If
    End Sub

    Private Function GetWebLogEntryCount(ByVal PostDate As String) As Double
        Dim MyCount As Double
        Dim DS As New DataSet
        Dim DRResults As DataRow()
        DS.ReadXmlSchema(Server.MapPath("./config/blog.xsd"))
        DS.ReadXml(Server.MapPath("./config/blog.config"))
        DRResults = DS.Tables(0).Select("Time LIKE'" & Replace(PostDate, "'", "''") & "*'")
        MyCount = DRResults.Length
        DS.Dispose()
        Return MyCount
    End Function

    Public Sub LoadArchiveDate()
        'This sub is used to display the different articles on the page as specified in the template.
        'The template is configured using the ps_config.config file

        Dim DR, DR2 As DataRow
        Dim DS, DS2 As DataSet
        Dim DRResults, DRResults2 As DataRow()
        Dim ArticlePreMaxLength As Double
        Dim CText As String
        Dim BlogEx As New BlogExtras
        Dim Template As String
        Dim TempText As String
        Dim BlogSegments(10) As String
        Dim SegmentCounter As Int32


        'This portion is used to detirmin what the template submitted by the editor.
        Try

            'This dataset deals with configuration from the ps_config.config file
            DS2 = New DataSet
            DS2.ReadXmlSchema(Server.MapPath("./config/ps_config.xsd"))
            DS2.ReadXml(Server.MapPath("./config/ps_config.config"))


            'This table is setup in the xml as a table called HTML.
            DRResults = DS2.Tables("HTML").Select("Section='BlogIndex'")
            If DRResults.Length < 1 Then
                Throw New Exception("Configuration Error")
            ElseIf DRResults.Length > 1 Then
                Throw New Exception("Configuration Error")
            Else
                For Each DR2 In DRResults
                    Template = CStr(DR2(1))
                Next
            End If


            'This will then check how much of the article should be displayed.
            DRResults = DS2.Tables("Option").Select("Name='ArticlePreMaxLength'")
            For Each DR2 In DRResults
                'This will set the maximum length of the article to be displayed
                ArticlePreMaxLength = Val(DR2(1))
            Next


            DS = New DataSet
            DS.ReadXmlSchema(Server.MapPath("./config/blog.xsd"))
            DS.ReadXml(Server.MapPath("./config/blog.config"))
            DRResults = DS.Tables(0).Select("Time LIKE'" & Trim(Replace(Request.QueryString("Date").ToString, "'", "''")) & "*'", "Time DESC")
            BlogSegments(0) = "#Poster#"
            BlogSegments(1) = "#Subject#"
            BlogSegments(2) = "#PostDate#"
            BlogSegments(3) = "#BlogText#"
            BlogSegments(4) = "\["
            BlogSegments(5) = "\]"
            BlogSegments(6) = "\r"
            BlogSegments(7) = "#ReadURL#"
            BlogSegments(8) = "#CommentCount#"
            BlogSegments(9) = "#CommentURL#"
            BlogSegments(10) = "#user#"

            For Each DR In DRResults
                CText = CStr(DR(4))

                'This checks to see how long the article length is.  If the Length is greater than the specifed/default lenght it will chop off the artile and add 3 dots.
                If CText.Length >= ArticlePreMaxLength Then
                    CText = CText.Remove(CInt(ArticlePreMaxLength), CInt(CText.Length - ArticlePreMaxLength))
                    CText = CText & "..."
                End If

                'Start blog text modifications
                TempText = Template
                TempText = Regex.Replace(TempText, BlogSegments(0), BlogEx.GetDisplayName(CStr(DR(2))))
                TempText = Regex.Replace(TempText, BlogSegments(1), DR(3))
                TempText = Regex.Replace(TempText, BlogSegments(2), DR(1))
                TempText = Regex.Replace(TempText, BlogSegments(3), CText)
                TempText = Regex.Replace(TempText, BlogSegments(4), "<")
                TempText = Regex.Replace(TempText, BlogSegments(5), ">")
                TempText = Regex.Replace(TempText, BlogSegments(6), "<br />")
                TempText = Regex.Replace(TempText, BlogSegments(7), "./?BlogID=" & Val(DR("ID")))
                TempText = Regex.Replace(TempText, BlogSegments(8), BlogEx.CommCount(Val(DR("ID"))).ToString)
                TempText = Regex.Replace(TempText, BlogSegments(9), "blogcomments.aspx?BlogID=" & Val(DR("ID")))
                TempText = Regex.Replace(TempText, BlogSegments(10), DR(2))
                'End blog text specific Modifications

                lblArticles.Text += TempText
            Next
        Catch ex As DataException
            lblArticles.Text = "<strong>Articles unable to load.</strong><br />" & ex.Message
        End Try
    End Sub


End Class
