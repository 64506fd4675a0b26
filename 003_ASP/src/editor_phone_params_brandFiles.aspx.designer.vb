Partial Public Class editor_phone_params_brandFiles

    '''<summary>
    '''hid_SchemeGUID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hid_SchemeGUID As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''upl_file control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents upl_file As Global.System.Web.UI.HtmlControls.HtmlInputFile

    '''<summary>
    '''btn_Upload control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btn_Upload As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''tr_upload control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tr_upload As Global.System.Web.UI.HtmlControls.HtmlTableRow

    '''<summary>
    '''rGrid control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rGrid As Global.Telerik.Web.UI.RadGrid
End Class
