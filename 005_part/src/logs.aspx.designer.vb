Option Strict On
Option Explicit On


Partial Public Class editor_logs_logs

    '''<summary>
    '''Logs1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Logs1 As Global.ASP.editor_logs_logsuc_ascx
End Class
