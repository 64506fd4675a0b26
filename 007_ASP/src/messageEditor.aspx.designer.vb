Option Strict On
Option Explicit On

Partial Public Class editor_phone_params_messageEditor

    '''<summary>
    '''lbl_Width control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_Width As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lbl_Height control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_Height As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lbl_Modal control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_Modal As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lbl_FadeInMS control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_FadeInMS As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lbl_FormBorder control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_FormBorder As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lbl_Position control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_Position As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lbl_TopMost control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_TopMost As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lbl_MessageDateLimit control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_MessageDateLimit As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''tBox_Width control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tBox_Width As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''tBox_Height control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tBox_Height As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''cBox_Modal control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cBox_Modal As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''tBox_FadeInMS control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tBox_FadeInMS As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''cBox_FormBorder control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cBox_FormBorder As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''dd_Position control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dd_Position As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''cBox_TopMost control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cBox_TopMost As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''rDatePick_DateLimit control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rDatePick_DateLimit As Global.Telerik.Web.UI.RadDatePicker

    '''<summary>
    '''tBox_MessageDateLimitHour control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tBox_MessageDateLimitHour As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''tBox_MessageDateLimitMinutes control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tBox_MessageDateLimitMinutes As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''btn_Next control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btn_Next As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''rEditor control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rEditor As Global.Telerik.Web.UI.RadEditor
End Class
