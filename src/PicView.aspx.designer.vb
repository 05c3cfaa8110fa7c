Option Strict On
Option Explicit On

Partial Public Class PicView
    
    '''<summary>
    '''lblDescPrint control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblDescPrint As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''HLDescAdd control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents HLDescAdd As Global.System.Web.UI.WebControls.HyperLink
    
    '''<summary>
    '''HLComment control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents HLComment As Global.System.Web.UI.WebControls.HyperLink
    
    '''<summary>
    '''lblAlbumListHTML control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblAlbumListHTML As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''ImageMain control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ImageMain As Global.System.Web.UI.HtmlControls.HtmlImage
    
    '''<summary>
    '''DDLResolutions control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents DDLResolutions As Global.System.Web.UI.WebControls.DropDownList
    
    '''<summary>
    '''LBImageDelete control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents LBImageDelete As Global.System.Web.UI.WebControls.LinkButton
    
    '''<summary>
    '''lblError control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblError As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''HLBack control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents HLBack As Global.System.Web.UI.WebControls.HyperLink
End Class
