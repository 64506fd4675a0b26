' Builds a user-control table for editing one group of phone parameters. Each row has an input
' control, an info icon and a set of radio buttons that choose how the value is applied. All the
' write-only properties must be set before Init, because Page_Init reads them through LoadLabels
' and LoadParams. LoadParams reads the group's rows from XmlParams2 and passes each one to
' AddParam. AddParam filters the row and routes it to drawParamRow or drawSeparatorRow.
' drawParamRow fills each control from the stored defaults, _dbParams and _skipList, and adds a
' drag-and-drop codec table for the two codec-rank paths. Client behaviour is supplied by jQuery
' and plain JavaScript startup scripts, whose element IDs are built from this control's ClientID
' plus each child's ID.
Imports HelpersAutoprov
Imports HelpersObnorelPublic
Imports System.Text
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports HelpersObnorelPublic.Resources

Partial Class editor_phone_params_paramsEditorGroup
    Inherits System.Web.UI.UserControl

    ''' <summary>
    ''' When False, AddParam drops any row whose value starts with one of the two
    ''' "\CompilerValue\Alternative..." prefixes.
    ''' </summary>
    Private _agentIsSuperAdmin As Boolean
    WriteOnly Property agentIsSuperAdmin As Boolean
        Set
            _agentIsSuperAdmin = Value
        End Set
    End Property

    ''' <summary>
    ''' Picks the resource manager that LoadLabels reads the header texts from.
    ''' </summary>
    Private _language As HelpersObnorelPublic.Enums.Language
    WriteOnly Property language As HelpersObnorelPublic.Enums.Language
        Set
            _language = Value
        End Set
    End Property

    ''' <summary>
    ''' Group name passed to XmlParams2.getGroupParams. LoadParams overwrites it when it ends in a
    ''' numeric suffix: "Accounts_3" starts with "account" once lower-cased, its last "_" part "3"
    ''' is numeric, so the field becomes "Accounts".
    ''' </summary>
    Private _groupId As String
    WriteOnly Property groupId As String
        Set
            _groupId = Value
        End Set
    End Property

    ''' <summary>
    ''' Rows with xwcg_list_id, text and value columns. Each list-type parameter shows only the rows
    ''' whose xwcg_list_id equals its own xwcg_list; when this is Nothing, dropdowns stay empty.
    ''' </summary>
    Private _lists As DataTable
    WriteOnly Property lists As DataTable
        Set
            _lists = Value
        End Set
    End Property

    ''' <summary>
    ''' When greater than -1, "\Accounts\Account" in a path becomes "\Accounts\Account_N" for the DB
    ''' lookup, the skip-list lookup and the info copy text; with 2, "\Accounts\Account\X" becomes
    ''' "\Accounts\Account_2\X". It also suffixes the codec script names and table IDs. An Integer
    ''' field left unset is 0, which already counts as an index.
    ''' </summary>
    Private _accountIndex As Integer
    WriteOnly Property accountIndex As Integer
        Set
            _accountIndex = Value
        End Set
    End Property

    ''' <summary>
    ''' Items are String arrays: element 0 is the full parameter path and element 1 the stored
    ''' value. The first match sets the shown value and marks the row as having a value. This must
    ''' not be Nothing, because its Count is read for every row.
    ''' </summary>
    Private _dbParams As ArrayList
    WriteOnly Property dbParams As ArrayList
        Set
            _dbParams = Value
        End Set
    End Property

    ''' <summary>
    ''' Items are String arrays of a path and a mode; the radio code checks for NEVER, NOTEXISTS,
    ''' EXISTS and DEFAULTVALUE. Arrays shorter than two items are ignored, and the list is iterated
    ''' without a null check.
    ''' </summary>
    Private _skipList As ArrayList
    WriteOnly Property skipList As ArrayList
        Set
            _skipList = Value
        End Set
    End Property

    ''' <summary>
    ''' Upper bound applied to the value selected in the "\System\MaxProxies" dropdown.
    ''' </summary>
    Private _maxProxies As Integer
    WriteOnly Property maxProxies As Integer
        Set
            _maxProxies = Value
        End Set
    End Property

    ''' <summary>
    ''' Builds the dynamic controls during Init, so they exist before ASP.NET restores view state
    ''' and posted values into them. Labels come first because the header row reads them.
    ''' </summary>
    Protected Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        LoadLabels()

        LoadParams()
    End Sub

    ''' <summary>
    ''' Header texts filled by LoadLabels from resource indices 1 to 7 and read by drawParamsHeader.
    ''' </summary>
    Private _t_useThisValue As String
    Private _t_skipListAlways As String
    Private _t_skipListNotExists As String
    Private _t_skipListExists As String
    Private _t_skipListPhoneValue As String
    Private _t_skipListDefaultValue As String
    Private _t_info As String
    Private Sub LoadLabels()
        ' Each text is the entry with the index shown, 1 through 7, in the fixed resource section
        ' below.
        Dim resourceManager As System.Resources.ResourceManager = HelpersObnorelPublic.Resources.GetResourceManager(_language)

        Const resourceSection As String = "editor_builder_phone_params_paramsEditorGroup"
        Const resourceSubsection As String = ""

        _t_useThisValue = GetString(resourceManager, resourceSection, resourceSubsection, 1, True)
        _t_skipListAlways = GetString(resourceManager, resourceSection, resourceSubsection, 2, True)
        _t_skipListNotExists = GetString(resourceManager, resourceSection, resourceSubsection, 3, True)
        _t_skipListExists = GetString(resourceManager, resourceSection, resourceSubsection, 4, True)
        _t_skipListPhoneValue = GetString(resourceManager, resourceSection, resourceSubsection, 5, True)
        _t_skipListDefaultValue = GetString(resourceManager, resourceSection, resourceSubsection, 6, True)
        _t_info = GetString(resourceManager, resourceSection, resourceSubsection, 7, True)
    End Sub

    Private Sub LoadParams()
        Dim paramsDataTable As DataTable
        Dim radioParams As DataTable
        Dim showType1, showType2, showType3 As Boolean
        Dim showType4, showType5 As Boolean

        Dim tblParams As New Table
        With tblParams
            .CellPadding = 0
            .CellSpacing = 0
            .Width = Unit.Percentage(100)
            .CssClass = "paramsEditor_paramsTable"
        End With

        ' Only a trailing "_<number>" after a group name starting with "account" is stripped;
        ' "accounts" with no underscore, or "account_x", is left unchanged.
        Dim _accountsIndex As Integer = -1
        If _groupId.ToLower.StartsWith("account") Then
            Dim parts = Split(_groupId, "_")
            If parts.Length > 1 Then
                If IsNumeric(parts(parts.Length - 1)) Then
                    _accountsIndex = parts(parts.Length - 1)
                    _groupId = _groupId.Substring(0, _groupId.LastIndexOf("_"))
                End If
            End If
        End If

        ' Each returned row carries at least type and value. value has the form "path=default",
        ' and optional columns such as label, width, height, maxLength, disable_radio and
        ' xwcg_list may also be present.
        paramsDataTable = XmlParams2.getGroupParams(_groupId)

        ' Each of the five skip-mode columns is shown only when exactly one row has that type and
        ' enabled=1, so two enabled rows for type 3 hide column 3. With no radio table, all five
        ' columns are shown.
        radioParams = XmlParams2.getRadios()
        showType1 = True
        showType2 = True
        showType3 = True
        showType4 = True
        showType5 = True
        If radioParams IsNot Nothing Then
            showType1 = radioParams.Select(String.Format("type={0} AND enabled=1", 1)).Length() = 1
            showType2 = radioParams.Select(String.Format("type={0} AND enabled=1", 2)).Length() = 1
            showType3 = radioParams.Select(String.Format("type={0} AND enabled=1", 3)).Length() = 1
            showType4 = radioParams.Select(String.Format("type={0} AND enabled=1", 4)).Length() = 1
            showType5 = radioParams.Select(String.Format("type={0} AND enabled=1", 5)).Length() = 1
        End If

        ' An empty group still adds the table, but with no header and no rows.
        If paramsDataTable.Rows.Count > 0 Then
            drawParamsHeader(tblParams, showType1, showType2, showType3, showType4, showType5)
            For Each _param As DataRow In paramsDataTable.Rows
                AddParam(tblParams, _param, showType1, showType2, showType3, showType4, showType5)
            Next
        End If
        ' ph_params is the placeholder in the markup that receives the finished table.
        ph_params.Controls.Add(tblParams)
    End Sub

    ''' <summary>
    ''' The first header cell spans 4 columns to sit over the label, value, info icon and info label
    ''' cells of drawParamRow. One cell follows per visible mode, in the same order drawParamRow
    ''' adds its radio cells.
    ''' </summary>
    Private Sub drawParamsHeader(ByRef tbl As Table, ByVal showType1 As Boolean, ByVal showType2 As Boolean, ByVal showType3 As Boolean, ByVal showType4 As Boolean, ByVal showType5 As Boolean)
        Dim tr As New TableRow

        drawTextCell(tr, _t_useThisValue, 4, "paramEditor_header_right")

        If showType1 Then
            drawTextCell(tr, _t_skipListAlways, 1, "paramEditor_header")
        End If
        If showType2 Then
            drawTextCell(tr, _t_skipListNotExists, 1, "paramEditor_header")
        End If
        If showType3 Then
            drawTextCell(tr, _t_skipListExists, 1, "paramEditor_header")
        End If
        If showType4 Then
            drawTextCell(tr, _t_skipListPhoneValue, 1, "paramEditor_header")
        End If
        If showType5 Then
            drawTextCell(tr, _t_skipListDefaultValue, 1, "paramEditor_header")
        End If

        tbl.Rows.Add(tr)
    End Sub

    ''' <summary>
    ''' A non-numeric type leaves paramType at the enum's zero value, which the loop rejects through
    ''' "_ptype &lt;&gt; 0". A number that matches no enum member is rejected too, so both kinds of
    ''' row draw nothing.
    ''' </summary>
    Private Sub AddParam(ByRef tbl As Table, ByVal param As DataRow, ByVal showType1 As Boolean, ByVal showType2 As Boolean, ByVal showType3 As Boolean, ByVal showType4 As Boolean, ByVal showType5 As Boolean)
        Dim paramType As AutoprovConsts.XmlParamsTypes = Nothing
        If IsNumeric(param("type")) Then
            paramType = param("type")
        End If

        Dim paramTypeFound As Boolean = False
        For Each _ptype As Integer In System.Enum.GetValues(GetType(AutoprovConsts.XmlParamsTypes))
            If paramType = _ptype And _ptype <> 0 Then
                paramTypeFound = True
                Exit For
            End If
        Next
        If Not paramTypeFound Then Exit Sub

        ' _lastParamType holds the type of the last row that passed every filter. A run of
        ' separatorLine rows therefore draws once, even when hidden or invalid rows sit between
        ' them.
        If paramType = AutoprovConsts.XmlParamsTypes.separatorLine And _lastParamType = AutoprovConsts.XmlParamsTypes.separatorLine Then
            'skip double separators  
            Exit Sub
        End If

        'SPIKE: Used to hide AltSetup
        If Not _agentIsSuperAdmin And param("value") > "" Then
            ' Only the prefix is tested, so every path below these two nodes is also hidden from
            ' non-super-admins.
            If CStr(param("value")).StartsWith("\CompilerValue\AlternativeSetup") Then
                Exit Sub
            End If
            If CStr(param("value")).StartsWith("\CompilerValue\AlternativeAPR") Then
                Exit Sub
            End If
        End If

        ' Separators span the full width: 4 base columns plus one per visible mode, so three
        ' visible modes give 7.
        Dim _colspan As Integer = 4
        If showType1 Then
            _colspan += 1
        End If
        If showType2 Then
            _colspan += 1
        End If
        If showType3 Then
            _colspan += 1
        End If
        If showType4 Then
            _colspan += 1
        End If
        If showType5 Then
            _colspan += 1
        End If

        ' Recorded only after the filters above, so skipped rows never change the double-separator
        ' check.
        _lastParamType = paramType

        ' A valid type not listed here updates _lastParamType but draws nothing.
        Select Case paramType
            Case AutoprovConsts.XmlParamsTypes.str, _
                AutoprovConsts.XmlParamsTypes.bool, _
                AutoprovConsts.XmlParamsTypes.password, _
                AutoprovConsts.XmlParamsTypes.uploadFile, _
                 AutoprovConsts.XmlParamsTypes.hiddenStr, _
                 AutoprovConsts.XmlParamsTypes.list, _
                AutoprovConsts.XmlParamsTypes.multiLineStr
                drawParamRow(tbl, param, showType1, showType2, showType3, showType4, showType5)

            Case AutoprovConsts.XmlParamsTypes.separator
                drawSeparatorRow(tbl, True, "", _colspan)

            Case AutoprovConsts.XmlParamsTypes.separatorLine
                drawSeparatorRow(tbl, False, "", _colspan)

            Case AutoprovConsts.XmlParamsTypes.separatorText
                drawSeparatorRow(tbl, False, param("value"), _colspan)
        End Select
    End Sub

    ''' <summary>
    ''' Empty text becomes "&amp;nbsp;" so the cell still renders. The text goes into Text
    ''' unencoded, as HTML.
    ''' </summary>
    Private Sub drawTextCell(ByRef tr As TableRow, ByVal text As String, Optional ByVal colSpan As Integer = 1, Optional ByVal cssClass As String = "")
        Dim tc1 As New TableCell
        If text = "" Then text = "&nbsp;"
        tc1.Text = text
        tc1.ColumnSpan = colSpan
        If cssClass > "" Then
            tc1.CssClass = cssClass
        End If
        tr.Cells.Add(tc1)
    End Sub

    ''' <summary>
    ''' The three forms: separator gives a blank row without a class, separatorLine gives an empty
    ''' row with class paramsEditor_separator, and separatorText shows its label unencoded and
    ''' without that class.
    ''' </summary>
    Private Sub drawSeparatorRow(ByRef tbl As Table, ByVal isEmptySeparator As Boolean, ByVal textSeparatorLabel As String, ByVal colSpan As Integer)
        Dim sTr As New TableRow
        Dim sColumnTd As New TableCell
        With sColumnTd
            .ColumnSpan = colSpan
            If Not isEmptySeparator And textSeparatorLabel = "" Then
                .CssClass = "paramsEditor_separator"
            End If
            If textSeparatorLabel = "" Then textSeparatorLabel = "&nbsp;"
            .Text = textSeparatorLabel
        End With
        sTr.Cells.Add(sColumnTd)
        tbl.Rows.Add(sTr)
    End Sub

    ''' <summary>
    ''' Starts as the enum's zero value and is never reset, so it carries over across all rows of
    ''' one LoadParams call.
    ''' </summary>
    Private _lastParamType As AutoprovConsts.XmlParamsTypes = Nothing

    ''' <summary>
    ''' Draws one parameter row with these cells: label, value control, info icon, short name, then
    ''' the skip-mode cells. It then disables the controls when the chosen mode calls for it, and
    ''' for the two codec-rank paths adds a second row holding the codec table.
    ''' </summary>
    Private Sub drawParamRow(ByRef tbl As Table, ByVal param As DataRow, ByVal showType1 As Boolean, ByVal showType2 As Boolean, ByVal showType3 As Boolean, ByVal showType4 As Boolean, ByVal showType5 As Boolean)
        Dim cBox As HtmlControls.HtmlInputCheckBox
        Dim dd As WebControls.DropDownList
        Dim tBox As TextBox
        Dim clear As WebControls.Image
        Dim fullParamPath As String

        Dim divImage As HtmlControls.HtmlGenericControl
        Dim imgInfo As WebControls.Image

        Dim tr As New TableRow
        Dim paramStr As String = ""
        Dim paramStrValue As String = ""
        Dim env_paramStrValue As String = ""

        ' AddParam has already checked that type is numeric and a known member, so this conversion
        ' is expected to succeed.
        Dim paramType As AutoprovConsts.XmlParamsTypes = param("type")
        Dim value As String = IIf(param("value") IsNot DBNull.Value, param("value"), "")
        Dim listId As String = IIf(param("xwcg_list") IsNot DBNull.Value, param("xwcg_list"), "")
        Dim xwcg_param_id As Integer = 0

        Dim sRadioText As String = ""

        Dim sRadioValue As String = ""
        Dim disableParam As Boolean = False
        Dim disableRadio As Boolean = False
        ' A default of 50 columns and 3 rows, replaced only by numeric width and height values
        ' when those columns exist.
        Dim tBoxWidth As Integer = 50
        Dim tBoxHeight As Integer = 3

        If param.Table.Columns.Contains("width") Then
            If param("width") IsNot DBNull.Value Then
                If IsNumeric(param("width")) Then
                    tBoxWidth = param("width")
                End If
            End If
        End If
        If param.Table.Columns.Contains("height") Then
            If param("height") IsNot DBNull.Value Then
                If IsNumeric(param("height")) Then
                    tBoxHeight = param("height")
                End If
            End If
        End If

        ' The maxLength value is kept in xwcg_param_id and later applied as MaxLength to str text
        ' boxes, but only when it is greater than 0.
        If param.Table.Columns.Contains("maxLength") Then
            If param("maxLength") IsNot DBNull.Value Then
                xwcg_param_id = param("maxLength")
            End If
        End If

        If param.Table.Columns.Contains("label") Then
            If param("label") IsNot DBNull.Value Then
                sRadioText = param("label")
            End If
        End If

        ' A value of "1" replaces the radios with a single enable checkbox, "2" pads the mode
        ' columns with blank cells, and any other value draws the normal radio buttons.
        If param.Table.Columns.Contains("disable_radio") Then
            If param("disable_radio") IsNot DBNull.Value Then
                disableParam = param("disable_radio") = "1"
                disableRadio = param("disable_radio") = "2"
            End If
        End If

        ' The split happens at the first "=": "\A\B=x=y" gives the path "\A\B" and the default
        ' "x=y". A value with no "=" is all path and has an empty default.
        If value > "" Then
            If value.IndexOf("=") > -1 Then
                paramStrValue = Left(value, value.IndexOf("="))
                sRadioValue = Right(value, value.Length() - value.IndexOf("=") - 1)
            Else
                paramStrValue = value
            End If
        End If

        ' Order of precedence for the shown value: first the default after "=", then
        ' xwcg_param_Text for multi-line rows, then a matching _dbParams entry, which wins.
        env_paramStrValue = sRadioValue
        paramStr = paramStrValue
        ' paramStr is the last path segment, so "\System\MaxProxies" gives "MaxProxies". It is the
        ' fallback label and the text of the info label.
        If paramStr > "" Then
            If paramStr.IndexOf("\") > -1 Then
                paramStr = paramStr.Substring(paramStr.LastIndexOf("\") + 1)
            End If
        End If
        If sRadioText = "" Then sRadioText = paramStr
        If paramType = AutoprovConsts.XmlParamsTypes.multiLineStr Then
            If Not param.Table.Columns("xwcg_param_Text") Is Nothing Then
                If param("xwcg_param_Text") IsNot DBNull.Value Then
                    env_paramStrValue = param("xwcg_param_Text")
                End If
            End If
        End If

        ' fullParamPath is used only for the _dbParams lookup. The control IDs keep the unindexed
        ' path, so they are the same for every account index.
        fullParamPath = paramStrValue

        'gestisce il caso dell'editor degli account in multi pagina
        If _accountIndex > -1 And paramStrValue.StartsWith("\Accounts\Account") Then
            fullParamPath = Replace(paramStrValue, "\Accounts\Account", "\Accounts\Account_" & _accountIndex)
        End If

        ' hasValue decides whether the enable checkbox is ticked, or whether the phone-value radio
        ' is left unticked.
        Dim hasValue As Boolean = False
        If _dbParams.Count > 0 Then
            For Each _dbArr As String() In _dbParams
                If fullParamPath = _dbArr(0) Then
                    env_paramStrValue = _dbArr(1)
                    hasValue = True
                    Exit For
                End If
            Next
        End If

        Dim tdLabel As New TableCell
        ' Spaces become "&nbsp;" so the label does not wrap. The text is not encoded.
        tdLabel.Text = String.Format("{0}&nbsp;:", Replace(sRadioText, " ", "&nbsp;"))
        tdLabel.Width = Unit.Percentage(35)
        tr.Cells.Add(tdLabel)
        Dim tdValue As New TableCell


        ' Reset so that the disable step at the end of this method touches only the control built
        ' for this row's type.
        cBox = Nothing
        dd = Nothing
        tBox = Nothing
        clear = Nothing
        Select Case paramType

            Case AutoprovConsts.XmlParamsTypes.str, _
                AutoprovConsts.XmlParamsTypes.password, _
                AutoprovConsts.XmlParamsTypes.uploadFile, _
                AutoprovConsts.XmlParamsTypes.hiddenStr
                Dim fileUpload As WebControls.FileUpload = Nothing
                Dim upld As WebControls.Image = Nothing

                tBox = New TextBox
                ' IDs are the prefix plus the path with "\" turned into "_", so "\System\Name"
                ' gives "tBox__System_Name". LoadMutliPageValues rebuilds the same scheme to find
                ' the controls.
                tBox.ID = "tBox_" & Replace(paramStrValue, "\", "_")
                tBox.Text = env_paramStrValue
                tBox.Columns = tBoxWidth
                If paramStrValue.StartsWith("\Updates2\UpdateStr") Then
                    ' Client IDs in the scripts are this control's ClientID, "_", then the child's
                    ' ClientID, which is read before the child is added to the control tree.
                    Helpers.Scripts.RegisterInputFilterAJAX(String.Format("{0}_{1}", Me.ClientID, tBox.ClientID), Helpers.Scripts.InputFilterType.integer)
                End If
                If paramType = AutoprovConsts.XmlParamsTypes.str Then

                    If xwcg_param_id > 0 Then tBox.MaxLength = xwcg_param_id

                ElseIf paramType = AutoprovConsts.XmlParamsTypes.password Then
                    ' The hidden field is set to "1" by script when the box changes or is cleared,
                    ' so a post can tell an edited password from one left untouched. Password text
                    ' boxes do not render their Text, so when a value exists the script writes
                    ' "******" in its place.
                    Dim hidPswState As New HiddenField
                    hidPswState.ID = "hid_psw_" & Replace(paramStrValue, "\", "_")
                    tdValue.Controls.Add(hidPswState)
                    ' Three columns are taken off to leave room for the clear icon.
                    tBox.Columns = tBoxWidth - 3
                    tBox.TextMode = TextBoxMode.Password

                    clear = New Image
                    clear.ID = String.Format("img_clear_{0}", HelpersObnorelPublic.Common.NewGUID(6))
                    clear.ImageUrl = Consts.URLs.Images.Icons.x16.[False]
                    clear.ImageAlign = WebControls.ImageAlign.AbsMiddle
                    clear.Style.Add("cursor", "hand")
                    clear.ToolTip = String.Format("Clear {0}", sRadioText)

                    Dim sb As New StringBuilder
                    sb.Append("$(document).ready(function(){")
                    sb.AppendFormat("$('#{0}_{1}').change(function(){{ $('#{0}_{2}').val('1'); }});", Me.ClientID, tBox.ClientID, hidPswState.ClientID)
                    If env_paramStrValue > "" Then
                        sb.AppendFormat("$('#{0}_{1}').val('******');", Me.ClientID, tBox.ClientID)
                    End If
                    sb.AppendFormat("$('#{0}_{1}').click(function(){{", Me.ClientID, clear.ClientID)
                    sb.AppendFormat("   $('#{0}_{1}').val('1');", Me.ClientID, hidPswState.ClientID)
                    sb.AppendFormat("   $('#{0}_{1}').val('');", Me.ClientID, tBox.ClientID)
                    sb.Append("      });")
                    sb.Append("});")
                    Scripts.RegStartupScript(sb.ToString, True)


                ElseIf paramType = AutoprovConsts.XmlParamsTypes.uploadFile Then
                    ' The real file input is hidden. Clicking the search icon clicks it, and its
                    ' onchange copies the chosen file name into the visible text box. Only text
                    ' MIME types are offered.
                    tBox.Columns = tBoxWidth - 3

                    fileUpload = New WebControls.FileUpload
                    With fileUpload
                        .ID = "file_" & Replace(paramStrValue, "\", "_")
                        .Style.Add("display", "none")
                        .Attributes.Add("onchange", String.Format("document.getElementById('{0}_{1}').value = this.value", Me.ClientID, tBox.ClientID))
                        .Attributes.Add("accept", "text/*")
                    End With

                    upld = New Image
                    With upld
                        .ImageUrl = Consts.URLs.Images.Icons.x16.search
                        .Attributes.Add("onclick", String.Format("javascript:document.getElementById('{0}_{1}').click();", Me.ClientID, fileUpload.ClientID))
                        .Attributes.Add("align", "absmiddle")
                    End With

                ElseIf paramType = AutoprovConsts.XmlParamsTypes.hiddenStr Then
                    ' The box is still rendered and posted, but hidden by CSS.
                    tBox.Style.Add("display", "none")

                End If

                ' Cell order: hidden file input and icon, then the text box, then the clear icon
                ' when there is one.
                If (fileUpload IsNot Nothing) And (upld IsNot Nothing) Then
                    tdValue.Controls.Add(fileUpload)
                    tdValue.Controls.Add(upld)
                End If
                tdValue.Controls.Add(tBox)
                If clear IsNot Nothing Then
                    tdValue.Controls.Add(clear)
                End If


            Case AutoprovConsts.XmlParamsTypes.bool
                cBox = New HtmlControls.HtmlInputCheckBox
                cBox.ID = "cBox_" & Replace(paramStrValue, "\", "_")

                ' Only "1" or "true", in any case, ticks the box; any other value leaves it
                ' unticked.
                If env_paramStrValue > "" Then
                    If env_paramStrValue = "1" Or env_paramStrValue.ToLower = "true" Then
                        cBox.Checked = True
                    End If
                End If

                ' Ticking this box clears eight CustomLogin checkboxes, and unticking it clears
                ' four others. Each clear is wrapped in try/catch, so a checkbox missing from the
                ' page is skipped. The IDs are built with the same "cBox_" scheme used above.
                If paramStrValue.ToLower() = "\Accounts\CustomLogin\UseAutoProvFetchURL".ToLower() Then
                    cBox.Attributes.Add("onclick", "check_UseAutoProvFetchURL(this.checked)")

                    Dim sb As New StringBuilder()
                    Dim tblClientID As String = String.Format("{0}_{1}", Me.ClientID, "cBox_")
                    sb.Append("function check_UseAutoProvFetchURL(checked){")
                    sb.Append("     if (checked) {")
                    sb.AppendFormat("   try {{ document.getElementById('{0}{1}').checked = false }} catch(e1) {{}};", tblClientID, Replace("\Accounts\CustomLogin\RequireDisplayname", "\", "_"))
                    sb.AppendFormat("   try {{ document.getElementById('{0}{1}').checked = false }} catch(e2) {{}};", tblClientID, Replace("\Accounts\CustomLogin\RequireUsername", "\", "_"))
                    sb.AppendFormat("   try {{ document.getElementById('{0}{1}').checked = false }} catch(e3) {{}};", tblClientID, Replace("\Accounts\CustomLogin\RequirePassword", "\", "_"))
                    sb.AppendFormat("   try {{ document.getElementById('{0}{1}').checked = false }} catch(e4) {{}};", tblClientID, Replace("\Accounts\CustomLogin\RequireAuthUsername", "\", "_"))
                    sb.AppendFormat("   try {{ document.getElementById('{0}{1}').checked = false }} catch(e5) {{}};", tblClientID, Replace("\Accounts\CustomLogin\chkRememberDisplaynameVisible", "\", "_"))
                    sb.AppendFormat("   try {{ document.getElementById('{0}{1}').checked = false }} catch(e6) {{}};", tblClientID, Replace("\Accounts\CustomLogin\chkRememberUsernameVisible", "\", "_"))
                    sb.AppendFormat("   try {{ document.getElementById('{0}{1}').checked = false }} catch(e7) {{}};", tblClientID, Replace("\Accounts\CustomLogin\chkRememberPasswordVisible", "\", "_"))
                    sb.AppendFormat("   try {{ document.getElementById('{0}{1}').checked = false }} catch(e8) {{}};", tblClientID, Replace("\Accounts\CustomLogin\chkRememberAuthUsernameVisible", "\", "_"))
                    sb.Append("     } else {")
                    sb.AppendFormat("   try {{ document.getElementById('{0}{1}').checked = false }} catch(e9) {{}};", tblClientID, Replace("\Accounts\CustomLogin\RequireIntUsername", "\", "_"))
                    sb.AppendFormat("   try {{ document.getElementById('{0}{1}').checked = false }} catch(e10) {{}};", tblClientID, Replace("\Accounts\CustomLogin\RequireIntPassword", "\", "_"))
                    sb.AppendFormat("   try {{ document.getElementById('{0}{1}').checked = false }} catch(e11) {{}};", tblClientID, Replace("\Accounts\CustomLogin\chkRememberIntUsernameVisible", "\", "_"))
                    sb.AppendFormat("   try {{ document.getElementById('{0}{1}').checked = false }} catch(e12) {{}};", tblClientID, Replace("\Accounts\CustomLogin\chkRememberIntPasswordVisible", "\", "_"))
                    sb.Append("     }")
                    sb.Append("}")
                    Scripts.RegStartupScript(sb.ToString, "")
                End If

                tdValue.Controls.Add(cBox)

            Case AutoprovConsts.XmlParamsTypes.list
                dd = New DropDownList
                dd.ID = "dd_" & Replace(paramStrValue, "\", "_")
                If _lists IsNot Nothing Then
                    ' Single quotes in the list id are doubled to fit DataTable.Select filter
                    ' syntax.
                    For Each _list As DataRow In _lists.Select(String.Format("xwcg_list_id='{0}'", Replace(listId, "'", "''")))
                        dd.Items.Add(New ListItem(_list("text"), _list("value")))
                    Next
                End If

                Dim isPortMax2 As Boolean = False
                Dim maxProxiesValue As String = ""
                ' A numeric stored value is capped at _maxProxies, so a stored 8 with a maximum of
                ' 4 selects "4". A non-numeric value is looked up as it stands. If no item
                ' matches, nothing is marked selected.
                If paramStrValue = "\System\MaxProxies" Then
                    If IsNumeric(env_paramStrValue) Then
                        isPortMax2 = True
                        maxProxiesValue = Math.Min(CInt(env_paramStrValue), _maxProxies)
                    End If
                End If
                Dim li As ListItem = dd.Items.FindByValue(IIf(isPortMax2, maxProxiesValue, env_paramStrValue))
                If li IsNot Nothing Then li.Selected = True

                tdValue.Controls.Add(dd)

            Case AutoprovConsts.XmlParamsTypes.multiLineStr
                ' "::" in the stored value is the line separator, so "a::b" shows as two lines.
                env_paramStrValue = Replace(env_paramStrValue, "::", Environment.NewLine)
                tBox = New TextBox
                tBox.ID = "tBox_" & Replace(paramStrValue, "\", "_")
                tBox.Text = Replace(env_paramStrValue, "::", Environment.NewLine)
                tBox.TextMode = TextBoxMode.MultiLine
                tBox.Columns = tBoxWidth
                tBox.Rows = tBoxHeight
                tBox.CssClass = "tBox"
                tdValue.Controls.Add(tBox)
        End Select


        ' With the label cell at 35%, these fixed widths leave the rest of the row to the info and
        ' mode cells.
        tdValue.Width = Unit.Percentage(25)
        tdValue.CssClass = "paramsEditor_param"
        tr.Cells.Add(tdValue)
        Dim tdInfo As New TableCell

        ' The copy text is "path=default", with the account index applied. Backslashes become the
        ' &#92; entity and angle brackets become "#" before the text is put into the attribute.
        Dim info_param As String = paramStrValue
        Dim info_default As String = sRadioValue
        If _accountIndex > -1 Then
            info_param = Replace(info_param, "\Accounts\Account", "\Accounts\Account_" & _accountIndex)
        End If
        info_param = Replace(info_param, "\", "&#92;")
        info_default = Replace(info_default, "\", "&#92;")
        info_default = Replace(info_default, "<", "#")
        info_default = Replace(info_default, ">", "#")

        divImage = New HtmlControls.HtmlGenericControl("div")
        imgInfo = New WebControls.Image
        tdInfo.Controls.Add(divImage)
        divImage.Controls.Add(imgInfo)
        divImage.Attributes.Add("position", "relative")

        imgInfo.ImageUrl = Consts.URLs.Images.Icons.x16.info
        ' The icon carries class "zclip" and its copy text in a zclip_copy attribute, for client
        ' script to read.
        imgInfo.Attributes.Add("class", "zclip")
        imgInfo.Attributes.Add("zclip_copy", String.Format("{0}={1}", info_param, info_default))
        tdInfo.Style.Add("width", "1px")

        tr.Cells.Add(tdInfo)
        Dim tdInfoLabel As New TableCell
        ' The short name is inserted unencoded inside an italic tag.
        tdInfoLabel.Text = String.Format("[<i>{0}</i>]", paramStr)
        tdInfoLabel.Style.Add("padding-left", "3px")
        tr.Cells.Add(tdInfoLabel)

        ' The first skip-list entry whose path equals the row path, account-indexed when
        ' _accountIndex is 0 or more, gives the mode. With no match the mode stays empty, which
        ' ticks the first radio.
        Dim skipListValue As String = ""
        For Each _skipLine As String() In _skipList
            If _skipLine.Length > 1 Then
                If _skipLine(0) = IIf(_accountIndex < 0, paramStrValue, Replace(paramStrValue, "\Accounts\Account", "\Accounts\Account_" & _accountIndex)) Then
                    skipListValue = _skipLine(1)
                    Exit For
                End If
            End If
        Next
        ' When True, the label, text box, checkbox and dropdown of this row are rendered disabled.
        Dim disableValue As Boolean = False
        'Group1
        If disableParam Then

            ' A single "cBoxAlways_" checkbox replaces the radios and is ticked only when
            ' _dbParams holds a value. An unticked box disables the value, and blank cells then
            ' fill the visible mode columns.
            tdValue = New TableCell
            Dim cBoxDisabled As New WebControls.CheckBox
            cBoxDisabled.ID = "cBoxAlways_" & Replace(paramStrValue, "\", "_")
            cBoxDisabled.Attributes.Add("onclick", "enableParam(this)")
            cBoxDisabled.Checked = hasValue
            disableValue = Not cBoxDisabled.Checked
            tdValue.Controls.Add(cBoxDisabled)
            tdValue.CssClass = "paramsEditor_skipList"
            tr.Cells.Add(tdValue)

            'add Td
            If showType1 Then
                drawTextCell(tr, "")
            End If
            If showType2 Then
                drawTextCell(tr, "")
            End If
            If showType3 Then
                drawTextCell(tr, "")
            End If
            If showType4 Then
                drawTextCell(tr, "")
            End If
            If showType5 Then
                drawTextCell(tr, "")
            End If

        ElseIf disableRadio Then
            'Add Td
            drawTextCell(tr, "")
            If showType1 Then
                drawTextCell(tr, "")
            End If
            If showType2 Then
                drawTextCell(tr, "")
            End If
            If showType3 Then
                drawTextCell(tr, "")
            End If
            If showType4 Then
                drawTextCell(tr, "")
            End If
            If showType5 Then
                drawTextCell(tr, "")
            End If
        Else
            Dim r As WebControls.RadioButton = Nothing
            ' One radio group per path, so only one mode can be selected in each row. Each radio
            ' calls enableParam on click.
            Dim groupID As String = "group_" & Replace(paramStrValue, "\", "_")
            If showType1 Then
                tdValue = New TableCell

                r = New WebControls.RadioButton
                r.ID = "radAllways_" & Replace(paramStrValue, "\", "_")
                r.GroupName = groupID
                ' The first mode is ticked when the skip-list mode is empty or NEVER.
                r.Checked = (skipListValue = "" Or skipListValue = "NEVER")
                r.Attributes.Add("onclick", "enableParam(this)")
                tdValue.Controls.Add(r)
                tdValue.CssClass = "paramsEditor_skipList"
                tr.Cells.Add(tdValue)
            End If


            If showType2 Then
                tdValue = New TableCell

                r = New WebControls.RadioButton
                r.ID = "radNotExists_" & Replace(paramStrValue, "\", "_")
                r.GroupName = groupID
                r.Checked = (skipListValue = "NOTEXISTS")
                r.Attributes.Add("onclick", "enableParam(this)")
                tdValue.Controls.Add(r)
                tdValue.CssClass = "paramsEditor_skipList"
                tr.Cells.Add(tdValue)

            End If


            If showType3 Then
                tdValue = New TableCell

                r = New WebControls.RadioButton
                r.ID = "radExists_" & Replace(paramStrValue, "\", "_")
                r.GroupName = groupID
                r.Checked = (skipListValue = "EXISTS")
                r.Attributes.Add("onclick", "enableParam(this)")
                tdValue.Controls.Add(r)
                tdValue.CssClass = "paramsEditor_skipList"
                tr.Cells.Add(tdValue)

            End If


            If showType4 Then
                tdValue = New TableCell

                r = New WebControls.RadioButton
                r.ID = "radPhoneValue_" & Replace(paramStrValue, "\", "_")
                r.GroupName = groupID
                ' Ticked whenever _dbParams has no value for this path, whatever the skip list
                ' says, and a ticked radio disables the value control.
                r.Checked = Not hasValue
                r.Attributes.Add("onclick", "enableParam(this)")
                disableValue = disableValue Or r.Checked
                tdValue.Controls.Add(r)
                tdValue.CssClass = "paramsEditor_skipList"
                tr.Cells.Add(tdValue)

            End If

            If showType5 Then
                tdValue = New TableCell

                r = New WebControls.RadioButton
                r.ID = "radDefaultValue_" & Replace(paramStrValue, "\", "_")
                r.GroupName = groupID
                r.Checked = (skipListValue = "DEFAULTVALUE")
                r.Attributes.Add("onclick", "enableParam(this)")
                ' The DEFAULTVALUE mode also disables the value control.
                disableValue = disableValue Or r.Checked
                tdValue.Controls.Add(r)
                tdValue.CssClass = "paramsEditor_skipList"
                tr.Cells.Add(tdValue)
            End If
        End If


        ' Multi-line rows are taller, so every cell is top-aligned to keep the label level with
        ' the first text line.
        If paramType = AutoprovConsts.XmlParamsTypes.multiLineStr Then
            For Each td As TableCell In tr.Cells
                td.Style.Add("vertical-align", "top")
                td.Style.Add("padding-top", "2px")
            Next
        End If

        If disableValue Then
            tdLabel.CssClass = "labelDisabled"
            If tBox IsNot Nothing Then
                tBox.Attributes.Add("disabled", "disabled")
                tBox.CssClass = "tBoxDisabled"
            End If
            If cBox IsNot Nothing Then
                cBox.Attributes.Add("disabled", "disabled")
            End If
            If dd IsNot Nothing Then
                dd.Attributes.Add("disabled", "disabled")
                dd.CssClass = "tBoxDisabled"
            End If
        End If
        tbl.Rows.Add(tr)

        Dim add2Rows As Boolean = False
        ' The codec row has a blank cell, then the codec table under the value column, then a
        ' filler spanning the header cell count minus 2. A header with its 4-span cell and 5 modes
        ' has 6 cells, so the filler spans 4. Rows(0) is the header because it is drawn before any
        ' parameter.
        If paramStrValue = "\Accounts\Account\AudioCodecRank" Then
            tr = New TableRow
            drawTextCell(tr, "")
            tdValue = New TableCell
            ' tBox.ClientID links the table to the text box that holds the rank string, so this
            ' path has to be drawn as a text-box type.
            tdValue.Controls.Add(DrawCodecs(codecType.audio, XmlParams2.getAudioCodecs, tBox.ClientID, env_paramStrValue))
            tdValue.CssClass = "paramsEditor_param"
            tr.Cells.Add(tdValue)
            drawTextCell(tr, "", tbl.Rows(0).Cells.Count - 2)
            tbl.Rows.Add(tr)
            add2Rows = True
        End If

        If paramStrValue = "\Accounts\Account\VideoCodecRank" Then
            tr = New TableRow
            drawTextCell(tr, "")
            tdValue = New TableCell
            tdValue.Controls.Add(DrawCodecs(codecType.video, XmlParams2.getVideoCodecs, tBox.ClientID, env_paramStrValue))
            tdValue.CssClass = "paramsEditor_param"
            tr.Cells.Add(tdValue)
            drawTextCell(tr, "", tbl.Rows(0).Cells.Count - 2)
            tbl.Rows.Add(tr)
            add2Rows = True
        End If

        ' The shared setCodecs function is registered after the per-table variables that call it.
        If add2Rows Then
            RegisterCodecsScripts()
        End If
    End Sub


    ''' <summary>
    ''' The numeric values are appended to script and table IDs: account 2 with audio gives the
    ''' suffix "21".
    ''' </summary>
    Private Enum codecType
        audio = 1
        video = 2
    End Enum

    ''' <summary>
    ''' Parses the space-separated rank string, where a leading "-" marks a disabled codec. "PCMU
    ''' -G729" gives PCMU ticked and G729 unticked. The stored codecs that appear in xmlCodecs come
    ''' first, in stored order, and the remaining known codecs follow unticked. Unknown codes are
    ''' dropped.
    ''' </summary>
    Private Function DrawCodecs(ByVal codecType As codecType, ByVal xmlCodecs As DataTable, tBoxCodecsClientID As String, ByVal paramValue As String) As Table
        Dim tblCodecs As New Table
        Dim tdCodecValue As TableCell = Nothing
        Dim trCodecs As TableRow = Nothing
        Dim cBoxCodec As WebControls.CheckBox = Nothing

        tblCodecs.ID = String.Format("tblCodecs{0}{1}", _accountIndex, codecType)

        tblCodecs.CellPadding = 0
        tblCodecs.CellSpacing = 0
        tblCodecs.Attributes.Add("class", "paramsEditor_codecsTable")

        Dim xmlSortedCodecs As New ArrayList
        Dim enabled As Integer
        Dim codecCode As String
        For Each codec As String In Split(paramValue, " ")
            If codec > "" Then
                enabled = 1
                codecCode = ""
                If codec.StartsWith("-") Then
                    enabled = 0
                    ' A lone "-" leaves the code empty and the entry disabled.
                    If codec.Length > 1 Then
                        codecCode = codec.Substring(1)
                    End If
                Else
                    codecCode = codec
                End If
                ' The enabled flag is converted to the string "1" or "0" in the array.
                xmlSortedCodecs.Add(New String() {codecCode, enabled})
            End If
        Next

        Dim selectedCodecs As DataRow()
        Dim isChecked As Boolean
        ' Adds a checked column to the passed table itself, so the table must not already have
        ' one.
        xmlCodecs.Columns.Add(New DataColumn("checked", GetType(String)))
        Dim tblCodecsSorted As DataTable = xmlCodecs.Clone
        For Each xmlCodec As String() In xmlSortedCodecs
            ' Quotes are doubled for the Select filter, and only the first matching row is used.
            selectedCodecs = xmlCodecs.Select(String.Format("code='{0}'", Replace(xmlCodec(0), "'", "''")))
            If selectedCodecs.Length > 0 Then
                selectedCodecs(0)("checked") = xmlCodec(1)
                ' ImportRow copies the row as it is at that moment, including the flag just
                ' written.
                tblCodecsSorted.ImportRow(selectedCodecs(0))
            End If
        Next

        For Each codec As DataRow In xmlCodecs.Rows
            isChecked = False
            For Each xmlCodec As String() In xmlSortedCodecs
                If codec("code") = xmlCodec(0) Then
                    isChecked = True
                End If
            Next
            If Not isChecked Then
                codec("checked") = "0"
                tblCodecsSorted.ImportRow(codec)
            End If
        Next

        For Each codec As DataRow In tblCodecsSorted.Rows
            trCodecs = New TableRow

            tdCodecValue = New TableCell
            cBoxCodec = New WebControls.CheckBox
            ' A row is ticked only when its flag is "1".
            cBoxCodec.Checked = (codec("checked") = "1")
            cBoxCodec.Attributes.Add("onclick", String.Format("checkCodec{0}{1}()", _accountIndex, codecType))
            tdCodecValue.Controls.Add(cBoxCodec)
            ' The code attribute on the checkbox cell is what setCodecs reads back when it
            ' rebuilds the rank string.
            tdCodecValue.Attributes.Add("code", codec("code"))
            tdCodecValue.Style.Add("width", "20px")
            tdCodecValue.Style.Add("cursor", "pointer")
            trCodecs.Cells.Add(tdCodecValue)

            tdCodecValue = New TableCell
            tdCodecValue.Text = codec("name")
            trCodecs.Cells.Add(tdCodecValue)

            tblCodecs.Rows.Add(trCodecs)

        Next

        RegisterCodecsScriptsVars(codecType, tblCodecs.ClientID, tBoxCodecsClientID)

        Return tblCodecs
    End Function


    ''' <summary>
    ''' Declares per-table script variables suffixed with account index and codec type, and
    ''' initialises a TableDnD object on the codec table. After a row drop or a checkbox click,
    ''' setCodecs rewrites the linked text box. Unique suffixes let several codec tables share one
    ''' page.
    ''' </summary>
    Private Sub RegisterCodecsScriptsVars(ByVal codecType As codecType, ByVal codecsTableClientID As String, ByVal codecsTextBoxID As String)
        Dim sb As New StringBuilder
        Dim vbCrLf As String = Environment.NewLine
        Dim vScriptSuff As String = String.Format("{0}{1}", _accountIndex, codecType)
        codecsTableClientID = String.Format("{0}_{1}", Me.ClientID, codecsTableClientID)
        codecsTextBoxID = String.Format("{0}_{1}", Me.ClientID, codecsTextBoxID)

        sb.AppendFormat(vbCrLf & "  var tblCodecs{0} = document.getElementById(""{1}"");", vScriptSuff, codecsTableClientID)
        sb.AppendFormat(vbCrLf & "  var tableDnD{0} = new TableDnD();", vScriptSuff)
        sb.AppendFormat(vbCrLf & "  tableDnD{0}.init(tblCodecs{0});", vScriptSuff)
        sb.AppendFormat(vbCrLf & "  tableDnD{0}.onDrop = function(table, row) {{ setCodecs(tblCodecs{0}, '{1}') }};", vScriptSuff, codecsTextBoxID)
        sb.AppendFormat(vbCrLf & "  function checkCodec{0}() {{ setCodecs(tblCodecs{0}, '{1}') }}", vScriptSuff, codecsTextBoxID)

        Scripts.RegStartupScript(sb.ToString, "")
    End Sub

    ''' <summary>
    ''' setCodecs walks the rows of the table's first tbody. For each td whose first child is an
    ''' input, it appends "-" when that input is unticked, then the cell's code and a space, and
    ''' finally trims the trailing space. This produces the same format DrawCodecs parses: rows PCMU
    ''' ticked and G729 unticked give "PCMU -G729". Name cells begin with a text node that has no
    ''' tagName, so they are skipped.
    ''' </summary>
    Private Sub RegisterCodecsScripts()
        ' The fixed key is passed to Scripts.RegStartupScript with the setCodecs source.
        Const idRegister As String = "scriptDragAndDrop"
        Dim sb As New StringBuilder
        Dim vbCrLf As String = Environment.NewLine

        sb.Append(vbCrLf & "    function setCodecs(codecsTable, codecsTextBoxID){")
        sb.Append(vbCrLf & "        var rows = codecsTable.tBodies[0].rows;")
        sb.Append(vbCrLf & "        var codecs = '';")
        sb.Append(vbCrLf & "        for (var i=0; i<rows.length; i++) {")
        sb.Append(vbCrLf & "            var cells = rows[i].childNodes;")
        sb.Append(vbCrLf & "            for (var j=0; j<cells.length; j++) {")
        sb.Append(vbCrLf & "                if (cells[j].tagName && cells[j].tagName.toLowerCase() == 'td'){")
        sb.Append(vbCrLf & "                    var codecCode = '';")
        sb.Append(vbCrLf & "                    if (cells[j].getAttribute('code')) codecCode = cells[j].getAttribute('code');")
        sb.Append(vbCrLf & "                    if (cells[j].childNodes && cells[j].childNodes[0].tagName && cells[j].childNodes[0].tagName.toLowerCase() == ""input""){")
        sb.Append(vbCrLf & "                        var codecChecked = (cells[j].childNodes[0].checked) ? """" : ""-"";")
        sb.Append(vbCrLf & "                        codecs += codecChecked + codecCode + "" "";")
        sb.Append(vbCrLf & "                    }")
        sb.Append(vbCrLf & "                }")
        sb.Append(vbCrLf & "            }")
        sb.Append(vbCrLf & "        }")
        sb.Append(vbCrLf & "        if (codecs.length>0) codecs = codecs.substr(0, codecs.length-1);")
        sb.Append(vbCrLf & "        document.getElementById(codecsTextBoxID).value = codecs;")
        sb.Append(vbCrLf & "    }")

        Scripts.RegStartupScript(sb.ToString, idRegister)
    End Sub

    ''' <summary>
    ''' For every row of a group, rebuilds the control ID from the path and sets that control in
    ''' parentUserControl from the value after "=". Type 1 gets the prefix "tBox_", type 2 gets
    ''' "cBox_", and any other positive type gets no prefix.
    ''' </summary>
    Private Sub LoadMutliPageValues(ByVal parentUserControl As UserControl, ByVal groupId As String)
        Dim sb As StringBuilder
        Dim value As String
        Dim cntrlType As Integer
        Dim param As String
        Dim parts As String()
        Dim control As Control
        Dim trueFalseCheck As Boolean

        For Each _param As DataRow In XmlParams2.getGroupParams(groupId).Rows
            sb = New StringBuilder

            value = ""
            param = ""
            cntrlType = 0
            If IsNumeric(_param("type")) Then cntrlType = _param("type")
            ' The split is on every "=", so only the text between the first and second "=" becomes
            ' the value; this differs from drawParamRow, which keeps all text after the first "=".
            parts = Split(_param("value"), "=")
            If parts.Length > 0 Then param = parts(0)
            If parts.Length > 1 Then value = parts(1)
            If cntrlType > 0 And param > "" Then
                If cntrlType = 1 Then
                    sb.Append("tBox_")
                ElseIf cntrlType = 2 Then
                    sb.Append("cBox_")
                End If
                sb.Append(Replace(param, "\", "_"))
                ' A control that is not found, or is neither a TextBox nor an HtmlInputCheckBox,
                ' is left unchanged.
                control = parentUserControl.FindControl(sb.ToString)
                If control IsNot Nothing Then
                    If TypeOf control Is TextBox Then
                        CType(control, TextBox).Text = value
                    ElseIf TypeOf control Is HtmlControls.HtmlInputCheckBox Then
                        trueFalseCheck = False
                        If value > "" Then
                            If value = 1 Or value.ToLower Then
                                trueFalseCheck = True
                            End If
                        End If
                        CType(control, HtmlControls.HtmlInputCheckBox).Checked = trueFalseCheck
                    End If
                End If
            End If
        Next
    End Sub

End Class
