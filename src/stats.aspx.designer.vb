Option Strict On
Option Explicit On


Partial Public Class stats

    '''<summary>
    '''lblImageDescSize control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblImageDescSize As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblBlogCommSize control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblBlogCommSize As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblImageCommSize control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblImageCommSize As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblBlogSize control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblBlogSize As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblAlbumSize control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblAlbumSize As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblImageDescItem control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblImageDescItem As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblBlogCommItem control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblBlogCommItem As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblBlogItem control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblBlogItem As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblImageCommItem control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblImageCommItem As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblAlbumItem control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblAlbumItem As Global.System.Web.UI.WebControls.Label
End Class
