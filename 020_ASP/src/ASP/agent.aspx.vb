' Builds the server-control tree for the agent editor popup page. The constructor records the
' page's source and master files once per application domain. FrameworkInitialize then sets the
' master page and registers a content template for the placeholder cph_01, and that template
' appends literal HTML fragments and named server controls in document order. Each builder stores
' its new control in a same-named field of the base class, so the page's own code can reach the
' hidden fields, check box, text boxes, list boxes, tables and buttons once the tree exists. Every
' builder also passes its control to an optional trace helper found by reflection; when that
' helper cannot be loaded, those calls do nothing.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Namespace ASP
    ''' <summary>
    ''' Page class that the runtime instantiates for agent.aspx. It derives from
    ''' editor_system_agent, whose fields receive the controls built here, and it adds no request
    ''' logic beyond constructing the control tree.
    ''' </summary>
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class editor_system_agent_aspx
        Inherits Global.editor_system_agent

        ''' <summary>
        ''' Shared by all instances. It stays False until the first constructor fills
        ''' __fileDependencies, so the dependency list is computed once per application domain
        ''' rather than once per request.
        ''' </summary>
        Private Shared __initialized As Boolean

        ''' <summary>
        ''' Holds the wrapped list returned by GetWrappedFileDependencies, which FrameworkInitialize
        ''' hands back to AddWrappedFileDependencies. It is typed Object because it only passes
        ''' between those two framework calls.
        ''' </summary>
        Private Shared __fileDependencies As Object

        ''' <summary>
        ''' Resolved once, when the type initializes. It is Nothing when the helper type or its
        ''' SetTraceData method is absent, and then every trace call in this class becomes a no-op.
        ''' </summary>
        Private Shared __PageInspector_SetTraceDataMethod As System.Reflection.MethodInfo = __PageInspector_LoadHelper("SetTraceData")

        ''' <summary>
        ''' Sets the page's own path and prepares the shared dependency list before the framework
        ''' builds any control.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Public Sub New()
            ' Identifies the page's location within the application. It is the same path that
            ' appears first among the dependencies below.
            Me.AppRelativeVirtualPath = "~/editor/system/agent.aspx"
            ' Only the first instance enters this block; every later instance reuses the shared
            ' list it leaves behind.
            If Not __initialized Then
                ' Dim with an upper bound of 3 gives four slots, indices 0 through 3, one for each
                ' file assigned below. Adding a fifth file means raising the bound to 4.
                Dim dependencies(3) As String
                dependencies(0) = "~/editor/system/agent.aspx"
                dependencies(1) = "~/editor/builder/mp_popup.master"
                dependencies(2) = "~/editor/builder/mp_popup.master.vb"
                dependencies(3) = "~/editor/system/agent.aspx.vb"
                ' Lists the page file, the master page and both code-behind files as dependencies
                ' of this page, so the framework's dependency tracking covers the master page as
                ' well as the page itself.
                __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                ' Set only after the list is stored. A later instance therefore never sees True
                ' while __fileDependencies is still empty.
                __initialized = True
            End If
            ' ScriptTimeout is measured in seconds, so 30000000 lets a request on this page run
            ' for about 347 days (30000000 / 86400) before the server may stop it. It is set in
            ' the constructor and so applies to every request that creates this page.
            Me.Server.ScriptTimeout = 30000000
        End Sub

        ''' <summary>
        ''' Returning False turns off the automatic wiring of handlers by name, such as Page_Load.
        ''' Handlers in the base class must therefore be attached explicitly, for example with
        ''' Handles clauses.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
            Get
                Return False
            End Get
        End Property

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control2() As LiteralControl
            ' Whitespace that comes first inside the content placeholder, ahead of the hidden
            ' fields.
            Dim __ctrl As LiteralControl = New LiteralControl(vbCrLf & vbCrLf)
            ' TemplateControl ties each literal to this page, in the same way as every other
            ' builder that sets it.
            __ctrl.TemplateControl = Me
            ' The argument array has the form control, Nothing, two integers, Boolean, and
            ' SetTraceData receives it unchanged. Literal builders pass True as the last element
            ' and named-control builders pass False.
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 345, 4, True})
            Return __ctrl
        End Function

        ''' <summary>
        ''' Type.GetType with throwOnError False returns Nothing instead of throwing when the
        ''' assembly-qualified name cannot be resolved. ignoreCase False requires the name's exact
        ''' casing.
        ''' </summary>
        Private Shared Function __PageInspector_LoadHelper(ByVal helperName As String) As System.Reflection.MethodInfo
            Dim helperClass As System.Type = System.Type.GetType("Microsoft.WebTools.BrowserLink.Runtime.WebForms.TraceHelpers, Microsoft.WebTools.BrowserLink.Tracing, Version=16.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", False, False)
            If helperClass IsNot Nothing Then
                ' GetMethod with only a name returns Nothing when no public method has that name,
                ' and it throws AmbiguousMatchException if several overloads share the name.
                Return helperClass.GetMethod(helperName)
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' Single gate for all trace calls. Every builder routes through here, so no builder needs
        ''' to know whether the helper loaded.
        ''' </summary>
        Private Sub __PageInspector_SetTraceData(ByVal parameters As Object())
            If __PageInspector_SetTraceDataMethod IsNot Nothing Then
                ' The Nothing target makes this a call to a static method. The array elements
                ' become its parameters in order, and a count or type mismatch surfaces as an
                ' exception from Invoke.
                __PageInspector_SetTraceDataMethod.Invoke(Nothing, parameters)
            End If
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlhid_GUID() As HiddenField
            Dim __ctrl As HiddenField = New HiddenField()
            ' The new control goes into the inherited hid_GUID field before its ID is set, so that
            ' field refers to the very instance that is added to the placeholder.
            Me.hid_GUID = __ctrl
            __ctrl.TemplateControl = Me
            ' The ID is the key under which the hidden value posts back, qualified by the content
            ' placeholder's naming container. Renaming it changes that key for any client or
            ' server code that reads it.
            __ctrl.ID = "hid_GUID"
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 349, 48, False})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control3() As LiteralControl
            Dim __ctrl As LiteralControl = New LiteralControl(vbCrLf)
            __ctrl.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 397, 2, True})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlhid_showPasswords() As HiddenField
            Dim __ctrl As HiddenField = New HiddenField()
            ' Second hidden field, stored in hid_showPasswords. It sits between two newline
            ' literals, so each hidden input renders on its own line.
            Me.hid_showPasswords = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ID = "hid_showPasswords"
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 399, 57, False})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control4() As LiteralControl
            Dim __ctrl As LiteralControl = New LiteralControl(vbCrLf)
            __ctrl.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 456, 2, True})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlhid_Schemes() As HiddenField
            Dim __ctrl As HiddenField = New HiddenField()
            ' Third hidden field. Together with hid_GUID and hid_showPasswords it renders before
            ' the layout table opens, so none of the three sits inside a table cell.
            Me.hid_Schemes = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ID = "hid_Schemes"
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 458, 51, False})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control5() As LiteralControl
            ' Opens the outer table and its first row and cell, then a 700-pixel inner table, a
            ' top-aligned left column and the form table. It ends inside an open td, which
            ' lbl_Active fills and control6 closes.
            Dim __ctrl As LiteralControl = New LiteralControl(vbCrLf & "<table cellpadding=""8"" cellspacing=""0"">" & vbCrLf & "    <tr>" & vbCrLf & "        <td>" & vbCrLf & "            <table id=""Table2"" cellspacing=""0"" cellpadding=""0"" width=""700"" border=""0"">" & vbCrLf & "                <tr>" & vbCrLf & "                    <td style=""vertical-align:top"">" & vbCrLf & "                        <table cellpadding=""1"" cellspacing=""0"">" & vbCrLf & "                            <tr>" & vbCrLf & "                                <td>")
            __ctrl.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 509, 365, True})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControllbl_Active() As Label
            ' Labels and the other web controls call ApplyStyleSheetSkin(Me), so the page's style
            ' sheet theme applies first and any property set later overrides it. The literals,
            ' hidden fields and HTML controls skip this step.
            Dim __ctrl As Label = New Label()
            Me.lbl_Active = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "lbl_Active"
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 874, 44, False})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control6() As LiteralControl
            ' Closes the label cell and opens the input cell of the same row. The same fragment
            ' recurs after every label in the form table.
            Dim __ctrl As LiteralControl = New LiteralControl("</td>" & vbCrLf & "                                <td>")
            __ctrl.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 918, 43, True})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlcBox_Active() As CheckBox
            Dim __ctrl As CheckBox = New CheckBox()
            ' The check box lands in the second cell of the Active row, which control6 opened and
            ' control7 closes.
            Me.cBox_Active = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "cBox_Active"
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 961, 48, False})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control7() As LiteralControl
            ' Closes the current row and opens the first cell of the next one. It separates the
            ' Active row from the agent type row, and the identical control9, control11, control16
            ' and control18 separate the later rows.
            Dim __ctrl As LiteralControl = New LiteralControl("</td>" & vbCrLf & "                            </tr>" & vbCrLf & "                            <tr>" & vbCrLf & "                                <td>")
            __ctrl.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 1009, 112, True})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControllbl_agentType() As Label
            Dim __ctrl As Label = New Label()
            ' Label for the agent type row, placed in the cell that control7 opened.
            Me.lbl_agentType = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "lbl_agentType"
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 1121, 47, False})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control8() As LiteralControl
            Dim __ctrl As LiteralControl = New LiteralControl("</td>" & vbCrLf & "                                <td>")
            __ctrl.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 1168, 43, True})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlcmb_agentType() As Telerik.Web.UI.RadComboBox
            Dim __ctrl As Telerik.Web.UI.RadComboBox = New Telerik.Web.UI.RadComboBox()
            ' Combo box from the Telerik.Web.UI library, stored in cmb_agentType. No items are
            ' given to it here, so any choices it offers come from code that runs later.
            Me.cmb_agentType = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "cmb_agentType"
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 1211, 57, False})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control9() As LiteralControl
            Dim __ctrl As LiteralControl = New LiteralControl("</td>" & vbCrLf & "                            </tr>" & vbCrLf & "                            <tr>" & vbCrLf & "                                <td>")
            __ctrl.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 1268, 112, True})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControllbl_LoginName() As Label
            Dim __ctrl As Label = New Label()
            ' Label for the login name row, placed after the row break in control9.
            Me.lbl_LoginName = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "lbl_LoginName"
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 1380, 47, False})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control10() As LiteralControl
            Dim __ctrl As LiteralControl = New LiteralControl("</td>" & vbCrLf & "                                <td>")
            __ctrl.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 1427, 43, True})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControltBox_LoginName() As TextBox
            Dim __ctrl As TextBox = New TextBox()
            ' Login name input, stored in tBox_LoginName, in the second cell of its row.
            Me.tBox_LoginName = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "tBox_LoginName"
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 1470, 50, False})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control11() As LiteralControl
            Dim __ctrl As LiteralControl = New LiteralControl("</td>" & vbCrLf & "                            </tr>" & vbCrLf & "                            <tr>" & vbCrLf & "                                <td>")
            __ctrl.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 1520, 112, True})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControllbl_loginPsw() As Label
            Dim __ctrl As Label = New Label()
            ' Label for the password row, placed in the cell that control11 opened.
            Me.lbl_loginPsw = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "lbl_loginPsw"
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 1632, 46, False})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control12() As LiteralControl
            ' Besides closing the label cell, it nests a zero-padding table inside the password
            ' input cell so that the text box and the image button sit side by side. control13
            ' separates the two, and control14 closes that nested table.
            Dim __ctrl As LiteralControl = New LiteralControl("</td>" & vbCrLf & "                                <td>" & vbCrLf & "                                    <table cellpadding=""0"" cellspacing=""0"">" & vbCrLf & "                                        <tr>" & vbCrLf & "                                            <td>")
            __ctrl.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 1678, 216, True})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControltBox_LoginPsw() As TextBox
            Dim __ctrl As TextBox = New TextBox()
            ' Password input, stored in tBox_LoginPsw, in the first cell of the nested table
            ' opened by control12.
            Me.tBox_LoginPsw = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "tBox_LoginPsw"
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 1894, 49, False})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control13() As LiteralControl
            Dim __ctrl As LiteralControl = New LiteralControl("</td>" & vbCrLf & "                                            <td>")
            __ctrl.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 1943, 55, True})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlbtn_showPasswords() As ImageButton
            Dim __ctrl As ImageButton = New ImageButton()
            ' Image button in the second nested cell, stored in btn_showPasswords. As an
            ' ImageButton it posts the form back when clicked.
            Me.btn_showPasswords = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "btn_showPasswords"
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 1998, 57, False})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control14() As LiteralControl
            ' Closes the nested password table and the password row in one fragment, then opens
            ' the first cell of the first-name row. It must stay paired with control12, or the
            ' tags no longer balance.
            Dim __ctrl As LiteralControl = New LiteralControl("</td>" & vbCrLf & "                                        </tr>" & vbCrLf & "                                    </table>" & vbCrLf & "                                </td>" & vbCrLf & "                            </tr>" & vbCrLf & "                            <tr>" & vbCrLf & "                                <td>")
            __ctrl.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 2055, 244, True})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControllbl_Firstname() As Label
            Dim __ctrl As Label = New Label()
            Me.lbl_Firstname = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "lbl_Firstname"
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 2299, 47, False})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control15() As LiteralControl
            Dim __ctrl As LiteralControl = New LiteralControl("</td>" & vbCrLf & "                                <td>")
            __ctrl.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 2346, 43, True})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControltBox_Firstname() As TextBox
            Dim __ctrl As TextBox = New TextBox()
            ' First-name input, in the second cell of its row.
            Me.tBox_Firstname = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "tBox_Firstname"
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 2389, 50, False})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control16() As LiteralControl
            Dim __ctrl As LiteralControl = New LiteralControl("</td>" & vbCrLf & "                            </tr>" & vbCrLf & "                            <tr>" & vbCrLf & "                                <td>")
            __ctrl.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 2439, 112, True})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControllbl_Lastname() As Label
            Dim __ctrl As Label = New Label()
            Me.lbl_Lastname = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "lbl_Lastname"
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 2551, 46, False})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control17() As LiteralControl
            Dim __ctrl As LiteralControl = New LiteralControl("</td>" & vbCrLf & "                                <td>")
            __ctrl.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 2597, 43, True})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControltBox_Lastname() As TextBox
            Dim __ctrl As TextBox = New TextBox()
            ' Last-name input, in the second cell of the row that control16 opened.
            Me.tBox_Lastname = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "tBox_Lastname"
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 2640, 49, False})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control18() As LiteralControl
            Dim __ctrl As LiteralControl = New LiteralControl("</td>" & vbCrLf & "                            </tr>" & vbCrLf & "                            <tr>" & vbCrLf & "                                <td>")
            __ctrl.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 2689, 112, True})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControllbl_Email() As Label
            Dim __ctrl As Label = New Label()
            Me.lbl_Email = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "lbl_Email"
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 2801, 43, False})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control19() As LiteralControl
            Dim __ctrl As LiteralControl = New LiteralControl("</td>" & vbCrLf & "                                <td>")
            __ctrl.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 2844, 43, True})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControltBox_Email() As TextBox
            Dim __ctrl As TextBox = New TextBox()
            ' Email input, the last field in the left column's form table.
            Me.tBox_Email = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "tBox_Email"
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 2887, 46, False})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control20() As LiteralControl
            ' Closes the form table and the left column, then opens a second top-aligned column
            ' with 20 pixels of left padding. The column's only server control is tbl_Rights.
            Dim __ctrl As LiteralControl = New LiteralControl("</td>" & vbCrLf & "                            </tr>" & vbCrLf & "                        </table>" & vbCrLf & "                    </td>" & vbCrLf & "                    <td style=""padding-left:20px; vertical-align:top"">" & vbCrLf & vbTab & "                    ")
            __ctrl.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 2933, 196, True})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControltbl_Rights() As Table
            ' Web Table that gets no rows here. Anything it shows must be added to its Rows
            ' collection by code that runs after the tree is built.
            Dim __ctrl As Table = New Table()
            Me.tbl_Rights = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "tbl_Rights"
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 3129, 44, False})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control21() As LiteralControl
            ' Ends the rights column and opens a third padded column for the schemes table.
            Dim __ctrl As LiteralControl = New LiteralControl(vbCrLf & "                    </td>" & vbCrLf & "                    <td style=""padding-left:20px; vertical-align:top"">" & vbCrLf & "                        ")
            __ctrl.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 3173, 125, True})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControllbl_availableSchemes() As Label
            Dim __ctrl As Label = New Label()
            ' This label is reached only through control25, which adds it to its cell as the
            ' cell's only child.
            Me.lbl_availableSchemes = __ctrl
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "lbl_availableSchemes"
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 3407, 54, False})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control25() As HtmlTableCell
            ' HtmlTableCell("td") renders a data cell whose content is the label added below.
            Dim __ctrl As HtmlTableCell = New HtmlTableCell("td")
            Dim labelControl As Label = Me.__BuildControllbl_availableSchemes()
            Dim __parser As IParserAccessor = __ctrl
            __parser.AddParsedSubObject(labelControl)
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 3403, 63, False})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control24(ByVal __ctrl As HtmlTableCellCollection)
            Dim cell As HtmlTableCell = Me.__BuildControl__control25()
            __ctrl.Add(cell)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control23() As HtmlTableRow
            ' First row of tbl_Schemes, holding lbl_availableSchemes. The chain control23,
            ' control24, control25 and the label builder creates the row, fills its cell list,
            ' builds the cell and builds the label, in that nesting.
            Dim __ctrl As HtmlTableRow = New HtmlTableRow()
            Me.__BuildControl__control24(__ctrl.Cells)
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 3399, 72, False})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControllist_availableSchemes() As ListBox
            Dim __ctrl As ListBox = New ListBox()
            ' List of available schemes, stored in list_availableSchemes. It has no items at build
            ' time.
            Me.list_availableSchemes = __ctrl
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "list_availableSchemes"
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 3509, 57, False})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control28() As HtmlTableCell
            Dim __ctrl As HtmlTableCell = New HtmlTableCell("td")
            Dim listControl As ListBox = Me.__BuildControllist_availableSchemes()
            Dim __parser As IParserAccessor = __ctrl
            __parser.AddParsedSubObject(listControl)
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 3505, 66, False})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control27(ByVal __ctrl As HtmlTableCellCollection)
            Dim cell As HtmlTableCell = Me.__BuildControl__control28()
            __ctrl.Add(cell)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control26() As HtmlTableRow
            ' Second row of tbl_Schemes, placing list_availableSchemes directly under its label.
            Dim __ctrl As HtmlTableRow = New HtmlTableRow()
            Me.__BuildControl__control27(__ctrl.Cells)
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 3501, 75, False})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControllbl_assignedSchemes() As Label
            Dim __ctrl As Label = New Label()
            Me.lbl_assignedSchemes = __ctrl
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "lbl_assignedSchemes"
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 3640, 53, False})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control31() As HtmlTableCell
            Dim __ctrl As HtmlTableCell = New HtmlTableCell("td")
            ' Setting the style through IAttributeAccessor makes it render verbatim on the td. Its
            ' 16 pixels of top padding separate the assigned-schemes label from the available list
            ' above it.
            CType(__ctrl, IAttributeAccessor).SetAttribute("style", "padding-top:16px;")
            Dim labelControl As Label = Me.__BuildControllbl_assignedSchemes()
            Dim __parser As IParserAccessor = __ctrl
            __parser.AddParsedSubObject(labelControl)
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 3610, 88, False})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control30(ByVal __ctrl As HtmlTableCellCollection)
            Dim cell As HtmlTableCell = Me.__BuildControl__control31()
            __ctrl.Add(cell)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control29() As HtmlTableRow
            ' Third row, holding only the padded label cell for the assigned schemes.
            Dim __ctrl As HtmlTableRow = New HtmlTableRow()
            Me.__BuildControl__control30(__ctrl.Cells)
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 3606, 97, False})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControllist_assignedSchemes() As ListBox
            Dim __ctrl As ListBox = New ListBox()
            ' List of assigned schemes, stored in list_assignedSchemes and rendered beneath the
            ' available list.
            Me.list_assignedSchemes = __ctrl
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "list_assignedSchemes"
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 3741, 56, False})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control34() As HtmlTableCell
            Dim __ctrl As HtmlTableCell = New HtmlTableCell("td")
            Dim listControl As ListBox = Me.__BuildControllist_assignedSchemes()
            Dim __parser As IParserAccessor = __ctrl
            __parser.AddParsedSubObject(listControl)
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 3737, 65, False})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control33(ByVal __ctrl As HtmlTableCellCollection)
            Dim cell As HtmlTableCell = Me.__BuildControl__control34()
            __ctrl.Add(cell)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control32() As HtmlTableRow
            ' Fourth and last row, holding list_assignedSchemes.
            Dim __ctrl As HtmlTableRow = New HtmlTableRow()
            Me.__BuildControl__control33(__ctrl.Cells)
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 3733, 74, False})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control22(ByVal __ctrl As HtmlTableRowCollection)
            Dim availableLabelRow As HtmlTableRow = Me.__BuildControl__control23()
            __ctrl.Add(availableLabelRow)
            Dim availableListRow As HtmlTableRow = Me.__BuildControl__control26()
            __ctrl.Add(availableListRow)
            Dim assignedLabelRow As HtmlTableRow = Me.__BuildControl__control29()
            __ctrl.Add(assignedLabelRow)
            Dim assignedListRow As HtmlTableRow = Me.__BuildControl__control32()
            __ctrl.Add(assignedListRow)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControltbl_Schemes() As HtmlTable
            ' Unlike tbl_Rights, this HtmlTable is filled at build time. CellPadding 0 and
            ' CellSpacing 0 render as cellpadding and cellspacing attributes on its table tag.
            Dim __ctrl As HtmlTable = New HtmlTable()
            Me.tbl_Schemes = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.CellPadding = 0
            __ctrl.CellSpacing = 0
            __ctrl.ID = "tbl_Schemes"
            ' Rows are added only after the ID and the spacing are set, through this table's live
            ' Rows collection.
            Me.__BuildControl__control22(__ctrl.Rows)
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 3298, 543, False})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control35() As LiteralControl
            ' Closes the schemes column, the inner 700-pixel table and the first outer row. It
            ' then opens a right-aligned second outer row with a small table whose single cell
            ' holds btn_Save.
            Dim __ctrl As LiteralControl = New LiteralControl(vbCrLf & "                    </td>" & vbCrLf & "                </tr>" & vbCrLf & "            </table>" & vbCrLf & "        </td>" & vbCrLf & "    </tr>" & vbCrLf & "    <tr>" & vbCrLf & "        <td style=""text-align:right"">" & vbCrLf & "            <table cellpadding=""5"" cellspacing=""0"" align=""right"">" & vbCrLf & "                <tr>" & vbCrLf & "                    <td>")
            __ctrl.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 3841, 262, True})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlbtn_Save() As ImageButton
            Dim __ctrl As ImageButton = New ImageButton()
            ' Save button, the only server control in the right-aligned bottom row.
            Me.btn_Save = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "btn_Save"
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 4103, 48, False})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control36() As LiteralControl
            ' Closes the save cell and every table still open, ending the outer table. The overlay
            ' divs built next therefore render outside the layout.
            Dim __ctrl As LiteralControl = New LiteralControl("</td>" & vbCrLf & "                </tr>" & vbCrLf & "            </table>" & vbCrLf & "        </td>" & vbCrLf & "    </tr>" & vbCrLf & "</table>" & vbCrLf & vbCrLf)
            __ctrl.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 4151, 90, True})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControldiv_overlayRights() As HtmlGenericControl
            ' Server-side div with no content at build time. Its ID lets code find or fill it, and
            ' it follows the layout table in the output.
            Dim __ctrl As HtmlGenericControl = New HtmlGenericControl("div")
            Me.div_overlayRights = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ID = "div_overlayRights"
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 4241, 45, False})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control37() As LiteralControl
            Dim __ctrl As LiteralControl = New LiteralControl(vbCrLf)
            __ctrl.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 4286, 2, True})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControldiv_overlaySchemes() As HtmlGenericControl
            ' Second empty server-side div, separated from the first by a newline literal.
            Dim __ctrl As HtmlGenericControl = New HtmlGenericControl("div")
            Me.div_overlaySchemes = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ID = "div_overlaySchemes"
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 4288, 46, False})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control38() As LiteralControl
            Dim __ctrl As LiteralControl = New LiteralControl(vbCrLf & vbCrLf)
            __ctrl.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 4334, 4, True})
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlContent1(ByVal __ctrl As Control)
            Dim leadingLiteral As LiteralControl = Me.__BuildControl__control2()
            ' The container is used through IParserAccessor, so children are added the same way
            ' the page parser adds parsed content.
            Dim __parser As IParserAccessor = __ctrl
            __parser.AddParsedSubObject(leadingLiteral)
            Dim guidField As HiddenField = Me.__BuildControlhid_GUID()
            __parser.AddParsedSubObject(guidField)
            Dim literal3 As LiteralControl = Me.__BuildControl__control3()
            __parser.AddParsedSubObject(literal3)
            Dim showPasswordsField As HiddenField = Me.__BuildControlhid_showPasswords()
            __parser.AddParsedSubObject(showPasswordsField)
            Dim literal4 As LiteralControl = Me.__BuildControl__control4()
            __parser.AddParsedSubObject(literal4)
            Dim schemesField As HiddenField = Me.__BuildControlhid_Schemes()
            __parser.AddParsedSubObject(schemesField)
            Dim literal5 As LiteralControl = Me.__BuildControl__control5()
            __parser.AddParsedSubObject(literal5)
            Dim activeLabel As Label = Me.__BuildControllbl_Active()
            __parser.AddParsedSubObject(activeLabel)
            Dim literal6 As LiteralControl = Me.__BuildControl__control6()
            __parser.AddParsedSubObject(literal6)
            Dim activeCheckBox As CheckBox = Me.__BuildControlcBox_Active()
            __parser.AddParsedSubObject(activeCheckBox)
            Dim literal7 As LiteralControl = Me.__BuildControl__control7()
            __parser.AddParsedSubObject(literal7)
            Dim agentTypeLabel As Label = Me.__BuildControllbl_agentType()
            __parser.AddParsedSubObject(agentTypeLabel)
            Dim literal8 As LiteralControl = Me.__BuildControl__control8()
            __parser.AddParsedSubObject(literal8)
            Dim agentTypeCombo As Telerik.Web.UI.RadComboBox = Me.__BuildControlcmb_agentType()
            __parser.AddParsedSubObject(agentTypeCombo)
            Dim literal9 As LiteralControl = Me.__BuildControl__control9()
            __parser.AddParsedSubObject(literal9)
            Dim loginNameLabel As Label = Me.__BuildControllbl_LoginName()
            __parser.AddParsedSubObject(loginNameLabel)
            Dim literal10 As LiteralControl = Me.__BuildControl__control10()
            __parser.AddParsedSubObject(literal10)
            Dim loginNameBox As TextBox = Me.__BuildControltBox_LoginName()
            __parser.AddParsedSubObject(loginNameBox)
            Dim literal11 As LiteralControl = Me.__BuildControl__control11()
            __parser.AddParsedSubObject(literal11)
            Dim loginPswLabel As Label = Me.__BuildControllbl_loginPsw()
            __parser.AddParsedSubObject(loginPswLabel)
            Dim literal12 As LiteralControl = Me.__BuildControl__control12()
            __parser.AddParsedSubObject(literal12)
            Dim loginPswBox As TextBox = Me.__BuildControltBox_LoginPsw()
            __parser.AddParsedSubObject(loginPswBox)
            Dim literal13 As LiteralControl = Me.__BuildControl__control13()
            __parser.AddParsedSubObject(literal13)
            Dim showPasswordsButton As ImageButton = Me.__BuildControlbtn_showPasswords()
            __parser.AddParsedSubObject(showPasswordsButton)
            Dim literal14 As LiteralControl = Me.__BuildControl__control14()
            __parser.AddParsedSubObject(literal14)
            Dim firstnameLabel As Label = Me.__BuildControllbl_Firstname()
            __parser.AddParsedSubObject(firstnameLabel)
            Dim literal15 As LiteralControl = Me.__BuildControl__control15()
            __parser.AddParsedSubObject(literal15)
            Dim firstnameBox As TextBox = Me.__BuildControltBox_Firstname()
            __parser.AddParsedSubObject(firstnameBox)
            Dim literal16 As LiteralControl = Me.__BuildControl__control16()
            __parser.AddParsedSubObject(literal16)
            Dim lastnameLabel As Label = Me.__BuildControllbl_Lastname()
            __parser.AddParsedSubObject(lastnameLabel)
            Dim literal17 As LiteralControl = Me.__BuildControl__control17()
            __parser.AddParsedSubObject(literal17)
            Dim lastnameBox As TextBox = Me.__BuildControltBox_Lastname()
            __parser.AddParsedSubObject(lastnameBox)
            Dim literal18 As LiteralControl = Me.__BuildControl__control18()
            __parser.AddParsedSubObject(literal18)
            Dim emailLabel As Label = Me.__BuildControllbl_Email()
            __parser.AddParsedSubObject(emailLabel)
            Dim literal19 As LiteralControl = Me.__BuildControl__control19()
            __parser.AddParsedSubObject(literal19)
            Dim emailBox As TextBox = Me.__BuildControltBox_Email()
            __parser.AddParsedSubObject(emailBox)
            Dim literal20 As LiteralControl = Me.__BuildControl__control20()
            __parser.AddParsedSubObject(literal20)
            Dim rightsTable As Table = Me.__BuildControltbl_Rights()
            __parser.AddParsedSubObject(rightsTable)
            Dim literal21 As LiteralControl = Me.__BuildControl__control21()
            __parser.AddParsedSubObject(literal21)
            Dim schemesTable As HtmlTable = Me.__BuildControltbl_Schemes()
            __parser.AddParsedSubObject(schemesTable)
            Dim literal35 As LiteralControl = Me.__BuildControl__control35()
            __parser.AddParsedSubObject(literal35)
            Dim saveButton As ImageButton = Me.__BuildControlbtn_Save()
            __parser.AddParsedSubObject(saveButton)
            Dim literal36 As LiteralControl = Me.__BuildControl__control36()
            __parser.AddParsedSubObject(literal36)
            Dim overlayRights As HtmlGenericControl = Me.__BuildControldiv_overlayRights()
            __parser.AddParsedSubObject(overlayRights)
            Dim literal37 As LiteralControl = Me.__BuildControl__control37()
            __parser.AddParsedSubObject(literal37)
            Dim overlaySchemes As HtmlGenericControl = Me.__BuildControldiv_overlaySchemes()
            __parser.AddParsedSubObject(overlaySchemes)
            Dim literal38 As LiteralControl = Me.__BuildControl__control38()
            __parser.AddParsedSubObject(literal38)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal __ctrl As editor_system_agent_aspx)
            __ctrl.MasterPageFile = "~/editor/builder/mp_popup.master"
            ' Runs InitializeCulture, which the base class may override, while the tree is being
            ' built and before any content control exists.
            Me.InitializeCulture()
            ' The template is only registered here, not run. CompiledTemplateBuilder wraps
            ' __BuildControlContent1 so the master page can invoke it for the placeholder with ID
            ' cph_01, and a name that matches no placeholder on the master page fails at runtime.
            Me.AddContentTemplate("cph_01", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControlContent1)))
            Dim __parser As IParserAccessor = __ctrl
            ' Only whitespace is added to the page itself, because a page with a master page may
            ' hold nothing but whitespace outside its content templates.
            __parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            ' Base initialization runs first, then the tree is built, then the shared dependency
            ' list is attached. __fileDependencies is already set at this point, since the
            ' constructor always runs before FrameworkInitialize.
            MyBase.FrameworkInitialize()
            Me.__BuildControlTree(Me)
            Me.AddWrappedFileDependencies(__fileDependencies)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            ' Returns a constant, so every instance of this page reports the same type hash code
            ' to the page framework.
            Return -682949699
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            ' Hands the whole request lifecycle, including the call to FrameworkInitialize above,
            ' to the base page implementation.
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
