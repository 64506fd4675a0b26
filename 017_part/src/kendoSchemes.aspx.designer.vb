Option Strict On
Option Explicit On

Partial Public Class temp_dev_schemes_kendoSchemes

    '''<summary>
    '''div_schemes control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents div_schemes As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''hid_postbackType control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hid_postbackType As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''hid_schemeGUID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hid_schemeGUID As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''hid_description control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hid_description As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''btn_postbackAction control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btn_postbackAction As Global.System.Web.UI.WebControls.Button

End Class
