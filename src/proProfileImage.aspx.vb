Imports System.Data

Partial Class proProfileImage
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Profile fields are filled only on the first request, so on a postback the text boxes keep
    ''' the user's edits for ButtonUpdate_Click to read.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Response.Filter = New ResponseFilter(Response.Filter)
        lblUser.Text = User.Identity.Name
        If Not IsPostBack Then
            LoadProfile()
        End If
    End Sub
    Public Sub LoadTitle()
        Dim SiteDetails As SiteDetails = New SiteDetails
        Response.Write(SiteDetails.Title)
        SiteDetails = Nothing
    End Sub
    ''' <summary>
    ''' Reads the users store against its schema and copies the current user's row into the form; it
    ''' also runs after an update so the page shows what was saved.
    ''' </summary>
    Public Sub LoadProfile()
        Dim DS As DataSet = New DataSet
        Dim DR As DataRow
        Dim matchCollect As DataRow()
        Try
            DS.ReadXmlSchema(Server.MapPath("../config/users.xsd"))
            DS.ReadXml(Server.MapPath("../config/users.config"))

            ' Doubling single quotes keeps the name inside the filter literal: O'Neil becomes
            ' 'O''Neil'.
            matchCollect = DS.Tables(0).Select("UserName='" & Replace(User.Identity.Name, "'", "''") & "'")

            ' Zero matches and several matches both give the same error; the form is filled only
            ' for a unique name.
            If matchCollect.Length = 1 Then

                'Will only execute once
                For Each DR In matchCollect

                    ' Column 13 holds the picture URL, with "N/A" meaning none, which hides the
                    ' image and leaves the URL box untouched.
                    If DR(13) = "N/A" Then
                        ImageProfile.Visible = False
                    Else
                        ImageProfile.Visible = True
                        ImageProfile.ImageUrl = DR(13)
                        TBPictureURL.Text = DR(13)
                    End If
                    TBName.Text = DR(1)
                    TBOccupation.Text = DR(3)
                    TBLocation.Text = DR(4)
                    TBIntrests.Text = DR(5)
                    TBEmail.Text = DR(6)
                    ' Column 7 holds the text written by Boolean.ToString on save, so "True" is
                    ' the only value that checks the box.
                    If DR(7) = "True" Then
                        CBDisplayEmail.Checked = True
                    Else
                        CBDisplayEmail.Checked = False
                    End If
                    TBBio.Text = DR(8)
                    TBAim.Text = DR(9)
                    TBMSN.Text = DR(10)
                    TBICQ.Text = DR(11)
                    TBYahoo.Text = DR(12)
                    lblError.Visible = False
                Next
            Else
                lblError.Visible = True
                lblError.Text = "User not found / Multiple users exsists"
            End If
        Catch Ex As DataException
            lblError.Visible = True
            lblError.Text = "Error Occured: " & Ex.Message
        Finally
            DS.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Shared by every instance of this page, so concurrent updates read, change and rewrite
    ''' users.config one at a time.
    ''' </summary>
    Private Shared ReadOnly UsersLock As New Object
    ''' <summary>
    ''' Rows are matched on column 0 by exact comparison, and each match is updated, saved and
    ''' reloaded. A rejected upload throws DataException from PicUpload before WriteXml, so nothing
    ''' is written and its message is shown by the handler below.
    ''' </summary>
    Private Sub ButtonUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonUpdate.Click
        Dim DS As DataSet = New DataSet
        System.Threading.Monitor.Enter(UsersLock)
        Try
            DS.ReadXmlSchema(Server.MapPath("../config/users.xsd"))
            DS.ReadXml(Server.MapPath("../config/users.config"))
            Dim b As Double = 0
            Dim i As Double
            With DS.Tables(0)
                For i = 0 To .Rows.Count - 1
                    If .Rows(b)(0) = User.Identity.Name Then
                        ' Without a new file, the URL in the text box is stored as it is,
                        ' including "N/A".
                        If ProfileImage.PostedFile.ContentLength <> 0 Then
                            .Rows(b)(13) = PicUpload()
                        Else
                            .Rows(b)(13) = TBPictureURL.Text
                        End If
                        .Rows(b)(1) = TBName.Text
                        .Rows(b)(3) = TBOccupation.Text
                        .Rows(b)(4) = TBLocation.Text
                        .Rows(b)(5) = TBIntrests.Text
                        .Rows(b)(6) = TBEmail.Text
                        .Rows(b)(7) = CBDisplayEmail.Checked.ToString
                        .Rows(b)(8) = TBBio.Text
                        .Rows(b)(9) = TBAim.Text
                        .Rows(b)(10) = TBMSN.Text
                        .Rows(b)(11) = TBICQ.Text
                        .Rows(b)(12) = TBYahoo.Text
                        DS.AcceptChanges()
                        DS.WriteXml(Server.MapPath("../config/users.config"))
                        LoadProfile()
                    End If
                    b = b + 1
                Next
            End With
            ' Set whenever no DataException occurred, whether or not a row matched.
            lblError.Visible = True
            lblError.Text = "Changes Successful"
        Catch Ex As DataException
            lblError.Visible = True
            lblError.Text = "Error Occured: " & Ex.Message
        Finally
            DS.Dispose()
            ' Released in Finally so an exception cannot leave the lock held for later requests.
            System.Threading.Monitor.Exit(UsersLock)
        End Try
    End Sub
    ''' <summary>
    ''' Returns the saved file's URL, for example "/app/photos/profileimages/40718263.jpg" when
    ''' ApplicationPath is "/app".
    ''' </summary>
    Private Function PicUpload() As String
        If FileCheck() Then
            'gets image file name
            Dim FileImageName As String = Me.FileName
            'uploads image to server
            ProfileImage.PostedFile.SaveAs(Server.MapPath("../photos/profileimages/" & FileImageName))
            Return System.Web.HttpContext.Current.Request.ApplicationPath() & "/photos/profileimages/" & FileImageName
        Else
            Throw New DataException("Please check the file and upload again")
        End If
    End Function
    Private Function FileCheck() As Boolean
        Dim _FileExt As String
        If ProfileImage.PostedFile Is Nothing Then
            Return False
        ElseIf ProfileImage.PostedFile.ContentLength = 0 Or ProfileImage.PostedFile.ContentLength >= 153600 Then
            Return False
        Else
            ' The last four characters serve as the extension: "me.png" gives ".png", and
            ' "me.jpeg" gives "jpeg", which becomes ".jpeg" on the next line.
            _FileExt = ProfileImage.PostedFile.FileName.Substring(ProfileImage.PostedFile.FileName.Length - 4, 4)
            _FileExt = _FileExt.ToLower
            If _FileExt = "jpeg" Then _FileExt = ".jpeg"
            ' Other extensions leave the Select without a Return, and the function then returns
            ' its default, False.
            Select Case _FileExt
                Case ".jpg", ".jpeg", ".gif", ".png", ".bmp"
                    Return True
            End Select
        End If
    End Function
    Private Function FileName() As String
        Dim _FileExt As String
        Dim _IDCheck As Random = New Random()
        Dim _UniqueID As String = ""
        _FileExt = ProfileImage.PostedFile.FileName.Substring(ProfileImage.PostedFile.FileName.Length - 4, 4)
        If _FileExt.ToLower = "jpeg" Then _FileExt = "." & _FileExt
        ' Random.Next(0, 9) excludes 9, so this appends digits 0 to 8 until there are eight of
        ' them.
        While _UniqueID.Length <= 7
            _UniqueID = _UniqueID & _IDCheck.Next(0, 9)
        End While
        Return _UniqueID & _FileExt
    End Function
End Class
