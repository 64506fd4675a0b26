Option Strict On
Option Explicit On

Partial Public Class editor_phone_params_account
    
    '''<summary>
    '''Control hid_GUID.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hid_GUID As Global.System.Web.UI.WebControls.HiddenField
    
    '''<summary>
    '''Control hid_schemeGUID.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hid_schemeGUID As Global.System.Web.UI.WebControls.HiddenField
    
    '''<summary>
    '''Control hid_groupGUID.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hid_groupGUID As Global.System.Web.UI.WebControls.HiddenField
    
    '''<summary>
    '''Control hid_pollIndex.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hid_pollIndex As Global.System.Web.UI.WebControls.HiddenField
    
    '''<summary>
    '''Control lbl_active.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_active As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''Control cbox_active.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cbox_active As Global.System.Web.UI.WebControls.CheckBox
    
    '''<summary>
    '''Control lbl_intUsername.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_intUsername As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''Control tbox_intUsername.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tbox_intUsername As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''Control lbl_description.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_description As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''Control tbox_description.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tbox_description As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''Control lbl_pcInfoType.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_pcInfoType As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''Control dd_pcInfoType.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dd_pcInfoType As Global.System.Web.UI.WebControls.DropDownList
    
    '''<summary>
    '''Control lbl_intPassword.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_intPassword As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''Control tbox_intPassword.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tbox_intPassword As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''Control lbl_pollIndex.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_pollIndex As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''Control dd_pollIndex.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dd_pollIndex As Global.System.Web.UI.WebControls.DropDownList
    
    '''<summary>
    '''Control lbl_pcInfo.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_pcInfo As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''Control tbox_pcInfo.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tbox_pcInfo As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''Control lbl_costUnit.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_costUnit As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''Control tbox_costUnit.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tbox_costUnit As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''Control btn_Save.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btn_Save As Global.System.Web.UI.WebControls.ImageButton
    
    '''<summary>
    '''Control btn_SaveAndClose.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btn_SaveAndClose As Global.System.Web.UI.WebControls.ImageButton
    
    '''<summary>
    '''Control lbl_sipAccounts.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_sipAccounts As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''Control rGrid.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rGrid As Global.Telerik.Web.UI.RadGrid
End Class
