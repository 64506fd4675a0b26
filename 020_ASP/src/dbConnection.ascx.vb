' A user control for editing one database connection. The host sets the properties, and LoadValues
' splits the given DB_Connection's connection string into fields for MySQL, OleDB or SQLite.
' Client script shows only the panel for the chosen type, and it keeps the host's save button
' disabled for MySQL until btn_mysql_check opens a connection. SaveValues reads the posted form
' and builds a new DB_Connection. licenseServerGUID should be set before dbConnection, because the
' dbConnection setter reads it when it gets Nothing.
Imports System.Text
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Devart.Data.Universal
Imports HelpersObnorelPublic

Partial Public Class editor_system_dbConnection
    Inherits UserControl

    ''' <summary>
    ''' Decides whether tbl_server, which shows the license server GUID, description and URL, is
    ''' visible.
    ''' </summary>
    Private _isFallBack As Boolean
    ''' <summary>
    ''' ClientID of the host's save button, which the generated scripts disable and re-enable.
    ''' </summary>
    Private _btn_save_clientID As String
    Private _licenseServerGUID As String
    Private _licenseServerDesc As String
    Private _licenseServerURL As String
    ''' <summary>
    ''' LoadValues and LoadJS read this without a null check, so the setter must run before the Load
    ''' event.
    ''' </summary>
    Private _dbConnection As SQL2.DB_Connection
    ''' <summary>Stands in the password box for the stored password, which is never written to the page.</summary>
    Private Const PasswordPlaceholder As String = "00000000"

    Public WriteOnly Property isFallBack() As Boolean
        Set(ByVal value As Boolean)
            _isFallBack = value
        End Set
    End Property

    Public WriteOnly Property btn_save_clientID() As String
        Set(ByVal value As String)
            _btn_save_clientID = value
        End Set
    End Property

    Public WriteOnly Property licenseServerGUID() As String
        Set(ByVal value As String)
            _licenseServerGUID = value
        End Set
    End Property

    Public WriteOnly Property licenseServerDesc() As String
        Set(ByVal value As String)
            _licenseServerDesc = value
        End Set
    End Property

    Public WriteOnly Property licenseServerURL() As String
        Set(ByVal value As String)
            _licenseServerURL = value
        End Set
    End Property

    Public WriteOnly Property dbConnection() As SQL2.DB_Connection
        Set(ByVal value As SQL2.DB_Connection)
            _dbConnection = value
            ' Nothing is replaced by a connection with index 0, the current _licenseServerGUID,
            ' type -1 and an empty string. The Select Case in LoadValues matches no case for it,
            ' so the default field values stay.
            If _dbConnection Is Nothing Then _dbConnection = New SQL2.DB_Connection(0, _licenseServerGUID, CType(-1, SQL2.dbTypes), "")
        End Set
    End Property

#Region "LOAD"

    ''' <summary>
    ''' Labels are set in Init on every request, so they never depend on view state.
    ''' </summary>
    Protected Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        LoadLabels()
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        ' Binding and default values happen only on the first request; the startup script is
        ' registered again on every request.
        If Not (IsPostBack) Then
            LoadObjects()
            LoadValues()
        End If
        LoadJS()
    End Sub

    Private Sub LoadLabels()
        Dim textServerDesc, textServerID, textServerURL, textDBType As String
        Dim textHost, textPort, textDatabase, textUser, textPassword, textTimeOut, textFile As String
        Dim textSQLiteLabel As String

        textServerDesc = "Server:"
        textServerID = "Server ID:"
        textServerURL = "Server URL:"
        textDBType = "Select a database type:"
        textHost = "Host:"
        textPort = "Port:"
        textDatabase = "Database:"
        textUser = "User:"
        textPassword = "Password:"
        textTimeOut = "Timeout:"
        textFile = "OleDB/access file path:"
        textSQLiteLabel = "SQLite data base path:"

        ' Spaces become &nbsp; so each label stays on one line.
        lbl_serverDesc.Text = Replace(textServerDesc, " ", "&nbsp;")
        lbl_serverID.Text = Replace(textServerID, " ", "&nbsp;")
        lbl_serverURL.Text = Replace(textServerURL, " ", "&nbsp;")
        lbl_dbType.Text = Replace(textDBType, " ", "&nbsp;")
        lbl_mysql_host.Text = Replace(textHost, " ", "&nbsp;")
        lbl_mysql_port.Text = Replace(textPort, " ", "&nbsp;")
        lbl_mysql_database.Text = Replace(textDatabase, " ", "&nbsp;")
        lbl_mysql_user.Text = Replace(textUser, " ", "&nbsp;")
        lbl_mysql_password.Text = Replace(textPassword, " ", "&nbsp;")
        lbl_mysql_timeout.Text = Replace(textTimeOut, " ", "&nbsp;")
        lbl_oledb_path.Text = Replace(textFile, " ", "&nbsp;")
        lbl_sqlite_path.Text = Replace(textSQLiteLabel, " ", "&nbsp;")
    End Sub

    Private Sub LoadObjects()
        Dim dt As DataTable
        Dim listItem_MSSQL, listItem_SQLiteDB As ListItem

        ' The dropdown lists the dbTypes enum by name and numeric value, and then SQLite and MSSQL
        ' are taken out. The SQLite panel and the save logic can still handle SQLite if that value
        ' is posted.
        dt = Converts.EnumToDataTable(GetType(SQL2.dbTypes), True)
        With dd_dbType
            .DataTextField = "name"
            .DataValueField = "value"
            .DataSource = dt
            .DataBind()
        End With

        listItem_SQLiteDB = dd_dbType.Items.FindByValue(CInt(SQL2.dbTypes.SQLite))
        listItem_MSSQL = dd_dbType.Items.FindByValue(CInt(SQL2.dbTypes.MSSQL))

        dd_dbType.Items.Remove(listItem_SQLiteDB)
        dd_dbType.Items.Remove(listItem_MSSQL)

        ' A password-mode TextBox does not render its Text, so LoadValues and the check handler
        ' set the "value" attribute instead.
        tBox_mysql_password.TextMode = TextBoxMode.Password
        ' Five characters hold any port up to 65535; the client-side ak_InputFilter(0) in LoadJS
        ' is applied to these fields.
        tBox_mysql_port.MaxLength = 5
        tBox_mysql_timeout.MaxLength = 5

        btn_mysql_check.ImageUrl = Consts.URLs.Images.Icons.x48.checkDb
        img_mysql_state.ImageUrl = Consts.URLs.Images.Others.null

        tBox_mysql_database.Columns = 45
        tBox_mysql_host.Columns = 45
        tBox_mysql_password.Columns = 46
        tBox_mysql_port.Columns = 3
        tBox_mysql_timeout.Columns = 3
        tBox_mysql_user.Columns = 45

        tBox_oledb_path.Columns = 50
        tBox_sqlite_path.Columns = 50

        ' Server details are shown only in fallback mode.
        tbl_server.Visible = _isFallBack
        val_serverID.Text = _licenseServerGUID
        val_serverDesc.Text = _licenseServerDesc
        val_serverURL.Text = _licenseServerURL
    End Sub

    Private Sub LoadValues()
        Dim uniConnection As UniConnection

        'default values
        tBox_mysql_host.Text = "localhost"
        ' Defaults go in first, and only the fields of the stored type are overwritten below, so
        ' the hidden panels of other types keep these values.
        tBox_mysql_port.Text = 3306
        tBox_mysql_database.Text = "autoprovisioning"
        tBox_mysql_user.Text = "user_abc"
        tBox_mysql_password.Text = ""
        tBox_mysql_timeout.Text = 300
        tBox_oledb_path.Text = "c:\NinjaAutoprovAppData\autoprovisioning.mdb"
        tBox_sqlite_path.Text = "c:\NinjaAutoprovAppData\autoprovisioning.db3"

        HelpersObnorelPublic.Controls.SetSelectedItem(dd_dbType, CInt(_dbConnection.DBType))

        ' UniConnection is used here only to parse the stored connection string into its parts; it
        ' is never opened.
        uniConnection = New UniConnection(_dbConnection.ConnectionString)
        Select Case _dbConnection.DBType
            Case SQL2.dbTypes.MySQL
                tBox_mysql_host.Text = uniConnection.DataSource
                tBox_mysql_port.Text = uniConnection.Port
                tBox_mysql_database.Text = uniConnection.Database
                tBox_mysql_user.Text = uniConnection.UserId
                ' The real password never reaches the page. GetMySQLConnectionString swaps this
                ' placeholder back for the stored password.
                tBox_mysql_password.Attributes.Add("value", PasswordPlaceholder)
                ' A timeout of 0 or less shows as 300; for example, a stored 0 displays 300.
                tBox_mysql_timeout.Text = IIf(uniConnection.ConnectionTimeout > 0, uniConnection.ConnectionTimeout, 300)

            Case SQL2.dbTypes.OleDB
                tBox_oledb_path.Text = uniConnection.DataSource
            Case SQL2.dbTypes.SQLite
                tBox_sqlite_path.Text = uniConnection.DataSource
        End Select

    End Sub

    ''' <summary>
    ''' hideDbTypes hides all three panels and re-enables save. showDbType takes its argument, else
    ''' the hidden field, else the stored type, and writes the result back to the hidden field. It
    ''' disables save unless the type is OleDB or SQLite, then shows the matching panel.
    ''' </summary>
    Private Sub LoadJS()
        Dim script As New StringBuilder
        Dim NL As String = Environment.NewLine

        script.Append(NL & "$(document).ready(function(){")
        script.AppendFormat(NL & "  $('#{0}').ak_InputFilter(0);", tBox_mysql_port.ClientID)
        script.AppendFormat(NL & "  $('#{0}').ak_InputFilter(0);", tBox_mysql_timeout.ClientID)
        ' Doubled braces are escapes for AppendFormat and come out as single braces in the script.
        script.AppendFormat(NL & "  $('#{0}').change(function(){{ showDbType($(this).val()) }});", dd_dbType.ClientID)
        script.Append(NL & "        function hideDbTypes() {")
        script.AppendFormat(NL & "      $('#{0}').hide();", tbl_oledb.ClientID)
        script.AppendFormat(NL & "      $('#{0}').hide();", tbl_sqlite.ClientID)
        script.AppendFormat(NL & "      $('#{0}').hide();", tbl_mysql.ClientID)
        script.AppendFormat("           $('#{0}').removeAttr('disabled');", _btn_save_clientID)
        script.Append(NL & "        }")
        script.Append(NL & "        function showDbType(dbType) {")
        script.Append(NL & "            hideDbTypes();")
        script.AppendFormat(NL & "      if (!dbType) dbType = $('#{0}').val();", hid_dbType.ClientID)
        script.AppendFormat(NL & "      if (!dbType) dbType = {0};", CInt(_dbConnection.DBType))
        script.AppendFormat(NL & "      $('#{0}').val(dbType);", hid_dbType.ClientID)
        script.AppendFormat(NL & "      if (dbType!={0} && dbType!={1}) $('#{2}').attr('disabled','disabled');", CInt(SQL2.dbTypes.OleDB), CInt(SQL2.dbTypes.SQLite), _btn_save_clientID)

        script.AppendFormat(NL & "      if (dbType=={0}) $('#{1}').show('slow');", CInt(SQL2.dbTypes.MySQL), tbl_mysql.ClientID)
        script.AppendFormat(NL & "      if (dbType=={0}) $('#{1}').show('slow');", CInt(SQL2.dbTypes.OleDB), tbl_oledb.ClientID)
        script.AppendFormat(NL & "      if (dbType=={0}) $('#{1}').show('slow');", CInt(SQL2.dbTypes.SQLite), tbl_sqlite.ClientID)
        script.Append(NL & "        }")
        ' The first call passes no type, so the hidden field is checked before the server's stored
        ' type.
        script.Append(NL & "  showDbType();")
        script.Append(NL & "});")
        Scripts.RegStartupScript(script.ToString, False)
    End Sub

    ''' <summary>
    ''' Values come straight from Request.Form by UniqueID, so the same code serves the check button
    ''' and the host's call to SaveValues.
    ''' </summary>
    Private Function GetMySQLConnectionString() As String
        Dim strConnectionString As String
        Dim tmp_host As String = Request.Form(tBox_mysql_host.UniqueID)
        Dim tmp_port As String = Request.Form(tBox_mysql_port.UniqueID)
        Dim tmp_database As String = Request.Form(tBox_mysql_database.UniqueID)
        Dim tmp_user As String = Request.Form(tBox_mysql_user.UniqueID)
        Dim tmp_password As String = Request.Form(tBox_mysql_password.UniqueID)
        Dim tmp_timeout As String = Request.Form(tBox_mysql_timeout.UniqueID)

        ' The placeholder written by LoadValues stands for the stored password, which is used instead.
        If tmp_password = PasswordPlaceholder AndAlso _dbConnection IsNot Nothing AndAlso _dbConnection.DBType = SQL2.dbTypes.MySQL Then
            tmp_password = New UniConnection(_dbConnection.ConnectionString).Password
        End If

        strConnectionString = SQL2.BuildConnectionString_MYSQL(tmp_host, tmp_port, tmp_database, tmp_user, tmp_password, tmp_timeout, False, True)
        Return strConnectionString
    End Function

#End Region

    'Testa conexão com o banco de dados MySQL
    Protected Sub btn_mysql_check_Click(sender As Object, e As ImageClickEventArgs) Handles btn_mysql_check.Click
        ' The connection is built from the values just posted, not from the stored connection.
        Dim uniConnection As New UniConnection(GetMySQLConnectionString)
        Dim mysql_state As Boolean = False

        ' Clears any error from an earlier check.
        lbl_mysql_state.Text = ""
        Try
            uniConnection.Open()
            mysql_state = (uniConnection.State = ConnectionState.Open)
            uniConnection.Close()
        Catch ex As UniException
            ' The label renders HTML for the <b> tag, so the driver message is encoded.
            lbl_mysql_state.Text = String.Format("Cannot connect to database! Error code: <b>{0}</b>", Server.HtmlEncode(ex.Message))
        End Try

        ' The icon URL is formatted with "true" or "false".
        img_mysql_state.ImageUrl = String.Format(Consts.URLs.Images.Icons.x32.true_false, mysql_state.ToString.ToLower)

        If mysql_state Then
            Dim script As New StringBuilder
            Dim NL As String = Environment.NewLine

            script.Append(NL & "$(document).ready(function(){")
            script.AppendFormat("$('#{0}').removeAttr('disabled');", _btn_save_clientID)
            script.Append(NL & "});")
            ' This re-enables save only after a successful open; the script from LoadJS runs again
            ' on this postback and first disables it for MySQL. Each registration uses a new key
            ' from Common.NewGUID.
            ScriptManager.RegisterStartupScript(Me, Me.GetType(), Common.NewGUID(12), script.ToString, True)
        End If

        ' Puts the posted password, or the placeholder, back into the box so the next check or
        ' save does not post it empty.
        tBox_mysql_password.Attributes.Add("value", Request.Form(tBox_mysql_password.UniqueID))
    End Sub

    ''' <summary>
    ''' Returns Nothing when the dropdown posts -1. Otherwise it returns a new DB_Connection with
    ''' the given index and the license GUID. A type outside the three cases gets an empty
    ''' connection string.
    ''' </summary>
    Public Function SaveValues(ByVal connectionIndex As Integer) As SQL2.DB_Connection
        Dim DBType As SQL2.dbTypes
        Dim dbConnection As SQL2.DB_Connection = Nothing

        ' A posted value that is not numeric makes CInt throw.
        DBType = CInt(Request.Form(dd_dbType.UniqueID))
        If Not (DBType = -1) Then
            Dim tmp_strConnectionString As String = ""
            Select Case DBType
                Case SQL2.dbTypes.OleDB
                    Dim tmp_path As String = Request.Form(tBox_oledb_path.UniqueID)
                    tmp_strConnectionString = SQL2.BuildConnectionString_OLEDB(tmp_path)

                Case SQL2.dbTypes.SQLite
                    Dim tmp_path As String = Request.Form(tBox_sqlite_path.UniqueID)
                    tmp_strConnectionString = SQL2.BuildConnectionString_SQLITE(tmp_path)

                Case SQL2.dbTypes.MySQL
                    tmp_strConnectionString = GetMySQLConnectionString()
            End Select

            dbConnection = New SQL2.DB_Connection(connectionIndex, _licenseServerGUID, DBType, tmp_strConnectionString)
        End If

        ' Assigning to the function name sets the return value.
        SaveValues = dbConnection
    End Function

End Class
