' Provides an editor page for system configuration: it shows stored settings, saves them back, and
' manages one big logo image. Page_Init checks the session and the page rights. It reads the
' license to decide fallback mode, loads the localized labels, and builds extra input rows from
' the application configuration dataset. Page_Load fills the fixed controls from the database on
' the first request only and registers client script on every request. btn_save_Click reads the
' posted form values, saves the main configuration, then updates the autobackup settings in
' fallback mode, then handles the logo upload. Fields set during Init (rights, fallback flag,
' labels) are shared by all later steps.
Imports AutoprovLibs.v2
Imports AutoprovConsts
Imports Consts
Imports HelpersObnorelPublic.Notification

Public Class editor_system_configuration
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Session-backed state that is read in Page_Init and stored back in Page_Unload; its agent
    ''' drives the rights checks and its Language selects the resources.
    ''' </summary>
    Protected vars As SessionVars

    '#######################################################
    '#######################################################
    '###### PAGE RIGHTS
    '#######################################################
    '#######################################################
    Private _rightShow As Boolean
    ''' <summary>
    ''' Set in Page_Init; LoadObjects uses it to turn the save button and the logo-removal icon on
    ''' or off.
    ''' </summary>
    Private _rightEdit As Boolean

    ''' <summary>
    ''' Dynamically built inputs get this prefix before their field id, so field "max_count_items"
    ''' becomes control ID "req_max_count_items".
    ''' </summary>
    Private Const _inputPrefix As String = "req_"
    ''' <summary>
    ''' Text boxes whose field id contains "_count_" get this class, and LoadJS applies
    ''' ak_InputFilter(0) to every element carrying it.
    ''' </summary>
    Private Const _inputFilterClass As String = "input_filter_num"


    ''' <summary>
    ''' True when the license server type is FallBack; it controls whether the autobackup row is
    ''' shown, loaded and saved.
    ''' </summary>
    Private _isFallback As Boolean
    Private _autoprovURL As String


    '----------------------------------------------------------------------------------------------------
    'labels
    Private _a_uploadFile As String
    ''' <summary>
    ''' Localized texts filled by LoadLabels and later used in client scripts, in the delete
    ''' confirmation dialog and in save/delete notifications.
    ''' </summary>
    Private _a_cannotUploadFile As String
    Private _t_deleteFile As String

    Private _a_fileDeleted As String
    Private _a_configSaved, _a_configNotSaved As String

    Private _t_dialogOK, _t_dialogCancel As String


    '--------------------------------------------------------------------------------
    Protected Sub Page_Init(sender As Object, e As System.EventArgs) Handles Me.Init
        vars = CType(Session("SessionVariables"), SessionVars)
        ' Missing session state, or an agent with an empty GUID, sends the request to the error
        ' page before any rights or data are touched.
        If vars Is Nothing OrElse vars.agent.GUID = "" Then Response.Redirect("../../editor/builder/error.aspx")
        With vars.agent
            _rightShow = HelpersObnorelPublic.PageRights.HasRight(vars.agent, CInt(Enums.Rights.ConfigurationShow))
            _rightEdit = HelpersObnorelPublic.PageRights.HasRight(vars.agent, CInt(Enums.Rights.ConfigurationEdit))
            ' Both rights are passed together with a message text, so the page-level access check
            ' runs before any configuration is loaded.
            HelpersObnorelPublic.PageRights.HasPageRights(vars.agent, _rightShow, _rightEdit, "You are not allowed to see this page!")
        End With

        Dim license As HelpersAutoprov.XLicense.Lic
        ' The license is taken from application state; its server type fixes _isFallback for the
        ' rest of the request.
        license = CType(Application("AppVarName_License"), HelpersAutoprov.XLicense.Lic)
        _isFallback = (license.serverType = HelpersAutoprov.XLicense.Enums.ServerType.FallBack)
        _autoprovURL = license.autoprovURL

        ' Labels must be loaded before LoadObjects and LoadJS, because both insert these strings
        ' into dialogs and scripts.
        LoadLabels()

        ' Runs during Init on every request, postbacks included, so the dynamic controls exist
        ' again with the same IDs and ASP.NET can restore their posted values.
        LoadConfigFromDB()
    End Sub

    '--------------------------------------------------------------------------------
    Protected Sub Page_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        ' Disables caching so that each visit shows the current stored configuration.
        Response.Cache.SetCacheability(System.Web.HttpCacheability.NoCache)

        ' On postbacks the fixed controls keep their posted and view-state values instead of being
        ' reloaded from the database.
        If Page.IsPostBack = False Then
            LoadObjects()
            LoadValues()
        End If

        LoadJS()
    End Sub

    '--------------------------------------------------------------------------------
    Protected Sub Page_Unload(sender As Object, e As System.EventArgs) Handles Me.Unload
        If vars Is Nothing = False Then Session("SessionVariables") = vars
    End Sub

    '#######################################################################################################################
    '#######################################################################################################################
    '######### JS
    '#######################################################################################################################
    '#######################################################################################################################
    '--------------------------------------------------------------------------------
    Private Sub LoadJS()
        ' Builds the client-side extension check and a ready handler that applies the numeric
        ' input filter.
        Dim script As New System.Text.StringBuilder, nl As String = Environment.NewLine
        script.Append(nl & "function checkExtension(fileName){")
        ' An empty name passes, so a save without a chosen logo still posts. Otherwise the text
        ' from the last dot is lowercased, so "Logo.JPG" passes, while "logo.png" shows the
        ' infobox and returns false.
        script.Append(nl & "    if (fileName.length==0) return true;")
        script.Append(nl & "    var fileExtension = fileName.substr(fileName.lastIndexOf('.')).toLowerCase();")
        script.Append(nl & "    if (fileExtension != '.jpg'){")
        script.AppendFormat(nl & "  showInfobox('{0}', 1, 3000);", _a_uploadFile)
        script.Append(nl & "        return false;")
        script.Append(nl & "    }")
        script.Append(nl & "    return true;")
        script.Append(nl & "}")

        script.Append(nl & "$(document).ready(function(){")
        ' The autobackup interval box and every dynamic "_count_" text box get the same
        ' ak_InputFilter(0) call.
        script.AppendFormat(nl & "  $('#{0}').ak_InputFilter(0);", tBox_autobackup.ClientID)
        script.AppendFormat(nl & "  $('.{0}').ak_InputFilter(0);", _inputFilterClass)
        script.Append(nl & "});")
        HelpersObnorelPublic.Scripts.RegisterBlockHeader(script.ToString, "")
    End Sub

    '#######################################################################################################################
    '#######################################################################################################################
    '######### LABELS
    '#######################################################################################################################
    '#######################################################################################################################
    '--------------------------------------------------------------------------------
    Private Sub LoadLabels()
        With vars
            ' The resource manager depends on the session language; every control and string below
            ' is looked up under this page name.
            Dim r As System.Resources.ResourceManager = HelpersObnorelPublic.Resources.GetResourceManager(CInt(.Language))
            Dim pageName As String = "editor_builder_system_configuration", pathID As String = ""
            _t_dialogOK = HelpersObnorelPublic.Resources.GetGeneralString(r, HelpersObnorelPublic.Resources.GeneralStrings.DialogOK, "", False)
            _t_dialogCancel = HelpersObnorelPublic.Resources.GetGeneralString(r, HelpersObnorelPublic.Resources.GeneralStrings.DialogCancel, "", False)
            HelpersObnorelPublic.Resources.GetControlString(r, pageName, pathID, False, btn_save)
            HelpersObnorelPublic.Resources.GetControlString(r, pageName, pathID, False, img_RemoveLogoBig)

            HelpersObnorelPublic.Resources.GetControlString(r, pageName, pathID, True, lbl_AprTemplatePath)
            HelpersObnorelPublic.Resources.GetControlString(r, pageName, pathID, True, lbl_DownloadContentType)
            HelpersObnorelPublic.Resources.GetControlString(r, pageName, pathID, True, lbl_DownloadFileName)
            HelpersObnorelPublic.Resources.GetControlString(r, pageName, pathID, True, lbl_UseCryptedParams)
            HelpersObnorelPublic.Resources.GetControlString(r, pageName, pathID, True, lbl_autobackup)
            HelpersObnorelPublic.Resources.GetControlString(r, pageName, pathID, True, lbl_LogoBig)
            ' Numbered page strings 2 to 7 supply the upload, delete and save messages.
            _a_uploadFile = HelpersObnorelPublic.Resources.GetString(r, pageName, pathID, 2, True)
            _a_cannotUploadFile = HelpersObnorelPublic.Resources.GetString(r, pageName, pathID, 3, True)
            _t_deleteFile = HelpersObnorelPublic.Resources.GetString(r, pageName, pathID, 4, True)
            _a_fileDeleted = HelpersObnorelPublic.Resources.GetString(r, pageName, pathID, 5, True)
            _a_configSaved = HelpersObnorelPublic.Resources.GetString(r, pageName, pathID, 6, True)
            _a_configNotSaved = HelpersObnorelPublic.Resources.GetString(r, pageName, pathID, 7, True)
        End With
    End Sub

    '#######################################################################################################################
    '#######################################################################################################################
    '######### OBJECTS
    '#######################################################################################################################
    '#######################################################################################################################
    '--------------------------------------------------------------------------------
    Private Sub LoadObjects()
        If _rightEdit Then
            btn_save.ImageUrl = Consts.URLs.Images.Icons.x48.save
            btn_save.Enabled = _rightEdit
            ' Returns the checkExtension result for the file input, so a false result cancels the
            ' save postback in the browser.
            btn_save.OnClientClick = String.Format("return checkExtension($('#{0}').val())", upl_LogoBig.ClientID)

            img_RemoveLogoBig.ImageUrl = Consts.URLs.Images.Icons.x16.delete
            ' The remove icon gets a confirmation dialog with the delete text and the localized
            ' OK/Cancel captions.
            HelpersObnorelPublic.jQueryUI.RegisterDialogConfirm(img_RemoveLogoBig, _t_deleteFile, _t_dialogOK, _t_dialogCancel, True, "", "", True)
        Else
            ' Without edit rights the save button shows a different icon, is disabled and its
            ' client click returns false; the remove icon is hidden entirely.
            btn_save.ImageUrl = Consts.URLs.Images.Icons.x48.save_
            btn_save.Enabled = False
            btn_save.OnClientClick = "return false"
            img_RemoveLogoBig.Visible = False
        End If

        upl_LogoBig.Attributes.Add("accpet", "*.jpg")
        upl_LogoBig.Attributes.Add("size", "55")
        ' The onchange check only shows the warning message; the save button's OnClientClick runs
        ' the check again before posting.
        upl_LogoBig.Attributes.Add("onchange", "checkExtension(this.value)")

        tBox_AprTemplatePath.Columns = 55
        tBox_DownloadContentType.Columns = 55
        tBox_DownloadFileName.Columns = 55

        tBox_autobackup.Columns = 4
        ' The autobackup row exists only for fallback servers, matching the _isFallback guards in
        ' LoadValues and btn_save_Click.
        tr_autobackup.Visible = _isFallback
    End Sub

    '--------------------------------------------------------------------------------
    Private Sub LoadConfigFromDB()
        Dim ds As DataSet = Nothing
        ' The dataset is expected to hold a "field" table whose rows carry id, value, type and an
        ' optional Columns width.
        HelpersAutoprov.Config.ReadAppConfiguration(ds)

        Dim row As DataRow, s_Name, s_Value As String, i_Columns As Integer
        Dim tRowText As String

        For Each row In ds.Tables("field").Rows
            s_Name = CStr(row("id"))
            s_Value = CStr(row("value"))

            ' Underscores become spaces and the first letter is uppercased, e.g. "max_count_items"
            ' is shown as "Max count items".
            tRowText = Replace(s_Name, "_", " ")
            i_Columns = 40
            ' The width defaults to 40 and is replaced only by a numeric Columns value; a DBNull
            ' or text value leaves 40.
            If row("Columns") Is Nothing = False AndAlso IsNumeric(row("Columns")) Then i_Columns = CInt(row("Columns"))
            tRowText = tRowText.Substring(0, 1).ToUpper & tRowText.Substring(1)

            ' Only the types "TextBox" and "CheckBox" produce a row; rows of any other type are
            ' skipped without notice.
            Select Case CType(row("type"), String)
                Case "TextBox"
                    ' Inserting at Count - 1 keeps the table's last row at the bottom. With one
                    ' existing row the first field goes to index 0 and the next to index 1, so
                    ' fields keep their dataset order.
                    tbl_config.Rows.Insert(tbl_config.Rows.Count - 1, loadFields_AddTextBoxCell(tRowText, s_Name, s_Value, i_Columns))
                Case "CheckBox"
                    tbl_config.Rows.Insert(tbl_config.Rows.Count - 1, loadFields_AddCheckBoxCell(tRowText, s_Name, s_Value))
            End Select
        Next
    End Sub
    '--------------------------------------------------------------------------------
    Private Function loadFields_AddTextBoxCell(tRowText As String, fieldId As String, value As String, tBoxColumns As Integer) As HtmlControls.HtmlTableRow
        ' Builds a three-cell row: caption text, a spacer cell, then the input control.
        Dim tRow As New HtmlControls.HtmlTableRow
        Dim tCell As New HtmlControls.HtmlTableCell

        Dim tBox As New WebControls.TextBox

        tCell = New HtmlControls.HtmlTableCell
        tCell.InnerText = tRowText
        tRow.Cells.Add(tCell)

        tCell = New HtmlControls.HtmlTableCell
        tCell.InnerText = " "
        tRow.Cells.Add(tCell)

        tCell = New HtmlControls.HtmlTableCell
        With tBox
            .ID = _inputPrefix & fieldId
            .Text = value
            .Columns = tBoxColumns
            ' The match ignores case, so "Max_Count_Items" also gets the numeric filter class.
            If fieldId.ToLower.IndexOf("_count_") > -1 Then .CssClass = _inputFilterClass
        End With
        tCell.Controls.Add(tBox)
        tRow.Cells.Add(tCell)


        Return tRow
    End Function
    '--------------------------------------------------------------------------------
    Private Function loadFields_AddCheckBoxCell(tRowText As String, fieldId As String, value As String) As HtmlControls.HtmlTableRow
        Dim tRow As New HtmlControls.HtmlTableRow
        Dim tCell As New HtmlControls.HtmlTableCell

        Dim cBox As New WebControls.CheckBox

        tCell = New HtmlControls.HtmlTableCell
        tCell.InnerText = tRowText
        tRow.Cells.Add(tCell)

        tCell = New HtmlControls.HtmlTableCell
        tCell.InnerText = " "
        tRow.Cells.Add(tCell)

        tCell = New HtmlControls.HtmlTableCell
        With cBox
            .ID = _inputPrefix & fieldId
            ' Checked only for "1" or "true" in any case, so "TRUE" checks the box while "0",
            ' "yes" or an empty value leaves it unchecked.
            .Checked = (value > "" AndAlso (value = "1" Or value.ToLower = "true"))
        End With
        tCell.Controls.Add(cBox)
        tRow.Cells.Add(tCell)


        Return tRow
    End Function

    '#######################################################################################################################
    '#######################################################################################################################
    '######### VALUES
    '#######################################################################################################################
    '#######################################################################################################################
    '--------------------------------------------------------------------------------
    Private Sub LoadValues()
        ' When no configuration row exists, the fields and the hidden GUID stay empty, and the
        ' first save then creates a new GUID.
        Dim dr As DataRow = Queries2.Config.getConfiguration
        If dr Is Nothing = False Then
            hid_configGUID.Value = CType(dr("GUID"), String)
            tBox_AprTemplatePath.Text = CType(dr("AprTemplatePath"), String)
            tBox_DownloadContentType.Text = CType(dr("DownloadContentType"), String)
            tBox_DownloadFileName.Text = CType(dr("DownloadFileName"), String)

            cBox_UseCryptedParams.Checked = CType(dr("UseCryptedParams"), Boolean)
        End If

        If _isFallback Then
            ' Fallback settings come from the AutoprovLibs configuration rather than from the
            ' configuration row read above.
            Dim FBconfig As AutoprovLibs.v2.Structures.Config = AutoprovLibs.v2.Config.GetConfig(False, 0)
            cBox_autobackup.Checked = FBconfig.AutoBackup
            tBox_autobackup.Text = CStr(FBconfig.AutoBackupTimer)
        End If
    End Sub

    '#######################################################################################################################
    '#######################################################################################################################
    '######### EVENTS
    '#######################################################################################################################
    '#######################################################################################################################
    Protected Sub img_RemoveLogoBig_Click(sender As Object, e As System.Web.UI.ImageClickEventArgs) Handles img_RemoveLogoBig.Click
        ' Builds the physical image path by removing "../" and "~/" from the folder and switching
        ' to backslashes, e.g. "~/images/" becomes "images\", giving the application path plus
        ' "images\LogoBig.jpg".
        Dim folder, pathPhysical As String
        pathPhysical = Request.PhysicalApplicationPath
        folder = Consts.URLs.Images.FolderPath
        folder = Replace(folder, "../", "")
        folder = Replace(folder, "~/", "")
        folder = Replace(folder, "/", "\")

        Dim img As IO.FileInfo = New IO.FileInfo(pathPhysical & folder & "LogoBig.jpg")

        ' The logo setting is deleted whether or not the file exists; the confirmation appears
        ' only when a file was found and deleted.
        Queries2.Common.DELETE_FROM_TABLE("page_configuration.img_RemoveLogoBig_Click()", AutoprovConsts.dbTables.Settings, CStr(AutoprovConsts.Intern.SettingType.LOGO_BIG), "SettingType")
        If img.Exists Then
            img.Delete()
            DialogBox.ShowDialogBox(_a_fileDeleted, True, 3)
        End If
    End Sub

    '--------------------------------------------------------------------------------
    Protected Sub btn_save_Click(sender As Object, e As System.Web.UI.ImageClickEventArgs) Handles btn_save.Click
        Dim success As Boolean = False
        Dim guid, AprTemplatePath, DownloadContentType, DownloadFileName As String
        guid = hid_configGUID.Value
        ' A first save gets a new 32-character GUID, which is written to the hidden field only if
        ' Queries2.Config.Save succeeds.
        If guid = "" Then guid = HelpersObnorelPublic.Common.NewGUID(32)

        ' Values are read straight from the posted form by UniqueID, not from the control
        ' properties.
        AprTemplatePath = Request.Form(tBox_AprTemplatePath.UniqueID)
        DownloadContentType = Request.Form(tBox_DownloadContentType.UniqueID)
        DownloadFileName = Request.Form(tBox_DownloadFileName.UniqueID)

        Dim UseCryptedParams As Integer = 0
        ' Browsers post "on" for a checked checkbox and leave an unchecked one out of the form, so
        ' a missing value gives 0.
        If Request.Form(cBox_UseCryptedParams.UniqueID) = "on" Then UseCryptedParams = 1

        If Queries2.Config.Save(guid, AprTemplatePath, DownloadContentType, DownloadFileName, UseCryptedParams) Then
            hid_configGUID.Value = guid
            success = True
        End If

        '----------------------------------------------------------------------------------------------
        'autobackup
        If _isFallback Then
            Dim autobackup As Integer = CInt(IIf(Request.Form(cBox_autobackup.UniqueID) = "on", 1, 0))
            Dim autobackup_interval_sec As String = Request.Form(tBox_autobackup.UniqueID)
            ' A non-numeric or zero interval turns autobackup off: "abc" or "0" store (off, 0),
            ' while "300" keeps the checkbox state with 300.
            If IsNumeric(autobackup_interval_sec) = False OrElse CInt(autobackup_interval_sec) < 1 Then
                autobackup = 0
                autobackup_interval_sec = CStr(0)
            End If

            ' The lock serializes the read-modify-write of the shared fallback configuration
            ' across concurrent requests.
            Application.Lock()
            Dim FBconfig As AutoprovLibs.v2.Structures.Config = AutoprovLibs.v2.Config.GetConfig(True, 0)
            FBconfig.AppInit = False
            FBconfig.AutoBackup = (autobackup <> 0)
            FBconfig.AutoBackupTimer = CInt(autobackup_interval_sec)
            AutoprovLibs.v2.Config.SaveConfig(FBconfig)
            Application.UnLock()
        End If


        ' The logo upload runs whatever the save result was, and its own failures report through
        ' separate alerts.
        uploadLogos()

        ' Success and the dialog type reflect only Queries2.Config.Save; the autobackup and logo
        ' steps do not change them.
        DialogBox.ShowDialogBox(CType(IIf(success, _a_configSaved, _a_configNotSaved), String), success, CInt(IIf(success, DialogBox.Notification.Info, DialogBox.Notification.Exclamation)))
    End Sub

    '--------------------------------------------------------------------------------
    Private Sub uploadLogos()
        ' Only the first posted file is handled, since fileIndex stays 0.
        Dim uploadedFiles As HttpFileCollection = Request.Files

        If uploadedFiles.Count > 0 Then
            Dim userPostedFile As HttpPostedFile, fileIndex As Integer = 0
            Dim fileName, sFileExtension, filePath As String

            userPostedFile = uploadedFiles(fileIndex)

            fileName = IO.Path.GetFileName(userPostedFile.FileName)

            sFileExtension = IO.Path.GetExtension(fileName).ToLower
            ' The extension is checked again on the server; an empty file name gives an empty
            ' extension and also takes this exit with the alert.
            If sFileExtension <> ".jpg" Then
                HelpersObnorelPublic.Scripts.RegisterBlockHeader(String.Format("alert('{0}')", _a_uploadFile), "")
                Exit Sub
            End If


            ' The bytes are stored as the LOGO_BIG setting first, and the disk copy is written
            ' only if that save returns true.
            Dim bytes As Byte() = HelpersObnorelPublic.InOut.StreamToByteArray(userPostedFile.InputStream, userPostedFile.ContentLength)

            If Queries2.Settings.SaveSetting(AutoprovConsts.Intern.SettingType.LOGO_BIG, fileName, bytes) Then
                Dim folder As String
                filePath = Request.PhysicalApplicationPath
                folder = Consts.URLs.Images.FolderPath
                folder = Replace(folder, "../", "")
                folder = Replace(folder, "~/", "")
                folder = Replace(folder, "/", "\")
                Try
                    ' Writes to the same LogoBig.jpg path that img_RemoveLogoBig_Click deletes. A
                    ' write failure only registers an alert, and the stored setting is left in
                    ' place.
                    userPostedFile.SaveAs(filePath & folder & "LogoBig.jpg")
                Catch ex As Exception
                    HelpersObnorelPublic.Scripts.RegisterBlockHeader(String.Format("alert('{0}')", _a_cannotUploadFile), "")
                End Try
            End If
        End If
    End Sub

End Class
