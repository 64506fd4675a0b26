Option Strict On
Option Explicit On


Partial Public Class editor_stats_statsPollingScheme

    '''<summary>
    '''statsPolling control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents statsPolling As ASP.editor_stats_statspolling_ascx
End Class
