Option Strict On
Option Explicit On


Partial Public Class ImageArchive

    '''<summary>
    '''lblArchivePrint control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblArchivePrint As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ImageCalendar control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ImageCalendar As Global.System.Web.UI.WebControls.Calendar
End Class
