Partial Public Class config

    '''<summary>
    '''DDLAntiLeech control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents DDLAntiLeech As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''DDLTimeStamp control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents DDLTimeStamp As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''DDLThumbLock control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents DDLThumbLock As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''BtnMainConfigApply control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents BtnMainConfigApply As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''LBMainConfig control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents LBMainConfig As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''LBPhotoConfig control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents LBPhotoConfig As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''LBHTMLConfig control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents LBHTMLConfig As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''LBUserConfig control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents LBUserConfig As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''PanelMainConfig control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents PanelMainConfig As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''PanelPhotoConfig control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents PanelPhotoConfig As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''PanelHTMLConfig control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents PanelHTMLConfig As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''PanelUserConfig control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents PanelUserConfig As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''TxtNewName control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents TxtNewName As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''TxtNewDesc control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents TxtNewDesc As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''BtnPhotoAdd control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents BtnPhotoAdd As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''DDLAlbum control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents DDLAlbum As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''TxtUpName control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents TxtUpName As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''TxtUpDesc control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents TxtUpDesc As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''TxtUpLoc control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents TxtUpLoc As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''BtnPhotoUpdate control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents BtnPhotoUpdate As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''lblError control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblError As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''TxtNewLoc control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents TxtNewLoc As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''CBDelete control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents CBDelete As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''CBUserDelete control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents CBUserDelete As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''DDLUsers control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents DDLUsers As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''TxtUpUserName control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents TxtUpUserName As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''TxtUpPassword control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents TxtUpPassword As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''TxtNewUser control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents TxtNewUser As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''TxtNewPass control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents TxtNewPass As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''BtnNewUser control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents BtnNewUser As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''TxtNewDisplay control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents TxtNewDisplay As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''TxtUpDisplay control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents TxtUpDisplay As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''BtnUserUpdate control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents BtnUserUpdate As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''DDLLanguage control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents DDLLanguage As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''DDLDefaultRes control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents DDLDefaultRes As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''TxtSiteTitle control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents TxtSiteTitle As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''TxtSiteDesc control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents TxtSiteDesc As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''TxtPreviewChars control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents TxtPreviewChars As Global.System.Web.UI.WebControls.TextBox
End Class
