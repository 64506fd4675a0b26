Partial Public Class editor_system_agents

    '''<summary>
    '''hid_showPasswords control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field. Type: System.Web.UI.WebControls.HiddenField.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hid_showPasswords As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''rGrid control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field. Type: Telerik.Web.UI.RadGrid.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rGrid As Global.Telerik.Web.UI.RadGrid

End Class
