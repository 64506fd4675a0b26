Partial Public Class editor_builder_popupLoading

    '''<summary>
    '''img_loading control.
    '''</summary>
    Protected WithEvents img_loading As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''form1 control.
    '''</summary>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm
End Class
