''' <summary>
''' Lists and adds comments for one blog entry, stored as rows of an XML file read into a DataSet
''' with its schema. A first visit shows ten comments chosen by the BlogID and Page query values.
''' The button posts a new comment, rewriting the whole file under a shared lock, then reloads the
''' list and clears the form. All output passes through CalneLio.ResponseFilter.
''' </summary>
Public Class blogcomments
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    Protected WithEvents Button1 As System.Web.UI.WebControls.Button
    Protected WithEvents HLPrev As System.Web.UI.WebControls.HyperLink
    Protected WithEvents TxtName As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblStats As System.Web.UI.WebControls.Label
    Protected WithEvents lblComments As System.Web.UI.WebControls.Label
    Protected WithEvents TxtEmail As System.Web.UI.WebControls.TextBox
    Protected WithEvents CBShowMail As System.Web.UI.WebControls.CheckBox
    Protected WithEvents TxtComment As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblError As System.Web.UI.WebControls.Label
    Protected WithEvents lblPages As System.Web.UI.WebControls.Label
    Protected WithEvents HLNext As System.Web.UI.WebControls.HyperLink
    Protected WithEvents TxtSubject As System.Web.UI.WebControls.TextBox

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    'NOTE: The following procedure is required by the Web Form Designer
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Comments load only on a first request; after a postback the button handler reloads them once
    ''' the new comment is saved.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        Response.Filter = New CalneLio.ResponseFilter(Response.Filter)
        If Not Request.QueryString Is Nothing Then
            If Not IsPostBack Then
                LoadComments()
            Else
                'nothing gets done here.
            End If
        Else
            'No Blog queried in querystring
        End If
    End Sub

    ''' <summary>
    ''' Writes the site title straight into the response rather than into a control.
    ''' </summary>
    Sub LoadTitle()
        Dim t As New SiteDetails
        Response.Write(t.Title)
        t = Nothing
    End Sub

    Sub LoadComments()
        Dim dataUnit As DataSet
        Dim bc As New BlogExtras
        Try
            Dim tpage As Double
            Dim counter As Double
            Dim cname As String
            Dim crow As DataRow
            Dim subject As String
            dataUnit = New DataSet
            dataUnit.ReadXmlSchema(Server.MapPath("./config/blogcomments.xsd"))
            dataUnit.ReadXml(Server.MapPath("./config/blogcomments.config"))
            Dim mainrow() As DataRow
            ' BlogID goes through Val and CStr, so the filter only ever sees a number, e.g.
            ' "12abc" becomes 12 and text with no digits becomes 0.
            mainrow = dataUnit.Tables(0).Select("BlogID='" & CStr(Val(Request.QueryString("BlogID"))) & "'")
            ' tpage is the index of the last comment before the page: -1 shows indexes 0 to 9, and
            ' 9 shows 10 to 19.
            If Request.QueryString("Page") Is Nothing Then
                'No page specified in query.
                tpage = -1
            Else
                'Page specified in query.
                tpage = Val(Request.QueryString("Page"))
            End If
            ' Next appears while rows remain past the page. With 15 comments, tpage -1 gives 10 <
            ' 15 and links to Page=9, while tpage 9 gives 20, which is not below 15.
            If tpage + 11 < mainrow.Length Then
                HLNext.NavigateUrl = "blogcomments.aspx?BlogID=" & CStr(Val(Request.QueryString("BlogID"))) & "&Page=" & CStr(tpage + 10)
                HLNext.Enabled = True
            Else
                HLNext.Enabled = False
            End If
            ' Prev links back ten when tpage is at least 9, so the first page disables it.
            If tpage - 10 >= -1 Then
                HLPrev.NavigateUrl = "blogcomments.aspx?BlogID=" & CStr(Val(Request.QueryString("BlogID"))) & "&Page=" & CStr(tpage - 10)
            Else
                HLPrev.Enabled = False
            End If
            lblComments.Text = ""
            For Each crow In mainrow
                'number of comments.
                If counter > tpage And counter <= tpage + 10 Then
                    ' Column 5 chooses whether the name in column 3 links to the email in column
                    ' 4; both are HTML-encoded.
                    If crow(5) = True Then
                        cname = "<a href='mailto:" & Server.HtmlEncode(crow(4)) & "'>" & Server.HtmlEncode(crow(3)) & "</a>"
                    Else
                        cname = Server.HtmlEncode(crow(3))
                    End If
                    ' A DBNull or empty subject in column 6 becomes "No Subject".
                    If IsDBNull(crow(6)) Then
                        subject = "No Subject"
                    Else
                        If crow(6) = vbNullString Then
                            subject = "No Subject"
                        Else
                            subject = crow(6)
                        End If
                    End If
                    ' Subject and body are encoded before CensorPost sees them; the posted time in
                    ' column 2 is added as stored.
                    lblComments.Text = lblComments.Text & "<p>" & bc.CensorPost(Server.HtmlEncode(subject)) & " by: " & cname & "<br />" & "Posted: " & crow(2) & "<br />" & bc.CensorPost(Server.HtmlEncode(crow(7))) & "</p>"
                End If
                counter = counter + 1
            Next
        Catch myDataException As DataException
            lblError.Text = myDataException.Message
        Finally
            If Not dataUnit Is Nothing Then dataUnit.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Shared by every instance of the page in the application domain, so concurrent posts cannot
    ''' interleave their read, add and write of the file.
    ''' </summary>
    Private Shared ReadOnly CommentsLock As New Object

    Sub AddComments()
        Dim dataUnit As DataSet
        ' Enter runs before Try, so Exit in Finally is only reached once the lock is held.
        System.Threading.Monitor.Enter(CommentsLock)
        Try
            Dim newdatarow As DataRow
            dataUnit = New DataSet
            dataUnit.ReadXmlSchema(Server.MapPath("./config/blogcomments.xsd"))
            dataUnit.ReadXml(Server.MapPath("./config/blogcomments.config"))
            newdatarow = dataUnit.Tables(0).NewRow
            ' The new id is the current row count plus one, e.g. 7 rows give 8.
            newdatarow(0) = dataUnit.Tables(0).Rows.Count + 1
            newdatarow(1) = Val(Request.QueryString("BlogID"))
            newdatarow(2) = DateTime.Now.ToString
            newdatarow(3) = TxtName.Text
            newdatarow(4) = TxtEmail.Text
            newdatarow(5) = CBShowMail.Checked
            newdatarow(6) = TxtSubject.Text
            newdatarow(7) = TxtComment.Text
            dataUnit.Tables(0).Rows.Add(newdatarow)
            ' AcceptChanges marks the new row unchanged before the file is rewritten in full.
            dataUnit.AcceptChanges()
            dataUnit.WriteXml(Server.MapPath("./config/blogcomments.config"))
            lblError.Text = "Comment added!"
            ' Reloading inside the lock reads the file just written, so the new comment appears
            ' using the request's BlogID and Page.
            LoadComments()
            TxtName.Text = vbNullString
            TxtEmail.Text = vbNullString
            CBShowMail.Checked = False
            TxtSubject.Text = vbNullString
            TxtComment.Text = vbNullString

        Catch myDataException As DataException
            lblError.Text = myDataException.Message
        Finally
            If Not dataUnit Is Nothing Then dataUnit.Dispose()
            System.Threading.Monitor.Exit(CommentsLock)
        End Try
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        AddComments()
    End Sub
End Class
