Option Strict On
Option Explicit On


Partial Public Class editor_wizard_wizard_fallback

    '''<summary>
    '''div_wizardHolder control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents div_wizardHolder As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''tbl_holder control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tbl_holder As Global.System.Web.UI.HtmlControls.HtmlTable

    '''<summary>
    '''btn_save control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btn_save As Global.System.Web.UI.WebControls.Button

End Class
