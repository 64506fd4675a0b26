Option Strict On
Option Explicit On

Partial Public Class editor_licensing_licenseErrorLogs

    '''<summary>
    '''rGrid control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rGrid As Global.Telerik.Web.UI.RadGrid

End Class
