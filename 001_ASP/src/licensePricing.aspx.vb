Imports Telerik.Web.UI
Imports HelpersObnorelTelerik.RadGrid
Imports AutoprovLibs.v2.Structures
Imports AutoprovConsts

Partial Class editor_licensing_licensePricing
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState
    ''' <summary>
    ''' Session state loaded by _initPage; every other member relies on it being set, and a missing
    ''' value or an agent without a GUID sends the user to the error page.
    ''' </summary>
    Protected vars As SessionVars

#Region "Page objects"

    ''' <summary>
    ''' Guards _initPage so it runs once per request, although both rGrid_Init and Page_Init call
    ''' it; the grid's Init fires before the page's, so whichever runs first loads rights and
    ''' labels.
    ''' </summary>
    Private _pageInitialized As Boolean = False
    Private _rAjaxManager As RadAjaxManager
    Private _rAjaxLoadPanel As RadAjaxLoadingPanel
    Private _rAjaxLoadPanelSmall As RadAjaxLoadingPanel

    'Rights for page
    Private _rightShow As Boolean = False
    ''' <summary>
    ''' Controls whether the grid shows its top command bar; without edit rights the bar is hidden.
    ''' </summary>
    Private _rightEdit As Boolean = False
    Private _license As HelpersAutoprov.XLicense.Lic
    Private _IsWwwWeltaVoSuperAdmin As Boolean = False

#End Region

#Region "RadGrid: definitions"

    'Columns 
    Private pGridCols As New List(Of HelpersObnorelTelerik.RadGrid.GridColumn)

    ''' <summary>
    ''' Used both as column unique names when the columns are built and as command names matched in
    ''' rGrid_ItemCommand.
    ''' </summary>
    Private Const pc_edit As String = "COMMAND_Edit"
    Private Const pc_delete As String = "COMMAND_Delete"

    ''' <summary>
    ''' Data field names of the pricing rows; pi_GUID is also the grid's data key that
    ''' rGrid_ItemCommand reads back.
    ''' </summary>
    Private Const pi_GUID As String = "GUID"
    Private Const pi_CustomerGUID As String = "CustomerGUID"
    Private Const pi_SchemeGUID As String = "SchemeGUID"
    Private Const pi_CalculationStart As String = "CalculationStart"
    Private Const pi_UnitPrice As String = "UnitPrice"

    ''' <summary>
    ''' Header texts filled by LoadLabels; they must be set before rGrid_Init builds the columns, or
    ''' the headers come out as Nothing.
    ''' </summary>
    Private ph_CalculationStart As String
    Private ph_UnitPrice As String

    ''' <summary>
    ''' Text for the delete column, passed to its column definition; pa_delete holds the question
    ''' text.
    ''' </summary>
    Private pt_delete As String
    Private pa_delete As String

#End Region

#Region "Page load"

    ''' <summary>
    ''' Loads session, license and rights, the labels and the client script, and finds the AJAX
    ''' objects on the master page; everything after the redirect assumes vars is set.
    ''' </summary>
    Private Sub _initPage()
        If Not _pageInitialized Then
            _pageInitialized = True

            vars = CType(Session("SessionVariables"), SessionVars)

            If vars Is Nothing OrElse vars.agent.GUID = "" Then
                Response.Redirect("../../editor/builder/error.aspx")
            End If

            _license = CType(Application("AppVarName_License"), HelpersAutoprov.XLicense.Lic)

            'Page rights
            With vars.agent
                ' Both rights also require the license's licensing module to be enabled, so a
                ' disabled module hides the page regardless of the agent's rights.
                _rightShow = _license.Licensing.Enabled And HelpersObnorelPublic.PageRights.HasRight(vars.agent, 135)
                _rightEdit = _license.Licensing.Enabled And HelpersObnorelPublic.PageRights.HasRight(vars.agent, 136)
                HelpersObnorelPublic.PageRights.HasPageRights(vars.agent, _rightShow, _rightEdit, "You are not allowed to see this page!")
                _IsWwwWeltaVoSuperAdmin = HelpersAutoprov.Common.IsMelvaRexSuperAdmin(_license.customerGUID, .AgentType)
            End With

            LoadLabels()
            LoadJS()

            ' The master page must contain controls with these IDs; LoadAjax uses them on every
            ' load.
            _rAjaxManager = CType(Master.FindControl("rAjaxManager"), RadAjaxManager)
            _rAjaxLoadPanel = CType(Master.FindControl("rAjaxLoadPanel"), RadAjaxLoadingPanel)
            _rAjaxLoadPanelSmall = CType(Master.FindControl("rAjaxLoadPanelSmall"), RadAjaxLoadingPanel)
        End If
    End Sub

    ''' <summary>
    ''' The scheme table is built here on every request, because it is created in code and is not
    ''' restored from view state.
    ''' </summary>
    Protected Sub Page_Init(sender As Object, e As EventArgs) Handles Me.Init
        _initPage()

        LodaSchemes()
    End Sub

    ''' <summary>
    ''' AJAX settings are added again on each request, after Init has found the manager.
    ''' </summary>
    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        LoadAjax()
    End Sub

    Private Sub LoadLabels()
        ph_CalculationStart = "Calculation start"
        ph_UnitPrice = "Unit price"
        pt_delete = "Delete"
        pa_delete = "Do you want to delete this pricing"
    End Sub

#End Region

#Region "Page: objects "

    ''' <summary>
    ''' Clicking btn_dummy refreshes the grid under the loading panel and also the scheme hidden
    ''' field; grid postbacks refresh only the grid.
    ''' </summary>
    Private Sub LoadAjax()
        _rAjaxManager.AjaxSettings.AddAjaxSetting(btn_dummy, rGrid, _rAjaxLoadPanel)
        _rAjaxManager.AjaxSettings.AddAjaxSetting(btn_dummy, hid_schemeGUID, Nothing)
        _rAjaxManager.AjaxSettings.AddAjaxSetting(rGrid, rGrid, _rAjaxLoadPanel)
    End Sub

    ''' <summary>
    ''' Builds one clickable row per scheme with customer and scheme descriptions; on a query error
    ''' the error text replaces the table.
    ''' </summary>
    Private Sub LodaSchemes()
        Dim _err As Exception = Nothing
        Dim schemes As List(Of LicenseCalculationScheme) = Queries2.Licensing.GetLicensePricingSchemes(_err)

        If _err Is Nothing Then
            Dim t As New System.Web.UI.WebControls.Table
            Dim tr As System.Web.UI.WebControls.TableRow

            'Add table
            Me.div_licenseSchemes.Controls.Add(t)

            'Columns
            For Each _row As LicenseCalculationScheme In schemes

                'Schemes
                HelpersObnorelPublic.HTML.AddTD(t, True, _row.CustomerDesc)
                HelpersObnorelPublic.HTML.AddTD(t, False, _row.SchemeDesc)

                'Attributes
                tr = t.Rows(t.Rows.Count - 1)
                ' The GUIDs go on the table's last row, which the code treats as the row just
                ' filled for this scheme; the click handler from LoadJS copies them into the
                ' hidden fields.
                tr.Attributes.Add("customerGUID", _row.CustomerGUID)
                tr.Attributes.Add("schemeGUID", _row.SchemeGUID)
            Next

        Else
            ' With no table, nothing can be clicked, so the pricing grid never gets a scheme.
            Me.div_licenseSchemes.InnerHtml = _err.Message
        End If
    End Sub

    ''' <summary>
    ''' Client script: a click on a scheme row stores its GUIDs in the hidden fields, fires
    ''' btn_dummy, shows the pricing area and moves the 'selected' class to that row.
    ''' </summary>
    Private Sub LoadJS()
        Dim script As New System.Text.StringBuilder
        With script
            Dim n As String = Environment.NewLine
            .Append(n & "$(function(){")

            ' Doubled braces are AppendFormat escapes: "{{" is written out as a single "{" in the
            ' script.
            .AppendFormat(n & "  $('#{0} > table tr').click(function(){{", Me.div_licenseSchemes.ClientID)
            .AppendFormat(n & "      $('#{0}').val($(this).attr('customerGUID'));", Me.hid_customerGUID.ClientID)
            .AppendFormat(n & "      $('#{0}').val($(this).attr('schemeGUID'));", Me.hid_schemeGUID.ClientID)

            ' The hidden fields are set first so the postback caused by this click already carries
            ' the new scheme GUID.
            .AppendFormat(n & "      $('#{0}').click();", Me.btn_dummy.ClientID)
            .AppendFormat(n & "      $('#{0}').show();", Me.div_licensePricing.ClientID)
            ' Removes the class from every element on the page that has it, not only from table
            ' rows.
            .Append(n & "            $('.selected').removeClass('selected');")
            .Append(n & "            $(this).addClass('selected');")
            .Append(n & "        });")

            .Append(n & "")

            .Append(n & "});")

            ' The script is registered under a fixed key, so the page adds it only once.
            HelpersObnorelPublic.Scripts.RegisterBlockHeader(.ToString, "js_editor_licensing_licensePricing")
        End With
    End Sub

#End Region

#Region "RadGrid: column init"

    ''' <summary>
    ''' Calls _initPage because the grid initializes before the page; the labels and _rightEdit used
    ''' below must already be set.
    ''' </summary>
    Protected Sub rGrid_Init(sender As Object, e As EventArgs) Handles rGrid.Init
        _initPage()

        With rGrid
            ' ----------------------------------------
            ' Init grid: style / paging / url
            ' ----------------------------------------
            HelpersObnorelTelerik.RadGrid.SetGeneralSettings(rGrid, True, "Default", 360, 0)

            ' ----------------------------------------
            ' Icon URLs
            ' ----------------------------------------
            HelpersObnorelTelerik.Style.RadGrid.SetStyle_Autoprov()
            HelpersObnorelTelerik.RadGrid.ImgFolder = Consts.URLs.Images.FolderPath
            HelpersObnorelTelerik.RadGrid.ImgURLEdit = "ico16_edit.png"
            HelpersObnorelTelerik.RadGrid.ImgURLUpdate = "ico16_update.png"
            HelpersObnorelTelerik.RadGrid.ImgURLCancel = "ico16_cancel.png"

            ' ----------------------------------------
            ' MasterTable
            ' ----------------------------------------
            With .MasterTableView
                ' Each row's pi_GUID is kept as a data key so rGrid_ItemCommand can get it from
                ' DataKeyValues by item index.
                .DataKeyNames = New String() {pi_GUID}

                ' ----------------------------------------
                ' Command items
                ' ----------------------------------------
                .CommandItemDisplay = IIf(_rightEdit, GridCommandItemDisplay.Top, GridCommandItemDisplay.None)
                ' Edit and insert happen inside the row itself, which rGrid_ItemDataBound handles
                ' through IsInEditMode.
                .EditMode = GridEditMode.InPlace
            End With

            'Columns
            With pGridCols
                ' The key columns are built with False and no header, unlike the displayed columns
                ' below.
                .Add(New HelpersObnorelTelerik.RadGrid.GridColumn(pi_GUID, False, "", 0, System.Web.UI.WebControls.HorizontalAlign.NotSet, System.Web.UI.WebControls.HorizontalAlign.NotSet))
                .Add(New HelpersObnorelTelerik.RadGrid.GridColumn(pi_CustomerGUID, False, "", 0, System.Web.UI.WebControls.HorizontalAlign.NotSet, System.Web.UI.WebControls.HorizontalAlign.NotSet))
                .Add(New HelpersObnorelTelerik.RadGrid.GridColumn(pi_SchemeGUID, False, "", 0, System.Web.UI.WebControls.HorizontalAlign.NotSet, System.Web.UI.WebControls.HorizontalAlign.NotSet))

                'Edit commands
                .Add(New HelpersObnorelTelerik.RadGrid.GridColumn(pc_edit, True, 1, Telerik.Web.UI.GridButtonColumnType.ImageButton, ""))

                'Columns editable
                .Add(New HelpersObnorelTelerik.RadGrid.GridColumn(pi_CalculationStart, True, ph_CalculationStart, 0, System.Web.UI.WebControls.HorizontalAlign.NotSet, System.Web.UI.WebControls.HorizontalAlign.NotSet))
                ' Header text comes from ph_UnitPrice, so LoadLabels must already have run.
                .Add(New HelpersObnorelTelerik.RadGrid.GridColumn(pi_UnitPrice, True, ph_UnitPrice, 0, System.Web.UI.WebControls.HorizontalAlign.NotSet, System.Web.UI.WebControls.HorizontalAlign.NotSet))

                'Delete command
                .Add(New HelpersObnorelTelerik.RadGrid.GridColumn(pc_delete, True, "", 1, Telerik.Web.UI.GridButtonColumnType.ImageButton, pt_delete, pa_delete, "ico16_delete.png"))
            End With

            ' ----------------------------------------
            ' Rendering RadGrid
            ' ----------------------------------------
            RenderTableView(rGrid.MasterTableView, pGridCols)
        End With
    End Sub

    ''' <summary>
    ''' The rows depend on the scheme GUID last written by the client script; btn_dummy_Click and
    ''' successful commands trigger this through Rebind.
    ''' </summary>
    Protected Sub rGrid_NeedDataSource(ByVal source As Object, ByVal e As GridNeedDataSourceEventArgs) Handles rGrid.NeedDataSource
        rGrid.DataSource = Queries2.Licensing.GetLicensePricing(Me.hid_schemeGUID.Value)
    End Sub

    'ColumnCreated
    Protected Sub rGrid_ColumnCreated(sender As Object, e As GridColumnCreatedEventArgs) Handles rGrid.ColumnCreated
        ' Applies the settings from pGridCols to each column the grid creates.
        RenderColumnCreated(pGridCols, e.OwnerTableView.Columns, True)
    End Sub

#End Region

#Region "RadGrid: item bounds"

    ''' <summary>
    ''' Edit rows get their input controls adjusted; normal rows get their date and price text
    ''' reformatted.
    ''' </summary>
    Protected Sub rGrid_ItemDataBound(sender As Object, e As GridItemEventArgs) Handles rGrid.ItemDataBound
        If TypeOf e.Item Is GridDataItem Then
            Dim item As GridDataItem = CType(e.Item, GridDataItem)

            If item.IsInEditMode Then
                Dim insertItem As GridEditableItem = item
                Dim editMan As GridEditManager = insertItem.EditManager

                ' The price box is narrowed to 6 characters and filtered to decimal input on the
                ' client.
                Dim tb As System.Web.UI.WebControls.TextBox = CType(editMan.GetColumnEditor(pi_UnitPrice), GridTextBoxColumnEditor).TextBoxControl
                With tb
                    .Columns = 4
                    .MaxLength = 6

                    'Format number
                    If item.ItemIndex > -1 Then
                        .Text = HelpersObnorelPublic.Formatting.FormatDouble(CDbl(.Text), 3)
                    End If

                    Helpers.Scripts.RegisterInputFilterAJAX(.ClientID, Helpers.Scripts.InputFilterType.DOUBLE)
                End With

                ' The date text box is hidden and a month-year picker takes its place;
                ' rGrid_ItemCommand reads the picker's posted value by its ID,
                ' pi_CalculationStart.
                tb = CType(editMan.GetColumnEditor(pi_CalculationStart), GridTextBoxColumnEditor).TextBoxControl
                Dim rDateExpire As RadMonthYearPicker
                With tb
                    .Visible = False

                    rDateExpire = New RadMonthYearPicker
                    .Parent.Controls.Add(rDateExpire)
                    With rDateExpire
                        .ID = pi_CalculationStart
                        .RegisterWithScriptManager = True 'set to true 
                        .Skin = "Default"
                        .DateInput.DisplayDateFormat = "MM/yyyy"
                        .DateInput.MinDate = New Date(2013, 1, 1)
                        ' Typing is disabled, so a month can only be chosen through the picker.
                        .DateInput.Enabled = False
                        .Width = System.Web.UI.WebControls.Unit.Pixel(120)
                    End With

                    'set value
                    If item.ItemIndex > -1 Then
                        Dim d As Date = CDate(.Text)
                        ' A stored date with a year of 1899 or earlier leaves the picker with no
                        ' selection.
                        If d.Year > 1899 Then
                            rDateExpire.SelectedDate = CDate(.Text)
                        End If
                    End If
                End With
            Else
                'Normal data
                item(pi_CalculationStart).Text = Format(CDate(item(pi_CalculationStart).Text), "MM/yyyy")
                ' Display format example: a start date of 1 March 2014 is shown as "03/2014", and
                ' the price is shown with 3 decimals.
                item(pi_UnitPrice).Text = HelpersObnorelPublic.Formatting.FormatDouble(CDbl(item(pi_UnitPrice).Text), 3)
            End If
        End If
    End Sub

#End Region

#Region "RadGrid: item command"

    ''' <summary>
    ''' Reads the row's key, runs the command, and rebinds the grid only if a save or delete
    ''' returned True.
    ''' </summary>
    Protected Sub rGrid_ItemCommand(sender As Object, e As GridCommandEventArgs) Handles rGrid.ItemCommand
        Dim _guid As String = ""
        Dim _updated As Boolean = False

        'get UID value
        If e.Item IsNot Nothing Then
            If e.Item.ItemIndex > -1 Then
                ' Only real rows have an index above -1; for the insert row and the command bar,
                ' _guid stays "", and that value is passed on to SaveLicensePricing.
                _guid = CStr(CType(e.Item.OwnerTableView.DataKeyValues(e.Item.ItemIndex), Hashtable)(pi_GUID))
            End If
        End If

        Select Case e.CommandName
            Case RadGrid.InitInsertCommandName
                ' Clears any open edit row so editing and inserting do not happen at the same
                ' time.
                e.Item.OwnerTableView.OwnerGrid.EditIndexes.Clear()

            Case pc_edit
                ' Leaves insert mode when a row is opened for editing.
                e.Item.OwnerTableView.IsItemInserted = False

            Case "PerformInsert", "Update"
                Dim _hdt1 As New Hashtable
                ' This default start date is kept if the posted month cannot be read.
                Dim _dtStart As Date = New Date(2000, 1, 1)
                Dim _price As Double

                e.Item.OwnerTableView.ExtractValuesFromItem(_hdt1, CType(e.Item, GridEditableItem))

                Try
                    Dim syncedCalendar As New Telerik.Web.UI.RadCalendar()
                    ' The posted picker value is looked up by the item's UniqueID plus
                    ' "$CalculationStart"; any failure here is ignored and the default stays.
                    syncedCalendar.SelectedDate = CDate(Request.Form(e.Item.UniqueID & "$CalculationStart"))
                    _dtStart = syncedCalendar.SelectedDate
                    ' Sets the date to the first day of its month, e.g. 15 March 2014 becomes 1
                    ' March 2014.
                    _dtStart = New Date(_dtStart.Year, _dtStart.Month, 1)
                Catch ex As Exception
                End Try

                ' The price comes from the values taken out of the edit row; the start date comes
                ' from the picker instead.
                _price = HelpersObnorelPublic.Common.StringToDouble(CStr(_hdt1(pi_UnitPrice)))
                _updated = Queries2.Licensing.SaveLicensePricing(_guid, Me.hid_customerGUID.Value, Me.hid_schemeGUID.Value, "", _dtStart, _price)

            Case pc_delete
                ' Deletes the price row whose pi_GUID matches the row's data key.
                _updated = Queries2.Common.DELETE_FROM_TABLE("", dbTables.LicensePrice, _guid, pi_GUID)

        End Select


        ' A failed save or delete leaves the grid as it was, without a rebind.
        If _updated Then
            'Rebind grid
            CType(e.Item.OwnerTableView.OwnerGrid, RadGrid).Rebind()
        End If
    End Sub
#End Region

#Region "Rebind"
    ''' <summary>
    ''' Fired by the client script after a scheme row is clicked; the rebind reloads the grid for
    ''' the new hidden scheme GUID.
    ''' </summary>
    Protected Sub btn_dummy_Click(sender As Object, e As EventArgs) Handles btn_dummy.Click
        rGrid.Rebind()
    End Sub
#End Region

End Class
