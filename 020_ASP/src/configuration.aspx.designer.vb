Partial Public Class editor_system_configuration

    '''<summary>
    '''hid_configGUID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hid_configGUID As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''lbl_AprTemplatePath control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_AprTemplatePath As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''tBox_AprTemplatePath control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tBox_AprTemplatePath As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''lbl_DownloadContentType control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_DownloadContentType As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''tBox_DownloadContentType control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tBox_DownloadContentType As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''lbl_DownloadFileName control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_DownloadFileName As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''tBox_DownloadFileName control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tBox_DownloadFileName As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''lbl_UseCryptedParams control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_UseCryptedParams As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''cBox_UseCryptedParams control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cBox_UseCryptedParams As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''lbl_autobackup control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_autobackup As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''cBox_autobackup control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cBox_autobackup As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''tBox_autobackup control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tBox_autobackup As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''tr_autobackup control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tr_autobackup As Global.System.Web.UI.HtmlControls.HtmlTableRow

    '''<summary>
    '''lbl_LogoBig control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_LogoBig As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''img_RemoveLogoBig control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents img_RemoveLogoBig As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''upl_LogoBig control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents upl_LogoBig As Global.System.Web.UI.WebControls.FileUpload

    '''<summary>
    '''btn_save control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btn_save As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''tbl_config control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tbl_config As Global.System.Web.UI.HtmlControls.HtmlTable

    '''<summary>
    '''Profile property.
    '''</summary>
    '''<remarks>
    '''Auto-generated property.
    '''</remarks>
    Protected ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile, Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    '''<summary>
    '''ApplicationInstance property.
    '''</summary>
    '''<remarks>
    '''Auto-generated property.
    '''</remarks>
    Protected ReadOnly Property ApplicationInstance() As Global.ASP.global_asax
        Get
            Return CType(Me.Context.ApplicationInstance, Global.ASP.global_asax)
        End Get
    End Property
End Class
