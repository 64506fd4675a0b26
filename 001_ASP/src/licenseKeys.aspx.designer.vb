Option Strict On
Option Explicit On


Partial Public Class editor_licensing_licenseKeys

    '''<summary>
    '''hid_gridExpands control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hid_gridExpands As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''hid_guid control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hid_guid As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''rCal_ValidUntil control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rCal_ValidUntil As Global.Telerik.Web.UI.RadCalendar

    '''<summary>
    '''div_datePicker control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents div_datePicker As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''lbl_FilterSchemes control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_FilterSchemes As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''dd_FilterSchemes control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dd_FilterSchemes As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''lbl_FilterCustomerNumber control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_FilterCustomerNumber As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''tBox_FilterCustomerNumber control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tBox_FilterCustomerNumber As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''lbl_FilterInvoiceNumber control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_FilterInvoiceNumber As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''tBox_FilterInvoiceNumber control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tBox_FilterInvoiceNumber As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''lbl_FilterLicenseKey control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_FilterLicenseKey As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''tBox_FilterLicenseKey control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tBox_FilterLicenseKey As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''lbl_FilterPhoneID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_FilterPhoneID As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''tBox_FilterPhoneID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tBox_FilterPhoneID As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''lbl_FilterTrialKeys control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_FilterTrialKeys As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''dd_FilterTrialKeys control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dd_FilterTrialKeys As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''lbl_FilterDeleted control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_FilterDeleted As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''dd_FilterDeleted control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dd_FilterDeleted As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''btn_FilterSet control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btn_FilterSet As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''btn_FilterClear control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btn_FilterClear As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''div_filter control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents div_filter As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''div_stats control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents div_stats As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''div_logs_poll control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents div_logs_poll As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''rGrid control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rGrid As Global.Telerik.Web.UI.RadGrid
End Class
