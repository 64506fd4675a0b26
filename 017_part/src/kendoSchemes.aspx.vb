Imports Telerik.Web.UI
Imports HelpersObnorelPublic.HTTP
Imports AutoprovLibs.v2
Imports HelpersObnorelPublic
Imports AutoprovSharedLibs.Enums
Imports HelpersAutoprov
Imports HelpersAutoprov.Application.v2
Imports AutoprovLibs.v2.Queries
Imports HelpersObnorelPublic.Data

Partial Class temp_dev_schemes_kendoSchemes
    Inherits System.Web.UI.Page

    Private pLicense As XLicense.Lic

    Private Enum enuDuplicateSchemeMethod
        NotSet = 0
        Schemes_Params = 1
        Schemes_Params_Groups = 2
        Schemes_Params_Groups_Accounts = 3
    End Enum

    ''' <summary>
    ''' Each member's implicit integer value (scheme is 0, params 1, up to brandSetups 8) is written
    ''' into the generated script as a type code, so reordering members changes the numbers that
    ''' client calls to showDetails must pass.
    ''' </summary>
    Private Enum enuShowDetailTypes
        scheme
        params
        paramsEditor
        accounts
        logs
        contacts
        pollStats
        brandFiles
        brandSetups
    End Enum

    ''' <summary>
    ''' The value is parsed from hid_postbackType as an integer: 0 selects export_scheme and 1
    ''' selects send_reload_poll.
    ''' </summary>
    Private Enum enuPostBackTypes
        export_scheme
        send_reload_poll
    End Enum

    ''' <summary>
    ''' The popup width in pixels for the scheme detail type, emitted into showDetails in place of
    ''' the default width.
    ''' </summary>
    Private Const pPopupWidthScheme = 640
    Private Const pt_PollReloaded = "Restart poll sent successfully"

    ''' <summary>
    ''' The license is read from application state before LoadJS registers the client script, so
    ''' both are ready before any control events run.
    ''' </summary>
    Private Sub temp_dev_kendoSchemes_Init(sender As Object, e As EventArgs) Handles Me.Init
        pLicense = Application("AppVarName_License")
        Call LoadJS()
    End Sub

    ''' <summary>
    ''' Builds three client functions: getUrl and getTitle map a detail type code to a page and a
    ''' caption, and showDetails combines them with a width to open a window. The master page must
    ''' contain hid_AjaxRequestArgs and rWinManager with at least one window, or the cast or the
    ''' Windows(0) index fails.
    ''' </summary>
    Private Sub LoadJS()
        Dim sb As New Text.StringBuilder
        Dim nL As String = Environment.NewLine
        Dim requestHid = CType(Master.FindControl("hid_AjaxRequestArgs"), HiddenField).ClientID
        Dim rWinID = CType(Master.FindControl("rWinManager"), RadWindowManager).Windows(0).ClientID

        'Get url
        sb.Append(nL & "function getUrl(type, sid){")
        sb.Append(nL & "    var url = '';")
        ' Each line emits a check such as "if (type==0) url = '...'" for one type; a code that
        ' matches no line leaves url empty before the query string is appended.
        sb.AppendFormat(nL & "if (type=={0}) url = '{1}';", CInt(enuShowDetailTypes.scheme), "../../editor/phone_params/scheme.aspx")
        sb.AppendFormat(nL & "if (type=={0}) url = '{1}';", CInt(enuShowDetailTypes.params), "../../editor/phone_params/params.aspx")
        sb.AppendFormat(nL & "if (type=={0}) url = '{1}';", CInt(enuShowDetailTypes.paramsEditor), "../../editor/phone_params/paramsEditor.aspx")
        sb.AppendFormat(nL & "if (type=={0}) url = '{1}';", CInt(enuShowDetailTypes.accounts), "../../editor/phone_params/accounts.aspx")
        sb.AppendFormat(nL & "if (type=={0}) url = '{1}';", CInt(enuShowDetailTypes.contacts), "../../editor/phone_params/contacts.aspx")
        sb.AppendFormat(nL & "if (type=={0}) url = '{1}';", CInt(enuShowDetailTypes.logs), "../../editor/logs/logsScheme.aspx")
        sb.AppendFormat(nL & "if (type=={0}) url = '{1}';", CInt(enuShowDetailTypes.brandFiles), "../../editor/phone_params/brandFiles.aspx")
        sb.AppendFormat(nL & "if (type=={0}) url = '{1}';", CInt(enuShowDetailTypes.brandSetups), "../../editor/phone_params/setup.aspx")
        ' Unlike the relative paths above, this path is resolved from the application root on the
        ' server.
        sb.AppendFormat(nL & "if (type=={0}) url = '{1}';", CInt(enuShowDetailTypes.pollStats), ResolveUrl("~/editor/stats/statsPollingScheme.aspx"))
        ' For example, type 0, sid "abc" and a 1200-pixel window give
        ' "../../editor/phone_params/scheme.aspx?sid=abc&top_width=1200".
        sb.Append(nL & "    url = url + '?sid=' + sid + '&top_width=' + $(window).width();")
        sb.Append(nL & "    return url;")
        sb.Append(nL & "}")

        'Get title
        sb.Append(nL & "function getTitle(type, desc){")
        sb.Append(nL & "    var title = '';")
        sb.AppendFormat(nL & "if (type=={0}) title = 'Profile';", CInt(enuShowDetailTypes.scheme))
        sb.AppendFormat(nL & "if (type=={0}) title = 'Params';", CInt(enuShowDetailTypes.params))
        sb.AppendFormat(nL & "if (type=={0}) title = 'Params editor';", CInt(enuShowDetailTypes.paramsEditor))
        sb.AppendFormat(nL & "if (type=={0}) title = 'Groups/Accounts';", CInt(enuShowDetailTypes.accounts))
        sb.AppendFormat(nL & "if (type=={0}) title = 'Contacts';", CInt(enuShowDetailTypes.contacts))
        sb.AppendFormat(nL & "if (type=={0}) title = 'Logs';", CInt(enuShowDetailTypes.logs))
        sb.AppendFormat(nL & "if (type=={0}) title = 'Brand files';", CInt(enuShowDetailTypes.brandFiles))
        sb.AppendFormat(nL & "if (type=={0}) title = 'Setup builder';", CInt(enuShowDetailTypes.brandSetups))
        sb.AppendFormat(nL & "if (type=={0}) title = 'Poll statistics';", CInt(enuShowDetailTypes.pollStats))
        ' The caption and the desc argument are joined into two spans, so desc is placed in the
        ' title markup unchanged.
        sb.Append(nL & "    title = ""<span class='subTitle2'>""+ title +""</span><span class='description2'>""+ desc +""</span>"";")
        sb.Append(nL & "    return title;")
        sb.Append(nL & "}")

        sb.Append(nL & "function showDetails(type, sid, desc){")
        ' The default is the window width less 60, so a 1200-pixel window gives 1140; scheme and
        ' brandFiles then use 640 and brandSetups 520.
        sb.Append(nL & "        var width = $(window).width() - 60;")
        sb.AppendFormat(nL & "  if (type=={0}) width = {1};", CInt(enuShowDetailTypes.scheme), pPopupWidthScheme)
        sb.AppendFormat(nL & "  if (type=={0}) width = 640;", CInt(enuShowDetailTypes.brandFiles))
        sb.AppendFormat(nL & "  if (type=={0}) width = 520;", CInt(enuShowDetailTypes.brandSetups))
        sb.AppendFormat(nL & "  radWin_Open(getUrl(type, sid), getTitle(type, desc), width, null, $('#{0}'));", div_schemes.ClientID)
        sb.Append(nL & "}")

        ' The fixed key means the block is registered only once for this page type, and True wraps
        ' it in script tags.
        ScriptManager.RegisterClientScriptBlock(Page, Page.GetType, "js_editor_phone_params_schemes", sb.ToString, True)
    End Sub

    Private Sub btn_postbackAction_Click(sender As Object, e As EventArgs) Handles btn_postbackAction.Click
        Dim fileName As String
        ' CInt throws on an empty or non-numeric hidden value, so the client must set
        ' hid_postbackType before this button posts back.
        Dim postBackType = CType(CInt(hid_postbackType.Value), enuPostBackTypes)
        Dim schemeGUID = hid_schemeGUID.Value
        Dim description = hid_description.Value
        ' A VB string comparison treats Nothing as empty, so a missing or empty GUID skips both
        ' actions.
        If schemeGUID > "" Then
            Select Case postBackType
                Case enuPostBackTypes.export_scheme
                    Dim dsScheme As New DataSet
                    Queries2.ImportExport.ExportSchemes(dsScheme, schemeGUID)
                    Dim data = SerializeDataset(dsScheme, True, "EXPORT_KEY_PLACEHOLDER")
                    ' A download is sent only when serialization produced bytes.
                    If data.Length > 0 Then
                        ' A description "Main" gives "export_scheme_Main_" followed by the current
                        ' time as yyyyMMdd_HHmmss and ".bin".
                        fileName = String.Format("export_scheme_{0}_{1}.bin", description, Format(Now, "yyyyMMdd_HHmmss"))
                        ResponseBYTE(data, fileName, ResponseType.asFILE, Nothing)
                    End If
                Case enuPostBackTypes.send_reload_poll
                    ' The poll reload interval comes from the license loaded in Init.
                    AutoprovLibs.v2.Queries.PollReload.SetReloadPoll(schemeGUID, String.Empty, String.Empty, pLicense.pollTimer)
                    Call Notification.DialogBox.ShowDialogBox(pt_PollReloaded, True, 3)
                    ' After the confirmation dialog, the application data for the wsPrd_SCH
                    ' service type is reloaded.
                    Call ReloadAutoprovAppicationData(Services.ServiceType.wsPrd_SCH)
            End Select
        End If
    End Sub

End Class
