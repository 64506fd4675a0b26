Imports System.Web.UI

Imports AutoprovLibs.v2.Config
Imports AutoprovLibs.v2.Structures
Imports HelpersObnorelPublic
Imports HelpersObnorelPublic.SQL2
Imports HelpersAutoprov
Imports HelpersAutoprov.XLicense

Partial Class editor_wizard_wizard_fallback
    Inherits System.Web.UI.Page

#Region "Properties"

    Private _license As Lic

    Private _arr_WizardConnection As New ArrayList

    Private _t_server As String
    Private _t_serverID As String
    Private _t_serverURL As String
    Private _t_dbType As String
    Private _t_oledb_datasource As String
    Private _t_sqlite_datasource As String
    Private _t_mysql_host As String
    Private _t_mysql_port As String
    Private _t_mysql_database As String
    Private _t_mysql_user As String
    Private _t_mysql_password As String
    Private _t_mysql_timeout As String

    Private Const _prefix_tr_oledb As String = "tr_oledb_"
    Private Const _prefix_tr_mysql As String = "tr_mysql_"
    Private Const _prefix_tr_sqlite As String = "tr_sqlite_"
    Private Const _prefix_tbl_oledb As String = "tbl_oledb_"
    Private Const _prefix_tbl_mysql As String = "tbl_mysql_"
    Private Const _prefix_tbl_sqlite As String = "tbl_sqlite_"
    Private Const _prefix_hid_dbType As String = "hid_dbType_"
    Private Const _prefix_dd_dbType As String = "dd_dbType_"
    Private Const _prefix_tBox As String = "tBox_"
    Private Const _suffix_dd_dbType As String = "DbType"
    Private Const _suffix_tBox_oledbdatasource As String = "oledb_datasource"
    Private Const _suffix_tBox_sqlitedatasource As String = "sqlite_datasource"
    Private Const _suffix_tBox_host As String = "host"
    Private Const _suffix_tBox_port As String = "port"
    Private Const _suffix_tBox_database As String = "database"
    Private Const _suffix_tBox_user As String = "user"
    Private Const _suffix_tBox_password As String = "password"
    Private Const _suffix_tBox_timeout As String = "timeout"

#End Region

#Region "Events"

    Protected Sub Page_Init(sender As Object, e As EventArgs) Handles Me.Init

        '' Carico la licenza
        _license = CType(Application("AppVarName_License"), Lic)

        ''' Verifico che lo stato del server vada bene
        If _license.serverType = XLicense.Enums.ServerType.Live Then
            ''' Redirect su normale wizard
            Response.Redirect("../../editor/wizard/wizard.aspx")
        End If

        '' Carico le labels
        LoadLabels()

        '' Carico connessioni al DB
        LoadDbConnections()

        '' Aggiungo il pulsante al wizardHolder
        div_wizardHolder.Controls.Add(btn_save)

        '' Carico il javascript
        LoadJS()

    End Sub

    Private Sub LoadLabels()

        btn_save.Text = "Save connections"

    End Sub

    Private Sub LoadDbConnections()

        Dim ex As Exception = Nothing

        '' Carico le connessioni a live
        Dim baseConfig As List(Of DB_Connection) = AutoprovLibs.v2.Config.GenericConverters.ConvertDbConnections(False)

        For Each primaryServer As XLicense.LicPrimaryServer In _license.PrimaryServers

            If primaryServer.Enabled = True Then

                '' Carico la connessione del server in questione se presente
                Dim dbConn As DB_Connection = Nothing
                For Each conn As DB_Connection In baseConfig
                    If primaryServer.ServerGUID = conn.ServerID Then
                        dbConn = conn
                    End If
                Next

                '' Carico il controllo
                Dim ctrl_dbConnection As ASP.editor_system_dbconnection_ascx = CType(Page.LoadControl("../../editor/system/dbConnection.ascx"), ASP.editor_system_dbconnection_ascx)
                ctrl_dbConnection.isFallBack = True
                ctrl_dbConnection.licenseServerGUID = primaryServer.ServerGUID
                ctrl_dbConnection.licenseServerDesc = primaryServer.Description
                ctrl_dbConnection.licenseServerURL = primaryServer.AutoprovURL
                ctrl_dbConnection.btn_save_clientID = btn_save.ClientID
                ctrl_dbConnection.dbConnection = dbConn

                '' Aggiungo il controllo all'array
                _arr_WizardConnection.Add(ctrl_dbConnection)

                '' Carico il controllo in una div di contenimento
                Dim contained_div As New HtmlControls.HtmlGenericControl("div")
                contained_div.Controls.Add(ctrl_dbConnection)
                contained_div.Attributes.Add("class", "wizardBox2")

                '' Aggiungo la div al div holder
                div_wizardHolder.Controls.Add(contained_div)

            End If

        Next

    End Sub

    Private Sub LoadJS()

        Dim str As New System.Text.StringBuilder
        Dim br As String = Environment.NewLine

        '' STARTUP
        str.Append(br & "$(document).ready(function(){")
        str.AppendFormat(br & "  $('#{0}').css({{ 'margin':'4px' }});", btn_save.ClientID) '' Marginatura pulsante dalla parte sinistra
        str.AppendFormat(br & "  $('#{0}').width($('#{0}').width() + 22);", div_wizardHolder.ClientID) '' aumento la larghezza della div wizardHolder per normalizzare la scalabilità scorrevole
        str.Append(br & "});")

        '' Registro lo script
        Scripts.RegisterBlockHeader(str.ToString, "js_wizard")

    End Sub

    ''' <summary>
    ''' Salvo il wizard
    ''' </summary>
    Protected Sub btn_save_Click(sender As Object, e As EventArgs) Handles btn_save.Click

        '' Array di connessioni scelte
        Dim connectionStrings As New List(Of DB_Connection)

        '' Carico tutte le connessioni scelte
        Dim lastIndex As Int32 = -1
        For Each ctrl_dbConnection As ASP.editor_system_dbconnection_ascx In _arr_WizardConnection

            '' Aumento l'indice
            lastIndex += 1

            '' Salvo e controllo
            Dim dbConnection As DB_Connection = ctrl_dbConnection.SaveValues(lastIndex)

            '' Aggiung alla collection
            connectionStrings.Add(dbConnection)

        Next

        '' Blocco l'applicazione
        Application.Lock()

        '' Carico la configurazione deltaApp
        Dim deltaConfig As AutoprovLibs.v2.Structures.Config = GetConfig(True, 0)

        '' Reimposto l'elenco dei server da zero
        deltaConfig.dbConnections.Clear()

        '' Carico i DB INFO
        For Each conn As DB_Connection In connectionStrings

            '' Aggiungo il database
            deltaConfig.dbConnections.Add(New AutoprovLibs.v2.Structures.Config.dbConnection With {.ConnectionString = conn.ConnectionString,
                                                                                   .ID = conn.ServerID,
                                                                                   .Type = conn.DBType,
                                                                                   .Index = conn.Index
                                                                                  }
                                         )

        Next

        '' Forzo a ri-leggere il database
        deltaConfig.AppCheckDB = True

        '' Salvo la configurazione
        SaveConfig(deltaConfig)

        '' Carico nella cache le connessioni al db
        SetDbConnectionsII(True)

        '' Sblocco l'applicazione
        Application.UnLock()

        '' Apro la pagina di login
        Response.Redirect("../../editor/builder/login.aspx")

    End Sub


#End Region

End Class
