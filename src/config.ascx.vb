Imports System.Web.UI.WebControls

Partial Class config
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Code-behind for an admin page that edits three XML-backed stores: the "Option" and
    ''' "PhotoAlbum" tables in ps_config.config and the "User" table in users.config. Four link
    ''' buttons switch between panels; the photo and user panels rebuild a dropdown whose item
    ''' values are row indexes into the matching table. The select, update and delete handlers use
    ''' those indexes to find the row. Every handler builds its own DataSet: it reads the .xsd
    ''' schema, then the data file, then changes rows, calls AcceptChanges and writes the whole file
    ''' back. No data is kept between requests.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()

    End Sub

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'The following placeholder declaration is required by the Web Form Designer.
    Private designerPlaceholderDeclaration As System.Object

#End Region
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Installs a ResponseFilter around the current output filter on every request, including
        ' postbacks, so all page output passes through it.
        Response.Filter = New ResponseFilter(Response.Filter)
        ' Main settings are read from the file only on the first request. On postbacks the
        ' controls keep their posted values, so Apply saves the user's edits and not the stored
        ' ones.
        If Not IsPostBack Then
            LoadMainConfig()
        End If
    End Sub
    ''' <summary>
    ''' Writes the title from CalneLio.SiteDetails straight into the response stream at the point
    ''' where this is called.
    ''' </summary>
    Public Sub LoadTitle()
        Dim site As New CalneLio.SiteDetails
        Response.Write(site.Title)
        site = Nothing
    End Sub
    'Main Configuration Applied
    'Main config control
    Private Sub BtnMainConfigApply_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnMainConfigApply.Click
        Dim confDS As New DataSet
        ' The schema is read before the data so the tables and columns exist with their declared
        ' types when ReadXml fills them.
        confDS.ReadXmlSchema(Server.MapPath("../config/ps_config.xsd"))
        confDS.ReadXml(Server.MapPath("../config/ps_config.config"))
        Dim confDT As DataTable
        confDT = confDS.Tables("Option")
        ' Settings are addressed by row position, with the value in column 1. Rows 0 to 7 must
        ' stay in the same order here, in LoadMainConfig and in the file. A file with fewer than
        ' eight Option rows throws here.
        confDT.Rows(0).Item(1) = DDLAntiLeech.SelectedValue
        confDT.Rows(1).Item(1) = DDLTimeStamp.SelectedValue
        confDT.Rows(2).Item(1) = DDLThumbLock.SelectedValue
        confDT.Rows(3).Item(1) = TxtSiteTitle.Text
        confDT.Rows(4).Item(1) = TxtSiteDesc.Text
        confDT.Rows(5).Item(1) = TxtPreviewChars.Text
        confDT.Rows(6).Item(1) = DDLDefaultRes.SelectedValue
        confDT.Rows(7).Item(1) = DDLLanguage.SelectedValue
        confDT = Nothing
        confDS.AcceptChanges()
        ' WriteXml rewrites the entire config file, including the PhotoAlbum table, from the
        ' in-memory DataSet.
        confDS.WriteXml(Server.MapPath("../config/ps_config.config"))
        lblError.Text = "Changes Applied!"
        If Not confDS Is Nothing Then
            confDS.Dispose()
        End If
    End Sub
    'Load Main Configuration
    'Main config control
    Public Sub LoadMainConfig()
        Dim confDS As New DataSet
        confDS.ReadXmlSchema(Server.MapPath("../config/ps_config.xsd"))
        confDS.ReadXml(Server.MapPath("../config/ps_config.config"))
        Dim confDT As DataTable
        confDT = confDS.Tables("Option")
        ' Uses the same row-to-control mapping as the apply handler. Assigning a SelectedValue
        ' that is not among a dropdown's items raises an exception, so stored values must match
        ' the list items.
        DDLAntiLeech.SelectedValue = confDT.Rows(0).Item(1)
        DDLTimeStamp.SelectedValue = confDT.Rows(1).Item(1)
        DDLThumbLock.SelectedValue = confDT.Rows(2).Item(1)
        TxtSiteTitle.Text = confDT.Rows(3).Item(1)
        TxtSiteDesc.Text = confDT.Rows(4).Item(1)
        TxtPreviewChars.Text = confDT.Rows(5).Item(1)
        DDLDefaultRes.SelectedValue = confDT.Rows(6).Item(1)
        DDLLanguage.SelectedValue = confDT.Rows(7).Item(1)
        confDT = Nothing
        If Not confDS Is Nothing Then
            confDS.Dispose()
        End If
    End Sub
    'Load Album Configuration
    'Photo config control
    Public Sub LoadAlbumConfig()
        ' The album list is rebuilt with nothing selected, so the update fields are cleared to
        ' stop them showing a previous album.
        TxtUpName.Text = Nothing
        TxtUpDesc.Text = Nothing
        TxtUpLoc.Text = Nothing
        Dim ud As Double
        Dim dli As ListItem
        Dim confDS As New DataSet
        confDS.ReadXmlSchema(Server.MapPath("../config/ps_config.xsd"))
        confDS.ReadXml(Server.MapPath("../config/ps_config.config"))
        DDLAlbum.Items.Clear()
        ' The placeholder has no explicit Value, so its value reads back as its text. The select,
        ' update and delete handlers compare against that text.
        dli = New ListItem
        dli.Text = "Please Select an Album"
        DDLAlbum.Items.Add(dli)
        Dim confDR As DataRow
        For Each confDR In confDS.Tables("PhotoAlbum").Rows
            dli = New ListItem
            dli.Selected = False
            dli.Text = confDR.Item(0)
            ' Each item's value is the row's position in PhotoAlbum, not its position in the
            ' dropdown, which is shifted by one because of the placeholder. The Double counter
            ' becomes "0", "1", "2"… For three albums, the dropdown indexes 1 to 3 carry values 0
            ' to 2.
            dli.Value = ud
            DDLAlbum.Items.Add(dli)
            ud += 1
        Next
        If Not confDS Is Nothing Then
            confDS.Dispose()
        End If
    End Sub
    'Load User Configuration
    'User config control
    Public Sub LoadUserConfig()
        ' Clears the edit fields and rebuilds the user dropdown, using the same placeholder and
        ' row-index value scheme as LoadAlbumConfig.
        TxtUpUserName.Text = Nothing
        TxtUpPassword.Text = Nothing
        TxtUpDisplay.Text = Nothing
        Dim ud As Double
        Dim dli As ListItem
        Dim userDS As New DataSet
        userDS.ReadXmlSchema(Server.MapPath("../config/users.xsd"))
        userDS.ReadXml(Server.MapPath("../config/users.config"))
        DDLUsers.Items.Clear()
        dli = New ListItem
        dli.Text = "Please Select a User"
        DDLUsers.Items.Add(dli)
        Dim userDR As DataRow
        For Each userDR In userDS.Tables("User").Rows
            dli = New ListItem
            dli.Selected = False
            dli.Text = userDR.Item(0)
            dli.Value = ud
            DDLUsers.Items.Add(dli)
            ud += 1
        Next
        If Not userDS Is Nothing Then
            userDS.Dispose()
        End If
    End Sub
    'In built functions used for events
    Private Sub LBMainConfig_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LBMainConfig.Click
        ' Each link button shows exactly one of the four panels and hides the other three. The
        ' main, photo and user panels reload their data from disk each time they are shown.
        PanelMainConfig.Visible = True
        PanelPhotoConfig.Visible = False
        PanelHTMLConfig.Visible = False
        PanelUserConfig.Visible = False
        LoadMainConfig()
    End Sub
    Private Sub LBPhotoConfig_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LBPhotoConfig.Click
        PanelPhotoConfig.Visible = True
        PanelMainConfig.Visible = False
        PanelHTMLConfig.Visible = False
        PanelUserConfig.Visible = False
        LoadAlbumConfig()
    End Sub
    ''' <summary>
    ''' The HTML panel is only made visible; nothing is loaded for it.
    ''' </summary>
    Private Sub LBHTMLConfig_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LBHTMLConfig.Click
        PanelHTMLConfig.Visible = True
        PanelPhotoConfig.Visible = False
        PanelMainConfig.Visible = False
        PanelUserConfig.Visible = False
    End Sub
    Private Sub LBUserConfig_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LBUserConfig.Click
        PanelUserConfig.Visible = True
        PanelPhotoConfig.Visible = False
        PanelHTMLConfig.Visible = False
        PanelMainConfig.Visible = False
        LoadUserConfig()
    End Sub

    'Photo config control
    'Load album configuration / delete / update
    Private Sub DDLAlbum_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DDLAlbum.SelectedIndexChanged
        ' The placeholder's value equals its text, so this test is true only when an actual album
        ' is chosen.
        If DDLAlbum.SelectedValue <> "Please Select an Album" Then
            Dim confDS As New DataSet
            confDS.ReadXmlSchema(Server.MapPath("../config/ps_config.xsd"))
            confDS.ReadXml(Server.MapPath("../config/ps_config.config"))
            Dim confDR As DataRow
            ' Val turns the stored index string, such as "2", into a number that picks the third
            ' PhotoAlbum row.
            confDR = confDS.Tables("PhotoAlbum").Rows(Val(DDLAlbum.SelectedValue))
            TxtUpName.Text = confDR.Item(0)
            TxtUpDesc.Text = confDR.Item(1)
            TxtUpLoc.Text = confDR.Item(2)
            confDR = Nothing
            If Not confDS Is Nothing Then
                confDS.Dispose()
            End If
        Else
            TxtUpName.Text = Nothing
            TxtUpDesc.Text = Nothing
            TxtUpLoc.Text = Nothing
        End If
    End Sub
    'Add album
    Private Sub BtnPhotoAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnPhotoAdd.Click
        Dim confDS As New DataSet
        confDS.ReadXmlSchema(Server.MapPath("../config/ps_config.xsd"))
        confDS.ReadXml(Server.MapPath("../config/ps_config.config"))
        Dim confDR As DataRow
        Dim confChecker() As DataRow
        ' Single quotes in the trimmed name are doubled so they stay literal inside the Select
        ' filter. For example, O'Neil becomes Name='O''Neil'. A match of one or more rows stops
        ' the add before anything is written.
        confChecker = confDS.Tables("PhotoAlbum").Select("Name='" & Replace(Trim(TxtNewName.Text), "'", "''") & "'")
        If confChecker.Length <> 0 Then
            lblError.Text = "Album Name Already Exsists!."
            If Not confDS Is Nothing Then
                confDS.Dispose()
            End If
            Exit Sub
        End If
        confDR = confDS.Tables("PhotoAlbum").NewRow
        ' Column order is name, description, location, matching the update handler and the select
        ' handler. Only the name is trimmed before storing.
        confDR(0) = Trim(TxtNewName.Text)
        confDR(1) = TxtNewDesc.Text
        confDR(2) = TxtNewLoc.Text
        confDS.Tables("PhotoAlbum").Rows.Add(confDR)
        confDS.AcceptChanges()
        confDS.WriteXml(Server.MapPath("../config/ps_config.config"))
        ' The location text is mapped to a physical folder relative to this page, and that folder
        ' is created if it is missing. This happens after the config file has already been
        ' written.
        If System.IO.Directory.Exists(Server.MapPath(Trim(TxtNewLoc.Text))) = False Then
            System.IO.Directory.CreateDirectory(Server.MapPath(Trim(TxtNewLoc.Text)))
        End If
        ' Reloading the list gives the new album its index value and clears the update fields. The
        ' add fields are then emptied for the next entry.
        LoadAlbumConfig()
        lblError.Text = "Album Added"
        TxtNewName.Text = Nothing
        TxtNewDesc.Text = Nothing
        TxtNewLoc.Text = Nothing
        If Not confDS Is Nothing Then
            confDS.Dispose()
        End If
    End Sub
    'Delete album
    Private Sub CBDelete_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBDelete.CheckedChanged
        ' The delete runs only when the box becomes checked with an album selected. Unchecking it,
        ' or checking it on the placeholder, does nothing.
        If (Not DDLAlbum.SelectedValue = "Please Select an Album") And CBDelete.Checked Then
            Dim confDS As New DataSet
            confDS.ReadXmlSchema(Server.MapPath("../config/ps_config.xsd"))
            confDS.ReadXml(Server.MapPath("../config/ps_config.config"))
            ' The string value is converted implicitly to a row index. AcceptChanges then removes
            ' the deleted row, so the following rows shift down. The list is rebuilt straight
            ' after so its values match the new positions.
            confDS.Tables("PhotoAlbum").Rows(DDLAlbum.SelectedValue).Delete()
            confDS.AcceptChanges()
            confDS.WriteXml(Server.MapPath("../config/ps_config.config"))
            LoadAlbumConfig()
            ' The box is reset so the next check raises CheckedChanged again.
            CBDelete.Checked = False
            If Not confDS Is Nothing Then
                confDS.Dispose()
            End If
        End If
    End Sub
    'Update album
    Private Sub BtnPhotoUpdate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnPhotoUpdate.Click
        If Not DDLAlbum.SelectedValue = "Please Select an Album" Then
            Dim confDS As New DataSet
            confDS.ReadXmlSchema(Server.MapPath("../config/ps_config.xsd"))
            confDS.ReadXml(Server.MapPath("../config/ps_config.config"))
            Dim confDR As DataRow
            ' The selected row is overwritten in place with the edit fields as typed, without
            ' trimming, then the whole file is saved.
            confDR = confDS.Tables("PhotoAlbum").Rows(Val(DDLAlbum.SelectedValue))
            confDR(0) = TxtUpName.Text
            confDR(1) = TxtUpDesc.Text
            confDR(2) = TxtUpLoc.Text
            confDR = Nothing
            confDS.AcceptChanges()
            confDS.WriteXml(Server.MapPath("../config/ps_config.config"))
            lblError.Text = "Changes Saved"
            If Not confDS Is Nothing Then
                confDS.Dispose()
            End If
        Else : lblError.Text = "Please select an Album first!"
        End If
    End Sub
    'User config control
    'Add User
    Private Sub BtnNewUser_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnNewUser.Click
        ' Stores the new user as user name, display name and the password passed through
        ' DMD5.Encrypt. Duplicates are detected the same way as album names, by an escaped Select
        ' on UserName.
        Dim DMD5 As New IXRORA.DataHash.MD5
        Dim userDS As New DataSet
        userDS.ReadXmlSchema(Server.MapPath("../config/users.xsd"))
        userDS.ReadXml(Server.MapPath("../config/users.config"))
        Dim userDR As DataRow
        Dim userChecker() As DataRow
        userChecker = userDS.Tables("User").Select("UserName='" & Replace(Trim(TxtNewUser.Text), "'", "''") & "'")
        If userChecker.Length <> 0 Then
            lblError.Text = "Username Already Exsists!."
            If Not userDS Is Nothing Then
                userDS.Dispose()
            End If
            Exit Sub
        End If
        userDR = userDS.Tables("User").NewRow
        userDR(0) = Trim(TxtNewUser.Text)
        userDR(1) = Trim(TxtNewDisplay.Text)
        ' Only the Encrypt output of the trimmed password is stored.
        userDR(2) = DMD5.Encrypt(Trim(TxtNewPass.Text))
        userDS.Tables("User").Rows.Add(userDR)
        userDS.AcceptChanges()
        userDS.WriteXml(Server.MapPath("../config/users.config"))
        LoadUserConfig()
        lblError.Text = "User Added"
        TxtNewUser.Text = Nothing
        TxtNewDisplay.Text = Nothing
        TxtNewPass.Text = Nothing
        If Not userDS Is Nothing Then
            userDS.Dispose()
        End If
    End Sub
    'Load User configuration / delete / update
    Private Sub DDLUsers_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DDLUsers.SelectedIndexChanged
        If DDLUsers.SelectedValue <> "Please Select a User" Then
            Dim userDS As New DataSet
            userDS.ReadXmlSchema(Server.MapPath("../config/users.xsd"))
            userDS.ReadXml(Server.MapPath("../config/users.config"))
            Dim userDR As DataRow
            ' Fills the edit fields from the selected User row, with column 2 copied into the
            ' password box as stored.
            userDR = userDS.Tables("User").Rows(Val(DDLUsers.SelectedValue))
            TxtUpUserName.Text = userDR.Item(0)
            TxtUpDisplay.Text = userDR.Item(1)
            TxtUpPassword.Text = userDR.Item(2)
            userDR = Nothing
            If Not userDS Is Nothing Then
                userDS.Dispose()
            End If
        Else
            TxtUpUserName.Text = Nothing
            TxtUpDisplay.Text = Nothing
            TxtUpPassword.Text = Nothing
        End If
    End Sub
    'Update user
    Private Sub BtnUserUpdate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnUserUpdate.Click
        If Not DDLUsers.SelectedValue = "Please Select a User" Then
            Dim DMD5 As New IXRORA.DataHash.MD5
            Dim userDS As New DataSet
            userDS.ReadXmlSchema(Server.MapPath("../config/users.xsd"))
            userDS.ReadXml(Server.MapPath("../config/users.config"))
            Dim userDR As DataRow
            userDR = userDS.Tables("User").Rows(Val(DDLUsers.SelectedValue))
            userDR(0) = Trim(TxtUpUserName.Text)
            userDR(1) = Trim(TxtUpDisplay.Text)
            ' An empty password box leaves column 2 unchanged. Any other text is passed through
            ' DMD5.Encrypt and replaces it, while the user name and display name are always
            ' trimmed and overwritten.
            If TxtUpPassword.Text = "" Then
            Else
                userDR(2) = DMD5.Encrypt(TxtUpPassword.Text)
            End If

            userDR = Nothing
            userDS.AcceptChanges()
            userDS.WriteXml(Server.MapPath("../config/users.config"))
            lblError.Text = "Changes Saved"
            If Not userDS Is Nothing Then
                userDS.Dispose()
            End If
        Else : lblError.Text = "Please select a User first!"
        End If
    End Sub
    'Delete user
    Private Sub CBUserDelete_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBUserDelete.CheckedChanged
        If (Not DDLUsers.SelectedValue = "Please Select a User") And CBUserDelete.Checked Then
            Dim userDS As New DataSet
            userDS.ReadXmlSchema(Server.MapPath("../config/users.xsd"))
            userDS.ReadXml(Server.MapPath("../config/users.config"))
            ' Removes the user at the selected row index. As with albums, AcceptChanges drops the
            ' row, and the list is rebuilt so the later users get their new, lower indexes.
            userDS.Tables("User").Rows(DDLUsers.SelectedValue).Delete()
            userDS.AcceptChanges()
            userDS.WriteXml(Server.MapPath("../config/users.config"))
            LoadUserConfig()
            ' The checkbox is reset so the next deletion raises CheckedChanged again.
            CBUserDelete.Checked = False
            lblError.Text = "User Deleted"
            If Not userDS Is Nothing Then
                userDS.Dispose()
            End If
        End If
    End Sub
End Class
