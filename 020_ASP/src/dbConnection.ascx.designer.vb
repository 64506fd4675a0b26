Partial Public Class editor_system_dbConnection

    '''<summary>
    '''hid_dbType control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hid_dbType As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''hid_saveDone control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hid_saveDone As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''lbl_serverDesc control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_serverDesc As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''val_serverDesc control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents val_serverDesc As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lbl_serverID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_serverID As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''val_serverID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents val_serverID As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lbl_serverURL control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_serverURL As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''val_serverURL control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents val_serverURL As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''tbl_server control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tbl_server As Global.System.Web.UI.HtmlControls.HtmlTable

    '''<summary>
    '''lbl_dbType control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_dbType As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''dd_dbType control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dd_dbType As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''tbl_db control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tbl_db As Global.System.Web.UI.HtmlControls.HtmlTable

    '''<summary>
    '''lbl_mysql_host control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_mysql_host As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''tBox_mysql_host control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tBox_mysql_host As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''lbl_mysql_port control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_mysql_port As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''tBox_mysql_port control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tBox_mysql_port As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''lbl_mysql_database control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_mysql_database As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''tBox_mysql_database control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tBox_mysql_database As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''lbl_mysql_user control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_mysql_user As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''tBox_mysql_user control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tBox_mysql_user As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''lbl_mysql_password control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_mysql_password As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''tBox_mysql_password control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tBox_mysql_password As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''lbl_mysql_timeout control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_mysql_timeout As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''tBox_mysql_timeout control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tBox_mysql_timeout As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''lbl_mysql_check control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_mysql_check As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''btn_mysql_check control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btn_mysql_check As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''img_mysql_state control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents img_mysql_state As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''lbl_mysql_state control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_mysql_state As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''tbl_myqsl_check control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tbl_myqsl_check As Global.System.Web.UI.HtmlControls.HtmlTable

    '''<summary>
    '''tbl_mysql control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tbl_mysql As Global.System.Web.UI.HtmlControls.HtmlTable

    '''<summary>
    '''lbl_oledb_path control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_oledb_path As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''tBox_oledb_path control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tBox_oledb_path As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''tbl_oledb control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tbl_oledb As Global.System.Web.UI.HtmlControls.HtmlTable

    '''<summary>
    '''lbl_sqlite_path control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_sqlite_path As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''tBox_sqlite_path control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tBox_sqlite_path As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''tbl_sqlite control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tbl_sqlite As Global.System.Web.UI.HtmlControls.HtmlTable

End Class
