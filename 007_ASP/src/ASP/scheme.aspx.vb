' Builds the server-control tree of a popup editor page for a phone-parameter scheme, and places
' it in the content placeholder "cph_01" of the popup master page. FrameworkInitialize calls
' __BuildControlTree, which sets the master page and registers __BuildControlContent1 as the
' content template. When that template runs, it calls each block builder in render order, and each
' block builder calls its own child builders. Every child builder creates one control, stores it
' in an inherited member so the code-behind can reach it, assigns its ID and reports it to an
' optional tracing helper. Two shared fields hold per-type state: the file-dependency list, which
' the constructor fills before FrameworkInitialize attaches it, and the tracing method found by
' reflection.
Imports System.Reflection
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP

    ''' <summary>
    ''' Page class that ASP.NET instantiates for the scheme editor URL. It inherits all behaviour
    ''' from the code-behind base class and only adds tree construction. Implementing
    ''' IRequiresSessionState gives the request read/write access to session state.
    ''' </summary>
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class editor_phone_params_scheme_aspx
        Inherits Global.editor_phone_params_scheme
        Implements System.Web.SessionState.IRequiresSessionState

        ''' <summary>
        ''' Shared across every instance of the page type. It ensures the dependency list is built
        ''' by the first constructed instance only, so later requests reuse the cached value.
        ''' </summary>
        Private Shared __initialized As Boolean
        ''' <summary>
        ''' Wrapped list of the four source files this page depends on. It is filled once in the
        ''' constructor and attached to every instance in FrameworkInitialize, so a change to any of
        ''' those files is tracked against the page.
        ''' </summary>
        Private Shared __fileDependencies As Object
        ''' <summary>
        ''' Resolved once, when the type is first initialised. It is Nothing whenever the tracing
        ''' assembly or method cannot be found, and that turns every trace call below into a no-op.
        ''' </summary>
        Private Shared __PageInspector_SetTraceDataMethod As MethodInfo = __PageInspector_LoadHelper("SetTraceData")

        ''' <summary>
        ''' Runs on every request, before the framework calls FrameworkInitialize, so the shared
        ''' dependency list always exists by the time it is attached.
        ''' </summary>
        <DebuggerNonUserCode()>
        Public Sub New()
            ' The base code-behind constructor runs first, so anything it sets up exists before
            ' this class fills in path and dependencies.
            MyBase.New()
            ' The app-relative path identifies the page to the framework, for example when it
            ' resolves the relative master page path set later in __BuildControlTree.
            Me.AppRelativeVirtualPath = "~/editor/phone_params/scheme.aspx"
            ' The flag is checked and set without a lock, so more than one early request could
            ' each build the same list. The result is identical either way.
            If Not __initialized Then
                ' In Visual Basic the bound 3 is the last index, so this array has four slots, 0
                ' through 3. All four are filled below, and a fifth dependency would need the
                ' bound raised to 4.
                Dim dependencies(3) As String
                dependencies(0) = "~/editor/phone_params/scheme.aspx"
                dependencies(1) = "~/editor/builder/mp_popup.master"
                dependencies(2) = "~/editor/builder/mp_popup.master.vb"
                dependencies(3) = "~/editor/phone_params/scheme.aspx.vb"
                ' The framework wraps the raw virtual paths into its own dependency form once;
                ' FrameworkInitialize then hands this same object to each page instance.
                __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                ' Set only after the list is stored, so a later instance never sees the flag true
                ' with a missing list.
                __initialized = True
            End If
            ' ScriptTimeout is measured in seconds, so 30,000,000 seconds is about 347 days
            ' (30,000,000 / 86,400 ≈ 347.2). It is set on every construction, not just the first,
            ' because it sits outside the one-time block.
            Me.Server.ScriptTimeout = 30000000
        End Sub

        ''' <summary>
        ''' Returning False means ASP.NET does not bind methods such as Page_Load by their names.
        ''' Any page event handling in the code-behind has to be attached through Handles clauses or
        ''' explicit AddHandler calls.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' First child of the content area: an inline style block for the whole form. .div_inputs
        ''' rows show a label cell 140px wide followed by an input cell, both inline-block at 24px
        ''' line height. .div_force turns its children into padded table cells, and .div_save
        ''' right-aligns the save button.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControl__control2() As LiteralControl
            Dim ctrl As New LiteralControl(vbCrLf & vbCrLf & "    <style>" & vbCrLf &
                "        hr { border:0; width:90%; height:1px; color:silver; background-color:silver; margin:10px 0; }" & vbCrLf &
                "        .div_inputs > div { display:inline-block; line-height:24px; }" & vbCrLf &
                "        .div_inputs > div:first-child { width:140px; }" & vbCrLf &
                "        .div_force { display:table !important; }" & vbCrLf &
                "        .div_force > div { display:table-cell !important; padding:5px; }" & vbCrLf &
                "        .div_save > div { text-align:right; padding:10px; }" & vbCrLf &
                "    </style>" & vbCrLf & vbCrLf & "    ")
            ' Top-level literals in the content template point TemplateControl at the page.
            ' Literals nested inside a server div skip this step and are owned through their
            ' parent instead.
            ctrl.TemplateControl = Me
            ' The array passed to the tracing helper holds the control, Nothing, two integers and
            ' a flag. In this class the flag is True for every literal markup control and False
            ' for every server control or container.
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 293, 452, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' Looks up a static method by name on the Browser Link tracing helper type. It is used
        ''' only by the shared field initialiser above.
        ''' </summary>
        Private Shared Function __PageInspector_LoadHelper(ByVal helperName As String) As MethodInfo
            ' Both False arguments make Type.GetType return Nothing rather than throw when the
            ' assembly is not loadable, and keep the name match case-sensitive. Pages therefore
            ' still work on hosts without the tracing assembly.
            Dim helperType As Type = Type.GetType("Microsoft.WebTools.BrowserLink.Runtime.WebForms.TraceHelpers, Microsoft.WebTools.BrowserLink.Tracing, Version=16.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", False, False)
            If helperType IsNot Nothing Then
                ' GetMethod also returns Nothing when no public method has that name, which leads
                ' to the same silent no-op as a missing type.
                Return helperType.GetMethod(helperName)
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' Every builder in the class funnels through here. Because the null check happens on each
        ''' call, none of the builders needs to know whether tracing is available.
        ''' </summary>
        Private Sub __PageInspector_SetTraceData(ByVal parameters As Object())
            If __PageInspector_SetTraceDataMethod IsNot Nothing Then
                ' Passing Nothing as the target invokes the method as a static method. The
                ' parameters array is forwarded unchanged, so its shape must match what the helper
                ' method expects.
                __PageInspector_SetTraceDataMethod.Invoke(Nothing, parameters)
            End If
        End Sub

        ''' <summary>
        ''' Hidden field placed directly in the content area, ahead of all visible blocks. Unlike
        ''' the visible inputs it gets no stylesheet skin, only its TemplateControl and ID.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControlhid_schemeGUID() As HiddenField
            Dim ctrl As New HiddenField()
            ' This class declares no such member, so the assignment fills one inherited from the
            ' base class. That gives code-behind code a typed handle to the very control that will
            ' be rendered.
            Me.hid_schemeGUID = ctrl
            ctrl.TemplateControl = Me
            ctrl.ID = "hid_schemeGUID"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 745, 54, False})
            Return ctrl
        End Function

        ''' <summary>
        ''' Whitespace-only literal that separates the hidden field from the first block. Removing
        ''' it changes only the rendered whitespace.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControl__control3() As LiteralControl
            Dim ctrl As New LiteralControl(vbCrLf & "    " & vbCrLf & vbCrLf & "    ")
            ctrl.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 799, 14, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' Opens the first input row and its label cell. The matching closing tags live in later
        ''' literals, so rows are stitched together across literal boundaries.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControl__control4() As LiteralControl
            Dim ctrl As New LiteralControl(vbCrLf & "        <div class=""div_inputs"">" & vbCrLf & "            <div>")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 874, 53, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' Label cell of the first row in the description block.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControllbl_GUID() As Label
            Dim ctrl As New Label()
            Me.lbl_GUID = ctrl
            ' The stylesheet skin is applied before anything else is assigned, so properties set
            ' afterwards take precedence over the skin's values. The same order is kept for every
            ' skinned control here.
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lbl_GUID"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 927, 42, False})
            Return ctrl
        End Function

        ''' <summary>
        ''' Closes the label cell and opens the input cell in a single literal. Editing a row's
        ''' markup therefore means changing these shared fragments rather than a self-contained row.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControl__control5() As LiteralControl
            Dim ctrl As New LiteralControl("</div><div>")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 969, 11, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' Text input that sits in the second cell of the first description row, right after its
        ''' label.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControltbox_GUID() As TextBox
            Dim ctrl As New TextBox()
            Me.tbox_GUID = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "tbox_GUID"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 980, 45, False})
            Return ctrl
        End Function

        ''' <summary>
        ''' One literal closes the input cell and the row, then opens the next row and its label
        ''' cell. Inserting or removing a row means splitting or merging literals like this one.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControl__control6() As LiteralControl
            Dim ctrl As New LiteralControl("</div>" & vbCrLf & "        </div>" & vbCrLf & "        <div class=""div_inputs"">" & vbCrLf & "            <div>")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1025, 75, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' Label for the second description row. It follows the same skin-then-ID order as the
        ''' other labels.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControllbl_phoneId() As Label
            Dim ctrl As New Label()
            Me.lbl_phoneId = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lbl_phoneId"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1100, 45, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control7() As LiteralControl
            Dim ctrl As New LiteralControl("</div><div>")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1145, 11, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' Text input for the second description row. Code-behind reads and writes it through the
        ''' inherited member assigned here.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControltbox_phoneId() As TextBox
            Dim ctrl As New TextBox()
            Me.tbox_phoneId = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "tbox_phoneId"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1156, 48, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control8() As LiteralControl
            Dim ctrl As New LiteralControl("</div>" & vbCrLf & "        </div>" & vbCrLf & "        <div class=""div_inputs"">" & vbCrLf & "            <div>")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1204, 75, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' Label for the third and last description row.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControllbl_Description() As Label
            Dim ctrl As New Label()
            Me.lbl_Description = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lbl_Description"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1279, 49, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control9() As LiteralControl
            Dim ctrl As New LiteralControl("</div><div>")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1328, 11, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' Text input for the third description row. The literal built next closes this row and the
        ''' whole block's inner markup.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControltbox_Description() As TextBox
            Dim ctrl As New TextBox()
            Me.tbox_Description = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "tbox_Description"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1339, 52, False})
            Return ctrl
        End Function

        ''' <summary>
        ''' Closes the final row of the description block without opening another, which ends the
        ''' block's inner markup.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControl__control10() As LiteralControl
            Dim ctrl As New LiteralControl("</div>" & vbCrLf & "        </div>" & vbCrLf & "    ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1391, 28, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' Server-side div wrapping the description rows. Being a server control with an ID, it can
        ''' be reached from code-behind through div_block_desc, unlike the plain row divs emitted as
        ''' literal text.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControldiv_block_desc() As HtmlGenericControl
            Dim ctrl As New HtmlGenericControl("div")
            Me.div_block_desc = ctrl
            ctrl.TemplateControl = Me
            ' The class attribute goes through IAttributeAccessor, so it is rendered exactly as
            ' set.
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "div_block")
            ctrl.ID = "div_block_desc"
            ' The same control is viewed through IParserAccessor so that children can be added in
            ' parse order. AddParsedSubObject appends each child to the control's collection, and
            ' that order is the render order.
            Dim parser As IParserAccessor = ctrl
            ' Each child is built at the moment it is added. Its builder stores it in its member
            ' and assigns its ID before it joins the tree.
            parser.AddParsedSubObject(Me.__BuildControl__control4())
            parser.AddParsedSubObject(Me.__BuildControllbl_GUID())
            parser.AddParsedSubObject(Me.__BuildControl__control5())
            parser.AddParsedSubObject(Me.__BuildControltbox_GUID())
            parser.AddParsedSubObject(Me.__BuildControl__control6())
            parser.AddParsedSubObject(Me.__BuildControllbl_phoneId())
            parser.AddParsedSubObject(Me.__BuildControl__control7())
            parser.AddParsedSubObject(Me.__BuildControltbox_phoneId())
            parser.AddParsedSubObject(Me.__BuildControl__control8())
            parser.AddParsedSubObject(Me.__BuildControllbl_Description())
            parser.AddParsedSubObject(Me.__BuildControl__control9())
            parser.AddParsedSubObject(Me.__BuildControltbox_Description())
            parser.AddParsedSubObject(Me.__BuildControl__control10())
            ' The container is reported to the tracer only after all its children are attached, so
            ' it is traced after every nested control.
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 813, 612, False})
            Return ctrl
        End Function

        ''' <summary>
        ''' Whitespace literal between the description block and the active block, placed directly
        ''' in the content area.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControl__control11() As LiteralControl
            Dim ctrl As New LiteralControl(vbCrLf & vbCrLf & vbCrLf & vbCrLf & "    ")
            ctrl.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1425, 12, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control12() As LiteralControl
            Dim ctrl As New LiteralControl(vbCrLf & "        <div class=""div_inputs"">" & vbCrLf & "            <div>")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1497, 53, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' Label cell of the only row in the active block.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControllbl_active() As Label
            Dim ctrl As New Label()
            Me.lbl_active = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lbl_active"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1550, 44, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control13() As LiteralControl
            Dim ctrl As New LiteralControl("</div><div>")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1594, 11, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' Checkbox in the active row's input cell. It is skinned and given an ID, with no
        ''' TemplateControl, like the other nested inputs.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControlcbox_active() As CheckBox
            Dim ctrl As New CheckBox()
            Me.cbox_active = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "cbox_active"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1605, 48, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control14() As LiteralControl
            Dim ctrl As New LiteralControl("</div>" & vbCrLf & "        </div>" & vbCrLf & "    ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1653, 28, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' Server-side block holding a single label/checkbox row. It has the same div_block class
        ''' as the other top-level blocks.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControldiv_block_active() As HtmlGenericControl
            Dim ctrl As New HtmlGenericControl("div")
            Me.div_block_active = ctrl
            ctrl.TemplateControl = Me
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "div_block")
            ctrl.ID = "div_block_active"
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(Me.__BuildControl__control12())
            parser.AddParsedSubObject(Me.__BuildControllbl_active())
            parser.AddParsedSubObject(Me.__BuildControl__control13())
            parser.AddParsedSubObject(Me.__BuildControlcbox_active())
            parser.AddParsedSubObject(Me.__BuildControl__control14())
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1437, 250, False})
            Return ctrl
        End Function

        ''' <summary>
        ''' Whitespace literal before the brand block, including a blank indented line.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControl__control15() As LiteralControl
            Dim ctrl As New LiteralControl(vbCrLf & vbCrLf & vbCrLf & "    " & vbCrLf & "    ")
            ctrl.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1687, 16, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' Leading whitespace inside the brand block. Its first row is a server div, so no
        ''' row-opening markup appears here.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControl__control16() As LiteralControl
            Dim ctrl As New LiteralControl(vbCrLf & "        ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1762, 10, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' Opens only the label cell. The outer row div here is the server control div_isBrand
        ''' rather than literal markup.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControl__control17() As LiteralControl
            Dim ctrl As New LiteralControl(vbCrLf & "            <div>")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1828, 19, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' Label inside div_isBrand.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControllbl_isBrand() As Label
            Dim ctrl As New Label()
            Me.lbl_isBrand = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lbl_isBrand"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1847, 45, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control18() As LiteralControl
            Dim ctrl As New LiteralControl("</div><div>")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1892, 11, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' Checkbox inside div_isBrand, placed right after its label cell.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControlcbox_isBrand() As CheckBox
            Dim ctrl As New CheckBox()
            Me.cbox_isBrand = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "cbox_isBrand"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1903, 49, False})
            Return ctrl
        End Function

        ''' <summary>
        ''' Closes the input cell but not the row. The row's closing tag comes from div_isBrand
        ''' itself when it renders.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControl__control19() As LiteralControl
            Dim ctrl As New LiteralControl("</div>" & vbCrLf & "        ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1952, 16, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' The one brand-block row built as a server div, with the same div_inputs class as the
        ''' literal rows. It can be reached as div_isBrand from code-behind, so this whole row can
        ''' be addressed as a unit.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControldiv_isBrand() As HtmlGenericControl
            Dim ctrl As New HtmlGenericControl("div")
            Me.div_isBrand = ctrl
            ' Unlike the top-level blocks, this nested div does not set TemplateControl. It joins
            ' the page only through its parent's control collection.
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "div_inputs")
            ctrl.ID = "div_isBrand"
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(Me.__BuildControl__control17())
            parser.AddParsedSubObject(Me.__BuildControllbl_isBrand())
            parser.AddParsedSubObject(Me.__BuildControl__control18())
            parser.AddParsedSubObject(Me.__BuildControlcbox_isBrand())
            parser.AddParsedSubObject(Me.__BuildControl__control19())
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1772, 202, False})
            Return ctrl
        End Function

        ''' <summary>
        ''' Opens the brand id row after the server div_isBrand row, returning to literal-built
        ''' rows.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControl__control20() As LiteralControl
            Dim ctrl As New LiteralControl(vbCrLf & "        <div class=""div_inputs"">" & vbCrLf & "            <div>")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1974, 53, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' Label for the brand id row.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControllbl_brandId() As Label
            Dim ctrl As New Label()
            Me.lbl_brandId = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lbl_brandId"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2027, 45, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control21() As LiteralControl
            Dim ctrl As New LiteralControl("</div><div>")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2072, 11, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' Drop-down list for the brand id. Its items are not set here, so the list starts empty
        ''' unless other code fills it.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControldd_brandId() As DropDownList
            Dim ctrl As New DropDownList()
            Me.dd_brandId = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "dd_brandId"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2083, 51, False})
            Return ctrl
        End Function

        ''' <summary>
        ''' Closes the brand id row and opens the setup template row.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControl__control22() As LiteralControl
            Dim ctrl As New LiteralControl("</div>" & vbCrLf & "        </div>" & vbCrLf & "        <div class=""div_inputs"">" & vbCrLf & "            <div>")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2134, 75, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' Label for the setup template row.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControllbl_setupTemplate() As Label
            Dim ctrl As New Label()
            Me.lbl_setupTemplate = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lbl_setupTemplate"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2209, 51, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control23() As LiteralControl
            Dim ctrl As New LiteralControl("</div><div>")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2260, 11, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' Drop-down list for the setup template. The next control is added straight after it, with
        ''' no literal in between.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControldd_setupTemplate() As DropDownList
            Dim ctrl As New DropDownList()
            Me.dd_setupTemplate = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "dd_setupTemplate"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2271, 57, False})
            Return ctrl
        End Function

        ''' <summary>
        ''' A Label rather than an input, despite its prefix. With no literal separating it from
        ''' dd_setupTemplate, it renders inside the same input cell, directly after the drop-down.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControlval_altSetupTemplate() As Label
            Dim ctrl As New Label()
            Me.val_altSetupTemplate = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "val_altSetupTemplate"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2328, 54, False})
            Return ctrl
        End Function

        ''' <summary>
        ''' Closes the setup template row, so both the drop-down and the label above end up in one
        ''' cell.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControl__control24() As LiteralControl
            Dim ctrl As New LiteralControl("</div>" & vbCrLf & "        </div>" & vbCrLf & "        <div class=""div_inputs"">" & vbCrLf & "            <div>")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2382, 75, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' Label cell of the compiled version row.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControllbl_compiledVersion() As Label
            Dim ctrl As New Label()
            Me.lbl_compiledVersion = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lbl_compiledVersion"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2457, 53, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control25() As LiteralControl
            Dim ctrl As New LiteralControl("</div><div>")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2510, 11, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' Second Label of the row, in the input cell, so this row shows text rather than accepting
        ''' input.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControlval_compiledVersion() As Label
            Dim ctrl As New Label()
            Me.val_compiledVersion = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "val_compiledVersion"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2521, 53, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control26() As LiteralControl
            Dim ctrl As New LiteralControl("</div>" & vbCrLf & "        </div>" & vbCrLf & "        <div class=""div_inputs"">" & vbCrLf & "            <div>")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2574, 75, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' Label cell of the compiled-on row.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControllbl_compiledOn() As Label
            Dim ctrl As New Label()
            Me.lbl_compiledOn = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lbl_compiledOn"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2649, 48, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control27() As LiteralControl
            Dim ctrl As New LiteralControl("</div><div>")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2697, 11, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' Value label of the compiled-on row; as in the version row, both cells hold labels.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControlval_compiledOn() As Label
            Dim ctrl As New Label()
            Me.val_compiledOn = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "val_compiledOn"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2708, 48, False})
            Return ctrl
        End Function

        ''' <summary>
        ''' Closes the last brand row and ends the block's inner markup.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControl__control28() As LiteralControl
            Dim ctrl As New LiteralControl("</div>" & vbCrLf & "        </div>" & vbCrLf & "    ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2756, 28, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' Server-side block with six rows, in this order: the server div_isBrand row, brand id,
        ''' setup template with its extra label, compiled version, and compiled on.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControldiv_block_brand() As HtmlGenericControl
            Dim ctrl As New HtmlGenericControl("div")
            Me.div_block_brand = ctrl
            ctrl.TemplateControl = Me
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "div_block")
            ctrl.ID = "div_block_brand"
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(Me.__BuildControl__control16())
            ' Nested server div added as an ordinary child. Its own builder recursively builds its
            ' label, checkbox and literals before it is appended here.
            parser.AddParsedSubObject(Me.__BuildControldiv_isBrand())
            parser.AddParsedSubObject(Me.__BuildControl__control20())
            parser.AddParsedSubObject(Me.__BuildControllbl_brandId())
            parser.AddParsedSubObject(Me.__BuildControl__control21())
            parser.AddParsedSubObject(Me.__BuildControldd_brandId())
            parser.AddParsedSubObject(Me.__BuildControl__control22())
            parser.AddParsedSubObject(Me.__BuildControllbl_setupTemplate())
            parser.AddParsedSubObject(Me.__BuildControl__control23())
            ' These two adds together place the drop-down and the val_altSetupTemplate label side
            ' by side in one cell.
            parser.AddParsedSubObject(Me.__BuildControldd_setupTemplate())
            parser.AddParsedSubObject(Me.__BuildControlval_altSetupTemplate())
            parser.AddParsedSubObject(Me.__BuildControl__control24())
            parser.AddParsedSubObject(Me.__BuildControllbl_compiledVersion())
            parser.AddParsedSubObject(Me.__BuildControl__control25())
            parser.AddParsedSubObject(Me.__BuildControlval_compiledVersion())
            parser.AddParsedSubObject(Me.__BuildControl__control26())
            parser.AddParsedSubObject(Me.__BuildControllbl_compiledOn())
            parser.AddParsedSubObject(Me.__BuildControl__control27())
            parser.AddParsedSubObject(Me.__BuildControlval_compiledOn())
            parser.AddParsedSubObject(Me.__BuildControl__control28())
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1703, 1087, False})
            Return ctrl
        End Function

        ''' <summary>
        ''' Whitespace literal between the brand and poll blocks.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControl__control29() As LiteralControl
            Dim ctrl As New LiteralControl(vbCrLf & " " & vbCrLf & vbCrLf & vbCrLf & "    ")
            ctrl.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2790, 13, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' Leading whitespace inside the poll block. As in the brand block, the first row is a
        ''' server div.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControl__control30() As LiteralControl
            Dim ctrl As New LiteralControl(vbCrLf & "        ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2861, 10, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' Opens the label cell inside div_disablePoll. The outer row tag comes from the server
        ''' div.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControl__control31() As LiteralControl
            Dim ctrl As New LiteralControl(vbCrLf & "            <div>")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2931, 19, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' Label inside div_disablePoll.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControllbl_disablePoll() As Label
            Dim ctrl As New Label()
            Me.lbl_disablePoll = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lbl_disablePoll"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2950, 49, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control32() As LiteralControl
            Dim ctrl As New LiteralControl("</div><div>")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2999, 11, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' Checkbox inside div_disablePoll.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControlcbox_disablePoll() As CheckBox
            Dim ctrl As New CheckBox()
            Me.cbox_disablePoll = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "cbox_disablePoll"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3010, 53, False})
            Return ctrl
        End Function

        ''' <summary>
        ''' Closes the input cell only; div_disablePoll renders the row's closing tag.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControl__control33() As LiteralControl
            Dim ctrl As New LiteralControl("</div>" & vbCrLf & "        ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3063, 16, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' Server-side row div for the disable-poll checkbox, built the same way as div_isBrand.
        ''' Code-behind can address the whole row through div_disablePoll.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControldiv_disablePoll() As HtmlGenericControl
            Dim ctrl As New HtmlGenericControl("div")
            Me.div_disablePoll = ctrl
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "div_inputs")
            ctrl.ID = "div_disablePoll"
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(Me.__BuildControl__control31())
            parser.AddParsedSubObject(Me.__BuildControllbl_disablePoll())
            parser.AddParsedSubObject(Me.__BuildControl__control32())
            parser.AddParsedSubObject(Me.__BuildControlcbox_disablePoll())
            parser.AddParsedSubObject(Me.__BuildControl__control33())
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2871, 214, False})
            Return ctrl
        End Function

        ''' <summary>
        ''' Returns to literal-built rows and opens the poll timer row.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControl__control34() As LiteralControl
            Dim ctrl As New LiteralControl(vbCrLf & "        <div class=""div_inputs"">" & vbCrLf & "            <div>")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3085, 53, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' Label for the poll timer row.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControllbl_pollTimer() As Label
            Dim ctrl As New Label()
            Me.lbl_pollTimer = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lbl_pollTimer"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3138, 47, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control35() As LiteralControl
            Dim ctrl As New LiteralControl("</div><div>")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3185, 11, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' Drop-down for the poll timer. No items are added here.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControldd_pollTimer() As DropDownList
            Dim ctrl As New DropDownList()
            Me.dd_pollTimer = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "dd_pollTimer"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3196, 53, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control36() As LiteralControl
            Dim ctrl As New LiteralControl("</div>" & vbCrLf & "        </div>" & vbCrLf & "        <div class=""div_inputs"">" & vbCrLf & "            <div>")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3249, 75, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' Label for the prior-poll row.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControllbl_priorPoll() As Label
            Dim ctrl As New Label()
            Me.lbl_priorPoll = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lbl_priorPoll"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3324, 47, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control37() As LiteralControl
            Dim ctrl As New LiteralControl("</div><div>")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3371, 11, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' Checkbox for the prior-poll row.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControlcbox_priorPoll() As CheckBox
            Dim ctrl As New CheckBox()
            Me.cbox_priorPoll = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "cbox_priorPoll"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3382, 51, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control38() As LiteralControl
            Dim ctrl As New LiteralControl("</div>" & vbCrLf & "        </div>" & vbCrLf & "        <div class=""div_inputs"">" & vbCrLf & "            <div>")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3433, 75, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' Label for the poll index row.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControllbl_pollIndex() As Label
            Dim ctrl As New Label()
            Me.lbl_pollIndex = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lbl_pollIndex"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3508, 47, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control39() As LiteralControl
            Dim ctrl As New LiteralControl("</div><div>")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3555, 11, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' Drop-down for the poll index. The literal after it closes the last row of the poll
        ''' block.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControldd_pollIndex() As DropDownList
            Dim ctrl As New DropDownList()
            Me.dd_pollIndex = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "dd_pollIndex"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3566, 53, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control40() As LiteralControl
            Dim ctrl As New LiteralControl("</div>" & vbCrLf & "        </div>" & vbCrLf & "    ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3619, 28, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' Server-side poll block with four rows: the server div_disablePoll row, then poll timer,
        ''' prior poll and poll index as literal-built rows.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControldiv_block_poll() As HtmlGenericControl
            Dim ctrl As New HtmlGenericControl("div")
            Me.div_block_poll = ctrl
            ctrl.TemplateControl = Me
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "div_block")
            ctrl.ID = "div_block_poll"
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(Me.__BuildControl__control30())
            parser.AddParsedSubObject(Me.__BuildControldiv_disablePoll())
            parser.AddParsedSubObject(Me.__BuildControl__control34())
            parser.AddParsedSubObject(Me.__BuildControllbl_pollTimer())
            parser.AddParsedSubObject(Me.__BuildControl__control35())
            parser.AddParsedSubObject(Me.__BuildControldd_pollTimer())
            parser.AddParsedSubObject(Me.__BuildControl__control36())
            parser.AddParsedSubObject(Me.__BuildControllbl_priorPoll())
            parser.AddParsedSubObject(Me.__BuildControl__control37())
            parser.AddParsedSubObject(Me.__BuildControlcbox_priorPoll())
            parser.AddParsedSubObject(Me.__BuildControl__control38())
            parser.AddParsedSubObject(Me.__BuildControllbl_pollIndex())
            parser.AddParsedSubObject(Me.__BuildControl__control39())
            parser.AddParsedSubObject(Me.__BuildControldd_pollIndex())
            parser.AddParsedSubObject(Me.__BuildControl__control40())
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2803, 850, False})
            Return ctrl
        End Function

        ''' <summary>
        ''' Whitespace literal between the poll and bounds blocks.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControl__control41() As LiteralControl
            Dim ctrl As New LiteralControl(vbCrLf & vbCrLf & vbCrLf & vbCrLf & "    ")
            ctrl.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3653, 12, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' Opens the first row of the bounds block.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControl__control42() As LiteralControl
            Dim ctrl As New LiteralControl(vbCrLf & "        <div class=""div_inputs"">" & vbCrLf & "            <div>")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3725, 53, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' Label for the maximum-licences row.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControllbl_maxLicences() As Label
            Dim ctrl As New Label()
            Me.lbl_maxLicences = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lbl_maxLicences"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3778, 49, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control43() As LiteralControl
            Dim ctrl As New LiteralControl("</div><div>")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3827, 11, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' Plain text box for the maximum licences. Nothing here restricts it to numbers, so any
        ''' parsing or checking of the text has to happen elsewhere.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControltbox_maxLicences() As TextBox
            Dim ctrl As New TextBox()
            Me.tbox_maxLicences = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "tbox_maxLicences"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3838, 52, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control44() As LiteralControl
            Dim ctrl As New LiteralControl("</div>" & vbCrLf & "        </div>" & vbCrLf & "        <div class=""div_inputs"">" & vbCrLf & "            <div>")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3890, 75, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' Label for the valid-until row.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControllbl_validUntil() As Label
            Dim ctrl As New Label()
            Me.lbl_validUntil = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lbl_validUntil"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3965, 48, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control45() As LiteralControl
            Dim ctrl As New LiteralControl("</div><div>")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 4013, 11, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' Date picker from the Telerik UI library, used in place of a text box for the valid-until
        ''' value. It is skinned and given an ID like the standard inputs.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControlrDate_validUntil() As Telerik.Web.UI.RadDatePicker
            Dim ctrl As New Telerik.Web.UI.RadDatePicker()
            Me.rDate_validUntil = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "rDate_validUntil"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 4024, 62, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control46() As LiteralControl
            Dim ctrl As New LiteralControl("</div>" & vbCrLf & "        </div>" & vbCrLf & "    ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 4086, 28, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' Server-side bounds block with two rows: maximum licences and valid-until date.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControldiv_block_bounds() As HtmlGenericControl
            Dim ctrl As New HtmlGenericControl("div")
            Me.div_block_bounds = ctrl
            ctrl.TemplateControl = Me
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "div_block")
            ctrl.ID = "div_block_bounds"
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(Me.__BuildControl__control42())
            parser.AddParsedSubObject(Me.__BuildControllbl_maxLicences())
            parser.AddParsedSubObject(Me.__BuildControl__control43())
            parser.AddParsedSubObject(Me.__BuildControltbox_maxLicences())
            parser.AddParsedSubObject(Me.__BuildControl__control44())
            parser.AddParsedSubObject(Me.__BuildControllbl_validUntil())
            parser.AddParsedSubObject(Me.__BuildControl__control45())
            parser.AddParsedSubObject(Me.__BuildControlrDate_validUntil())
            parser.AddParsedSubObject(Me.__BuildControl__control46())
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3665, 455, False})
            Return ctrl
        End Function

        ''' <summary>
        ''' Whitespace literal between the bounds and licensing blocks.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControl__control47() As LiteralControl
            Dim ctrl As New LiteralControl(vbCrLf & vbCrLf & vbCrLf & vbCrLf & "    ")
            ctrl.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 4120, 12, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control48() As LiteralControl
            Dim ctrl As New LiteralControl(vbCrLf & "        <div class=""div_inputs"">" & vbCrLf & "            <div>")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 4195, 53, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' Label for the trial-days row.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControllbl_trialDays() As Label
            Dim ctrl As New Label()
            Me.lbl_trialDays = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lbl_trialDays"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 4248, 47, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control49() As LiteralControl
            Dim ctrl As New LiteralControl("</div><div>")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 4295, 11, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' Plain text box for trial days. As with maximum licences, any numeric check happens
        ''' outside this tree.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControltbox_trialDays() As TextBox
            Dim ctrl As New TextBox()
            Me.tbox_trialDays = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "tbox_trialDays"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 4306, 50, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control50() As LiteralControl
            Dim ctrl As New LiteralControl("</div>" & vbCrLf & "        </div>" & vbCrLf & "    ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 4356, 28, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' Server-side licensing block holding only the trial-days row.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControldiv_block_licensing() As HtmlGenericControl
            Dim ctrl As New HtmlGenericControl("div")
            Me.div_block_licensing = ctrl
            ctrl.TemplateControl = Me
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "div_block")
            ctrl.ID = "div_block_licensing"
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(Me.__BuildControl__control48())
            parser.AddParsedSubObject(Me.__BuildControllbl_trialDays())
            parser.AddParsedSubObject(Me.__BuildControl__control49())
            parser.AddParsedSubObject(Me.__BuildControltbox_trialDays())
            parser.AddParsedSubObject(Me.__BuildControl__control50())
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 4132, 258, False})
            Return ctrl
        End Function

        ''' <summary>
        ''' Whitespace literal before the fetch block.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControl__control51() As LiteralControl
            Dim ctrl As New LiteralControl(vbCrLf & vbCrLf & vbCrLf & vbCrLf & "    ")
            ctrl.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 4390, 12, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control52() As LiteralControl
            Dim ctrl As New LiteralControl(vbCrLf & "        <div class=""div_inputs"">" & vbCrLf & "            <div>")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 4461, 53, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' Label for the fetch URL sequence row.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControllbl_fetchUrlSequence() As Label
            Dim ctrl As New Label()
            Me.lbl_fetchUrlSequence = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lbl_fetchUrlSequence"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 4514, 54, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control53() As LiteralControl
            Dim ctrl As New LiteralControl("</div><div>")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 4568, 11, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' Drop-down for the fetch URL sequence. It starts with no items here.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControldd_fetchUrlSequence() As DropDownList
            Dim ctrl As New DropDownList()
            Me.dd_fetchUrlSequence = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "dd_fetchUrlSequence"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 4579, 60, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control54() As LiteralControl
            Dim ctrl As New LiteralControl("</div>" & vbCrLf & "        </div>" & vbCrLf & "    ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 4639, 28, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' Server-side fetch block with its single drop-down row.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControldiv_block_fetch() As HtmlGenericControl
            Dim ctrl As New HtmlGenericControl("div")
            Me.div_block_fetch = ctrl
            ctrl.TemplateControl = Me
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "div_block")
            ctrl.ID = "div_block_fetch"
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(Me.__BuildControl__control52())
            parser.AddParsedSubObject(Me.__BuildControllbl_fetchUrlSequence())
            parser.AddParsedSubObject(Me.__BuildControl__control53())
            parser.AddParsedSubObject(Me.__BuildControldd_fetchUrlSequence())
            parser.AddParsedSubObject(Me.__BuildControl__control54())
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 4402, 271, False})
            Return ctrl
        End Function

        ''' <summary>
        ''' Whitespace literal before the ACS block.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControl__control55() As LiteralControl
            Dim ctrl As New LiteralControl(vbCrLf & vbCrLf & vbCrLf & vbCrLf & "    ")
            ctrl.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 4673, 12, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control56() As LiteralControl
            Dim ctrl As New LiteralControl(vbCrLf & "        <div class=""div_inputs"">" & vbCrLf & "            <div>")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 4742, 53, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' Label for the ACS active row.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControllbl_ACSActive() As Label
            Dim ctrl As New Label()
            Me.lbl_ACSActive = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lbl_ACSActive"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 4795, 47, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control57() As LiteralControl
            Dim ctrl As New LiteralControl("</div><div>")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 4842, 11, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' Checkbox for the ACS active row.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControlcbox_ACSActive() As CheckBox
            Dim ctrl As New CheckBox()
            Me.cbox_ACSActive = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "cbox_ACSActive"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 4853, 51, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control58() As LiteralControl
            Dim ctrl As New LiteralControl("</div>" & vbCrLf & "        </div>" & vbCrLf & "        <div class=""div_inputs"">" & vbCrLf & "            <div>")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 4904, 75, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' Label for the ACS server row.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControllbl_ACSServer() As Label
            Dim ctrl As New Label()
            Me.lbl_ACSServer = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lbl_ACSServer"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 4979, 47, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control59() As LiteralControl
            Dim ctrl As New LiteralControl("</div><div>")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 5026, 11, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' Text box for the ACS server value.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControltbox_ACSServer() As TextBox
            Dim ctrl As New TextBox()
            Me.tbox_ACSServer = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "tbox_ACSServer"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 5037, 50, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control60() As LiteralControl
            Dim ctrl As New LiteralControl("</div>" & vbCrLf & "        </div>" & vbCrLf & "    ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 5087, 28, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' Server-side block with two rows: the ACS active checkbox, then the ACS server text box.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControldiv_block_acs() As HtmlGenericControl
            Dim ctrl As New HtmlGenericControl("div")
            Me.div_block_acs = ctrl
            ctrl.TemplateControl = Me
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "div_block")
            ctrl.ID = "div_block_acs"
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(Me.__BuildControl__control56())
            parser.AddParsedSubObject(Me.__BuildControllbl_ACSActive())
            parser.AddParsedSubObject(Me.__BuildControl__control57())
            parser.AddParsedSubObject(Me.__BuildControlcbox_ACSActive())
            parser.AddParsedSubObject(Me.__BuildControl__control58())
            parser.AddParsedSubObject(Me.__BuildControllbl_ACSServer())
            parser.AddParsedSubObject(Me.__BuildControl__control59())
            parser.AddParsedSubObject(Me.__BuildControltbox_ACSServer())
            parser.AddParsedSubObject(Me.__BuildControl__control60())
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 4685, 436, False})
            Return ctrl
        End Function

        ''' <summary>
        ''' Whitespace literal before the force block, which uses a different layout from the blocks
        ''' above.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControl__control61() As LiteralControl
            Dim ctrl As New LiteralControl(vbCrLf & vbCrLf & "    " & vbCrLf & vbCrLf & "    ")
            ctrl.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 5121, 16, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' Opens a plain div with no class for the first checkbox. Under .div_force these child
        ''' divs become padded table cells.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControl__control62() As LiteralControl
            Dim ctrl As New LiteralControl(vbCrLf & "        <div>")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 5196, 15, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' First checkbox of the force block. There is no label cell, so any caption comes from the
        ''' checkbox itself.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControlcbox_forceDisplayName() As CheckBox
            Dim ctrl As New CheckBox()
            Me.cbox_forceDisplayName = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "cbox_forceDisplayName"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 5211, 58, False})
            Return ctrl
        End Function

        ''' <summary>
        ''' Closes one cell and opens the next in a single literal, putting the checkboxes side by
        ''' side as table cells.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControl__control63() As LiteralControl
            Dim ctrl As New LiteralControl("</div>" & vbCrLf & "        <div>")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 5269, 21, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' Second checkbox of the force row.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControlcbox_forceUsername() As CheckBox
            Dim ctrl As New CheckBox()
            Me.cbox_forceUsername = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "cbox_forceUsername"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 5290, 55, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control64() As LiteralControl
            Dim ctrl As New LiteralControl("</div>" & vbCrLf & "        <div>")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 5345, 21, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' Third checkbox of the force row.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControlcbox_forceAuthUsername() As CheckBox
            Dim ctrl As New CheckBox()
            Me.cbox_forceAuthUsername = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "cbox_forceAuthUsername"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 5366, 59, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control65() As LiteralControl
            Dim ctrl As New LiteralControl("</div>" & vbCrLf & "        <div>")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 5425, 21, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' Fourth and last checkbox of the force row.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControlcbox_forcePassword() As CheckBox
            Dim ctrl As New CheckBox()
            Me.cbox_forcePassword = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "cbox_forcePassword"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 5446, 55, False})
            Return ctrl
        End Function

        ''' <summary>
        ''' Closes the last cell; the div_block_force server div closes the row when it renders.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControl__control66() As LiteralControl
            Dim ctrl As New LiteralControl("</div>" & vbCrLf & "    ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 5501, 12, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' Server-side container for four checkboxes laid out in one row. Its class is div_force
        ''' rather than div_block.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControldiv_block_force() As HtmlGenericControl
            Dim ctrl As New HtmlGenericControl("div")
            Me.div_block_force = ctrl
            ctrl.TemplateControl = Me
            ' div_force drives the table layout, with its !important rules forcing display:table
            ' and table-cell. Changing the class would drop the side-by-side layout.
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "div_force")
            ctrl.ID = "div_block_force"
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(Me.__BuildControl__control62())
            parser.AddParsedSubObject(Me.__BuildControlcbox_forceDisplayName())
            parser.AddParsedSubObject(Me.__BuildControl__control63())
            parser.AddParsedSubObject(Me.__BuildControlcbox_forceUsername())
            parser.AddParsedSubObject(Me.__BuildControl__control64())
            parser.AddParsedSubObject(Me.__BuildControlcbox_forceAuthUsername())
            parser.AddParsedSubObject(Me.__BuildControl__control65())
            parser.AddParsedSubObject(Me.__BuildControlcbox_forcePassword())
            parser.AddParsedSubObject(Me.__BuildControl__control66())
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 5137, 382, False})
            Return ctrl
        End Function

        ''' <summary>
        ''' Opens the save area. Under .div_save its inner div is right-aligned with 10px padding.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControl__control67() As LiteralControl
            Dim ctrl As New LiteralControl(vbCrLf & vbCrLf & vbCrLf & "    <div class=""div_save"">" & vbCrLf & "        <div>")
            ctrl.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 5519, 47, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' Image button that submits the form. It is the only nested-looking input that also sets
        ''' TemplateControl, because it sits directly in the content area rather than inside a
        ''' server div.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControlbtn_save() As ImageButton
            Dim ctrl As New ImageButton()
            Me.btn_save = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btn_save"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 5566, 48, False})
            Return ctrl
        End Function

        ''' <summary>
        ''' Closes the save area and ends the content template's markup.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControl__control68() As LiteralControl
            Dim ctrl As New LiteralControl("</div>" & vbCrLf & "    </div>" & vbCrLf & "    " & vbCrLf)
            ctrl.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 5614, 26, True})
            Return ctrl
        End Function

        ''' <summary>
        ''' Fills the cph_01 placeholder. The framework calls it through the template registered in
        ''' __BuildControlTree, passing the placeholder's container as the target.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Sub __BuildControlContent1(ByVal __ctrl As Control)
            Dim parser As IParserAccessor = __ctrl
            ' The order of these adds is the render order: style block, hidden field, then eight
            ' div_block sections, the force row and the save button, with whitespace literals
            ' between them. Reordering the calls moves the sections on the page.
            parser.AddParsedSubObject(Me.__BuildControl__control2())
            parser.AddParsedSubObject(Me.__BuildControlhid_schemeGUID())
            parser.AddParsedSubObject(Me.__BuildControl__control3())
            parser.AddParsedSubObject(Me.__BuildControldiv_block_desc())
            parser.AddParsedSubObject(Me.__BuildControl__control11())
            parser.AddParsedSubObject(Me.__BuildControldiv_block_active())
            parser.AddParsedSubObject(Me.__BuildControl__control15())
            parser.AddParsedSubObject(Me.__BuildControldiv_block_brand())
            parser.AddParsedSubObject(Me.__BuildControl__control29())
            parser.AddParsedSubObject(Me.__BuildControldiv_block_poll())
            parser.AddParsedSubObject(Me.__BuildControl__control41())
            parser.AddParsedSubObject(Me.__BuildControldiv_block_bounds())
            parser.AddParsedSubObject(Me.__BuildControl__control47())
            parser.AddParsedSubObject(Me.__BuildControldiv_block_licensing())
            parser.AddParsedSubObject(Me.__BuildControl__control51())
            parser.AddParsedSubObject(Me.__BuildControldiv_block_fetch())
            parser.AddParsedSubObject(Me.__BuildControl__control55())
            parser.AddParsedSubObject(Me.__BuildControldiv_block_acs())
            parser.AddParsedSubObject(Me.__BuildControl__control61())
            parser.AddParsedSubObject(Me.__BuildControldiv_block_force())
            parser.AddParsedSubObject(Me.__BuildControl__control67())
            parser.AddParsedSubObject(Me.__BuildControlbtn_save())
            parser.AddParsedSubObject(Me.__BuildControl__control68())
        End Sub

        ''' <summary>
        ''' Configures the page itself rather than the visible form. The form is only registered
        ''' here as a template, so it is not built until the master page instantiates cph_01.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal __ctrl As editor_phone_params_scheme_aspx)
            ' Set during FrameworkInitialize, which is early enough for the master page to be
            ' applied when the page's control tree is assembled.
            __ctrl.MasterPageFile = "~/editor/builder/mp_popup.master"
            ' With event validation off, ASP.NET does not check posted values, such as drop-down
            ' selections, against the values the page rendered.
            __ctrl.EnableEventValidation = False
            ' Culture is set up before the content template is registered, so culture-sensitive
            ' work that follows runs under the request's culture.
            Me.InitializeCulture()
            ' The name "cph_01" must match a ContentPlaceHolder ID in the master page. The
            ' delegate defers building the form until that placeholder asks for it.
            Me.AddContentTemplate("cph_01", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControlContent1)))
            Dim parser As IParserAccessor = __ctrl
            ' The only control added directly to the page here is a whitespace literal; all
            ' visible content goes through the template.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf))
        End Sub

        ''' <summary>
        ''' Framework entry point for building the page. It runs after the constructor, so the
        ''' shared dependency list is already filled.
        ''' </summary>
        <DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            ' Base initialisation runs before the tree is built, so the framework's own setup is
            ' in place when MasterPageFile and the template are assigned.
            MyBase.FrameworkInitialize()
            ' Passes the page itself as the target, so the master page setting and template
            ' registration apply to this instance.
            Me.__BuildControlTree(Me)
            ' Attaches the shared list built in the constructor, so every instance reports the
            ' same four file dependencies.
            Me.AddWrappedFileDependencies(__fileDependencies)
        End Sub

        ''' <summary>
        ''' ASP.NET uses this value to identify the page type, for example when validating view
        ''' state. Returning a fixed constant keeps it the same on every request.
        ''' </summary>
        <DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            Return -1801764582
        End Function

        ''' <summary>
        ''' Delegates request handling straight to the base page. The override adds nothing beyond
        ''' marking the method as non-user code for the debugger.
        ''' </summary>
        <DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub

    End Class

End Namespace
