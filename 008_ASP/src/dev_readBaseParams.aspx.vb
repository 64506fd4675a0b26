' Builds an editor page for one autoprovisioning scheme's default parameters and saves the edited
' set back. Page_Init first loads the scheme's stored parameters and skip list. It then reads the
' layout from base_params.xml and expands the account-management group into one tab per account
' index. Finally it renders one tab per group, where each parameter row has an input, an info
' icon, its short name and a row of skip-list choices. pBaseParams and pDBPhoneParams are the
' shared state: they must be filled before LoadParams runs, and btn_save_Click walks them again to
' read the posted fields by the same IDs. The script from LoadJS keeps the disabled state, the
' custom-login checkboxes and the codec order in step with what the save handler expects.
Imports System.IO
Imports System.Xml
Imports System.Text
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Partial Class dev_readBaseParams
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Layout read from base_params.xml: radio-box columns, lists for drop-downs and parameter
    ''' groups, with the account group already expanded per index. It is filled in Page_Init and
    ''' walked again by btn_save_Click, so the click handler sees the same groups and IDs the page
    ''' rendered.
    ''' </summary>
    Private pBaseParams As BaseParams

    ''' <summary>
    ''' Parameters and skip list stored for pSchemeGUID. They give each field its current value and
    ''' each row its preselected skip choice, matched by the indexed parameter name.
    ''' </summary>
    Private pDBPhoneParams As AutoprovLibs.v2.libParams
    ''' <summary>
    ''' Zero-based index of the last account tab, 0 to 9 after GetDbParams clamps it; ReadBaseParams
    ''' creates tabs 0 through this value.
    ''' </summary>
    Private pMaxProxies As Integer = 0

    ''' <summary>
    ''' Localized header labels, filled by LoadLabels before any table is built.
    ''' </summary>
    Private pt_useThisValue As String
    Private pt_skipList_Always As String
    Private pt_skipList_DontUseIfExists As String
    Private pt_skipList_UseIfDoesNotExists As String
    Private pt_skipList_PhoneValue As String
    Private pt_skipList_DefaultValue As String
    Private pt_info As String


    ''' <summary>
    ''' Scheme whose stored parameters are loaded and under which the edited set is saved.
    ''' </summary>
    Private Const pSchemeGUID As String = "06b9e12f91ca497daa7f6c241aea60ea"
    ''' <summary>
    ''' Key of the saved parameter record; it is copied to a hidden field on init and again after a
    ''' successful save.
    ''' </summary>
    Private Const pParamsGUID As String = "056e9262a2004dacb8516d098fa07380"

    ''' <summary>
    ''' Marks every skip-list cell. The click handler in LoadJS binds to inputs inside cells with
    ''' this class and reaches the row's label and input cells from there.
    ''' </summary>
    Private Const pCssTdSkipList As String = "td_skiplist"

    ''' <summary>
    ''' Prefixes for control IDs and radio group names, each followed by GroupId and the parameter
    ''' name with backslashes turned into underscores. The script tests IDs with indexOf, so a
    ''' prefix is found anywhere in the ID; btn_save_Click rebuilds the group and checkbox names to
    ''' read the posted choice.
    ''' </summary>
    Private Const pRadioSkipListGroupPrefix As String = "skiplistgroup_"
    Private Const pRadioSkipList_ALWAYS As String = "rad_skiplist_always_"
    Private Const pRadioSkipList_NOTEXISTS As String = "rad_skiplist_notexists_"
    Private Const pRadioSkipList_EXISTS As String = "rad_skiplist_exists_"
    Private Const pRadioSkipList_PHONEVALUE As String = "rad_skiplist_phonevalue_"
    Private Const pRadioSkipList_DEFAULTVALUE As String = "rad_skiplist_defaut_"
    Private Const pCheckboxSkipList As String = "cbox_skiplist_"
    ''' <summary>
    ''' Classes put on the custom-login checkboxes so the script in LoadJS can uncheck one set when
    ''' the fetch-URL checkbox is clicked.
    ''' </summary>
    Private Const pCssCustomLoginCheck As String = "custom_login_check"
    Private Const pCssCustomLoginUncheck As String = "custom_login_uncheck"
    Private Const pCssCheckCustomLoginUseAutoProvFetchURL As String = "check_custom_login_use_autoprov_fetch_url"

    ''' <summary>
    ''' Parameters the fetch-URL script unchecks when that checkbox is checked; in that case
    ''' btn_save_Click zeroes the same names plus RequireUsername.
    ''' </summary>
    Private pCustomLoginUncheckIDs As String() = {"\Accounts\CustomLogin\RequireDisplayname",
                                                         "\Accounts\CustomLogin\RequirePassword", "\Accounts\CustomLogin\RequireAuthUsername",
                                                         "\Accounts\CustomLogin\chkRememberDisplaynameVisible",
                                                         "\Accounts\CustomLogin\chkRememberUsernameVisible",
                                                         "\Accounts\CustomLogin\chkRememberPasswordVisible",
                                                         "\Accounts\CustomLogin\chkRememberAuthUsernameVisible"}

    ''' <summary>
    ''' Parameters the script unchecks when the fetch-URL checkbox is cleared; btn_save_Click zeroes
    ''' the same four names in that case.
    ''' </summary>
    Private pCustomLoginCheckIDs As String() = {"\Accounts\CustomLogin\RequireIntUsername", "\Accounts\CustomLogin\RequireIntPassword",
                                                "\Accounts\CustomLogin\chkRememberIntUsernameVisible", "\Accounts\CustomLogin\chkRememberIntPasswordVisible"}

    ''' <summary>
    ''' Builds the whole control tree in Init on every request, postbacks included, so the dynamic
    ''' inputs exist again and pBaseParams is filled before btn_save_Click runs. GetDbParams must
    ''' come before ReadBaseParams, which needs pMaxProxies, and both must come before LoadParams.
    ''' </summary>
    Protected Sub Page_Init(sender As Object, e As EventArgs) Handles Me.Init
        ' jQuery, the row drag-and-drop plugin and Kendo are needed by the script LoadJS emits.
        HelpersObnorelPublic.Scripts.RegisterFileHeader(Page, "~/js/jquery.js", False)
        HelpersObnorelPublic.Scripts.RegisterFileHeader(Page, "~/js/jquery.tablednd.js", False)
        HelpersObnorelPublic.Scripts.RegisterFileHeader(Page, "~/js/tablednd.js", False)
        HelpersObnorelPublic.Scripts.RegisterFileHeader(Page, "~/js/kendo.all.min.js", False)
        HelpersObnorelPublic.Styles.RegisterStyleFile(Page, Replace(Consts.URLs.CSS.kendoCommon, "../../", "../"), False)
        HelpersObnorelPublic.Styles.RegisterStyleFile(Page, Replace(Consts.URLs.CSS.kendoSilver, "../../", "../"), False)
        HelpersObnorelPublic.Notification.DialogBox.InitDialogBox()

        hid_SchemeGUID.Value = pSchemeGUID
        hid_ParamsGUID.Value = pParamsGUID

        LoadLabels()

        GetDbParams()
        ReadBaseParams()
        LoadParams()

        LoadJS()
    End Sub

    Private Sub LoadLabels()
        ' Reads entries 1 through 7 of one resource category by index, with an empty key; each
        ' index feeds one label field below.
        Dim rm As System.Resources.ResourceManager = HelpersObnorelPublic.Resources.GetResourceManager(1031)
        Dim resCat As String = "editor_builder_phone_params_paramsEditorGroup"
        Dim resKey As String = ""

        pt_useThisValue = HelpersObnorelPublic.Resources.GetString(rm, resCat, resKey, 1, True)
        pt_skipList_Always = HelpersObnorelPublic.Resources.GetString(rm, resCat, resKey, 2, True)
        pt_skipList_DontUseIfExists = HelpersObnorelPublic.Resources.GetString(rm, resCat, resKey, 3, True)
        pt_skipList_UseIfDoesNotExists = HelpersObnorelPublic.Resources.GetString(rm, resCat, resKey, 4, True)
        pt_skipList_PhoneValue = HelpersObnorelPublic.Resources.GetString(rm, resCat, resKey, 5, True)
        pt_skipList_DefaultValue = HelpersObnorelPublic.Resources.GetString(rm, resCat, resKey, 6, True)
        pt_info = HelpersObnorelPublic.Resources.GetString(rm, resCat, resKey, 7, True)
    End Sub

    Private Sub GetDbParams()
        ' Loads the scheme's stored parameters and skip list; the rest of the page reads both from
        ' pDBPhoneParams.
        pDBPhoneParams = AutoprovLibs.v2.libParams.GetParams(pSchemeGUID)
        ' An absent or non-numeric MaxProxies leaves pMaxProxies at 0, because TryParse writes 0
        ' on failure; the clamp below then raises it to 1.
        Integer.TryParse(AutoprovLibs.v2.libParams.GetParamValue(pDBPhoneParams.AprParams, "\System\MaxProxies"), pMaxProxies)
        pMaxProxies = Math.Max(pMaxProxies, 1)
        pMaxProxies = Math.Min(pMaxProxies, 10)

        ' Turns the count into the last zero-based index. A stored 3 gives 2, so tabs 0, 1 and 2
        ' are built; after the clamp the result always lies between 0 and 9.
        pMaxProxies -= 1
    End Sub

    Private Sub ReadBaseParams()
        ' Reads the layout file from the app data folder and deserializes it with the root element
        ' xwcg.
        Dim strPath As String = IO.Path.Combine(Consts.ConfigManager.APP_DATA_FOLDER, "base_params.xml")
        Dim sException As Exception = Nothing
        Dim strXml As String = HelpersObnorelPublic.InOut.ReadTextData(strPath, sException)
        pBaseParams = HelpersObnorelPublic.Data.XMLtoGeneric(Of BaseParams)(strXml, "xwcg", sException)

        ' The XML carries types as text. TryParse turns them into enums and leaves the enum's zero
        ' value when the text does not parse.
        For Each rb As BaseParams.xwcg_baseparams_radiobox In pBaseParams.Params.RadioBoxes
            [Enum].TryParse(rb.tempType, rb.Type)
        Next

        For Each grp As BaseParams.xwcg_group In pBaseParams.Params.Groups
            For Each param As BaseParams.xwcg_group.xwcg_param In grp.Params
                ' Each parameter's Value is name=value: "\System\MaxProxies=2" gives ParamName
                ' "\System\MaxProxies" and ParamValue "2". Without "=" ParamValue is not assigned,
                ' and text after a second "=" is dropped.
                Dim paramValues As String() = Split(param.Value, "=")
                param.ParamName = paramValues(0)
                If paramValues.Length > 1 Then param.ParamValue = paramValues(1)
                [Enum].TryParse(param.tempType, param.Type)
                [Enum].TryParse(param.tempDataType, param.DataType)
            Next
        Next

        'Find account managment grp and fill repaters for account index.
        'For n accouts lets make n groups
        For Each grpClone As BaseParams.xwcg_group In pBaseParams.Params.Groups.FindAll(Function(x) Not x.GroupId = "AccountManagment")
            ' Every group other than the account template gets a fresh 16-character ID on each
            ' request; this filter compares GroupId case-sensitively, unlike the Find below.
            grpClone.ID = HelpersObnorelPublic.Common.NewGUID(16)
        Next

        ' The template account group is removed and replaced by copies appended at the end of
        ' Groups, so the account tabs follow all other tabs. With pMaxProxies 2 and label L, the
        ' copies are AccountManagment_0 to AccountManagment_2, labelled L0 to L2.
        Dim grpAccount As BaseParams.xwcg_group = pBaseParams.Params.Groups.Find(Function(x) HelpersObnorelPublic.Common.StringsEqual(x.GroupId, "AccountManagment"))
        Dim GrpID As String

        If grpAccount IsNot Nothing Then
            pBaseParams.Params.Groups.Remove(grpAccount)

            GrpID = grpAccount.GroupId
            Dim GrpLabel As String = grpAccount.GroupLabel
            For n As Integer = 0 To pMaxProxies
                ' GroupId feeds every control ID in LoadGroupParams and btn_save_Click, so the _n
                ' suffix keeps each copy's fields apart. AccountManagmentIndex drives the rewrite
                ' of names to \Accounts\Account_n.
                Dim x As BaseParams.xwcg_group = DirectCast(grpAccount.Clone, BaseParams.xwcg_group)
                x.GroupId = String.Format("{0}_{1}", GrpID, n)
                x.GroupLabel = String.Format("{0}{1}", GrpLabel, n)
                x.IsAccountManagment = True
                x.AccountManagmentIndex = n
                pBaseParams.Params.Groups.Add(x)
            Next
        End If
    End Sub

    Private Sub LoadParams()
        ' Clearing first matters because btn_save_Click calls this again after a save. The list is
        ' added back as the first child because the Kendo tab strip pairs its li items, in order,
        ' with the div each group appends after it.
        ul_params.Controls.Clear()
        div_tabstrip_params.Controls.Clear()
        div_tabstrip_params.Controls.Add(ul_params)

        For Each ParamGroup As BaseParams.xwcg_group In pBaseParams.Params.Groups
            LoadGroupParams(ParamGroup)
        Next
    End Sub

    ''' <summary>
    ''' Adds one tab title and one table for a group. Each parameter row holds, in this order, the
    ''' label cell, the input cell, an info icon, the short name and the skip-list cells; the
    ''' disable logic below and the script in LoadJS both rely on the label being cell 0 and the
    ''' input being cell 1.
    ''' </summary>
    Private Sub LoadGroupParams(paramGroup As BaseParams.xwcg_group)
        With ul_params.Controls
            Dim li As New HtmlGenericControl("li")
            li.InnerHtml = paramGroup.GroupLabel
            .Add(li)
        End With

        Dim div As New HtmlGenericControl("div")
        div_tabstrip_params.Controls.Add(div)

        Dim tbl As New WebControls.Table
        div.Controls.Add(tbl)

        ' Only enabled radio boxes become columns, and every row must add exactly that many skip
        ' cells, or spanning fillers, to stay aligned with this header.
        Dim lstRadioBoxes As List(Of BaseParams.xwcg_baseparams_radiobox) = pBaseParams.Params.RadioBoxes.FindAll(Function(x) x.Enabled)
        Dim thr As New WebControls.TableHeaderRow
        tbl.Controls.Add(thr)

        With thr.Controls
            ' Spans the four leading cells of each parameter row: label, input, info icon and
            ' short name.
            .Add(New WebControls.TableHeaderCell With {.ColumnSpan = 4, .Text = pt_useThisValue})
        End With

        Dim tempLabel As String
        ' Adds one header per enabled radio box, in the order the XML lists them; a type outside
        ' the five known ones gets an empty header.
        For Each radioBox As BaseParams.xwcg_baseparams_radiobox In lstRadioBoxes
            tempLabel = ""
            Select Case radioBox.Type
                Case BaseParams.Enums.xwcg_baseparams_radiobox_type.Always
                    tempLabel = pt_skipList_Always
                Case BaseParams.Enums.xwcg_baseparams_radiobox_type.DontUseIfExists
                    tempLabel = pt_skipList_DontUseIfExists
                Case BaseParams.Enums.xwcg_baseparams_radiobox_type.UseIfDoesNotExists
                    tempLabel = pt_skipList_UseIfDoesNotExists
                Case BaseParams.Enums.xwcg_baseparams_radiobox_type.PhoneValue
                    tempLabel = pt_skipList_PhoneValue
                Case BaseParams.Enums.xwcg_baseparams_radiobox_type.DefaultValue
                    tempLabel = pt_skipList_DefaultValue
            End Select

            With thr.Controls
                .Add(New WebControls.TableHeaderCell With {.Text = tempLabel})
            End With
        Next

        Dim td As WebControls.TableCell
        Dim tr As WebControls.TableRow

        For Each param As BaseParams.xwcg_group.xwcg_param In paramGroup.Params
            tr = New WebControls.TableRow()
            td = Nothing
            tbl.Controls.Add(tr)

            ' Types from EmptySeparatorRow upward are layout rows with no input: a blank row, a
            ' ruled row, or a text heading taken from param.Value, all in one cell spanning the
            ' row.
            If param.Type >= BaseParams.Enums.xwcg_param_type.EmptySeparatorRow Then
                td = New WebControls.TableCell With {.Text = "&nbsp;"}
                tr.Controls.Add(td)
                td.ColumnSpan = 5 + lstRadioBoxes.Count

                Select Case param.Type
                    Case BaseParams.Enums.xwcg_param_type.EmptySeparatorRow
                    Case BaseParams.Enums.xwcg_param_type.LineSeparatorRow
                        td.CssClass = "td_lineseparator"
                    Case BaseParams.Enums.xwcg_param_type.TextSeperator
                        td.Text = param.Value
                End Select
            Else
                Dim ph As String = param.ParamName
                ' id uses the unindexed name for the control, while ph gets the indexed one for
                ' stored-parameter lookups. In group AccountManagment_1,
                ' "\Accounts\Account\Username" keeps id "_Accounts_Account_Username" while ph
                ' becomes "\Accounts\Account_1\Username"; the rewrite ignores case.
                Dim id As String = Replace(ph, "\", "_")

                If paramGroup.IsAccountManagment Then
                    ph = Replace(ph, "\Accounts\Account", "\Accounts\Account_" & CStr(paramGroup.AccountManagmentIndex), , , CompareMethod.Text)
                End If

                Dim phValue As String = param.ParamValue
                Dim existsParam As Boolean = False

                ' A stored value overrides the XML default, and existsParam records whether one
                ' was found; it drives the PhoneValue radio and the DisableRadio 1 checkbox.
                Dim dbParam As AutoprovLibs.v2.libParams.AprParam = pDBPhoneParams.AprParams.Find(Function(x) HelpersObnorelPublic.Common.StringsEqual(x.Name, ph))
                If dbParam IsNot Nothing Then
                    existsParam = True
                    phValue = dbParam.Value
                End If

                ' A multi-line box shows the stored value when there is one and the XML CDATA
                ' otherwise. "::" becomes a line break because btn_save_Click stores line breaks
                ' as "::".
                Dim pValue As String = IIf(param.Type = BaseParams.Enums.xwcg_param_type.TextArea And existsParam, phValue, param.CDATA)
                pValue = Replace(pValue, "::", Environment.NewLine)

                ' With no skip entry, sValue stays at the enum's zero value, which the Always
                ' radio treats as selected.
                Dim sValue As HelpersAutoprov.Enums.SkipListValue = Nothing
                Dim skParam As AutoprovLibs.v2.libParams.AprSkip = pDBPhoneParams.AprSkipList.Find(Function(x) HelpersObnorelPublic.Common.StringsEqual(x.Name, ph))
                If skParam IsNot Nothing Then sValue = skParam.ValueType

                td = New WebControls.TableCell
                tr.Controls.Add(td)

                With td.Controls
                    .Add(New WebControls.Literal With {.Text = param.Label})
                End With

                ' Group ID plus the underscored name. btn_save_Click rebuilds exactly this string
                ' to read the posted value, so both must change together.
                Dim gpID As String = String.Format("{0}{1}", paramGroup.GroupId, id)

                Select Case param.Type
                    Case BaseParams.Enums.xwcg_param_type.TextBox
                        td = New WebControls.TableCell
                        tr.Controls.Add(td)
                        With td.Controls
                            ' A Width of 0 falls back to 60 columns.
                            .Add(New WebControls.TextBox With {.ID = gpID, .Text = phValue, .Columns = IIf(param.Width = 0, 60, param.Width), .MaxLength = param.MaxLength})
                        End With
                    Case BaseParams.Enums.xwcg_param_type.Password
                        td = New WebControls.TableCell
                        tr.Controls.Add(td)
                        With td.Controls
                            ' ASP.NET does not render Text for a password box, so the field posts
                            ' empty unless the user types; btn_save_Click then keeps the stored
                            ' value.
                            .Add(New WebControls.TextBox With {.ID = gpID, .Text = phValue, .Columns = IIf(param.Width = 0, 60, param.Width), .TextMode = WebControls.TextBoxMode.Password})
                        End With
                    Case BaseParams.Enums.xwcg_param_type.TextArea
                        td = New WebControls.TableCell
                        tr.Controls.Add(td)
                        With td.Controls
                            .Add(New WebControls.TextBox With {.ID = gpID, .Text = pValue, .Columns = param.Width, .TextMode = WebControls.TextBoxMode.MultiLine, .Rows = param.Height, .MaxLength = param.MaxLength})
                        End With
                    Case BaseParams.Enums.xwcg_param_type.CheckBox
                        td = New WebControls.TableCell
                        tr.Controls.Add(td)
                        With td.Controls
                            ' Checked for a stored "1" or "true"; any other value leaves it
                            ' unchecked.
                            .Add(New HtmlControls.HtmlInputCheckBox With {.ID = gpID, .Checked = (phValue = "1" Or HelpersObnorelPublic.Common.StringsEqual(phValue, "true"))})
                        End With
                    Case BaseParams.Enums.xwcg_param_type.DropDownList
                        ' Items come from the named list in the XML; with no such list the
                        ' drop-down stays empty and nothing is selected.
                        Dim ddl As WebControls.DropDownList = New WebControls.DropDownList With {.ID = gpID}
                        td = New WebControls.TableCell
                        tr.Controls.Add(td)
                        td.Controls.Add(ddl)

                        Dim list As BaseParams.xwcg_list = pBaseParams.Lists.Find(Function(x) x.Name = param.XWCGList)
                        If list IsNot Nothing Then
                            For Each li As BaseParams.xwcg_list.xwcg_list_item In list.ListItems
                                ddl.Items.Add(New WebControls.ListItem(li.Text, li.Value))
                            Next
                            HelpersObnorelPublic.Controls.SetSelectedItem(ddl, phValue)
                        End If
                End Select

                td = New WebControls.TableCell
                tr.Controls.Add(td)

                With td.Controls
                    ' The tooltip shows the raw name=value text from the XML.
                    .Add(New WebControls.Image With {.ToolTip = param.Value, .ImageUrl = Replace(Consts.URLs.Images.Icons.x16.info, "../../", "../")})
                End With

                td = New WebControls.TableCell
                tr.Controls.Add(td)

                With td.Controls
                    ' Shows the last path segment in brackets: "\Accounts\Account_1\Username"
                    ' gives "[Username]", and a name without a backslash is shown whole.
                    .Add(New WebControls.Literal With {.Text = String.Format("[{0}]", IIf(ph > "" AndAlso ph.IndexOf("\") > -1, ph.Substring(ph.LastIndexOf("\") + 1), ph))})
                End With

                Dim thisParamDisabled As Boolean = False
                If param.DisableRadio = 1 Then 'Un checkbox, unchecked means not used

                    ' Starts checked when the parameter is stored; the filler spans the remaining
                    ' Count - 1 radio columns so the row stays aligned.
                    Dim chkboxSkipList As New WebControls.CheckBox With {.ID = String.Format("{0}{1}{2}", pCheckboxSkipList, paramGroup.GroupId, id), .Checked = existsParam}
                    td = New WebControls.TableCell With {.HorizontalAlign = HorizontalAlign.Center, .CssClass = pCssTdSkipList}
                    td.Controls.Add(chkboxSkipList)
                    tr.Controls.Add(td)
                    tr.Controls.Add(New WebControls.TableCell With {.ColumnSpan = lstRadioBoxes.Count - 1})
                    thisParamDisabled = Not chkboxSkipList.Checked
                ElseIf param.DisableRadio = 2 Then 'Never
                    ' No choice is shown; btn_save_Click always stores these parameters as NEVER
                    ' with the posted value.
                    tr.Controls.Add(New WebControls.TableCell With {.ColumnSpan = lstRadioBoxes.Count})
                Else
                    ' All radios of one parameter share this group name, so the browser posts only
                    ' the selected one under it, and btn_save_Click reads the choice by the same
                    ' name.
                    Dim radGroupName As String = String.Format("{0}{1}{2}", pRadioSkipListGroupPrefix, paramGroup.GroupId, id)
                    For Each rb As BaseParams.xwcg_baseparams_radiobox In lstRadioBoxes
                        Dim radId As String = ""
                        Dim radChk As Boolean = False
                        Select Case rb.Type
                            Case BaseParams.Enums.xwcg_baseparams_radiobox_type.Always
                                radId = String.Format("{0}{1}{2}", pRadioSkipList_ALWAYS, paramGroup.GroupId, id)
                                ' Always is also checked when there is no skip entry, which makes
                                ' it the default choice.
                                radChk = (sValue = Nothing Or sValue = HelpersAutoprov.Enums.SkipListValue.AlwaysValue)
                            Case BaseParams.Enums.xwcg_baseparams_radiobox_type.DontUseIfExists
                                radId = String.Format("{0}{1}{2}", pRadioSkipList_NOTEXISTS, paramGroup.GroupId, id)
                                radChk = (sValue = HelpersAutoprov.Enums.SkipListValue.NotIfExists)
                            Case BaseParams.Enums.xwcg_baseparams_radiobox_type.UseIfDoesNotExists
                                radId = String.Format("{0}{1}{2}", pRadioSkipList_EXISTS, paramGroup.GroupId, id)
                                radChk = (sValue = HelpersAutoprov.Enums.SkipListValue.OnlyIfExists)
                            Case BaseParams.Enums.xwcg_baseparams_radiobox_type.PhoneValue
                                radId = String.Format("{0}{1}{2}", pRadioSkipList_PHONEVALUE, paramGroup.GroupId, id)
                                ' PhoneValue is checked when the parameter is not stored, and,
                                ' like DefaultValue, it disables the input.
                                radChk = Not existsParam
                                thisParamDisabled = thisParamDisabled Or radChk
                            Case BaseParams.Enums.xwcg_baseparams_radiobox_type.DefaultValue
                                radId = String.Format("{0}{1}{2}", pRadioSkipList_DEFAULTVALUE, paramGroup.GroupId, id)
                                radChk = (sValue = HelpersAutoprov.Enums.SkipListValue.DefaultValue)
                                thisParamDisabled = thisParamDisabled Or radChk
                        End Select

                        Dim rbSkipList As New WebControls.RadioButton With {.ID = radId, .GroupName = radGroupName, .Checked = radChk}
                        ' The posted value is the type name in capitals, such as "PHONEVALUE".
                        ' btn_save_Click parses it back ignoring case, so renaming an enum member
                        ' changes what is posted and saved.
                        rbSkipList.Attributes("value") = [Enum].GetName(GetType(BaseParams.Enums.xwcg_baseparams_radiobox_type), rb.Type).ToUpper()

                        td = New WebControls.TableCell With {.HorizontalAlign = HorizontalAlign.Center, .CssClass = pCssTdSkipList}
                        tr.Controls.Add(td)
                        td.Controls.Add(rbSkipList)
                    Next
                End If

                ' For the five input types, cell 1 holds the input; for any other type it is the
                ' info cell and ctrl is the icon. Disabled inputs are not posted by the browser,
                ' and btn_save_Click never reads the posted value when PhoneValue or DefaultValue
                ' is chosen or the checkbox is cleared.
                Dim ctrl As Object = tr.Cells(1).Controls(0)
                If thisParamDisabled Then
                    tr.Cells(0).CssClass = "lbl_disabled"
                    ' TextBox and DropDownList take the WebControl branch; HtmlInputCheckBox takes
                    ' the HtmlControl branch.
                    If TypeOf ctrl Is WebControls.WebControl Then
                        Dim ctrl_WC As WebControls.WebControl = DirectCast(ctrl, WebControls.WebControl)
                        ctrl_WC.Attributes.Add("disabled", "disabled")
                        ctrl_WC.CssClass = "tbox_disabled"
                    ElseIf TypeOf ctrl Is HtmlControls.HtmlControl Then
                        Dim ctrl_HT As HtmlControls.HtmlControl = DirectCast(ctrl, HtmlControls.HtmlControl)
                        ctrl_HT.Attributes.Add("disabled", "disabled")
                    End If
                End If

                ' The match uses the unindexed XML name, so these rules apply in every account
                ' tab; the codec lists come from the group itself.
                If HelpersObnorelPublic.Common.StringsEqual(param.ParamName, "\Accounts\Account\AudioCodecRank") Then
                    DrawCodecs(paramGroup.AudioCodecs, phValue, ctrl)
                ElseIf HelpersObnorelPublic.Common.StringsEqual(param.ParamName, "\Accounts\Account\VideoCodecRank") Then
                    DrawCodecs(paramGroup.VideoCodecs, phValue, ctrl)
                ElseIf HelpersObnorelPublic.Common.StringsEqual(param.ParamName, "\Accounts\CustomLogin\UseAutoProvFetchURL") Then
                    ' These casts need the input to be an HtmlControl, as the CheckBox type
                    ' renders; the classes let the script in LoadJS find the fetch-URL checkbox
                    ' and the two dependent sets.
                    DirectCast(ctrl, HtmlControls.HtmlControl).Attributes.Add("class", pCssCheckCustomLoginUseAutoProvFetchURL)
                ElseIf pCustomLoginUncheckIDs.Contains(param.ParamName, StringComparer.InvariantCultureIgnoreCase) Then
                    DirectCast(ctrl, HtmlControls.HtmlControl).Attributes.Add("class", pCssCustomLoginUncheck)
                ElseIf pCustomLoginCheckIDs.Contains(param.ParamName, StringComparer.InvariantCultureIgnoreCase) Then
                    DirectCast(ctrl, HtmlControls.HtmlControl).Attributes.Add("class", pCssCustomLoginCheck)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Adds a reorderable codec table beside a codec-rank text box; setCodecs in LoadJS writes the
    ''' order back into the box. Only the group's enabled codecs are listed, sorted by Position.
    ''' Each checkbox takes its state from the stored value when the codec appears there, and
    ''' otherwise from the group's Enabled flag, which is true for every codec left after the
    ''' filter.
    ''' </summary>
    Private Sub DrawCodecs(xwcgCodecs As List(Of BaseParams.xwcg_group.xwcg_codec), paramValue As String, tboxControl As Control)
        If Not TypeOf tboxControl Is WebControls.TextBox Then Exit Sub

        Dim phonCodecs As New List(Of tempCodec)
        Dim intCodec As Integer = 0

        ' The value is a space-separated list of codec numbers where the sign carries the state.
        ' "8 -9 0" gives 8 enabled, 9 disabled and 0 enabled; non-numeric parts are ignored.
        Dim codecs As String() = Split(paramValue, " ")
        For Each codec As String In codecs
            intCodec = 0
            If Integer.TryParse(codec, intCodec) Then
                phonCodecs.Add(New tempCodec With {.Enabled = Not codec.StartsWith("-"), .Codec = intCodec})
            End If
        Next

        Dim aXwcgCodecs As List(Of BaseParams.xwcg_group.xwcg_codec) = xwcgCodecs.FindAll(Function(x) x.Enabled)
        ' With no enabled codecs, no table is added and the text box stays as it is.
        If aXwcgCodecs.Count <= 0 Then Exit Sub

        Dim tbl As New WebControls.Table With {.CssClass = "tbl_codecs"}
        ' The table becomes a sibling of the text box in the same cell, which is how setCodecs
        ' finds the box with siblings('input').
        tboxControl.Parent.Controls.Add(tbl)

        aXwcgCodecs.Sort(Function(x, y)
                             ' Ascending Position sets the display order, whatever order the
                             ' stored value has.
                             Return If(x.Position < y.Position, -1, If(x.Position > y.Position, 1, 0))
                         End Function)

        Dim td As WebControls.TableCell
        Dim chk As HtmlControls.HtmlInputCheckBox
        Dim enabled As Boolean

        For Each xwcgCodec As BaseParams.xwcg_group.xwcg_codec In aXwcgCodecs
            tbl.Rows.Add(New WebControls.TableRow With {.ID = HelpersObnorelPublic.Common.NewGUID(12)})

            ' Matches by absolute value, so "-9" still finds code 9. With stored "8 -9" and codecs
            ' 0, 8 and 9, codec 8 is checked, 9 unchecked and 0 checked by default.
            Dim phonCodec As tempCodec = phonCodecs.Find(Function(x) Math.Abs(x.Codec) = xwcgCodec.Code)
            enabled = False
            If phonCodec IsNot Nothing Then enabled = phonCodec.Enabled Else enabled = xwcgCodec.Enabled

            td = New WebControls.TableCell
            chk = New HtmlControls.HtmlInputCheckBox With {.Checked = enabled}
            ' data-code is what setCodecs writes back, with a "-" in front when the box is
            ' unchecked.
            chk.Attributes.Add("data-code", xwcgCodec.Code)
            td.Controls.Add(chk)

            tbl.Rows(tbl.Rows.Count - 1).Cells.Add(td)
            tbl.Rows(tbl.Rows.Count - 1).Cells.Add(New WebControls.TableCell With {.Text = xwcgCodec.Name})
        Next
    End Sub

    ''' <summary>
    ''' Emits one script block for the page header: the Kendo tab strip, the skip-list click
    ''' handler, the fetch-URL toggle, the codec drag-and-drop and setCodecs. Literal braces are
    ''' doubled only in the AppendFormat calls.
    ''' </summary>
    Private Sub LoadJS()
        Dim n As String = Environment.NewLine
        Dim JS As New StringBuilder
        JS.Append(n & "$(function(){")
        JS.AppendFormat(n & "  $('#{0}').kendoTabStrip({{", div_tabstrip_params.ClientID)
        JS.Append(n & "            tabPosition: 'top',")
        JS.Append(n & "            animation: {")
        JS.Append(n & "                open: { effects:'fadeIn' }")
        JS.Append(n & "            }")
        JS.Append(n & "        });")

        JS.AppendFormat(n & "  $('.{0} input[type=radio], .{0} input[type=checkbox]').click(function(){{", pCssTdSkipList)
        JS.Append(n & "            var thisID = $(this).attr('id');")
        ' Mirrors the server's disable rule: an unchecked skip-list checkbox or a PHONEVALUE or
        ' DEFAULTVALUE radio disables the row's input, and any other choice enables it.
        JS.AppendFormat(n & "      var disabled = ( (thisID.indexOf('{0}')>-1 && !$(this).prop('checked')) || thisID.indexOf('{1}')>-1 || thisID.indexOf('{2}')>-1 );", pCheckboxSkipList, pRadioSkipList_PHONEVALUE, pRadioSkipList_DEFAULTVALUE)
        JS.Append(n & "            var $td = $(this); while (!$td.is('td')) $td = $td.parent();")
        JS.Append(n & "            if (disabled) {")
        ' eq(0) and eq(1) are the label and input cells because the server puts them first in each
        ' row.
        JS.Append(n & "                $td.siblings().eq(0).addClass('lbl_disabled');")
        JS.Append(n & "                $td.siblings().eq(1).children('input, textarea, select').attr('disabled', 'disabled').addClass('tbox_disabled');")
        JS.Append(n & "            } else {")
        JS.Append(n & "                $td.siblings().eq(0).removeClass('lbl_disabled');")
        JS.Append(n & "                $td.siblings().eq(1).children('input, textarea, select').removeAttr('disabled').removeClass('tbox_disabled');")
        JS.Append(n & "            }")
        JS.Append(n & "        });")

        JS.AppendFormat(n & "  $('.{0}').click(function(){{", pCssCheckCustomLoginUseAutoProvFetchURL)
        ' Checking fetch-URL unchecks the pCustomLoginUncheckIDs boxes and clearing it unchecks
        ' the pCustomLoginCheckIDs boxes, matching the values btn_save_Click forces.
        JS.AppendFormat(n & "      if ($(this).prop('checked')) {{ $('.{0}').prop('checked', false) }} else {{ $('.{1}').prop('checked', false) }}; ", pCssCustomLoginUncheck, pCssCustomLoginCheck)
        JS.Append(n & "        });")

        ' Dragging a codec row or clicking its checkbox rewrites the codec text box through
        ' setCodecs.
        JS.Append(n & "        $('.tbl_codecs').tableDnD({")
        JS.Append(n & "            onDragClass:'tbl_codecs_ondrag',")
        JS.Append(n & "            onDrop: function(table, row) { setCodecs($(table)) }")
        JS.Append(n & "        });")
        JS.Append(n & "        $('.tbl_codecs').find('input').click(function() { setCodecs( $(this).closest('table') ) });")
        JS.Append(n & "});")

        'Set codecs order
        JS.Append(n & "function setCodecs($table) {")
        JS.Append(n & "    var codecs = [];")
        ' Builds the value in row order: rows 9 unchecked then 8 checked give "-9 8", the format
        ' DrawCodecs parses. Once this runs, the box holds only the codecs shown in the table.
        JS.Append(n & "    $table.find('input').each(function(){ codecs.push( ($(this).prop('checked') ? '':'-') + $(this).attr('data-code') ); });")
        JS.Append(n & "    $table.siblings('input').val( codecs.join(' ') );")
        JS.Append(n & "}")
        HelpersObnorelPublic.Scripts.RegisterBlockHeader(JS.ToString(), "")
    End Sub

    ''' <summary>
    ''' Rebuilds the full parameter set from the posted form instead of updating pDBPhoneParams.
    ''' Each editable parameter yields at most one skip entry and one value; then the custom-login
    ''' rules are applied, and the result is serialized and saved under pParamsGUID.
    ''' </summary>
    Protected Sub btn_save_Click(sender As Object, e As EventArgs) Handles btn_save.Click
        Dim aprParams As New AutoprovLibs.v2.libParams With {.AprParams = New List(Of AutoprovLibs.v2.libParams.AprParam),
                                                             .AprSkipList = New List(Of AutoprovLibs.v2.libParams.AprSkip)}

        For Each paramGroup As BaseParams.xwcg_group In pBaseParams.Params.Groups
            For Each param As BaseParams.xwcg_group.xwcg_param In paramGroup.Params
                ' Only types 1 through 9 are saved; any other type produces neither a skip entry
                ' nor a value.
                If param.Type <= 0 Then Continue For
                If param.Type >= 10 Then Continue For

                Dim skipValue As String

                Dim paramUniqueName As String = Replace(param.ParamName, "\", "_")
                ' The same string as gpID in LoadGroupParams, and the base for the skip-list
                ' control names.
                Dim paramID As String = String.Format("{0}{1}", paramGroup.GroupId, paramUniqueName)
                Dim paramInPhone As Boolean = False
                Dim fromBasePhoneParam As Boolean = False
                skipValue = ""

                ' DisableRadio 2 is always stored as NEVER with the posted value.
                If param.DisableRadio = 2 Then
                    fromBasePhoneParam = True
                    skipValue = "NEVER"
                ElseIf param.DisableRadio = 1 Then 'Un checkbox, unchecked means not used
                    Dim id As String = String.Format("{0}{1}", pCheckboxSkipList, paramID)

                    ' A checked checkbox posts "on" and an unchecked one posts nothing, so an
                    ' unchecked box stores neither a skip entry nor a value.
                    If Request.Form(id) = "on" Then
                        fromBasePhoneParam = True
                        skipValue = "NEVER"
                    End If
                Else
                    Dim id As String = String.Format("{0}{1}", pRadioSkipListGroupPrefix, paramID)
                    Dim value As BaseParams.Enums.xwcg_baseparams_radiobox_type
                    ' Parses the posted capitalized type name. With no radio posted or an unknown
                    ' value, skipValue stays empty and the parameter is left out entirely.
                    If [Enum].TryParse(Request.Form(id), True, value) Then
                        ' The stored word names the opposite case of the label: Always stores
                        ' NEVER, and PhoneValue stores ALWAYS with no value. DefaultValue stores
                        ' DEFAULTVALUE with the XML value instead of the posted one.
                        Select Case value
                            Case BaseParams.Enums.xwcg_baseparams_radiobox_type.Always
                                skipValue = "NEVER"
                                fromBasePhoneParam = True
                            Case BaseParams.Enums.xwcg_baseparams_radiobox_type.DontUseIfExists
                                skipValue = "EXISTS"
                                fromBasePhoneParam = True
                            Case BaseParams.Enums.xwcg_baseparams_radiobox_type.UseIfDoesNotExists
                                skipValue = "NOTEXISTS"
                                fromBasePhoneParam = True
                            Case BaseParams.Enums.xwcg_baseparams_radiobox_type.PhoneValue
                                skipValue = "ALWAYS"
                            Case BaseParams.Enums.xwcg_baseparams_radiobox_type.DefaultValue
                                skipValue = "DEFAULTVALUE"
                                fromBasePhoneParam = True
                                paramInPhone = True
                        End Select
                    End If
                End If

                Dim paramName As String = param.ParamName

                If paramGroup.IsAccountManagment Then
                    ' Same case-insensitive rewrite as in LoadGroupParams, so the saved names
                    ' match the ones its lookups use.
                    paramName = Replace(paramName, "\Accounts\Account", "\Accounts\Account_" & CStr(paramGroup.AccountManagmentIndex), , , CompareMethod.Text)
                End If

                ' An empty skipValue adds no skip entry.
                If skipValue > "" Then aprParams.AprSkipList.Add(New AutoprovLibs.v2.libParams.AprSkip(paramName, skipValue))

                If fromBasePhoneParam Then
                    Dim paramValue As String = ""
                    ' DefaultValue takes the XML value because its input was rendered disabled and
                    ' is not posted.
                    If paramInPhone Then
                        paramValue = param.ParamValue
                    Else
                        paramValue = Request.Form(paramID)

                        If param.Type = BaseParams.Enums.xwcg_param_type.CheckBox Then
                            ' A checked box posts "on", stored as "1"; an unchecked box posts
                            ' nothing, stored as "0".
                            paramValue = IIf(paramValue = "on", "1", "0")
                        ElseIf param.Type = BaseParams.Enums.xwcg_param_type.TextArea Then
                            ' Line breaks become "::" because each saved parameter is one line of
                            ' the output; LoadGroupParams turns them back.
                            paramValue = Replace(paramValue, vbCrLf, "::")
                        ElseIf param.Type = BaseParams.Enums.xwcg_param_type.Password AndAlso paramValue = "" Then
                            ' A Password TextBox never renders its Text, so an empty post keeps the value the box was given.
                            Dim dbParam As AutoprovLibs.v2.libParams.AprParam = pDBPhoneParams.AprParams.Find(Function(x) HelpersObnorelPublic.Common.StringsEqual(x.Name, paramName))
                            paramValue = If(dbParam IsNot Nothing, dbParam.Value, param.ParamValue)
                        End If
                    End If

                    aprParams.AprParams.Add(New AutoprovLibs.v2.libParams.AprParam With {.Name = paramName, .Value = paramValue})
                End If
            Next
        Next

        ' Each Remember flag that is not true in the saved set gets the skip word ALWAYS, the same
        ' word the PhoneValue choice stores.
        If Not aprParams.ParamValueIsTrue("\Accounts\CustomLogin\RememberDisplayname") Then aprParams.SetSkipValue("\Accounts\CustomLogin\RememberDisplayname", "ALWAYS", False, True)
        If Not aprParams.ParamValueIsTrue("\Accounts\CustomLogin\RememberUsername") Then aprParams.SetSkipValue("\Accounts\CustomLogin\RememberUsername", "ALWAYS", False, True)
        If Not aprParams.ParamValueIsTrue("\Accounts\CustomLogin\RememberAuthUsername") Then aprParams.SetSkipValue("\Accounts\CustomLogin\RememberAuthUsername", "ALWAYS", False, True)
        If Not aprParams.ParamValueIsTrue("\Accounts\CustomLogin\RememberPassword") Then aprParams.SetSkipValue("\Accounts\CustomLogin\RememberPassword", "ALWAYS", False, True)
        If Not aprParams.ParamValueIsTrue("\Accounts\CustomLogin\RememberIntUsername") Then aprParams.SetSkipValue("\Accounts\CustomLogin\RememberIntUsername", "ALWAYS", False, True)
        If Not aprParams.ParamValueIsTrue("\Accounts\CustomLogin\RememberIntPassword") Then aprParams.SetSkipValue("\Accounts\CustomLogin\RememberIntPassword", "ALWAYS", False, True)

        ' Forces the login checkboxes the fetch-URL script clears to 0, so the saved set agrees
        ' with that rule even without the script; the first branch also zeroes RequireUsername.
        If aprParams.ParamValueIsTrue("\Accounts\CustomLogin\UseAutoProvFetchURL") Then
            aprParams.SetParamValue("\Accounts\CustomLogin\RequireDisplayname", 0)
            aprParams.SetParamValue("\Accounts\CustomLogin\RequireUsername", 0)
            aprParams.SetParamValue("\Accounts\CustomLogin\RequirePassword", 0)
            aprParams.SetParamValue("\Accounts\CustomLogin\RequireAuthUsername", 0)
            aprParams.SetParamValue("\Accounts\CustomLogin\chkRememberDisplaynameVisible", 0)
            aprParams.SetParamValue("\Accounts\CustomLogin\chkRememberUsernameVisible", 0)
            aprParams.SetParamValue("\Accounts\CustomLogin\chkRememberPasswordVisible", 0)
            aprParams.SetParamValue("\Accounts\CustomLogin\chkRememberAuthUsernameVisible", 0)
        Else
            aprParams.SetParamValue("\Accounts\CustomLogin\RequireIntUsername", 0)
            aprParams.SetParamValue("\Accounts\CustomLogin\RequireIntPassword", 0)
            aprParams.SetParamValue("\Accounts\CustomLogin\chkRememberIntUsernameVisible", 0)
            aprParams.SetParamValue("\Accounts\CustomLogin\chkRememberIntPasswordVisible", 0)
        End If

        Dim al1 As New ArrayList()
        Dim al2 As New ArrayList()

        ' Skip entries become name=value pairs joined by "::" on a single \SkipList line, and
        ' parameters follow, one name=value per line. Skip entries A=NEVER and B=ALWAYS with
        ' parameter A=1 give "\SkipList=A=NEVER::B=ALWAYS" and then "A=1".
        For Each skl As AutoprovLibs.v2.libParams.AprSkip In aprParams.AprSkipList
            Dim s As String = String.Format("{0}={1}", skl.Name, skl.Value)
            al1.Add(s)
        Next

        For Each prm As AutoprovLibs.v2.libParams.AprParam In aprParams.AprParams
            Dim s As String = String.Format("{0}={1}", prm.Name, prm.Value)
            al2.Add(s)
        Next

        Dim sbFinal As New StringBuilder()
        sbFinal.Append("\SkipList=")
        sbFinal.Append(String.Join("::", al1.ToArray()))
        sbFinal.Append(Environment.NewLine)
        sbFinal.Append(String.Join(Environment.NewLine, al2.ToArray()))

        Dim GUID As String = pParamsGUID
        If GUID = "" Then GUID = HelpersObnorelPublic.Common.NewGUID(32)

        If Queries2.Params.Save(GUID, pSchemeGUID, 1, AutoprovConsts.ParamsTypes.DefaultParams, "", sbFinal.ToString(), -1, 0, False) Then
            hid_ParamsGUID.Value = GUID
            HelpersObnorelPublic.Notification.DialogBox.ShowDialogBox("Scheme params saved successfully", True, 3)

            ' A different account count needs the groups expanded again. The three steps run in
            ' the same order as in Page_Init, and LoadParams clears the old tabs before drawing
            ' the new ones.
            If aprParams.GetParamValue("\System\MaxProxies") <> CStr(pMaxProxies) Then
                GetDbParams()
                ReadBaseParams()
                LoadParams()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Codec keeps the sign from the stored value; Enabled is false only for a number written with "-".
    ''' </summary>
    Private Class tempCodec
        Public Property Enabled As Boolean
        Public Property Codec As Integer
    End Class

End Class
