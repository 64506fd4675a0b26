' Builds the fixed child-control tree of a contact editing user control. Hidden fields, labels,
' text boxes, drop-down lists, radio buttons, a check box and two image buttons are separated by
' literal HTML that lays them out in a table. FrameworkInitialize runs the base initialization and
' then __BuildControlTree, which calls one builder per child in document order and appends each
' result to this control's Controls collection through IParserAccessor. Every non-literal builder
' stores its new control in the matching field on Me before returning it, so the logic of the
' inherited type works on the same instances that are rendered. Each builder also reports its
' control to an optional tracing helper, which is looked up once by reflection and skipped
' whenever it cannot be loaded.
Imports System.Reflection
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace ASP
    ''' <summary>
    ''' Inherits editor_phone_params_contact; the control fields filled in by the builders below are
    ''' reached as members of Me, which is how the inherited logic sees the rendered instances.
    ''' </summary>
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class editor_phone_params_contact_ascx
        Inherits Global.editor_phone_params_contact

        ''' <summary>
        ''' Shared by all instances: the first constructor call sets it to True and nothing resets
        ''' it, so it only records whether any instance has been constructed in this application
        ''' domain.
        ''' </summary>
        Private Shared __initialized As Boolean

        ''' <summary>
        ''' Resolved once, when the class's shared fields are initialized. It holds Nothing when the
        ''' helper type or its SetTraceData method is absent, and then every trace call below does
        ''' nothing.
        ''' </summary>
        Private Shared __PageInspector_SetTraceDataMethod As MethodInfo = __PageInspector_LoadHelper("SetTraceData")

        <DebuggerNonUserCode()>
        Public Sub New()
            ' The base constructor runs before the path is assigned.
            MyBase.New()
            ' Gives the control its application-relative location, so that relative and ~ URLs
            ' resolved by this control are taken against the ~/editor/phone_params/ folder.
            Me.AppRelativeVirtualPath = "~/editor/phone_params/contact.ascx"
            ' Only the first construction in the application domain enters this block; every later
            ' instance finds the flag already True and skips it.
            If Not __initialized Then
                __initialized = True
            End If
        End Sub

        ''' <summary>
        ''' Returning False turns off automatic wiring of lifecycle handlers by name. Methods such
        ''' as Page_Load in the inherited type therefore run only if they are attached explicitly,
        ''' for example with a Handles clause.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Looks up a public method by name on the tracing helper type. Type.GetType is called with
        ''' throwOnError and ignoreCase both False, so a missing assembly or type gives Nothing
        ''' instead of an exception, and this function then returns Nothing as well.
        ''' </summary>
        Private Shared Function __PageInspector_LoadHelper(ByVal helperName As String) As MethodInfo
            Dim helperType As Type = Type.GetType("Microsoft.WebTools.BrowserLink.Runtime.WebForms.TraceHelpers, Microsoft.WebTools.BrowserLink.Tracing, Version=16.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", False, False)
            If helperType IsNot Nothing Then
                ' GetMethod returns Nothing when the type has no public method with this name, so
                ' the shared field can still end up Nothing even when the type was found.
                Return helperType.GetMethod(helperName)
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Forwards one trace record to the helper. The helper method is shared, so Invoke gets
        ''' Nothing as its target, and the array elements become the call's arguments in order.
        ''' Every builder passes exactly five values: the control, Nothing, two integers and a
        ''' Boolean.
        ''' </summary>
        Private Sub __PageInspector_SetTraceData(ByVal parameters As Object())
            If __PageInspector_SetTraceDataMethod IsNot Nothing Then
                ' An exception thrown inside the helper reaches this caller wrapped in a
                ' TargetInvocationException. It is not caught here, so it would stop the building
                ' of the tree.
                __PageInspector_SetTraceDataMethod.Invoke(Nothing, parameters)
            End If
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControlhid_UC_PostBack() As HiddenField
            Dim ctrl As New HiddenField()
            Me.hid_UC_PostBack = ctrl
            ctrl.ID = "hid_UC_PostBack"
            ' The record pairs the control with two integers and False. Every literal builder
            ' passes True in the last position instead.
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 122, 55, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control2() As LiteralControl
            ' A literal holding only a line break, which separates the two hidden fields in the
            ' rendered output.
            Dim ctrl As New LiteralControl(vbCrLf)
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 177, 2, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlhid_PageValidator() As HiddenField
            Dim ctrl As New HiddenField()
            Me.hid_PageValidator = ctrl
            ctrl.ID = "hid_PageValidator"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 179, 57, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control3() As LiteralControl
            ' Opens the outer layout table, its first row and first cell, and then a nested table
            ' whose first row ends inside an open 20-pixel cell. The label built next is rendered
            ' into that cell, and the next literal closes it. Any edit here must keep the tags
            ' balanced with the closing literals further down.
            Dim ctrl As New LiteralControl(vbCrLf & "<table cellpadding=""0"" cellspacing=""0"">" & vbCrLf & "    <tr>" & vbCrLf & "        <td style=""vertical-align:top; padding-left:16px; padding-top:16px;"">" & vbCrLf & "            <table cellpadding=""0"" cellspacing=""0"" style="""">" & vbCrLf & "                <tr>" & vbCrLf & "                    <td style=""height:20px"">")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 236, 260, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControllbl_groupGUID() As Label
            Dim ctrl As New Label()
            Me.lbl_groupGUID = ctrl
            ' Applies the page's style sheet theme skin, if there is one, before the ID is set and
            ' before the label enters the tree. Skin values therefore act as defaults that later
            ' code in the inherited type can override.
            ctrl.ApplyStyleSheetSkin(Me.Page)
            ctrl.ID = "lbl_groupGUID"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 496, 47, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control4() As LiteralControl
            ' Closes the label cell and opens the cell that holds the input. The same string
            ' separates every label from its editor in all three columns.
            Dim ctrl As New LiteralControl("</td>" & vbCrLf & "                    <td>")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 543, 31, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControldd_GroupGUID() As DropDownList
            Dim ctrl As New DropDownList()
            ' The list is created with no items. Its items, and any selection, have to be supplied
            ' at run time through the dd_GroupGUID field.
            Me.dd_GroupGUID = ctrl
            ctrl.ApplyStyleSheetSkin(Me.Page)
            ctrl.ID = "dd_GroupGUID"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 574, 53, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control5() As LiteralControl
            ' Ends one form row and opens the 20-pixel label cell of the next row. The identical
            ' string recurs between consecutive rows within a column.
            Dim ctrl As New LiteralControl("</td>" & vbCrLf & "                </tr>" & vbCrLf & "                <tr>" & vbCrLf & "                    <td style=""height:20px"">")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 627, 96, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControllbl_Firstname() As Label
            Dim ctrl As New Label()
            Me.lbl_Firstname = ctrl
            ctrl.ApplyStyleSheetSkin(Me.Page)
            ctrl.ID = "lbl_Firstname"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 723, 47, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control6() As LiteralControl
            Dim ctrl As New LiteralControl("</td>" & vbCrLf & "                    <td>")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 770, 31, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControltBox_Firstname() As TextBox
            Dim ctrl As New TextBox()
            ' Text boxes, like labels and lists, receive the skin before their ID. No Text,
            ' TextMode or length is set here, so these come from the skin or from the inherited
            ' type.
            Me.tBox_Firstname = ctrl
            ctrl.ApplyStyleSheetSkin(Me.Page)
            ctrl.ID = "tBox_Firstname"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 801, 50, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control7() As LiteralControl
            Dim ctrl As New LiteralControl("</td>" & vbCrLf & "                </tr>" & vbCrLf & "                <tr>" & vbCrLf & "                    <td style=""height:20px"">")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 851, 96, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControllbl_Lastname() As Label
            Dim ctrl As New Label()
            Me.lbl_Lastname = ctrl
            ctrl.ApplyStyleSheetSkin(Me.Page)
            ctrl.ID = "lbl_Lastname"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 947, 46, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control8() As LiteralControl
            Dim ctrl As New LiteralControl("</td>" & vbCrLf & "                    <td>")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 993, 31, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControltBox_Lastname() As TextBox
            Dim ctrl As New TextBox()
            Me.tBox_Lastname = ctrl
            ctrl.ApplyStyleSheetSkin(Me.Page)
            ctrl.ID = "tBox_Lastname"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1024, 49, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control9() As LiteralControl
            Dim ctrl As New LiteralControl("</td>" & vbCrLf & "                </tr>" & vbCrLf & "                <tr>" & vbCrLf & "                    <td style=""height:20px"">")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1073, 96, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControllbl_Company() As Label
            Dim ctrl As New Label()
            Me.lbl_Company = ctrl
            ctrl.ApplyStyleSheetSkin(Me.Page)
            ctrl.ID = "lbl_Company"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1169, 45, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control10() As LiteralControl
            Dim ctrl As New LiteralControl("</td>" & vbCrLf & "                    <td>")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1214, 31, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControltBox_Company() As TextBox
            Dim ctrl As New TextBox()
            Me.tBox_Company = ctrl
            ctrl.ApplyStyleSheetSkin(Me.Page)
            ctrl.ID = "tBox_Company"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1245, 48, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control11() As LiteralControl
            Dim ctrl As New LiteralControl("</td>" & vbCrLf & "                </tr>" & vbCrLf & "                <tr>" & vbCrLf & "                    <td style=""height:20px"">")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1293, 96, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControllbl_Position() As Label
            Dim ctrl As New Label()
            Me.lbl_Position = ctrl
            ctrl.ApplyStyleSheetSkin(Me.Page)
            ctrl.ID = "lbl_Position"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1389, 46, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control12() As LiteralControl
            Dim ctrl As New LiteralControl("</td>" & vbCrLf & "                    <td>")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1435, 31, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControltBox_Position() As TextBox
            Dim ctrl As New TextBox()
            Me.tBox_Position = ctrl
            ctrl.ApplyStyleSheetSkin(Me.Page)
            ctrl.ID = "tBox_Position"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1466, 49, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control13() As LiteralControl
            ' Closes the first column and opens the second one. The second column's nested table
            ' starts with a header row of two empty cells and a small centered SDI heading over
            ' the third cell, so the radio buttons line up beneath that heading. Its outer cell
            ' has no top padding, while the first column's has 16 pixels; the 16-pixel header row
            ' takes the same height, so the first phone row sits level with the group row. The
            ' string ends inside the label cell of the first phone row.
            Dim ctrl As New LiteralControl("</td>" & vbCrLf & "                </tr>" & vbCrLf & "            </table>" & vbCrLf & "        </td>" & vbCrLf & "        <td style=""vertical-align:top; padding-left:16px;"">" & vbCrLf & "            <table cellpadding=""0"" cellspacing=""0"" style="""">" & vbCrLf & "                <tr>" & vbCrLf & "                    <td></td>" & vbCrLf & "                    <td></td>" & vbCrLf & "                    <td style=""height:16px; font-size:80%; vertical-align:bottom; text-align:center;"">SDI</td>" & vbCrLf & "                </tr>" & vbCrLf & "                <tr>" & vbCrLf & "                    <td style=""height:20px"">")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1515, 475, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControllbl_Phone1() As Label
            Dim ctrl As New Label()
            Me.lbl_Phone1 = ctrl
            ctrl.ApplyStyleSheetSkin(Me.Page)
            ctrl.ID = "lbl_Phone1"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1990, 44, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control14() As LiteralControl
            Dim ctrl As New LiteralControl("</td>" & vbCrLf & "                    <td>")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2034, 31, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControltBox_Phone1() As TextBox
            Dim ctrl As New TextBox()
            Me.tBox_Phone1 = ctrl
            ctrl.ApplyStyleSheetSkin(Me.Page)
            ctrl.ID = "tBox_Phone1"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2065, 47, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control15() As LiteralControl
            ' Phone rows have three cells instead of two (label, text box, radio button); this
            ' literal closes the text-box cell and opens the third one, which sits under the SDI
            ' heading.
            Dim ctrl As New LiteralControl("</td>" & vbCrLf & "                    <td>")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2112, 31, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlrad_sdiPhone1() As RadioButton
            Dim ctrl As New RadioButton()
            ' No GroupName, Checked value or text is assigned in this builder. The four SDI
            ' buttons are built independently, one per phone row.
            Me.rad_sdiPhone1 = ctrl
            ctrl.ApplyStyleSheetSkin(Me.Page)
            ctrl.ID = "rad_sdiPhone1"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2143, 53, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control16() As LiteralControl
            Dim ctrl As New LiteralControl("</td>" & vbCrLf & "                </tr>" & vbCrLf & "                <tr>" & vbCrLf & "                    <td style=""height:20px"">")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2196, 96, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControllbl_Phone2() As Label
            Dim ctrl As New Label()
            Me.lbl_Phone2 = ctrl
            ctrl.ApplyStyleSheetSkin(Me.Page)
            ctrl.ID = "lbl_Phone2"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2292, 44, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control17() As LiteralControl
            Dim ctrl As New LiteralControl("</td>" & vbCrLf & "                    <td>")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2336, 31, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControltBox_Phone2() As TextBox
            Dim ctrl As New TextBox()
            Me.tBox_Phone2 = ctrl
            ctrl.ApplyStyleSheetSkin(Me.Page)
            ctrl.ID = "tBox_Phone2"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2367, 47, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control18() As LiteralControl
            Dim ctrl As New LiteralControl("</td>" & vbCrLf & "                    <td>")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2414, 31, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlrad_sdiPhone2() As RadioButton
            Dim ctrl As New RadioButton()
            Me.rad_sdiPhone2 = ctrl
            ctrl.ApplyStyleSheetSkin(Me.Page)
            ctrl.ID = "rad_sdiPhone2"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2445, 53, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control19() As LiteralControl
            Dim ctrl As New LiteralControl("</td>" & vbCrLf & "                </tr>" & vbCrLf & "                <tr>" & vbCrLf & "                    <td style=""height:20px"">")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2498, 96, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControllbl_Phone3() As Label
            Dim ctrl As New Label()
            Me.lbl_Phone3 = ctrl
            ctrl.ApplyStyleSheetSkin(Me.Page)
            ctrl.ID = "lbl_Phone3"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2594, 44, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control20() As LiteralControl
            Dim ctrl As New LiteralControl("</td>" & vbCrLf & "                    <td>")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2638, 31, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControltBox_Phone3() As TextBox
            Dim ctrl As New TextBox()
            Me.tBox_Phone3 = ctrl
            ctrl.ApplyStyleSheetSkin(Me.Page)
            ctrl.ID = "tBox_Phone3"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2669, 47, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control21() As LiteralControl
            Dim ctrl As New LiteralControl("</td>" & vbCrLf & "                    <td>")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2716, 31, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlrad_sdiPhone3() As RadioButton
            Dim ctrl As New RadioButton()
            Me.rad_sdiPhone3 = ctrl
            ctrl.ApplyStyleSheetSkin(Me.Page)
            ctrl.ID = "rad_sdiPhone3"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2747, 53, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control22() As LiteralControl
            Dim ctrl As New LiteralControl("</td>" & vbCrLf & "                </tr>" & vbCrLf & "                <tr>" & vbCrLf & "                    <td style=""height:20px"">")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2800, 96, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControllbl_Phone4() As Label
            Dim ctrl As New Label()
            Me.lbl_Phone4 = ctrl
            ctrl.ApplyStyleSheetSkin(Me.Page)
            ctrl.ID = "lbl_Phone4"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2896, 44, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control23() As LiteralControl
            Dim ctrl As New LiteralControl("</td>" & vbCrLf & "                    <td>")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2940, 31, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControltBox_Phone4() As TextBox
            Dim ctrl As New TextBox()
            Me.tBox_Phone4 = ctrl
            ctrl.ApplyStyleSheetSkin(Me.Page)
            ctrl.ID = "tBox_Phone4"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2971, 47, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control24() As LiteralControl
            Dim ctrl As New LiteralControl("</td>" & vbCrLf & "                    <td>")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3018, 31, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlrad_sdiPhone4() As RadioButton
            Dim ctrl As New RadioButton()
            Me.rad_sdiPhone4 = ctrl
            ctrl.ApplyStyleSheetSkin(Me.Page)
            ctrl.ID = "rad_sdiPhone4"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3049, 53, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control25() As LiteralControl
            ' Closes the phone column and opens the third column. Like the first column, it has a
            ' 16-pixel top padding and no header row, so its first row lines up with the first
            ' rows of the other two columns.
            Dim ctrl As New LiteralControl("</td>" & vbCrLf & "                </tr>" & vbCrLf & "            </table>" & vbCrLf & "        </td>" & vbCrLf & "        <td style=""vertical-align:top; padding-left:16px; padding-top:16px;"">" & vbCrLf & "            <table cellpadding=""0"" cellspacing=""0"" style="""">" & vbCrLf & "                <tr>" & vbCrLf & "                    <td style=""height:20px"">")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3102, 274, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControllbl_isPresenceRelevant() As Label
            Dim ctrl As New Label()
            Me.lbl_isPresenceRelevant = ctrl
            ctrl.ApplyStyleSheetSkin(Me.Page)
            ctrl.ID = "lbl_isPresenceRelevant"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3376, 56, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control26() As LiteralControl
            Dim ctrl As New LiteralControl("</td>" & vbCrLf & "                    <td>")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3432, 31, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlcBox_isPresenceRelevant() As CheckBox
            Dim ctrl As New CheckBox()
            ' The field lets the inherited logic read or set the Checked state that comes back
            ' with each postback under the ID set below.
            Me.cBox_isPresenceRelevant = ctrl
            ctrl.ApplyStyleSheetSkin(Me.Page)
            ctrl.ID = "cBox_isPresenceRelevant"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3463, 60, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control27() As LiteralControl
            Dim ctrl As New LiteralControl("</td>" & vbCrLf & "                </tr>" & vbCrLf & "                <tr>" & vbCrLf & "                    <td style=""height:20px"">")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3523, 96, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControllbl_Entity() As Label
            Dim ctrl As New Label()
            Me.lbl_Entity = ctrl
            ctrl.ApplyStyleSheetSkin(Me.Page)
            ctrl.ID = "lbl_Entity"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3619, 44, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control28() As LiteralControl
            Dim ctrl As New LiteralControl("</td>" & vbCrLf & "                    <td>")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3663, 31, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControltBox_Entity() As TextBox
            Dim ctrl As New TextBox()
            Me.tBox_Entity = ctrl
            ctrl.ApplyStyleSheetSkin(Me.Page)
            ctrl.ID = "tBox_Entity"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3694, 47, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control29() As LiteralControl
            Dim ctrl As New LiteralControl("</td>" & vbCrLf & "                </tr>" & vbCrLf & "                <tr>" & vbCrLf & "                    <td style=""height:20px"">")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3741, 96, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControllbl_accountSlot() As Label
            Dim ctrl As New Label()
            Me.lbl_accountSlot = ctrl
            ctrl.ApplyStyleSheetSkin(Me.Page)
            ctrl.ID = "lbl_accountSlot"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3837, 49, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control30() As LiteralControl
            Dim ctrl As New LiteralControl("</td>" & vbCrLf & "                    <td>")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3886, 31, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControldd_accountSlot() As DropDownList
            Dim ctrl As New DropDownList()
            ' Like the group list, it starts empty, so its items and selection must be provided
            ' through the dd_accountSlot field.
            Me.dd_accountSlot = ctrl
            ctrl.ApplyStyleSheetSkin(Me.Page)
            ctrl.ID = "dd_accountSlot"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3917, 55, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control31() As LiteralControl
            ' Closes the three columns and the first outer row. It then opens a second outer row
            ' with two empty cells and a right-aligned third cell that holds a table with 8-pixel
            ' cell padding. This places the cancel and save buttons at the lower right, under the
            ' third column.
            Dim ctrl As New LiteralControl("</td>" & vbCrLf & "                </tr>" & vbCrLf & "            </table>" & vbCrLf & "        </td>" & vbCrLf & "    </tr>" & vbCrLf & "    <tr>" & vbCrLf & "        <td></td>" & vbCrLf & "        <td></td>" & vbCrLf & "        <td style=""text-align:right"">" & vbCrLf & "            <table cellpadding=""8"" cellspacing=""0"">" & vbCrLf & "                <tr>" & vbCrLf & "                    <td>")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3972, 264, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlbtn_cancel() As ImageButton
            Dim ctrl As New ImageButton()
            Me.btn_cancel = ctrl
            ctrl.ApplyStyleSheetSkin(Me.Page)
            ctrl.ID = "btn_cancel"
            ' Cancel is added before save, so it renders in the left cell and save in the right
            ' cell.
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 4236, 50, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control32() As LiteralControl
            Dim ctrl As New LiteralControl("</td>" & vbCrLf & "                    <td>")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 4286, 31, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlbtn_save() As ImageButton
            Dim ctrl As New ImageButton()
            Me.btn_save = ctrl
            ctrl.ApplyStyleSheetSkin(Me.Page)
            ctrl.ID = "btn_save"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 4317, 48, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control33() As LiteralControl
            ' Closes every element that is still open: the button cell and row, the button table,
            ' the outer cell and row, and the outer table.
            Dim ctrl As New LiteralControl("</td>" & vbCrLf & "                </tr>" & vbCrLf & "            </table>" & vbCrLf & "        </td>" & vbCrLf & "    </tr>" & vbCrLf & "</table>")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 4365, 86, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal __ctrl As editor_phone_params_contact_ascx)
            ' The postback hidden field is built before the parser cast, and it is added first, so
            ' it comes first in the rendered output.
            Dim firstControl As HiddenField = Me.__BuildControlhid_UC_PostBack()
            ' The cast gives access to AddParsedSubObject, which on a Control appends the object
            ' to its Controls collection.
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(firstControl)
            parser.AddParsedSubObject(Me.__BuildControl__control2())
            parser.AddParsedSubObject(Me.__BuildControlhid_PageValidator())
            parser.AddParsedSubObject(Me.__BuildControl__control3())
            ' First column: the group drop-down, then first name, last name, company and position,
            ' each preceded by its caption.
            parser.AddParsedSubObject(Me.__BuildControllbl_groupGUID())
            parser.AddParsedSubObject(Me.__BuildControl__control4())
            parser.AddParsedSubObject(Me.__BuildControldd_GroupGUID())
            parser.AddParsedSubObject(Me.__BuildControl__control5())
            parser.AddParsedSubObject(Me.__BuildControllbl_Firstname())
            parser.AddParsedSubObject(Me.__BuildControl__control6())
            parser.AddParsedSubObject(Me.__BuildControltBox_Firstname())
            parser.AddParsedSubObject(Me.__BuildControl__control7())
            parser.AddParsedSubObject(Me.__BuildControllbl_Lastname())
            parser.AddParsedSubObject(Me.__BuildControl__control8())
            parser.AddParsedSubObject(Me.__BuildControltBox_Lastname())
            parser.AddParsedSubObject(Me.__BuildControl__control9())
            parser.AddParsedSubObject(Me.__BuildControllbl_Company())
            parser.AddParsedSubObject(Me.__BuildControl__control10())
            parser.AddParsedSubObject(Me.__BuildControltBox_Company())
            parser.AddParsedSubObject(Me.__BuildControl__control11())
            parser.AddParsedSubObject(Me.__BuildControllbl_Position())
            parser.AddParsedSubObject(Me.__BuildControl__control12())
            parser.AddParsedSubObject(Me.__BuildControltBox_Position())
            parser.AddParsedSubObject(Me.__BuildControl__control13())
            ' Second column: four phone rows, each made of caption, text box and SDI radio button.
            parser.AddParsedSubObject(Me.__BuildControllbl_Phone1())
            parser.AddParsedSubObject(Me.__BuildControl__control14())
            parser.AddParsedSubObject(Me.__BuildControltBox_Phone1())
            parser.AddParsedSubObject(Me.__BuildControl__control15())
            parser.AddParsedSubObject(Me.__BuildControlrad_sdiPhone1())
            parser.AddParsedSubObject(Me.__BuildControl__control16())
            parser.AddParsedSubObject(Me.__BuildControllbl_Phone2())
            parser.AddParsedSubObject(Me.__BuildControl__control17())
            parser.AddParsedSubObject(Me.__BuildControltBox_Phone2())
            parser.AddParsedSubObject(Me.__BuildControl__control18())
            parser.AddParsedSubObject(Me.__BuildControlrad_sdiPhone2())
            parser.AddParsedSubObject(Me.__BuildControl__control19())
            parser.AddParsedSubObject(Me.__BuildControllbl_Phone3())
            parser.AddParsedSubObject(Me.__BuildControl__control20())
            parser.AddParsedSubObject(Me.__BuildControltBox_Phone3())
            parser.AddParsedSubObject(Me.__BuildControl__control21())
            parser.AddParsedSubObject(Me.__BuildControlrad_sdiPhone3())
            parser.AddParsedSubObject(Me.__BuildControl__control22())
            parser.AddParsedSubObject(Me.__BuildControllbl_Phone4())
            parser.AddParsedSubObject(Me.__BuildControl__control23())
            parser.AddParsedSubObject(Me.__BuildControltBox_Phone4())
            parser.AddParsedSubObject(Me.__BuildControl__control24())
            parser.AddParsedSubObject(Me.__BuildControlrad_sdiPhone4())
            parser.AddParsedSubObject(Me.__BuildControl__control25())
            ' Third column: presence check box, entity box and account-slot list.
            parser.AddParsedSubObject(Me.__BuildControllbl_isPresenceRelevant())
            parser.AddParsedSubObject(Me.__BuildControl__control26())
            parser.AddParsedSubObject(Me.__BuildControlcBox_isPresenceRelevant())
            parser.AddParsedSubObject(Me.__BuildControl__control27())
            parser.AddParsedSubObject(Me.__BuildControllbl_Entity())
            parser.AddParsedSubObject(Me.__BuildControl__control28())
            parser.AddParsedSubObject(Me.__BuildControltBox_Entity())
            parser.AddParsedSubObject(Me.__BuildControl__control29())
            parser.AddParsedSubObject(Me.__BuildControllbl_accountSlot())
            parser.AddParsedSubObject(Me.__BuildControl__control30())
            parser.AddParsedSubObject(Me.__BuildControldd_accountSlot())
            parser.AddParsedSubObject(Me.__BuildControl__control31())
            ' Button row: cancel first, then save, followed by the literal that closes all open
            ' tables.
            parser.AddParsedSubObject(Me.__BuildControlbtn_cancel())
            parser.AddParsedSubObject(Me.__BuildControl__control32())
            parser.AddParsedSubObject(Me.__BuildControlbtn_save())
            parser.AddParsedSubObject(Me.__BuildControl__control33())
        End Sub

        <DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            ' The base initialization runs first. The tree is built right after it, so every field
            ' assigned by the builders is set before any later lifecycle stage of this control
            ' runs.
            MyBase.FrameworkInitialize()
            Me.__BuildControlTree(Me)
        End Sub
    End Class
End Namespace
