Imports AutoprovLibs.v2.Config
Imports AutoprovLibs.v2.Structures
Imports HelpersAutoprov
Imports HelpersAutoprov.XLicense
Imports HelpersObnorelPublic.SQL2

Partial Class editor_wizard_wizard
    Inherits System.Web.UI.Page

#Region "Properties"

    Private _license As Lic

    Private _ctrl_dbConnection As ASP.editor_system_dbconnection_ascx

#End Region

#Region "Events"

    Protected Sub Page_Init(sender As Object, e As EventArgs) Handles Me.Init

        '' Carico la licenza
        _license = CType(Application("AppVarName_License"), Lic)

        ''' Verifico che lo stato del server vada bene
        If _license.serverType = XLicense.Enums.ServerType.Fallback Then
            ''' Redirect su wizard fallback
            Response.Redirect("../../editor/wizard/wizard_fallback.aspx")
        End If

        '' Carico l'utime connessione collegata col server ID
        Dim ex As Exception = Nothing

        '' Carico le connessioni a live
        Dim baseConfig As List(Of DB_Connection) = AutoprovLibs.v2.Config.GenericConverters.ConvertDbConnections(False)

        '' Carico la connessione del server in questione se presente
        Dim dbConnLive As DB_Connection = Nothing
        For Each conn As DB_Connection In baseConfig
            If _license.serverGUID = conn.ServerID Then
                dbConnLive = conn
            End If
        Next

        '' Carico il controllo
        _ctrl_dbConnection = CType(Page.LoadControl("../../editor/system/dbConnection.ascx"), ASP.editor_system_dbconnection_ascx)
        _ctrl_dbConnection.isFallBack = False
        _ctrl_dbConnection.licenseServerGUID = _license.serverGUID
        _ctrl_dbConnection.btn_save_clientID = btn_save.ClientID
        _ctrl_dbConnection.dbConnection = dbConnLive

        '' Aggiungo il pulsante al wizardHolder
        div_wizardHolder.Controls.Add(_ctrl_dbConnection)
        div_wizardHolder.Controls.Add(tbl_save)

        '' Carico le labels
        LoadLabels()

    End Sub

    Private Sub LoadLabels()

        btn_save.Text = "Save configuration"

    End Sub

    ''' <summary>
    ''' Salvo il wizard
    ''' </summary>
    Protected Sub btn_save_Click(sender As Object, e As EventArgs) Handles btn_save.Click

        '' Array di connessioni scelte
        Dim connectionStrings As New List(Of DB_Connection)

        '' Salvo e controllo
        connectionStrings.Add(_ctrl_dbConnection.SaveValues(0))

#Region "Save to cache"

        '' Mi occupo esclusivamente del caching del database

        '' Blocco l'applicazione
        Application.Lock()

        '' Carico la configurazione deltaApp
        Dim deltaConfig As AutoprovLibs.v2.Structures.Config = GetConfig(True, 0)

        '' Reimposto l'elenco dei server da zero
        deltaConfig.dbConnections.Clear()

        '' Carico i parametri del database da globale
        deltaConfig.dbConnections.Add(New AutoprovLibs.v2.Structures.Config.dbConnection With {.ConnectionString = connectionStrings(0).ConnectionString,
                                                                               .ID = connectionStrings(0).ServerID,
                                                                               .Type = connectionStrings(0).DBType,
                                                                               .Index = connectionStrings(0).Index
                                                                              }
                                     )

        '' Forzo a ri-leggere il database
        deltaConfig.AppCheckDB = True

        '' Salvo la configurazione
        SaveConfig(deltaConfig)

        '' Carico nella cache le connessioni al db
        SetDbConnectionsII(True)

        '' Sblocco l'applicazione
        Application.UnLock()

#End Region

        '' Apro la pagina di login
        Response.Redirect("../../editor/builder/login.aspx")

    End Sub


#End Region

End Class
