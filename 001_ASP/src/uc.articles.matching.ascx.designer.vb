Partial Public Class editor_licensing_API_IP_Restriction

    '''<summary>
    '''hid_ipAddresses control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hid_ipAddresses As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''hid_schemes control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hid_schemes As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''lit_Description control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lit_Description As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''tbox_Description control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tbox_Description As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''lit_ipAddresses control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lit_ipAddresses As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''div_ipAddresses control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents div_ipAddresses As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''img_add_ipAddress control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents img_add_ipAddress As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''tbox_ipAddress control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tbox_ipAddress As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''btn_add_ipAddress control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btn_add_ipAddress As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''btn_cancelAdd_ipAddress control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btn_cancelAdd_ipAddress As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''div_add_ipAddress control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents div_add_ipAddress As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''lit_schemes control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lit_schemes As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''div_schemes control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents div_schemes As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''img_add_scheme control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents img_add_scheme As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''cmb_schemes control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cmb_schemes As Global.Telerik.Web.UI.RadComboBox

    '''<summary>
    '''btn_add_scheme control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btn_add_scheme As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''btn_cancelAdd_scheme control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btn_cancelAdd_scheme As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''div_add_schemes control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents div_add_schemes As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''btn_save control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btn_save As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btn_cancel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btn_cancel As Global.System.Web.UI.WebControls.Button
End Class
