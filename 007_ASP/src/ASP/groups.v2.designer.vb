Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class editor_phone_params_groups_v2_aspx
        Inherits Global.editor_phone_params_groups_v2

        Private Shared __initialized As Boolean

        Private Shared __fileDependencies As Object

        Private Shared __PageInspector_SetTraceDataMethod As System.Reflection.MethodInfo = __PageInspector_LoadHelper("SetTraceData")

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Sub New()
            MyBase.New()
            Me.AppRelativeVirtualPath = "~/editor/phone_params/groups.v2.aspx"
            If Not __initialized Then
                Dim dependencies As String() = New String(3) {}
                dependencies(0) = "~/editor/phone_params/groups.v2.aspx"
                dependencies(1) = "~/editor/builder/mp_popup2.master"
                dependencies(2) = "~/editor/builder/mp_popup2.master.vb"
                dependencies(3) = "~/editor/phone_params/groups.v2.aspx.vb"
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
        Private Function __BuildControl__control2() As LiteralControl
            Dim __ctrl As LiteralControl = New LiteralControl(vbCrLf & vbCrLf & "    ")
            __ctrl.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 255, 8, True})
            Return __ctrl
        End Function

        Private Shared Function __PageInspector_LoadHelper(ByVal helperName As String) As System.Reflection.MethodInfo
            Dim helperClass As System.Type = System.Type.GetType("Microsoft.WebTools.BrowserLink.Runtime.WebForms.TraceHelpers, Microsoft.WebTools.BrowserLink.Tracing, Version=16.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", False, False)
            If helperClass IsNot Nothing Then
                Return helperClass.GetMethod(helperName)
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
        Private Function __BuildControlhid_SchemeGUID() As HiddenField
            Dim __ctrl As HiddenField = New HiddenField()
            Me.hid_SchemeGUID = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ID = "hid_SchemeGUID"
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 263, 54, False})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control3() As LiteralControl
            Dim __ctrl As LiteralControl = New LiteralControl(vbCrLf & "    ")
            __ctrl.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 317, 6, True})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlhid_AccountImportGroupGUID() As HiddenField
            Dim __ctrl As HiddenField = New HiddenField()
            Me.hid_AccountImportGroupGUID = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ID = "hid_AccountImportGroupGUID"
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 323, 66, False})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control4() As LiteralControl
            Dim __ctrl As LiteralControl = New LiteralControl(vbCrLf & vbCrLf & "    ")
            __ctrl.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 389, 8, True})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlrGrid() As Global.Telerik.Web.UI.RadGrid
            Dim __ctrl As Global.Telerik.Web.UI.RadGrid = New Global.Telerik.Web.UI.RadGrid()
            Me.rGrid = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "rGrid"
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 397, 45, False})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control5() As LiteralControl
            Dim __ctrl As LiteralControl = New LiteralControl(vbCrLf & vbCrLf & "    ")
            __ctrl.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 442, 8, True})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control6() As LiteralControl
            Dim __ctrl As LiteralControl = New LiteralControl(vbCrLf & "        ")
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 508, 10, True})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlupl_import() As FileUpload
            Dim __ctrl As FileUpload = New FileUpload()
            Me.upl_import = __ctrl
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "upl_import"
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 628, 49, False})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control10() As HtmlTableCell
            Dim __ctrl As HtmlTableCell = New HtmlTableCell("td")
            Dim __child As FileUpload = Me.__BuildControlupl_import()
            Dim __parser As IParserAccessor = CType(__ctrl, IParserAccessor)
            __parser.AddParsedSubObject(__child)
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 624, 58, False})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlcBox_removeExisting() As CheckBox
            Dim __ctrl As CheckBox = New CheckBox()
            Me.cBox_removeExisting = __ctrl
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "cBox_removeExisting"
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 704, 56, False})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control11() As HtmlTableCell
            Dim __ctrl As HtmlTableCell = New HtmlTableCell("td")
            Dim __child As CheckBox = Me.__BuildControlcBox_removeExisting()
            Dim __parser As IParserAccessor = CType(__ctrl, IParserAccessor)
            __parser.AddParsedSubObject(__child)
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 700, 65, False})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlbtn_import() As ImageButton
            Dim __ctrl As ImageButton = New ImageButton()
            Me.btn_import = __ctrl
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "btn_import"
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 787, 50, False})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control12() As HtmlTableCell
            Dim __ctrl As HtmlTableCell = New HtmlTableCell("td")
            Dim __child As ImageButton = Me.__BuildControlbtn_import()
            Dim __parser As IParserAccessor = CType(__ctrl, IParserAccessor)
            __parser.AddParsedSubObject(__child)
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 783, 59, False})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control9(ByVal __ctrl As HtmlTableCellCollection)
            Dim cell1 As HtmlTableCell = Me.__BuildControl__control10()
            __ctrl.Add(cell1)
            Dim cell2 As HtmlTableCell = Me.__BuildControl__control11()
            __ctrl.Add(cell2)
            Dim cell3 As HtmlTableCell = Me.__BuildControl__control12()
            __ctrl.Add(cell3)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control8() As HtmlTableRow
            Dim __ctrl As HtmlTableRow = New HtmlTableRow()
            Me.__BuildControl__control9(__ctrl.Cells)
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 602, 259, False})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControllbl_ImportAccountsInfo() As Label
            Dim __ctrl As Label = New Label()
            Me.lbl_ImportAccountsInfo = __ctrl
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "lbl_ImportAccountsInfo"
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 913, 56, False})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control15() As HtmlTableCell
            Dim __ctrl As HtmlTableCell = New HtmlTableCell("td")
            __ctrl.ColSpan = 3
            Dim __child As Label = Me.__BuildControllbl_ImportAccountsInfo()
            Dim __parser As IParserAccessor = CType(__ctrl, IParserAccessor)
            __parser.AddParsedSubObject(__child)
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 897, 77, False})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control14(ByVal __ctrl As HtmlTableCellCollection)
            Dim cell1 As HtmlTableCell = Me.__BuildControl__control15()
            __ctrl.Add(cell1)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control13() As HtmlTableRow
            Dim __ctrl As HtmlTableRow = New HtmlTableRow()
            Me.__BuildControl__control14(__ctrl.Cells)
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 875, 118, False})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control7(ByVal __ctrl As HtmlTableRowCollection)
            Dim row1 As HtmlTableRow = Me.__BuildControl__control8()
            __ctrl.Add(row1)
            Dim row2 As HtmlTableRow = Me.__BuildControl__control13()
            __ctrl.Add(row2)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControltbl_import() As HtmlTable
            Dim __ctrl As HtmlTable = New HtmlTable()
            Me.tbl_import = __ctrl
            __ctrl.CellPadding = 0
            __ctrl.CellSpacing = 0
            __ctrl.ID = "tbl_import"
            Me.__BuildControl__control7(__ctrl.Rows)
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 518, 493, False})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control16() As LiteralControl
            Dim __ctrl As LiteralControl = New LiteralControl(vbCrLf & "    ")
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 1011, 6, True})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControldiv_import() As HtmlGenericControl
            Dim __ctrl As HtmlGenericControl = New HtmlGenericControl("div")
            Me.div_import = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ID = "div_import"
            CType(__ctrl, IAttributeAccessor).SetAttribute("style", "display:none;")
            Dim leading As LiteralControl = Me.__BuildControl__control6()
            Dim table As HtmlTable
            Dim trailing As LiteralControl
            Dim __parser As IParserAccessor = CType(__ctrl, IParserAccessor)
            __parser.AddParsedSubObject(leading)
            table = Me.__BuildControltbl_import()
            __parser.AddParsedSubObject(table)
            trailing = Me.__BuildControl__control16()
            __parser.AddParsedSubObject(trailing)
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 450, 573, False})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control17() As LiteralControl
            Dim __ctrl As LiteralControl = New LiteralControl(vbCrLf & vbCrLf)
            __ctrl.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 1023, 4, True})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlContent1(ByVal __ctrl As Control)
            Dim literal1 As LiteralControl = Me.__BuildControl__control2()
            Dim schemeField As HiddenField
            Dim literal2 As LiteralControl
            Dim importGroupField As HiddenField
            Dim literal3 As LiteralControl
            Dim grid As Global.Telerik.Web.UI.RadGrid
            Dim literal4 As LiteralControl
            Dim importDiv As HtmlGenericControl
            Dim literal5 As LiteralControl
            Dim __parser As IParserAccessor = CType(__ctrl, IParserAccessor)
            __parser.AddParsedSubObject(literal1)
            schemeField = Me.__BuildControlhid_SchemeGUID()
            __parser.AddParsedSubObject(schemeField)
            literal2 = Me.__BuildControl__control3()
            __parser.AddParsedSubObject(literal2)
            importGroupField = Me.__BuildControlhid_AccountImportGroupGUID()
            __parser.AddParsedSubObject(importGroupField)
            literal3 = Me.__BuildControl__control4()
            __parser.AddParsedSubObject(literal3)
            grid = Me.__BuildControlrGrid()
            __parser.AddParsedSubObject(grid)
            literal4 = Me.__BuildControl__control5()
            __parser.AddParsedSubObject(literal4)
            importDiv = Me.__BuildControldiv_import()
            __parser.AddParsedSubObject(importDiv)
            literal5 = Me.__BuildControl__control17()
            __parser.AddParsedSubObject(literal5)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal __ctrl As editor_phone_params_groups_v2_aspx)
            __ctrl.Title = ""
            __ctrl.MasterPageFile = "~/editor/builder/mp_popup2.master"
            Me.InitializeCulture()
            Me.AddContentTemplate("cph_01", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControlContent1)))
            Dim __parser As IParserAccessor = CType(__ctrl, IParserAccessor)
            __parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            Me.__BuildControlTree(Me)
            Me.AddWrappedFileDependencies(__fileDependencies)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            Return -598850928
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
