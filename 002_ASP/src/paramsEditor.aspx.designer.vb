Option Strict On
Option Explicit On

Partial Public Class editor_phone_params_paramsEditor

    '''<summary>
    '''hid_SchemeGUID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hid_SchemeGUID As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''hid_MaxProxies control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hid_MaxProxies As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''hid_MaxProxiesTemplate control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hid_MaxProxiesTemplate As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''hid_ParamsGUID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hid_ParamsGUID As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''rStrip control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rStrip As Global.Telerik.Web.UI.RadTabStrip

    '''<summary>
    '''btn_Save control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btn_Save As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''img_loading control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents img_loading As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''rMultiPage control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rMultiPage As Global.Telerik.Web.UI.RadMultiPage
End Class
