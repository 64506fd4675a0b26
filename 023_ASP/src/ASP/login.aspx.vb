Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP

    ''' <summary>
    ''' Builds the login page's control tree by hand. FrameworkInitialize calls __BuildControlTree,
    ''' which calls the __BuildControl functions. Each function returns one control, and each
    ''' container builder adds its children's results in render order. Named controls are also
    ''' stored in fields inherited from editor_builder_login, so code-behind works with the same
    ''' instances that render.
    ''' </summary>
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class editor_builder_login_aspx
        Inherits Global.editor_builder_login

        ''' <summary>
        ''' Shared, so one value serves every page instance in the application domain. No lock
        ''' guards it. Two constructors running at once can both see False and both run the setup
        ''' block, and the second assignment of __fileDependencies then replaces the first.
        ''' </summary>
        Private Shared __initialized As Boolean

        ''' <summary>
        ''' Typed as Object because it holds whatever GetWrappedFileDependencies returns. Its only
        ''' reader is FrameworkInitialize, which hands it to AddWrappedFileDependencies unchanged.
        ''' It stays Nothing until the first constructor has finished the setup block.
        ''' </summary>
        Private Shared __fileDependencies As Object

        ''' <summary>
        ''' This is resolved once, when the shared fields initialise. Nothing is a valid result and
        ''' stays for the life of the type.
        ''' </summary>
        Private Shared __PageInspector_SetTraceDataMethod As System.Reflection.MethodInfo = editor_builder_login_aspx.__PageInspector_LoadHelper("SetTraceData")

        ''' <summary>
        ''' DebuggerNonUserCode on this and the builder members makes the debugger step over them
        ''' when only user code is being debugged. Breakpoints placed here are reached only with
        ''' that option off.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Public Sub New()
            ' The base constructor runs first, so the inherited page state exists before this
            ' instance sets its path and reads Server.
            MyBase.New()
            ' The same string as dependencies(0). The page reports this as its own location, and
            ' app-relative references beginning with "~/" are resolved against it.
            Me.AppRelativeVirtualPath = "~/editor/builder/login.aspx"
            ' The first instance builds the dependency list and keeps it in the shared fields.
            ' Every later instance skips this block and reuses that list.
            If (editor_builder_login_aspx.__initialized = False) Then
                ' New String(1) {} creates two elements because 1 is the upper bound, matching the
                ' two paths set below.
                Dim dependencies() As String = New String(1) {}
                ' The two entries are the page markup and its code file. Adding a third file means
                ' raising the upper bound in the array creation too, or the new assignment throws
                ' IndexOutOfRangeException.
                dependencies(0) = "~/editor/builder/login.aspx"
                dependencies(1) = "~/editor/builder/login.aspx.vb"
                ' The conversion runs once, and the result is cached in the shared field. Each
                ' later instance passes that same object to AddWrappedFileDependencies in
                ' FrameworkInitialize.
                editor_builder_login_aspx.__fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                ' The flag is set only after the assignment above completes. If
                ' GetWrappedFileDependencies throws, the flag stays False and the next constructed
                ' instance runs the block again.
                editor_builder_login_aspx.__initialized = True
            End If
            ' ScriptTimeout counts seconds, so 30000000 is roughly 347 days (30000000 / 86400 ≈
            ' 347.2). It is set on every construction, not only the first.
            Me.Server.ScriptTimeout = 30000000
        End Sub

        ''' <summary>
        ''' Returning False means handlers such as Page_Load are not bound by name. The code-behind
        ''' must attach them with Handles or AddHandler, or they never run.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Literal for the text before the head: two blank lines, the doctype and the opening html
        ''' tag with its namespace. The matching closing tag comes from control33, the last item
        ''' __BuildControlTree adds.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control2() As LiteralControl
            Dim literal As LiteralControl = New LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html>" & vbCrLf & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"" >" & vbCrLf)
            ' Every trace array in this class has the same shape: the control, Nothing, two
            ' integers and a Boolean. The Boolean is True for each LiteralControl and False for
            ' each other control built here. __PageInspector_SetTraceData passes the array on
            ' without changing it.
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 106, 69, True})
            Return literal
        End Function

        ''' <summary>
        ''' Looks up a type by its assembly-qualified name, then a public method on it by name. The
        ''' only caller is the shared field initialiser, which asks for "SetTraceData", so this runs
        ''' once per application domain.
        ''' </summary>
        Private Shared Function __PageInspector_LoadHelper(ByVal helperName As String) As System.Reflection.MethodInfo
            ' The lookup does not throw (second argument False). When the tracing assembly cannot
            ' be loaded it yields Nothing, and every trace call below does nothing.
            Dim helperType As System.Type = System.Type.GetType("Microsoft.WebTools.BrowserLink.Runtime.WebForms.TraceHelpers, Microsoft.WebTools.BrowserLink.Tracing, Version=16.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", False, False)
            If helperType IsNot Nothing Then
                ' GetMethod(name) finds only public methods. It returns Nothing when none has that
                ' name and throws AmbiguousMatchException when several overloads share it. Because
                ' this runs during shared initialisation, such an exception would surface as a
                ' TypeInitializationException the first time the page type is used.
                Return helperType.GetMethod(helperName)
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Each builder routes its trace call through here instead of invoking the MethodInfo
        ''' itself, so the Nothing check lives in one place.
        ''' </summary>
        Private Sub __PageInspector_SetTraceData(ByVal parameters() As Object)
            ' When no helper was found the call is skipped, so tracing never changes what the page
            ' renders.
            If editor_builder_login_aspx.__PageInspector_SetTraceDataMethod IsNot Nothing Then
                ' Invoke with Nothing as the target calls a shared method. The array's elements
                ' become its arguments, so their count and types must fit the helper's signature,
                ' or Invoke throws. An exception thrown inside the helper arrives wrapped in a
                ' TargetInvocationException.
                editor_builder_login_aspx.__PageInspector_SetTraceDataMethod.Invoke(Nothing, parameters)
            End If
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control4() As HtmlTitle
            ' The title is created empty. Its text can only come from Page.Title or code-behind,
            ' since nothing in this class sets it.
            Dim title As HtmlTitle = New HtmlTitle()
            Me.__PageInspector_SetTraceData(New Object() {title, Nothing, 202, 15, False})
            Return title
        End Function

        ''' <summary>
        ''' Builds the server-side head element. The title is built through its own builder before
        ''' being added, so its trace call runs before the head's. Throughout the class, children
        ''' are traced before their parent.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control3() As HtmlHead
            ' The string argument is the tag name HtmlHead renders with. The page can find its
            ' head through this control because it is a server control rather than literal text.
            Dim head As HtmlHead = New HtmlHead("head")
            Dim title As HtmlTitle = Me.__BuildControl__control4()
            ' Children are added through IParserAccessor, the same entry the page parser uses for
            ' parsed content. The control therefore stores them in its Controls collection in call
            ' order.
            Dim parser As IParserAccessor = CType(head, IParserAccessor)
            ' The title is added as a child so the page's Title property has an element to write
            ' into.
            parser.AddParsedSubObject(title)
            Me.__PageInspector_SetTraceData(New Object() {head, Nothing, 175, 51, False})
            Return head
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control5() As LiteralControl
            ' Opens the body as plain text. The body is not a server control, so nothing in
            ' code-behind can reference or restyle it. control33 closes it after the form.
            Dim literal As LiteralControl = New LiteralControl(vbCrLf & "<body>" & vbCrLf & "    ")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 226, 14, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control6() As LiteralControl
            ' Whitespace-only literals like this one reproduce the markup's line breaks and
            ' indentation. Removing one changes only the rendered spacing, not the element
            ' structure, unlike the literals that carry tags.
            Dim literal As LiteralControl = New LiteralControl(vbCrLf & "    " & vbCrLf & "        ")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 272, 16, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlhid_Language() As HiddenField
            ' Unlike the TextBox, DropDownList, RadioButton, Button and ImageButton builders,
            ' hidden fields and the Html controls get no ApplyStyleSheetSkin call in this class.
            Dim ctrl As HiddenField = New HiddenField()
            ' The field is assigned before the ID is set and before return, so the code-behind
            ' sees this very instance. The same pattern holds for each named control below.
            Me.hid_Language = ctrl
            ' The field's value posts back under a key derived from this ID. A different ID here
            ' means code-behind reading hid_Language would no longer match what earlier pages
            ' posted.
            ctrl.ID = "hid_Language"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 288, 52, False})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control7() As LiteralControl
            Dim literal As LiteralControl = New LiteralControl(vbCrLf & "        ")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 340, 10, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlhid_a_wrongCaptcha() As HiddenField
            ' Like hid_Language, this hidden field has no Value at build time. Nothing here sets
            ' one, so its content comes from code-behind or from the posted form.
            Dim ctrl As HiddenField = New HiddenField()
            Me.hid_a_wrongCaptcha = ctrl
            ctrl.ID = "hid_a_wrongCaptcha"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 350, 58, False})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control8() As LiteralControl
            Dim literal As LiteralControl = New LiteralControl(vbCrLf & "        ")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 408, 10, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlhid_a_loginError() As HiddenField
            Dim ctrl As HiddenField = New HiddenField()
            Me.hid_a_loginError = ctrl
            ctrl.ID = "hid_a_loginError"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 418, 56, False})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control9() As LiteralControl
            Dim literal As LiteralControl = New LiteralControl(vbCrLf & "        ")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 474, 10, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlhid_a_dbConnection() As HiddenField
            Dim ctrl As HiddenField = New HiddenField()
            Me.hid_a_dbConnection = ctrl
            ctrl.ID = "hid_a_dbConnection"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 484, 58, False})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control10() As LiteralControl
            Dim literal As LiteralControl = New LiteralControl(vbCrLf & "                " & vbCrLf & "        ")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 542, 28, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control11() As LiteralControl
            ' The first child of div_login. It only indents the paragraph that p_loginname renders
            ' next.
            Dim literal As LiteralControl = New LiteralControl(vbCrLf & "            ")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 605, 14, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control12() As LiteralControl
            Dim literal As LiteralControl = New LiteralControl(vbCrLf & "                ")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 654, 18, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControllbl_loginname() As HtmlGenericControl
            ' An HtmlGenericControl built with "label" renders a label element. Neither text nor a
            ' for attribute is set here, so both, if present, are set outside this class.
            Dim ctrl As HtmlGenericControl = New HtmlGenericControl("label")
            Me.lbl_loginname = ctrl
            ctrl.ID = "lbl_loginname"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 672, 43, False})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control13() As LiteralControl
            Dim literal As LiteralControl = New LiteralControl(vbCrLf & "                ")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 715, 18, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControltbox_loginname() As TextBox
            Dim ctrl As TextBox = New TextBox()
            Me.tbox_loginname = ctrl
            ' The stylesheet theme is applied right after creation, before anything else is set.
            ' Values set later, here or in code-behind, take precedence over the skin.
            ctrl.ApplyStyleSheetSkin(Me)
            ' The ID is set after the skin is applied. The order of these two calls is the same in
            ' every skinned builder in this class.
            ctrl.ID = "tbox_loginname"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 733, 50, False})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control14() As LiteralControl
            Dim literal As LiteralControl = New LiteralControl(vbCrLf & "            ")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 783, 14, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlp_loginname() As HtmlGenericControl
            ' Because the row is a server control with an ID, setting Visible to False on
            ' p_loginname hides the label and the text box together, along with their whitespace
            ' literals.
            Dim ctrl As HtmlGenericControl = New HtmlGenericControl("p")
            Me.p_loginname = ctrl
            ctrl.ID = "p_loginname"
            Dim parser As IParserAccessor = CType(ctrl, IParserAccessor)
            ' Label and text box render inside the paragraph in this order, with the literals
            ' supplying the whitespace between them.
            parser.AddParsedSubObject(Me.__BuildControl__control12())
            parser.AddParsedSubObject(Me.__BuildControllbl_loginname())
            parser.AddParsedSubObject(Me.__BuildControl__control13())
            parser.AddParsedSubObject(Me.__BuildControltbox_loginname())
            parser.AddParsedSubObject(Me.__BuildControl__control14())
            ' The paragraph is traced only after its five children have been built and traced by
            ' the calls above.
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 619, 182, False})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control15() As LiteralControl
            ' Opens a plain paragraph that control17 closes. Unlike p_loginname it carries no ID,
            ' so the code-behind cannot reach it.
            Dim literal As LiteralControl = New LiteralControl(vbCrLf & "            <p>" & vbCrLf & "                ")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 801, 35, True})
            Return literal
        End Function

        ''' <summary>
        ''' This label and tbox_loginpsw are added straight to div_login, between control15 and
        ''' control17, not to a paragraph control. The paragraph around them exists only as literal
        ''' text.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControllbl_loginpsw() As HtmlGenericControl
            Dim ctrl As HtmlGenericControl = New HtmlGenericControl("label")
            Me.lbl_loginpsw = ctrl
            ctrl.ID = "lbl_loginpsw"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 836, 42, False})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control16() As LiteralControl
            Dim literal As LiteralControl = New LiteralControl(vbCrLf & "                ")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 878, 18, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControltbox_loginpsw() As TextBox
            ' Built the same way as tbox_loginname: create, assign the inherited field, skin, ID.
            ' Nothing else is set here, so other properties come from the skin or code-behind.
            Dim ctrl As TextBox = New TextBox()
            Me.tbox_loginpsw = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "tbox_loginpsw"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 896, 49, False})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control17() As LiteralControl
            ' Closes the paragraph control15 opened, then leaves a blank line and indentation
            ' before p_primaryServers renders its own paragraph tag.
            Dim literal As LiteralControl = New LiteralControl(vbCrLf & "            </p>" & vbCrLf & "            " & vbCrLf & "            ")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 945, 46, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control18() As LiteralControl
            Dim literal As LiteralControl = New LiteralControl(vbCrLf & "                ")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1031, 18, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControllbl_primaryServers() As HtmlGenericControl
            Dim ctrl As HtmlGenericControl = New HtmlGenericControl("label")
            Me.lbl_primaryServers = ctrl
            ctrl.ID = "lbl_primaryServers"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1049, 48, False})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control19() As LiteralControl
            Dim literal As LiteralControl = New LiteralControl(vbCrLf & "                ")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1097, 18, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControldd_primaryServers() As DropDownList
            ' Built with no items. The list is filled, if at all, outside this class, and the
            ' chosen item posts back under the ID set below.
            Dim ctrl As DropDownList = New DropDownList()
            Me.dd_primaryServers = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "dd_primaryServers"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1115, 58, False})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control20() As LiteralControl
            Dim literal As LiteralControl = New LiteralControl(vbCrLf & "            ")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1173, 14, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlp_primaryServers() As HtmlGenericControl
            Dim ctrl As HtmlGenericControl = New HtmlGenericControl("p")
            Me.p_primaryServers = ctrl
            ctrl.ID = "p_primaryServers"
            Dim parser As IParserAccessor = CType(ctrl, IParserAccessor)
            ' Same layout as p_loginname: label, then drop-down list, inside one paragraph.
            parser.AddParsedSubObject(Me.__BuildControl__control18())
            parser.AddParsedSubObject(Me.__BuildControllbl_primaryServers())
            parser.AddParsedSubObject(Me.__BuildControl__control19())
            parser.AddParsedSubObject(Me.__BuildControldd_primaryServers())
            parser.AddParsedSubObject(Me.__BuildControl__control20())
            ' Traced after its label and drop-down children, as with the other container builders.
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 991, 200, False})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control21() As LiteralControl
            ' This literal opens a table, a row, a cell and a paragraph. Control23 closes the
            ' paragraph and cell, and control24 closes the row and table after td_captcha. Moving
            ' any of them, or the controls between them, breaks the markup.
            Dim literal As LiteralControl = New LiteralControl(vbCrLf & "                " & vbCrLf & "            <table cellpadding=""0"" cellspacing=""0"">" & vbCrLf & "                <tr>" & vbCrLf & "                    <td>" & vbCrLf & "                        <p>" & vbCrLf & "                            ")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1191, 178, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControllbl_captcha() As HtmlGenericControl
            ' The captcha label sits inside the table's first cell, which exists only as literal
            ' text from control21 and control23.
            Dim ctrl As HtmlGenericControl = New HtmlGenericControl("label")
            Me.lbl_captcha = ctrl
            ctrl.ID = "lbl_captcha"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1369, 41, False})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control22() As LiteralControl
            Dim literal As LiteralControl = New LiteralControl(vbCrLf & "                            ")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1410, 30, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControltbox_captcha() As TextBox
            Dim ctrl As TextBox = New TextBox()
            Me.tbox_captcha = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "tbox_captcha"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1440, 48, False})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control23() As LiteralControl
            ' Ends with indentation and no tag, so the td that td_captcha writes follows inside
            ' the same row that control21 opened.
            Dim literal As LiteralControl = New LiteralControl(vbCrLf & "                        </p>" & vbCrLf & "                    </td>" & vbCrLf & "                    ")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1488, 79, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControltd_captcha() As HtmlTableCell
            ' HtmlTableCell writes its own opening and closing tags. The second cell is therefore
            ' a server control that code-behind can change, while the first cell exists only as
            ' literal text.
            Dim ctrl As HtmlTableCell = New HtmlTableCell("td")
            Me.td_captcha = ctrl
            ' Set through the attribute accessor, so it renders as written on the cell tag.
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "text-align:right")
            ctrl.ID = "td_captcha"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1567, 62, False})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control24() As LiteralControl
            ' Closes only the row and the table. The second cell needs no closing text because
            ' td_captcha writes its own end tag.
            Dim literal As LiteralControl = New LiteralControl(vbCrLf & "                </tr>" & vbCrLf & "            </table>" & vbCrLf & vbCrLf & "            ")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1629, 61, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control25() As LiteralControl
            Dim literal As LiteralControl = New LiteralControl(vbCrLf & "                ")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1728, 18, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlrad_lang_1031() As RadioButton
            ' Its checked state posts back under the ID set below. Nothing here sets Checked, Text
            ' or GroupName, so they come from the skin or code-behind.
            Dim ctrl As RadioButton = New RadioButton()
            Me.rad_lang_1031 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "rad_lang_1031"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1746, 53, False})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control26() As LiteralControl
            Dim literal As LiteralControl = New LiteralControl(vbCrLf & "                ")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1799, 18, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlrad_lang_1033() As RadioButton
            Dim ctrl As RadioButton = New RadioButton()
            Me.rad_lang_1033 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "rad_lang_1033"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1817, 53, False})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control27() As LiteralControl
            Dim literal As LiteralControl = New LiteralControl(vbCrLf & "            ")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1870, 14, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControldiv_language() As HtmlGenericControl
            ' Built after the captcha table and before the button table, so the language choice
            ' renders between them inside div_login.
            Dim ctrl As HtmlGenericControl = New HtmlGenericControl("div")
            Me.div_language = ctrl
            ctrl.ID = "div_language"
            Dim parser As IParserAccessor = CType(ctrl, IParserAccessor)
            ' The two radio buttons render side by side in this div, in this order.
            parser.AddParsedSubObject(Me.__BuildControl__control25())
            parser.AddParsedSubObject(Me.__BuildControlrad_lang_1031())
            parser.AddParsedSubObject(Me.__BuildControl__control26())
            parser.AddParsedSubObject(Me.__BuildControlrad_lang_1033())
            parser.AddParsedSubObject(Me.__BuildControl__control27())
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1690, 200, False})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control28() As LiteralControl
            ' Opens a table and its first cell. Control29 closes that cell and opens the second,
            ' which control30 closes along with the row and table.
            Dim literal As LiteralControl = New LiteralControl(vbCrLf & "            " & vbCrLf & "            <table cellpadding=""0"" cellspacing=""0"" style=""padding-top:5px;"">" & vbCrLf & "                <tr>" & vbCrLf & "                    <td>")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1890, 140, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlbtn_login() As Button
            ' Nothing here wires a Click handler. Any handler must be attached outside this class;
            ' this builder sets only the skin and the ID.
            Dim ctrl As Button = New Button()
            Me.btn_login = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btn_login"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2030, 44, False})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control29() As LiteralControl
            ' Starts directly with the closing td, with no leading whitespace, so the login button
            ' and that tag render on one line. The right alignment of the second cell here is
            ' plain markup, unlike td_captcha's attribute.
            Dim literal As LiteralControl = New LiteralControl("</td>" & vbCrLf & "                    <td style=""text-align:right"">")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 2074, 56, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlbtn_reloadCaptcha() As ImageButton
            ' Nothing here sets ImageUrl. The skin applied next, or code-behind, has to supply it
            ' for an image to render.
            Dim ctrl As ImageButton = New ImageButton()
            Me.btn_reloadCaptcha = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btn_reloadCaptcha"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2130, 57, False})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control30() As LiteralControl
            ' Closes the second cell control29 opened, then the row and the table control28
            ' opened, and leaves indentation before div_login's own closing tag.
            Dim literal As LiteralControl = New LiteralControl("</td>" & vbCrLf & "                </tr>" & vbCrLf & "            </table>" & vbCrLf & "        ")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 2187, 60, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControldiv_login() As HtmlGenericControl
            ' Holds every visible input of the login form. Setting Visible to False on div_login
            ' hides all of them. The hidden fields still render because they are its siblings
            ' under form1, not its children.
            Dim ctrl As HtmlGenericControl = New HtmlGenericControl("div")
            Me.div_login = ctrl
            ctrl.ID = "div_login"
            Dim parser As IParserAccessor = CType(ctrl, IParserAccessor)
            ' Children render in the order they are added. The literals carry raw opening and
            ' closing tags that pair across calls: the captcha table spans control21 to control24,
            ' and the button table spans control28 to control30. Reordering or dropping any entry
            ' breaks the nesting.
            parser.AddParsedSubObject(Me.__BuildControl__control11())
            parser.AddParsedSubObject(Me.__BuildControlp_loginname())
            parser.AddParsedSubObject(Me.__BuildControl__control15())
            parser.AddParsedSubObject(Me.__BuildControllbl_loginpsw())
            parser.AddParsedSubObject(Me.__BuildControl__control16())
            parser.AddParsedSubObject(Me.__BuildControltbox_loginpsw())
            parser.AddParsedSubObject(Me.__BuildControl__control17())
            parser.AddParsedSubObject(Me.__BuildControlp_primaryServers())
            parser.AddParsedSubObject(Me.__BuildControl__control21())
            parser.AddParsedSubObject(Me.__BuildControllbl_captcha())
            parser.AddParsedSubObject(Me.__BuildControl__control22())
            parser.AddParsedSubObject(Me.__BuildControltbox_captcha())
            parser.AddParsedSubObject(Me.__BuildControl__control23())
            parser.AddParsedSubObject(Me.__BuildControltd_captcha())
            parser.AddParsedSubObject(Me.__BuildControl__control24())
            parser.AddParsedSubObject(Me.__BuildControldiv_language())
            parser.AddParsedSubObject(Me.__BuildControl__control28())
            parser.AddParsedSubObject(Me.__BuildControlbtn_login())
            parser.AddParsedSubObject(Me.__BuildControl__control29())
            parser.AddParsedSubObject(Me.__BuildControlbtn_reloadCaptcha())
            parser.AddParsedSubObject(Me.__BuildControl__control30())
            ' The last trace call for the login area, made after all twenty-one children above
            ' have been built and traced.
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 570, 1683, False})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control31() As LiteralControl
            Dim literal As LiteralControl = New LiteralControl(vbCrLf & vbCrLf & "        ")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 2253, 12, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControldiv_appVersion() As HtmlGenericControl
            ' An empty div with an ID; its content is set outside this class. It sits outside
            ' div_login, so hiding the login area leaves it shown.
            Dim ctrl As HtmlGenericControl = New HtmlGenericControl("div")
            Me.div_appVersion = ctrl
            ctrl.ID = "div_appVersion"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2265, 46, False})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control32() As LiteralControl
            Dim literal As LiteralControl = New LiteralControl(vbCrLf & "        " & vbCrLf & vbCrLf & "    ")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 2311, 18, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlform1() As HtmlForm
            ' HtmlForm renders the form element, and at render time the hidden fields the
            ' framework needs for postback and view state. A page may hold only one server-side
            ' form, and form1 is the one here.
            Dim ctrl As HtmlForm = New HtmlForm()
            Me.form1 = ctrl
            ctrl.ID = "form1"
            Dim parser As IParserAccessor = CType(ctrl, IParserAccessor)
            parser.AddParsedSubObject(Me.__BuildControl__control6())
            ' The hidden fields sit inside the form so their values post back. After them come the
            ' login div and then the version div.
            parser.AddParsedSubObject(Me.__BuildControlhid_Language())
            parser.AddParsedSubObject(Me.__BuildControl__control7())
            parser.AddParsedSubObject(Me.__BuildControlhid_a_wrongCaptcha())
            parser.AddParsedSubObject(Me.__BuildControl__control8())
            parser.AddParsedSubObject(Me.__BuildControlhid_a_loginError())
            parser.AddParsedSubObject(Me.__BuildControl__control9())
            parser.AddParsedSubObject(Me.__BuildControlhid_a_dbConnection())
            parser.AddParsedSubObject(Me.__BuildControl__control10())
            parser.AddParsedSubObject(Me.__BuildControldiv_login())
            parser.AddParsedSubObject(Me.__BuildControl__control31())
            parser.AddParsedSubObject(Me.__BuildControldiv_appVersion())
            parser.AddParsedSubObject(Me.__BuildControl__control32())
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 240, 2096, False})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control33() As LiteralControl
            ' Closes the body that control5 opened and the html element that control2 opened.
            ' These three literals must stay in that order around form1.
            Dim literal As LiteralControl = New LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf)
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 2336, 20, True})
            Return literal
        End Function

        ''' <summary>
        ''' The page to fill arrives as a parameter. FrameworkInitialize passes Me, so the children
        ''' are added to this same instance, whose fields the builders have already set.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal __ctrl As editor_builder_login_aspx)
            ' Culture is set before any control is created, so everything built below sees the
            ' page's culture.
            Me.InitializeCulture()
            ' The page itself is the root container. Its parser accessor takes the top-level
            ' children just as the form and divs take theirs.
            Dim parser As IParserAccessor = CType(__ctrl, IParserAccessor)
            ' The five top-level pieces render in this order: doctype and html opening, head, body
            ' opening, form, then body and html closing.
            parser.AddParsedSubObject(Me.__BuildControl__control2())
            parser.AddParsedSubObject(Me.__BuildControl__control3())
            parser.AddParsedSubObject(Me.__BuildControl__control5())
            parser.AddParsedSubObject(Me.__BuildControlform1())
            parser.AddParsedSubObject(Me.__BuildControl__control33())
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            ' The base call runs first, then the control tree is built on this page. The file
            ' dependencies are attached afterwards, so a change to either listed file is noticed
            ' by the framework.
            MyBase.FrameworkInitialize()
            ' The tree is built inside FrameworkInitialize, so every named field is assigned
            ' before any Init or Load handler in code-behind runs.
            Me.__BuildControlTree(Me)
            ' The shared field is read here without a check. The constructor, which fills it on
            ' first use, has always completed before any instance method such as this one runs.
            Me.AddWrappedFileDependencies(editor_builder_login_aspx.__fileDependencies)
            ' Request validation is off for this page, and child controls inherit Disabled unless
            ' they set their own mode. Text posted from the boxes therefore reaches the
            ' code-behind without the framework's markup check.
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            ' Fixed value the framework uses to identify this page type in view state handling, so
            ' it must stay constant.
            Return 1870435549
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            ' Only forwards to the base, where the whole page life cycle runs.
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
