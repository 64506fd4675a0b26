Option Strict On
Option Explicit On


Partial Public Class editor_phone_params_setup

    '''<summary>
    '''lbl_directSetup control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_directSetup As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''dd_directSetupTemplates control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dd_directSetupTemplates As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''btn_directSetupEXE control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btn_directSetupEXE As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''btn_directSetupMSI control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btn_directSetupMSI As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''val_versionInfo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents val_versionInfo As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lbl_builtIt control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_builtIt As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''btn_buildIt control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btn_buildIt As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''div_permalinksText control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents div_permalinksText As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''div_permalink_exe control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents div_permalink_exe As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''div_permalink_msi control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents div_permalink_msi As Global.System.Web.UI.HtmlControls.HtmlGenericControl
End Class
