Partial Public Class editor_phone_params_paramsEditorGroup

    '''<summary>
    '''ph_params control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ph_params As Global.System.Web.UI.WebControls.PlaceHolder
End Class
