Imports System.Reflection
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class editor_system_importexport_aspx
        Inherits Global.editor_system_importExport

        ''' <summary>
        ''' Shared across all instances in the application domain. It stays False until a
        ''' construction has stored the dependency list, and it is never reset.
        ''' </summary>
        Private Shared __initialized As Boolean
        ''' <summary>
        ''' Holds the value returned by GetWrappedFileDependencies for the four paths listed in the
        ''' constructor. Every instance passes the same object to AddWrappedFileDependencies in
        ''' FrameworkInitialize.
        ''' </summary>
        Private Shared __fileDependencies As Object
        ''' <summary>
        ''' A shared field initializer runs once when the type is first used. The reflection lookup
        ''' therefore happens once per application domain, not once per request, and a Nothing
        ''' result stays in place for the life of the domain.
        ''' </summary>
        Private Shared __PageInspector_SetTraceDataMethod As MethodInfo = __PageInspector_LoadHelper("SetTraceData")

        ''' <summary>
        ''' Members marked DebuggerNonUserCode are stepped over when only user code is debugged.
        ''' Stepping into the page therefore lands in the code-behind rather than in this
        ''' tree-building code.
        ''' </summary>
        <DebuggerNonUserCode()>
        Public Sub New()
            ' The page's own app-relative path. Relative URLs such as the "~/" master page path
            ' set in __BuildControlTree are resolved against it.
            Me.AppRelativeVirtualPath = "~/editor/system/importExport.aspx"
            ' The dependency list is built once per application domain and shared by every
            ' instance of the page. Later constructions skip this block.
            If Not __initialized Then
                ' Editing any of these four files invalidates the compiled page, and it is rebuilt
                ' on the next request.
                Dim dependencies As String() = New String() { _
                    "~/editor/system/importExport.aspx", _
                    "~/editor/builder/mp_editor.master", _
                    "~/editor/builder/mp_editor.master.vb", _
                    "~/editor/system/importExport.aspx.vb"}
                ' Turns the virtual paths into the form AddWrappedFileDependencies accepts. The
                ' result is kept in the shared field, so later requests reuse it instead of
                ' rebuilding it.
                __fileDependencies = GetWrappedFileDependencies(dependencies)
                ' Set only after the list is stored. If GetWrappedFileDependencies throws, the
                ' flag stays False and the next construction tries again.
                __initialized = True
            End If
            ' ScriptTimeout is in seconds. A value of 30000000 lets a request run for about 347
            ' days (30000000 / 86400), which in practice removes the limit for long imports and
            ' backup runs. ASP.NET enforces this limit only when debug compilation is off.
            Server.ScriptTimeout = 30000000
        End Sub

        ''' <summary>
        ''' Returning False matches AutoEventWireup="false". Methods named like Page_Load are not
        ''' bound by name, so handlers in the code-behind must be attached with Handles or
        ''' AddHandler.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Called only from the shared field initializer, with the method name "SetTraceData". It
        ''' returns the public method found on the helper type, or Nothing.
        ''' </summary>
        Private Shared Function __PageInspector_LoadHelper(helperName As String) As MethodInfo
            ' The tracing helper is looked up by name without throwing. When its assembly is not
            ' loaded, GetType returns Nothing and every trace call below does nothing.
            Dim helperType As Type = Type.GetType("Microsoft.WebTools.BrowserLink.Runtime.WebForms.TraceHelpers, Microsoft.WebTools.BrowserLink.Tracing, Version=16.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", False, False)
            ' Type.GetType was called with throwOnError and ignoreCase both False. A missing or
            ' unloadable assembly therefore yields Nothing rather than an exception, and the type
            ' name must match exactly in case.
            If helperType IsNot Nothing Then
                ' GetMethod with only a name searches public methods and returns Nothing when none
                ' has that name. The caller treats that the same as a missing type.
                Return helperType.GetMethod(helperName)
            Else
                ' A Nothing result is stored in the shared field and turns every later trace call
                ' into a no-op.
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' Each build method calls this once, after the control is configured, with an array whose
        ''' first element is the control just built. The remaining elements are passed through
        ''' unchanged.
        ''' </summary>
        Private Sub __PageInspector_SetTraceData(parameters As Object())
            ' Without the helper this is a no-op, so building and rendering the page never depend
            ' on tracing being present.
            If __PageInspector_SetTraceDataMethod IsNot Nothing Then
                ' Invoking with a Nothing target calls the helper as a Shared method, and the
                ' array elements become its arguments in order. An exception thrown inside the
                ' helper comes back wrapped in a TargetInvocationException and would stop the
                ' build method that called this.
                __PageInspector_SetTraceDataMethod.Invoke(Nothing, parameters)
            End If
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control2() As LiteralControl
            ' Opens div_masterHolder and the export table. The matching closing div is in
            ' __control27, which is added last.
            Dim ctrl As New LiteralControl(vbCrLf & "    " & vbCrLf & "<div class=""div_masterHolder"">" & vbCrLf & vbCrLf & "    <div class=""div_holder"">" & vbCrLf & "        <table cellpadding=""2"" cellspacing=""0"" style=""width:100%"">" & vbCrLf & "            <tr>" & vbCrLf & "                <td colspan=""4"">")
            ' Binds the control to this page as its template control, which is what relative paths
            ' and template lookups on the control resolve against.
            ctrl.TemplateControl = Me
            ' Tracing comes after the control is configured, so the helper sees the finished
            ' literal. With no helper loaded, the call has no effect.
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 244, 190, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControllbl_Export() As Label
            Dim ctrl As New Label()
            ' The field is assigned before the control is returned, so the code-behind can reach
            ' lbl_Export by name. Every build method below does the same for its own control.
            lbl_Export = ctrl
            ctrl.TemplateControl = Me
            ' Applies the page's style sheet theme skin for Label before any property is set here.
            ' The ID set next, and anything the code-behind sets later, take precedence over skin
            ' values. Without a style sheet theme this call changes nothing.
            ctrl.ApplyStyleSheetSkin(Me)
            ' The code-behind and FindControl reach the label through this ID. It must stay unique
            ' among the controls in the same naming container.
            ctrl.ID = "lbl_Export"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 434, 44, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control3() As LiteralControl
            ' Closes the colspan="4" heading row and opens the first of four cells. The four check
            ' boxes that follow each fill one cell, which matches the span of 4 above.
            Dim ctrl As New LiteralControl("</td>" & vbCrLf & "            </tr>" & vbCrLf & "            <tr>" & vbCrLf & "                <td>")
            ctrl.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 478, 64, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlcBox_Agents() As CheckBox
            ' No Text or Checked value is set here, so the caption and initial state come from the
            ' skin or from the code-behind.
            Dim ctrl As New CheckBox()
            cBox_Agents = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "cBox_Agents"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 542, 48, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control4() As LiteralControl
            ' The same separator appears before the third and fourth check box. Each one closes
            ' the current cell and opens the next, so the row ends up with exactly four cells.
            Dim ctrl As New LiteralControl("</td>" & vbCrLf & "                <td>")
            ctrl.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 590, 27, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlcBox_Schemes() As CheckBox
            Dim ctrl As New CheckBox()
            cBox_Schemes = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "cBox_Schemes"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 617, 49, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control5() As LiteralControl
            Dim ctrl As New LiteralControl("</td>" & vbCrLf & "                <td>")
            ctrl.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 666, 27, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlcBox_ParamsError() As CheckBox
            Dim ctrl As New CheckBox()
            cBox_ParamsError = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "cBox_ParamsError"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 693, 53, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control6() As LiteralControl
            ' Opens the fourth and last cell of the check box row, which cBox_Messages fills.
            Dim ctrl As New LiteralControl("</td>" & vbCrLf & "                <td>")
            ctrl.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 746, 27, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlcBox_Messages() As CheckBox
            Dim ctrl As New CheckBox()
            cBox_Messages = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "cBox_Messages"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 773, 50, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control7() As LiteralControl
            ' Closes the four-cell row and opens a full-width row, spanning all four columns, that
            ' holds only the export button.
            Dim ctrl As New LiteralControl("</td>" & vbCrLf & "            </tr>" & vbCrLf & "            <tr>" & vbCrLf & "                <td colspan=""4"">")
            ctrl.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 823, 76, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlbtn_Export() As ImageButton
            ' No ImageUrl is set here, so the image comes from the skin or the code-behind.
            ' Because events are not wired by name, the click reaches a handler only through
            ' Handles or AddHandler.
            Dim ctrl As New ImageButton()
            btn_Export = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btn_Export"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 899, 50, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control8() As LiteralControl
            ' Ends the export section only. div_import follows as a server control and renders its
            ' own opening and closing tags, so no literal emits them.
            Dim ctrl As New LiteralControl("</td>" & vbCrLf & "            </tr>" & vbCrLf & "        </table>" & vbCrLf & "    </div>" & vbCrLf & "    ")
            ' This literal also closes the export section's div_holder, whose opening tag came
            ' from __control2. The div_masterHolder opened there stays open.
            ctrl.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 949, 60, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control9() As LiteralControl
            ' Inside div_import the literals begin at its table and stop after </table>, because
            ' the div tags come from the control itself.
            Dim ctrl As New LiteralControl(vbCrLf & "        <table cellpadding=""2"" cellspacing=""0"" style=""width:100%"">" & vbCrLf & "            <tr>" & vbCrLf & "                <td>")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1064, 108, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControllbl_Import() As Label
            ' Controls inside the three div sections are built the same way as in the export
            ' section, except that TemplateControl is not assigned here.
            Dim ctrl As New Label()
            lbl_Import = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lbl_Import"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1172, 44, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control10() As LiteralControl
            ' Closes the label row and opens the row for the file input. With the next two
            ' literals, the import table has three single-cell rows: label, file input and button.
            Dim ctrl As New LiteralControl("</td>" & vbCrLf & "            </tr>" & vbCrLf & "            <tr>" & vbCrLf & "                <td>")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1216, 64, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlupl_Import() As HtmlInputFile
            ' The file input keeps no server-side view state for its file. The chosen file is read
            ' from the posted form on the request that submits it.
            Dim ctrl As New HtmlInputFile()
            upl_Import = ctrl
            ' The posted file is found by the control's unique name, which comes from this ID and
            ' the naming containers above it. Renaming the ID changes the form field the upload is
            ' read from.
            ctrl.ID = "upl_Import"
            ' Keeps type="file" on the rendered input, so the browser offers a file picker for the
            ' upload.
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "file")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1280, 52, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control11() As LiteralControl
            ' Closes the file input row and opens the row for btn_Import.
            Dim ctrl As New LiteralControl("</td>" & vbCrLf & "            </tr>" & vbCrLf & "            <tr>" & vbCrLf & "                <td>")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1332, 64, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlbtn_Import() As ImageButton
            Dim ctrl As New ImageButton()
            ' The import button is the only postback control in this section. The label and file
            ' input above carry no events.
            btn_Import = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btn_Import"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1396, 50, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control12() As LiteralControl
            ' Closes the last row and the import table. The trailing spaces are whitespace before
            ' the div's own closing tag.
            Dim ctrl As New LiteralControl("</td>" & vbCrLf & "            </tr>" & vbCrLf & "        </table>" & vbCrLf & "    ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1446, 48, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControldiv_import() As HtmlGenericControl
            ' The section is a server control, so the import block can be reached as one control
            ' from the page's code. Its children are added below in markup order.
            Dim ctrl As New HtmlGenericControl("div")
            ' The field is assigned before the children are added, so it refers to the container
            ' itself. The children reach their own fields through their build methods.
            div_import = ctrl
            ctrl.TemplateControl = Me
            ' Uses the same div_holder class as the literal div of the export section, so all four
            ' sections share one style.
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "div_holder")
            ctrl.ID = "div_import"
            ' AddParsedSubObject adds each child to the div's Controls collection in call order,
            ' which is also the order in which they render inside the div.
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(__BuildControl__control9())
            parser.AddParsedSubObject(__BuildControllbl_Import())
            parser.AddParsedSubObject(__BuildControl__control10())
            parser.AddParsedSubObject(__BuildControlupl_Import())
            parser.AddParsedSubObject(__BuildControl__control11())
            parser.AddParsedSubObject(__BuildControlbtn_Import())
            parser.AddParsedSubObject(__BuildControl__control12())
            ' The container is traced after all of its children, so its trace call always comes
            ' after theirs.
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1009, 491, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control13() As LiteralControl
            ' Only whitespace between the closing tag of div_import and the opening tag of
            ' div_primary. Removing it changes spacing in the HTML, not the layout.
            Dim ctrl As New LiteralControl(vbCrLf & "    ")
            ctrl.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1500, 6, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control14() As LiteralControl
            ' Opens div_primary's table. Like the import section, its table tags live inside the
            ' server div, whose own tags come from the HtmlGenericControl.
            Dim ctrl As New LiteralControl(vbCrLf & "        <table cellpadding=""2"" cellspacing=""0"" style=""width:100%"">" & vbCrLf & "            <tr>" & vbCrLf & "                <td>")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1562, 108, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlinfo_AutobackupPrimary() As Label
            Dim ctrl As New Label()
            info_AutobackupPrimary = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "info_AutobackupPrimary"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1670, 56, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control15() As LiteralControl
            ' The empty second cell gives the info row two cells, matching the two-cell rows of
            ' buttons and labels below.
            Dim ctrl As New LiteralControl("</td>" & vbCrLf & "                <td></td>" & vbCrLf & "            </tr>" & vbCrLf & "            <tr>" & vbCrLf & "                <td>")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1726, 91, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlbtn_ImportFromPrimary() As ImageButton
            Dim ctrl As New ImageButton()
            ' ImportFromPrimary and ExportToPrimary sit side by side in one row. Each has a label
            ' in the cell directly beneath it in the next row.
            btn_ImportFromPrimary = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btn_ImportFromPrimary"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1817, 61, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control16() As LiteralControl
            Dim ctrl As New LiteralControl("</td>" & vbCrLf & "                <td>")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1878, 27, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlbtn_ExportToPrimary() As ImageButton
            Dim ctrl As New ImageButton()
            btn_ExportToPrimary = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btn_ExportToPrimary"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1905, 59, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control17() As LiteralControl
            ' Closes the button row and opens the label row. lbl_ImportFromPrimary lands under the
            ' import button and lbl_ExportToPrimary under the export button.
            Dim ctrl As New LiteralControl("</td>" & vbCrLf & "            </tr>" & vbCrLf & "            <tr>" & vbCrLf & "                <td>")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1964, 64, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControllbl_ImportFromPrimary() As Label
            Dim ctrl As New Label()
            lbl_ImportFromPrimary = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lbl_ImportFromPrimary"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2028, 55, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control18() As LiteralControl
            Dim ctrl As New LiteralControl("</td>" & vbCrLf & "                <td>")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2083, 27, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControllbl_ExportToPrimary() As Label
            Dim ctrl As New Label()
            lbl_ExportToPrimary = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lbl_ExportToPrimary"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2110, 53, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control19() As LiteralControl
            ' Closes the label row and the primary table. The div's closing tag comes from the
            ' control itself.
            Dim ctrl As New LiteralControl("</td>" & vbCrLf & "            </tr>" & vbCrLf & "        </table>" & vbCrLf & "    ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2163, 48, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControldiv_primary() As HtmlGenericControl
            ' Laid out as a two-column table: info label plus empty cell, then two buttons, then
            ' one label under each button. That gives three rows of two cells.
            Dim ctrl As New HtmlGenericControl("div")
            div_primary = ctrl
            ctrl.TemplateControl = Me
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "div_holder")
            ctrl.ID = "div_primary"
            Dim parser As IParserAccessor = ctrl
            ' Children are added in markup order. Swapping a literal with the control next to it
            ' breaks the row and cell nesting of this table.
            parser.AddParsedSubObject(__BuildControl__control14())
            parser.AddParsedSubObject(__BuildControlinfo_AutobackupPrimary())
            parser.AddParsedSubObject(__BuildControl__control15())
            parser.AddParsedSubObject(__BuildControlbtn_ImportFromPrimary())
            parser.AddParsedSubObject(__BuildControl__control16())
            parser.AddParsedSubObject(__BuildControlbtn_ExportToPrimary())
            parser.AddParsedSubObject(__BuildControl__control17())
            parser.AddParsedSubObject(__BuildControllbl_ImportFromPrimary())
            parser.AddParsedSubObject(__BuildControl__control18())
            parser.AddParsedSubObject(__BuildControllbl_ExportToPrimary())
            parser.AddParsedSubObject(__BuildControl__control19())
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1506, 711, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control20() As LiteralControl
            ' Only whitespace between div_primary and div_fallback.
            Dim ctrl As New LiteralControl(vbCrLf & "    ")
            ctrl.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2217, 6, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control21() As LiteralControl
            ' Opens div_fallback's table, with the same two-column layout as div_primary.
            Dim ctrl As New LiteralControl(vbCrLf & "        <table cellpadding=""2"" cellspacing=""0"" style=""width:100%"">" & vbCrLf & "            <tr>" & vbCrLf & "                <td>")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2280, 108, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlinfo_AutobackupFallback() As Label
            Dim ctrl As New Label()
            info_AutobackupFallback = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "info_AutobackupFallback"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2388, 57, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control22() As LiteralControl
            ' Same row-closing literal as in the primary section. The empty cell keeps the info
            ' row at two cells.
            Dim ctrl As New LiteralControl("</td>" & vbCrLf & "                <td></td>" & vbCrLf & "            </tr>" & vbCrLf & "            <tr>" & vbCrLf & "                <td>")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2445, 91, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlbtn_ImportFromFallback() As ImageButton
            Dim ctrl As New ImageButton()
            ' The fallback buttons mirror the primary ones under separate fields and IDs, so the
            ' code-behind can tell the two targets apart by which control raised the click.
            btn_ImportFromFallback = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btn_ImportFromFallback"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2536, 62, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control23() As LiteralControl
            Dim ctrl As New LiteralControl("</td>" & vbCrLf & "                <td>")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2598, 27, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlbtn_ExportToFallback() As ImageButton
            Dim ctrl As New ImageButton()
            btn_ExportToFallback = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btn_ExportToFallback"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2625, 60, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control24() As LiteralControl
            Dim ctrl As New LiteralControl("</td>" & vbCrLf & "            </tr>" & vbCrLf & "            <tr>" & vbCrLf & "                <td>")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2685, 64, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControllbl_ImportFromFallback() As Label
            Dim ctrl As New Label()
            lbl_ImportFromFallback = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lbl_ImportFromFallback"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2749, 56, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control25() As LiteralControl
            Dim ctrl As New LiteralControl("</td>" & vbCrLf & "                <td>")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2805, 27, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControllbl_ExportToFallback() As Label
            Dim ctrl As New Label()
            lbl_ExportToFallback = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lbl_ExportToFallback"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2832, 54, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control26() As LiteralControl
            Dim ctrl As New LiteralControl("</td>" & vbCrLf & "            </tr>" & vbCrLf & "        </table>" & vbCrLf & "    ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2886, 48, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControldiv_fallback() As HtmlGenericControl
            ' Built exactly like div_primary, with its own ID. The two sections are siblings under
            ' the content container, not nested.
            Dim ctrl As New HtmlGenericControl("div")
            div_fallback = ctrl
            ctrl.TemplateControl = Me
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "div_holder")
            ctrl.ID = "div_fallback"
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(__BuildControl__control21())
            parser.AddParsedSubObject(__BuildControlinfo_AutobackupFallback())
            parser.AddParsedSubObject(__BuildControl__control22())
            parser.AddParsedSubObject(__BuildControlbtn_ImportFromFallback())
            parser.AddParsedSubObject(__BuildControl__control23())
            parser.AddParsedSubObject(__BuildControlbtn_ExportToFallback())
            parser.AddParsedSubObject(__BuildControl__control24())
            parser.AddParsedSubObject(__BuildControllbl_ImportFromFallback())
            parser.AddParsedSubObject(__BuildControl__control25())
            parser.AddParsedSubObject(__BuildControllbl_ExportToFallback())
            parser.AddParsedSubObject(__BuildControl__control26())
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2223, 717, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control27() As LiteralControl
            ' Closes div_masterHolder, which was opened in __control2. It must stay the final
            ' child of the content.
            Dim ctrl As New LiteralControl(vbCrLf & "    " & vbCrLf & "</div>" & vbCrLf & vbCrLf)
            ' Like the export-section literals, this one is bound to the page as its template
            ' control.
            ctrl.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2940, 18, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControlContent1(__ctrl As Control)
            ' Children render in the order they are added here. Each literal opens or closes the
            ' HTML tags around the control that follows it. For example, __control3 closes the
            ' label cell and opens the first check box cell, so moving one call breaks the table
            ' nesting.
            Dim parser As IParserAccessor = __ctrl
            ' __ctrl is the container the master creates for cph_01. The export section has no
            ' server container, so its label, check boxes and button are direct children of this
            ' container, unlike the three div sections.
            parser.AddParsedSubObject(__BuildControl__control2())
            parser.AddParsedSubObject(__BuildControllbl_Export())
            parser.AddParsedSubObject(__BuildControl__control3())
            parser.AddParsedSubObject(__BuildControlcBox_Agents())
            parser.AddParsedSubObject(__BuildControl__control4())
            parser.AddParsedSubObject(__BuildControlcBox_Schemes())
            parser.AddParsedSubObject(__BuildControl__control5())
            parser.AddParsedSubObject(__BuildControlcBox_ParamsError())
            parser.AddParsedSubObject(__BuildControl__control6())
            parser.AddParsedSubObject(__BuildControlcBox_Messages())
            parser.AddParsedSubObject(__BuildControl__control7())
            parser.AddParsedSubObject(__BuildControlbtn_Export())
            parser.AddParsedSubObject(__BuildControl__control8())
            ' The three div sections are each added as one child. Their inner controls were
            ' already attached inside their own build methods.
            parser.AddParsedSubObject(__BuildControldiv_import())
            ' Whitespace literals sit between the sections so the rendered HTML keeps line breaks
            ' between the divs.
            parser.AddParsedSubObject(__BuildControl__control13())
            parser.AddParsedSubObject(__BuildControldiv_primary())
            parser.AddParsedSubObject(__BuildControl__control20())
            parser.AddParsedSubObject(__BuildControldiv_fallback())
            parser.AddParsedSubObject(__BuildControl__control27())
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControlTree(__ctrl As editor_system_importexport_aspx)
            ' Set during FrameworkInitialize, before PreInit. The code-behind can still replace it
            ' in a PreInit handler, but setting MasterPageFile after PreInit throws
            ' InvalidOperationException.
            __ctrl.MasterPageFile = "~/editor/builder/mp_editor.master"
            ' An InitializeCulture override in the code-behind runs here, before the content
            ' template is registered and before any event of the page lifecycle.
            InitializeCulture()
            ' "cph_01" must match a ContentPlaceHolder ID in mp_editor.master. If it does not, the
            ' page fails when the master is applied.
            AddContentTemplate("cph_01", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlContent1)))
            ' The page itself receives only whitespace. All visible controls reach the page
            ' through the master's placeholder when the template is instantiated.
            Dim parser As IParserAccessor = __ctrl
            ' Only whitespace sits outside the Content control. With a master page, visible output
            ' comes only through the content template registered above.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf))
        End Sub

        <DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            ' The base initialization runs first. The page's own tree is then built on top of it,
            ' and the dependencies are attached last.
            MyBase.FrameworkInitialize()
            ' Registers the master page path and the content template. The fields such as
            ' lbl_Export stay Nothing until the master instantiates the template into cph_01.
            __BuildControlTree(Me)
            ' Attaches the shared dependency list to this instance. The constructor always runs
            ' before FrameworkInitialize, so the list is already stored when this line runs.
            AddWrappedFileDependencies(__fileDependencies)
            ' Request validation is off for this page, matching validateRequest="false". Posted
            ' text that contains markup reaches the handlers unchanged instead of raising an
            ' error.
        End Sub

        <DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            ' A fixed hash for this page type. ASP.NET mixes it into view state validation, so
            ' view state posted from a different page type is rejected.
            Return 1074759972
        End Function

        <DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(context As HttpContext)
            ' Forwards to the base handler unchanged. The whole lifecycle, including master page
            ' setup and the handlers in the code-behind, runs inside this call.
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
