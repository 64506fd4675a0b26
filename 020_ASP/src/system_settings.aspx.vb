Imports System.Web.UI.WebControls

''' <summary>
''' Page that edits this server's database connection settings. Page_Init runs four steps in order:
''' it sets the label texts, binds the database-type dropdown from the dbTypes enum, fills the
''' fields with defaults and then with the stored connection whose ServerID matches the license's
''' serverGUID, and finally emits client script. LoadJS has to run after LoadValues, because the
''' script falls back to the type of the connection LoadValues found. In the browser, the script
''' shows the panel for the chosen type and copies that choice into a hidden field.
''' </summary>
Public Class editor_system_settings
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' License read from application state in Page_Init; LoadValues uses its serverGUID to pick the
    ''' stored connection this page shows.
    ''' </summary>
    Private pXLicense As HelpersAutoprov.XLicense.Lic
    ''' <summary>
    ''' Set by LoadValues and left Nothing when no ServerID matches; in that case LoadValues keeps
    ''' the defaults and LoadJS leaves out the saved-type fallback.
    ''' </summary>
    Private pDBConnection As HelpersObnorelPublic.SQL2.DB_Connection

    Protected Sub Page_Init(sender As Object, e As EventArgs) Handles Me.Init
        ' Must be assigned before LoadValues, which reads pXLicense.serverGUID.
        pXLicense = CType(Application("AppVarName_License"), HelpersAutoprov.XLicense.Lic)
        LoadLabels()
        LoadObjects()
        LoadValues()
        LoadJS()
    End Sub

    Private Sub LoadLabels()
        lbl_db_connectoion_types.Text = "Database type:"
        lbl_db_connection_mysql_host.Text = "Host"
        lbl_db_connection_mysql_port.Text = "Port"
        lbl_db_connection_mysql_database.Text = "Database"
        lbl_db_connection_mysql_user.Text = "User"
        lbl_db_connection_mysql_password.Text = "Password"
        lbl_db_connection_mysql_timeout.Text = "Timeout"

        div_db_connection_check.InnerHtml = "Check DB connection"
        div_db_connection_save.InnerHtml = "Save DB connection"
    End Sub

    Private Sub LoadObjects()
        ' The enum becomes a table with name and value columns, which the dropdown binds to as
        ' text and value.
        Dim t As DataTable = HelpersObnorelPublic.Converts.EnumToDataTable(GetType(HelpersObnorelPublic.SQL2.dbTypes), True)
        With dd_db_connectoion_types
            .DataTextField = "name"
            .DataValueField = "value"
            .DataSource = t
            .DataBind()
        End With

        ' After binding, the SQLServer and SQLite entries are looked up by their enum values and
        ' removed, so users cannot choose them.
        Dim itmMSSQL As ListItem = dd_db_connectoion_types.Items.FindByValue(HelpersObnorelPublic.SQL2.dbTypes.SQLServer)
        Dim itmSQLite As ListItem = dd_db_connectoion_types.Items.FindByValue(HelpersObnorelPublic.SQL2.dbTypes.SQLite)
        dd_db_connectoion_types.Items.Remove(itmMSSQL)
        dd_db_connectoion_types.Items.Remove(itmSQLite)

        ' In Password mode the box does not send its Text back to the browser.
        tbox_db_connection_mysql_password.TextMode = TextBoxMode.Password

        ' Five characters hold any port up to 65535; LoadJS also applies ak_InputFilter to these
        ' same two boxes.
        tbox_db_connection_mysql_port.MaxLength = 5
        tbox_db_connection_mysql_timeout.MaxLength = 5

        tbox_db_connection_mysql_host.Columns = 45
        tbox_db_connection_mysql_port.Columns = 3
        tbox_db_connection_mysql_database.Columns = 45
        tbox_db_connection_mysql_user.Columns = 45
        tbox_db_connection_mysql_password.Columns = 45
        tbox_db_connection_mysql_timeout.Columns = 3
    End Sub

    Private Sub LoadValues()
        AutoprovLibs.v2.Config.GetConfig(False, 0)

        ' Defaults used when no stored connection matches; a stored MySql connection overwrites
        ' them below.
        tbox_db_connection_mysql_host.Text = "localhost"
        tbox_db_connection_mysql_port.Text = 3306
        tbox_db_connection_mysql_database.Text = "autoprovisioning"
        tbox_db_connection_mysql_user.Text = "user_abc"
        tbox_db_connection_mysql_password.Text = ""
        tbox_db_connection_mysql_timeout.Text = 300

        Dim ex As Exception = Nothing
        ' The loop does not stop at the first match, so if several connections share the server's
        ' ID, the last one wins.
        Dim DBConns As List(Of HelpersObnorelPublic.SQL2.DB_Connection) = AutoprovLibs.v2.Config.GenericConverters.ConvertDbConnections(False)
        For Each c As HelpersObnorelPublic.SQL2.DB_Connection In DBConns
            If pXLicense.serverGUID = c.ServerID Then
                pDBConnection = c
            End If

        Next


        If pDBConnection Is Nothing Then Exit Sub
        HelpersObnorelPublic.Controls.SetSelectedItem(Me.dd_db_connectoion_types, CInt(pDBConnection.DBType))
        ' The stored connection string is parsed so host, port, database, user and timeout can be
        ' read back one by one; the password is not copied into the form.
        Dim uc As New Devart.Data.Universal.UniConnection(pDBConnection.ConnectionString)

        Select Case pDBConnection.DBType
            Case HelpersObnorelPublic.SQL2.dbTypes.MySql
                tbox_db_connection_mysql_host.Text = uc.DataSource
                tbox_db_connection_mysql_port.Text = uc.Port
                tbox_db_connection_mysql_database.Text = uc.Database
                tbox_db_connection_mysql_user.Text = uc.UserId
                ' A timeout of 0 or less shows as 300; for example, a stored timeout of 0 appears
                ' as 300.
                tbox_db_connection_mysql_timeout.Text = IIf(uc.ConnectionTimeout > 0, uc.ConnectionTimeout, 300)
            Case HelpersObnorelPublic.SQL2.dbTypes.OLEDB

            Case HelpersObnorelPublic.SQL2.dbTypes.SQLServer

        End Select
    End Sub

    Private Sub LoadJS()

        Dim sb As New Text.StringBuilder
        Dim sje As String = System.Environment.NewLine

        ' The save control is a div, so it is toggled by both the disabled attribute and a CSS
        ' class.
        sb.Append(sje & "        function disableSaveButton() {")
        sb.AppendFormat("           $('#{0}').attr('disabled','disabled').addClass('div_db_connection_button_disabled');", div_db_connection_save.ClientID)
        sb.Append(sje & "        }")

        sb.Append(sje & "        function enableSaveButton() {")
        sb.AppendFormat("           $('#{0}').removeAttr('disabled').removeClass('div_db_connection_button_disabled');", div_db_connection_save.ClientID)
        sb.Append(sje & "        }")

        sb.Append(sje & "        function hideDbTypes() {")
        ' Hides the action area and every type panel, so showDbType can then reveal only the one
        ' that applies.
        sb.AppendFormat(sje & "      $('#{0}').hide();", div_db_connection_action.ClientID)
        sb.AppendFormat(sje & "      $('#{0}').hide();", div_db_connection_mysql.ClientID)
        sb.AppendFormat(sje & "      $('#{0}').hide();", div_db_connection_mssql.ClientID)
        sb.AppendFormat(sje & "      $('#{0}').hide();", div_db_connection_oledb.ClientID)
        sb.AppendFormat(sje & "      $('#{0}').hide();", div_db_connection_sqlite.ClientID)
        sb.AppendFormat("           $('#{0}').removeAttr('disabled').removeClass('div_db_connection_button_disabled');", div_db_connection_save.ClientID)
        sb.Append(sje & "        }")

        sb.Append(sje & "        function showDbType(dbType) {")
        sb.Append(sje & "            console.log(dbType);")
        sb.Append(sje & "            hideDbTypes();")
        ' dbType is chosen in this order: the argument from a dropdown change, then the hidden
        ' field's value, then the saved connection's type.
        sb.AppendFormat(sje & "      if (!dbType) dbType = $('#{0}').val();", hid_db_connectoion_types.ClientID)
        If pDBConnection IsNot Nothing Then sb.AppendFormat(sje & "      if (!dbType) dbType = {0};", CInt(pDBConnection.DBType))
        sb.AppendFormat(sje & "      $('#{0}').val(dbType);", hid_db_connectoion_types.ClientID)
        ' For MySql or SQLite, the save button is disabled after the panel is switched.
        sb.AppendFormat(sje & "      if (dbType=={0} || dbType=={1}) disableSaveButton();", CInt(HelpersObnorelPublic.SQL2.dbTypes.MySql), CInt(HelpersObnorelPublic.SQL2.dbTypes.SQLite))
        sb.AppendFormat(sje & "      if (dbType=={0}) $('#{1}').show('slow');", CInt(HelpersObnorelPublic.SQL2.dbTypes.MySql), div_db_connection_mysql.ClientID)
        sb.AppendFormat(sje & "      if (dbType=={0}) $('#{1}').show('slow');", CInt(HelpersObnorelPublic.SQL2.dbTypes.SQLite), div_db_connection_mssql.ClientID)
        sb.AppendFormat(sje & "      if (dbType=={0}) $('#{1}').show('slow');", CInt(HelpersObnorelPublic.SQL2.dbTypes.OLEDB), div_db_connection_oledb.ClientID)
        sb.AppendFormat(sje & "      if (dbType=={0}) $('#{1}').show('slow');", CInt(HelpersObnorelPublic.SQL2.dbTypes.SQLServer), div_db_connection_sqlite.ClientID)
        ' The test is dbType > MySql−1, so with MySql = n the action area shows for n and for
        ' every larger value.
        sb.AppendFormat(sje & "      if (dbType>{0}) $('#{1}').show();", CInt(HelpersObnorelPublic.SQL2.dbTypes.MySql) - 1, div_db_connection_action.ClientID)
        sb.Append(sje & "        }")

        sb.Append(sje & "$(function(){")
        sb.AppendFormat(sje & "  $('#{0}').ak_InputFilter({1});", tbox_db_connection_mysql_port.ClientID, 0)
        sb.AppendFormat(sje & "  $('#{0}').ak_InputFilter({1});", tbox_db_connection_mysql_timeout.ClientID, 0)
        ' Each dropdown change passes the selected value straight to showDbType.
        sb.AppendFormat(sje & "  $('#{0}').change(function(){{ showDbType($(this).val()) }});", dd_db_connectoion_types.ClientID)
        ' Called with no argument, so the type comes from the hidden field or the saved
        ' connection.
        sb.Append(sje & "        showDbType();")
        ' Needed after showDbType, because the hideDbTypes call inside it re-enables the save
        ' button.
        sb.Append(sje & "        disableSaveButton();")
        sb.Append(sje & "});")

        ' Registered as a startup script, so it runs once the page's elements exist.
        HelpersObnorelPublic.Scripts.RegStartupScript(sb.ToString, False)
    End Sub


End Class
