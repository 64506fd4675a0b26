Option Strict On
Option Explicit On

Namespace ASP
<System.Runtime.CompilerServices.CompilerGlobalScope()>
Public Class editor_phone_params_accounts_aspx
    Inherits Global.editor_phone_params_accounts

    Private Shared __initialized As Boolean
    Private Shared __fileDependencies As Object
    Private Shared __PageInspector_SetTraceDataMethod As System.Reflection.MethodInfo = __PageInspector_LoadHelper("SetTraceData")

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        MyBase.New()
        Me.AppRelativeVirtualPath = "~/editor/phone_params/accounts.aspx"
        If Not __initialized Then
            Dim dependencies(5) As String
            dependencies(0) = "~/editor/phone_params/accounts.aspx"
            dependencies(1) = "~/editor/builder/mp_popup.master"
            dependencies(2) = "~/editor/builder/mp_popup.master.vb"
            dependencies(3) = "~/editor/phone_params/accounts.aspx.vb"
            dependencies(4) = "~/editor/builder/alphaIndex.ascx"
            dependencies(5) = "~/editor/builder/alphaIndex.ascx.vb"
            __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
            __initialized = True
        End If
        Me.Server.ScriptTimeout = 30000000
    End Sub

    Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
        Get
            Return False
        End Get
    End Property

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control2() As System.Web.UI.LiteralControl
        Dim literal As New System.Web.UI.LiteralControl(vbCrLf & vbCrLf)
        literal.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 382, 4, True})
        Return literal
    End Function

    Private Shared Function __PageInspector_LoadHelper(ByVal helperName As String) As System.Reflection.MethodInfo
        Dim helperType As System.Type = System.Type.GetType("Microsoft.WebTools.BrowserLink.Runtime.WebForms.TraceHelpers, Microsoft.WebTools.BrowserLink.Tracing, Version=16.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", False, False)
        If helperType IsNot Nothing Then
            Return helperType.GetMethod(helperName)
        Else
            Return Nothing
        End If
    End Function

    Private Sub __PageInspector_SetTraceData(ByVal parameters As Object())
        If __PageInspector_SetTraceDataMethod IsNot Nothing Then
            __PageInspector_SetTraceDataMethod.Invoke(Nothing, parameters)
        End If
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlhid_SchemeGUID() As System.Web.UI.WebControls.HiddenField
        Dim ctrl As New System.Web.UI.WebControls.HiddenField()
        hid_SchemeGUID = ctrl
        ctrl.TemplateControl = Me
        ctrl.ID = "hid_SchemeGUID"
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 386, 54, False})
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control3() As System.Web.UI.LiteralControl
        Dim literal As New System.Web.UI.LiteralControl(vbCrLf)
        literal.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 440, 2, True})
        Return literal
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlhid_AlphaIndex() As System.Web.UI.WebControls.HiddenField
        Dim ctrl As New System.Web.UI.WebControls.HiddenField()
        hid_AlphaIndex = ctrl
        ctrl.TemplateControl = Me
        ctrl.ID = "hid_AlphaIndex"
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 442, 54, False})
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control4() As System.Web.UI.LiteralControl
        Dim literal As New System.Web.UI.LiteralControl(vbCrLf)
        literal.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 496, 2, True})
        Return literal
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlhid_gridExpands() As System.Web.UI.WebControls.HiddenField
        Dim ctrl As New System.Web.UI.WebControls.HiddenField()
        hid_gridExpands = ctrl
        ctrl.TemplateControl = Me
        ctrl.ID = "hid_gridExpands"
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 498, 55, False})
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control5() As System.Web.UI.LiteralControl
        Dim literal As New System.Web.UI.LiteralControl(vbCrLf)
        literal.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 553, 2, True})
        Return literal
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlhid_AvailableGroups() As System.Web.UI.WebControls.HiddenField
        Dim ctrl As New System.Web.UI.WebControls.HiddenField()
        hid_AvailableGroups = ctrl
        ctrl.TemplateControl = Me
        ctrl.ID = "hid_AvailableGroups"
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 555, 59, False})
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control6() As System.Web.UI.LiteralControl
        Dim literal As New System.Web.UI.LiteralControl(vbCrLf)
        literal.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 614, 2, True})
        Return literal
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlhid_AccountGUID() As System.Web.UI.WebControls.HiddenField
        Dim ctrl As New System.Web.UI.WebControls.HiddenField()
        hid_AccountGUID = ctrl
        ctrl.TemplateControl = Me
        ctrl.ID = "hid_AccountGUID"
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 616, 55, False})
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control7() As System.Web.UI.LiteralControl
        Dim literal As New System.Web.UI.LiteralControl(vbCrLf)
        literal.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 671, 2, True})
        Return literal
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlhid_AccountImportGroupGUID() As System.Web.UI.WebControls.HiddenField
        Dim ctrl As New System.Web.UI.WebControls.HiddenField()
        hid_AccountImportGroupGUID = ctrl
        ctrl.TemplateControl = Me
        ctrl.ID = "hid_AccountImportGroupGUID"
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 673, 66, False})
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control8() As System.Web.UI.LiteralControl
        Dim literal As New System.Web.UI.LiteralControl(vbCrLf)
        literal.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 739, 2, True})
        Return literal
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlhid_GridExpandedIndexes() As System.Web.UI.WebControls.HiddenField
        Dim ctrl As New System.Web.UI.WebControls.HiddenField()
        hid_GridExpandedIndexes = ctrl
        ctrl.TemplateControl = Me
        ctrl.ID = "hid_GridExpandedIndexes"
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 741, 63, False})
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control9() As System.Web.UI.LiteralControl
        Dim literal As New System.Web.UI.LiteralControl(vbCrLf & vbCrLf & "<table cellpadding=""5"" cellspacing=""0"" class=""filterBox"">" & vbCrLf & "    <tr>" & vbCrLf & "        <td>")
        literal.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 804, 85, True})
        Return literal
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControllbl_filter() As System.Web.UI.WebControls.Label
        Dim ctrl As New System.Web.UI.WebControls.Label()
        lbl_filter = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "lbl_filter"
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 889, 44, False})
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control10() As System.Web.UI.LiteralControl
        Dim literal As New System.Web.UI.LiteralControl("</td>" & vbCrLf & "        <td>")
        literal.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 933, 19, True})
        Return literal
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControldd_filter() As System.Web.UI.WebControls.DropDownList
        Dim ctrl As New System.Web.UI.WebControls.DropDownList()
        dd_filter = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "dd_filter"
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 952, 50, False})
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control11() As System.Web.UI.LiteralControl
        Dim literal As New System.Web.UI.LiteralControl("</td>" & vbCrLf & "        <td>")
        literal.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1002, 19, True})
        Return literal
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControltBox_filter() As System.Web.UI.WebControls.TextBox
        Dim ctrl As New System.Web.UI.WebControls.TextBox()
        tBox_filter = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "tBox_filter"
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1021, 47, False})
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control12() As System.Web.UI.LiteralControl
        Dim literal As New System.Web.UI.LiteralControl("</td>" & vbCrLf & "        <td>")
        literal.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1068, 19, True})
        Return literal
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlbtn_setFilter() As System.Web.UI.WebControls.ImageButton
        Dim ctrl As New System.Web.UI.WebControls.ImageButton()
        btn_setFilter = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "btn_setFilter"
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1087, 53, False})
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control13() As System.Web.UI.LiteralControl
        Dim literal As New System.Web.UI.LiteralControl("</td>" & vbCrLf & "        <td>")
        literal.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1140, 19, True})
        Return literal
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlbtn_clearFilter() As System.Web.UI.WebControls.ImageButton
        Dim ctrl As New System.Web.UI.WebControls.ImageButton()
        btn_clearFilter = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "btn_clearFilter"
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1159, 55, False})
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control14() As System.Web.UI.LiteralControl
        Dim literal As New System.Web.UI.LiteralControl("</td>" & vbCrLf & "    </tr>" & vbCrLf & "</table>" & vbCrLf & vbCrLf)
        literal.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1214, 30, True})
        Return literal
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control15() As System.Web.UI.LiteralControl
        Dim literal As New System.Web.UI.LiteralControl(vbCrLf & "    <table cellpadding=""5"" cellspacing=""0"">" & vbCrLf & "        <tr>" & vbCrLf & "            <td>")
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1282, 77, True})
        Return literal
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControllbl_Groups() As System.Web.UI.WebControls.Label
        Dim ctrl As New System.Web.UI.WebControls.Label()
        lbl_Groups = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "lbl_Groups"
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1359, 44, False})
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control16() As System.Web.UI.LiteralControl
        Dim literal As New System.Web.UI.LiteralControl("</td>" & vbCrLf & "            <td>")
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1403, 23, True})
        Return literal
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControldd_Groups() As System.Web.UI.WebControls.DropDownList
        Dim ctrl As New System.Web.UI.WebControls.DropDownList()
        dd_Groups = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "dd_Groups"
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1426, 50, False})
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control17() As System.Web.UI.LiteralControl
        Dim literal As New System.Web.UI.LiteralControl("</td>" & vbCrLf & "            <td>")
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1476, 23, True})
        Return literal
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlbtn_ReassignAccount() As System.Web.UI.WebControls.ImageButton
        Dim ctrl As New System.Web.UI.WebControls.ImageButton()
        btn_ReassignAccount = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "btn_ReassignAccount"
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1499, 59, False})
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control18() As System.Web.UI.LiteralControl
        Dim literal As New System.Web.UI.LiteralControl("</td>" & vbCrLf & "        </tr>" & vbCrLf & "    </table>" & vbCrLf)
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1558, 36, True})
        Return literal
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControldiv_reassign() As System.Web.UI.HtmlControls.HtmlGenericControl
        Dim ctrl As New System.Web.UI.HtmlControls.HtmlGenericControl("div")
        div_reassign = ctrl
        ctrl.TemplateControl = Me
        ctrl.ID = "div_reassign"
        Dim openingLiteral As System.Web.UI.LiteralControl = __BuildControl__control15()
        Dim parser As System.Web.UI.IParserAccessor = ctrl
        parser.AddParsedSubObject(openingLiteral)
        parser.AddParsedSubObject(__BuildControllbl_Groups())
        parser.AddParsedSubObject(__BuildControl__control16())
        parser.AddParsedSubObject(__BuildControldd_Groups())
        parser.AddParsedSubObject(__BuildControl__control17())
        parser.AddParsedSubObject(__BuildControlbtn_ReassignAccount())
        parser.AddParsedSubObject(__BuildControl__control18())
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1244, 356, False})
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control19() As System.Web.UI.LiteralControl
        Dim literal As New System.Web.UI.LiteralControl(vbCrLf & vbCrLf)
        literal.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1600, 4, True})
        Return literal
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control20() As System.Web.UI.LiteralControl
        Dim literal As New System.Web.UI.LiteralControl(vbCrLf & "    ")
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1640, 6, True})
        Return literal
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlupl_import() As System.Web.UI.WebControls.FileUpload
        Dim ctrl As New System.Web.UI.WebControls.FileUpload()
        upl_import = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "upl_import"
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1748, 49, False})
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control24() As System.Web.UI.HtmlControls.HtmlTableCell
        Dim cell As New System.Web.UI.HtmlControls.HtmlTableCell("td")
        Dim child As System.Web.UI.WebControls.FileUpload = __BuildControlupl_import()
        Dim parser As System.Web.UI.IParserAccessor = cell
        parser.AddParsedSubObject(child)
        Me.__PageInspector_SetTraceData(New Object() {cell, Nothing, 1744, 58, False})
        Return cell
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlcBox_removeExisting() As System.Web.UI.WebControls.CheckBox
        Dim ctrl As New System.Web.UI.WebControls.CheckBox()
        cBox_removeExisting = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "cBox_removeExisting"
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1820, 56, False})
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control25() As System.Web.UI.HtmlControls.HtmlTableCell
        Dim cell As New System.Web.UI.HtmlControls.HtmlTableCell("td")
        Dim child As System.Web.UI.WebControls.CheckBox = __BuildControlcBox_removeExisting()
        Dim parser As System.Web.UI.IParserAccessor = cell
        parser.AddParsedSubObject(child)
        Me.__PageInspector_SetTraceData(New Object() {cell, Nothing, 1816, 65, False})
        Return cell
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlbtn_import() As System.Web.UI.WebControls.ImageButton
        Dim ctrl As New System.Web.UI.WebControls.ImageButton()
        btn_import = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "btn_import"
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1899, 50, False})
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control26() As System.Web.UI.HtmlControls.HtmlTableCell
        Dim cell As New System.Web.UI.HtmlControls.HtmlTableCell("td")
        Dim child As System.Web.UI.WebControls.ImageButton = __BuildControlbtn_import()
        Dim parser As System.Web.UI.IParserAccessor = cell
        parser.AddParsedSubObject(child)
        Me.__PageInspector_SetTraceData(New Object() {cell, Nothing, 1895, 59, False})
        Return cell
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control23(ByVal __ctrl As System.Web.UI.HtmlControls.HtmlTableCellCollection)
        Dim firstCell As System.Web.UI.HtmlControls.HtmlTableCell = __BuildControl__control24()
        __ctrl.Add(firstCell)
        Dim secondCell As System.Web.UI.HtmlControls.HtmlTableCell = __BuildControl__control25()
        __ctrl.Add(secondCell)
        Dim thirdCell As System.Web.UI.HtmlControls.HtmlTableCell = __BuildControl__control26()
        __ctrl.Add(thirdCell)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control22() As System.Web.UI.HtmlControls.HtmlTableRow
        Dim row As New System.Web.UI.HtmlControls.HtmlTableRow()
        __BuildControl__control23(row.Cells)
        Me.__PageInspector_SetTraceData(New Object() {row, Nothing, 1726, 243, False})
        Return row
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControllbl_ImportAccountsInfo() As System.Web.UI.WebControls.Label
        Dim ctrl As New System.Web.UI.WebControls.Label()
        lbl_ImportAccountsInfo = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "lbl_ImportAccountsInfo"
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2013, 56, False})
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control29() As System.Web.UI.HtmlControls.HtmlTableCell
        Dim cell As New System.Web.UI.HtmlControls.HtmlTableCell("td")
        cell.ColSpan = 3
        Dim child As System.Web.UI.WebControls.Label = __BuildControllbl_ImportAccountsInfo()
        Dim parser As System.Web.UI.IParserAccessor = cell
        parser.AddParsedSubObject(child)
        Me.__PageInspector_SetTraceData(New Object() {cell, Nothing, 1997, 77, False})
        Return cell
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control28(ByVal __ctrl As System.Web.UI.HtmlControls.HtmlTableCellCollection)
        Dim cell As System.Web.UI.HtmlControls.HtmlTableCell = __BuildControl__control29()
        __ctrl.Add(cell)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control27() As System.Web.UI.HtmlControls.HtmlTableRow
        Dim row As New System.Web.UI.HtmlControls.HtmlTableRow()
        __BuildControl__control28(row.Cells)
        Me.__PageInspector_SetTraceData(New Object() {row, Nothing, 1979, 110, False})
        Return row
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control21(ByVal __ctrl As System.Web.UI.HtmlControls.HtmlTableRowCollection)
        Dim firstRow As System.Web.UI.HtmlControls.HtmlTableRow = __BuildControl__control22()
        __ctrl.Add(firstRow)
        Dim secondRow As System.Web.UI.HtmlControls.HtmlTableRow = __BuildControl__control27()
        __ctrl.Add(secondRow)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControltbl_import() As System.Web.UI.HtmlControls.HtmlTable
        Dim ctrl As New System.Web.UI.HtmlControls.HtmlTable()
        tbl_import = ctrl
        ctrl.CellPadding = 0
        ctrl.CellSpacing = 0
        ctrl.ID = "tbl_import"
        __BuildControl__control21(ctrl.Rows)
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1646, 457, False})
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control30() As System.Web.UI.LiteralControl
        Dim literal As New System.Web.UI.LiteralControl(vbCrLf)
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 2103, 2, True})
        Return literal
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControldiv_import() As System.Web.UI.HtmlControls.HtmlGenericControl
        Dim ctrl As New System.Web.UI.HtmlControls.HtmlGenericControl("div")
        div_import = ctrl
        ctrl.TemplateControl = Me
        ctrl.ID = "div_import"
        Dim openingLiteral As System.Web.UI.LiteralControl = __BuildControl__control20()
        Dim parser As System.Web.UI.IParserAccessor = ctrl
        parser.AddParsedSubObject(openingLiteral)
        parser.AddParsedSubObject(__BuildControltbl_import())
        parser.AddParsedSubObject(__BuildControl__control30())
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1604, 507, False})
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control31() As System.Web.UI.LiteralControl
        Dim literal As New System.Web.UI.LiteralControl(vbCrLf & vbCrLf & "<table cellpadding=""0"" cellspacing=""0"" class=""holderContent"">" & vbCrLf & "    <tr>" & vbCrLf & "        <td style=""padding-bottom:3px;"">" & vbCrLf & "            ")
        literal.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 2111, 131, True})
        Return literal
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlalphaIndex() As editor_builder_alphaindex_ascx
        Dim ctrl As New editor_builder_alphaindex_ascx()
        alphaIndex = ctrl
        ctrl.InitializeAsUserControl(Me.Page)
        ctrl.ID = "alphaIndex"
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2242, 49, False})
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control32() As System.Web.UI.LiteralControl
        Dim literal As New System.Web.UI.LiteralControl(vbCrLf & "        </td>" & vbCrLf & "    </tr>" & vbCrLf & "    <tr>" & vbCrLf & "        <td>")
        literal.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 2291, 50, True})
        Return literal
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlrGrid() As Telerik.Web.UI.RadGrid
        Dim ctrl As New Telerik.Web.UI.RadGrid()
        rGrid = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "rGrid"
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2341, 45, False})
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control33() As System.Web.UI.LiteralControl
        Dim literal As New System.Web.UI.LiteralControl("</td>" & vbCrLf & "    </tr>" & vbCrLf & "</table>" & vbCrLf & vbCrLf)
        literal.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 2386, 30, True})
        Return literal
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControlContent1(ByVal __ctrl As System.Web.UI.Control)
        Dim openingLiteral As System.Web.UI.LiteralControl = __BuildControl__control2()
        Dim parser As System.Web.UI.IParserAccessor = __ctrl
        parser.AddParsedSubObject(openingLiteral)
        parser.AddParsedSubObject(__BuildControlhid_SchemeGUID())
        parser.AddParsedSubObject(__BuildControl__control3())
        parser.AddParsedSubObject(__BuildControlhid_AlphaIndex())
        parser.AddParsedSubObject(__BuildControl__control4())
        parser.AddParsedSubObject(__BuildControlhid_gridExpands())
        parser.AddParsedSubObject(__BuildControl__control5())
        parser.AddParsedSubObject(__BuildControlhid_AvailableGroups())
        parser.AddParsedSubObject(__BuildControl__control6())
        parser.AddParsedSubObject(__BuildControlhid_AccountGUID())
        parser.AddParsedSubObject(__BuildControl__control7())
        parser.AddParsedSubObject(__BuildControlhid_AccountImportGroupGUID())
        parser.AddParsedSubObject(__BuildControl__control8())
        parser.AddParsedSubObject(__BuildControlhid_GridExpandedIndexes())
        parser.AddParsedSubObject(__BuildControl__control9())
        parser.AddParsedSubObject(__BuildControllbl_filter())
        parser.AddParsedSubObject(__BuildControl__control10())
        parser.AddParsedSubObject(__BuildControldd_filter())
        parser.AddParsedSubObject(__BuildControl__control11())
        parser.AddParsedSubObject(__BuildControltBox_filter())
        parser.AddParsedSubObject(__BuildControl__control12())
        parser.AddParsedSubObject(__BuildControlbtn_setFilter())
        parser.AddParsedSubObject(__BuildControl__control13())
        parser.AddParsedSubObject(__BuildControlbtn_clearFilter())
        parser.AddParsedSubObject(__BuildControl__control14())
        parser.AddParsedSubObject(__BuildControldiv_reassign())
        parser.AddParsedSubObject(__BuildControl__control19())
        parser.AddParsedSubObject(__BuildControldiv_import())
        parser.AddParsedSubObject(__BuildControl__control31())
        parser.AddParsedSubObject(__BuildControlalphaIndex())
        parser.AddParsedSubObject(__BuildControl__control32())
        parser.AddParsedSubObject(__BuildControlrGrid())
        parser.AddParsedSubObject(__BuildControl__control33())
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControlTree(ByVal __ctrl As editor_phone_params_accounts_aspx)
        __ctrl.MasterPageFile = "~/editor/builder/mp_popup.master"
        __ctrl.EnableEventValidation = False
        Me.InitializeCulture()
        Me.AddContentTemplate("cph_01", New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf __BuildControlContent1)))
        Dim parser As System.Web.UI.IParserAccessor = __ctrl
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbCrLf))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        Me.__BuildControlTree(Me)
        Me.AddWrappedFileDependencies(__fileDependencies)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Overrides Function GetTypeHashCode() As Integer
        Return -1358682873
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
        MyBase.ProcessRequest(context)
    End Sub
End Class
End Namespace
