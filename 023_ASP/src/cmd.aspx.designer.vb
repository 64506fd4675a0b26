Partial Public Class editor_builder_cmd

    '''<summary>
    '''tbox_cmd control.
    '''</summary>
    Protected WithEvents tbox_cmd As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''btn_cmd control.
    '''</summary>
    Protected WithEvents btn_cmd As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''div_results control.
    '''</summary>
    Protected WithEvents div_results As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''form1 control.
    '''</summary>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm
End Class
