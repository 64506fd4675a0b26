Option Strict On
Option Explicit On

Partial Public Class editor_system_settings

    '''<summary>
    '''hid_db_connectoion_types control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hid_db_connectoion_types As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''lbl_db_connectoion_types control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_db_connectoion_types As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''dd_db_connectoion_types control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dd_db_connectoion_types As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''div_db_connectoion_types control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents div_db_connectoion_types As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''lbl_db_connection_mysql_host control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_db_connection_mysql_host As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''tbox_db_connection_mysql_host control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tbox_db_connection_mysql_host As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''lbl_db_connection_mysql_port control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_db_connection_mysql_port As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''tbox_db_connection_mysql_port control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tbox_db_connection_mysql_port As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''lbl_db_connection_mysql_database control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_db_connection_mysql_database As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''tbox_db_connection_mysql_database control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tbox_db_connection_mysql_database As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''lbl_db_connection_mysql_user control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_db_connection_mysql_user As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''tbox_db_connection_mysql_user control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tbox_db_connection_mysql_user As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''lbl_db_connection_mysql_password control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_db_connection_mysql_password As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''tbox_db_connection_mysql_password control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tbox_db_connection_mysql_password As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''lbl_db_connection_mysql_timeout control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_db_connection_mysql_timeout As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''tbox_db_connection_mysql_timeout control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tbox_db_connection_mysql_timeout As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''div_db_connection_mysql control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents div_db_connection_mysql As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''div_db_connection_mssql control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents div_db_connection_mssql As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''div_db_connection_sqlite control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents div_db_connection_sqlite As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''div_db_connection_oledb control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents div_db_connection_oledb As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''div_db_connection_check control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents div_db_connection_check As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''div_db_connection_save control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents div_db_connection_save As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''div_db_connection_action control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents div_db_connection_action As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''div_db_connection control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents div_db_connection As Global.System.Web.UI.HtmlControls.HtmlGenericControl

End Class
