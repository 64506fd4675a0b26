Namespace ASP

<System.Runtime.CompilerServices.CompilerGlobalScope()>
Public Class editor_system_software_aspx
    Inherits Global.editor_system_software

    Private Shared __initialized As Boolean
    Private Shared __fileDependencies As Object
    Private Shared __PageInspector_SetTraceDataMethod As System.Reflection.MethodInfo = __PageInspector_LoadHelper("SetTraceData")

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>
    Public Sub New()
        MyBase.New
        Me.AppRelativeVirtualPath = "~/editor/system/software.aspx"
        If Not __initialized Then
            Dim fileInfo(3) As String
            fileInfo(0) = "~/editor/system/software.aspx"
            fileInfo(1) = "~/editor/builder/mp_editor.master"
            fileInfo(2) = "~/editor/builder/mp_editor.master.vb"
            fileInfo(3) = "~/editor/system/software.aspx.vb"
            __fileDependencies = Me.GetWrappedFileDependencies(fileInfo)
            __initialized = True
        End If
        Server.ScriptTimeout = 30000000
    End Sub

    Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
        Get
            Dim autoEventWireup As System.Boolean = False
            Return autoEventWireup
        End Get
    End Property

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>
    Private Function __BuildControl__control2() As System.Web.UI.LiteralControl

        Dim __ctrl As System.Web.UI.LiteralControl

        __ctrl = New System.Web.UI.LiteralControl("" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10))

        __ctrl.TemplateControl = Me

        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 236, 4, True})
        Return __ctrl

    End Function

    Private Shared Function __PageInspector_LoadHelper(ByVal helperName As String) As System.Reflection.MethodInfo
        Dim helperType = System.Type.GetType("Microsoft.WebTools.BrowserLink.Runtime.WebForms.TraceHelpers, Microsoft.WebTools.BrowserLink.Tracing, Version=16.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", False, False)
        If helperType IsNot Nothing Then
            Return helperType.GetMethod(helperName)
        Else
            Return Nothing
        End If
    End Function

    Private Sub __PageInspector_SetTraceData(ByVal parameters() As Object)

        If __PageInspector_SetTraceDataMethod IsNot Nothing Then
            __PageInspector_SetTraceDataMethod.Invoke(Nothing, parameters)
        End If

    End Sub

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>
    Private Function __BuildControlhid_brand0_SoftwareTemplatePath() As System.Web.UI.WebControls.HiddenField

        Dim __ctrl As System.Web.UI.WebControls.HiddenField

        __ctrl = New System.Web.UI.WebControls.HiddenField()

        Me.hid_brand0_SoftwareTemplatePath = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ID = "hid_brand0_SoftwareTemplatePath"

        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 240, 71, False})
        Return __ctrl

    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>
    Private Function __BuildControl__control3() As System.Web.UI.LiteralControl

        Dim __ctrl As System.Web.UI.LiteralControl

        __ctrl = New System.Web.UI.LiteralControl("" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10))

        __ctrl.TemplateControl = Me

        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 311, 2, True})
        Return __ctrl

    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>
    Private Function __BuildControlhid_brand1_SoftwareTemplatePath() As System.Web.UI.WebControls.HiddenField

        Dim __ctrl As System.Web.UI.WebControls.HiddenField

        __ctrl = New System.Web.UI.WebControls.HiddenField()

        Me.hid_brand1_SoftwareTemplatePath = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ID = "hid_brand1_SoftwareTemplatePath"

        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 313, 71, False})
        Return __ctrl

    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>
    Private Function __BuildControl__control4() As System.Web.UI.LiteralControl

        Dim __ctrl As System.Web.UI.LiteralControl

        __ctrl = New System.Web.UI.LiteralControl("" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "<table cellpadding=" & Global.Microsoft.VisualBasic.ChrW(34) & "0" & Global.Microsoft.VisualBasic.ChrW(34) & " cellspacing=" & Global.Microsoft.VisualBasic.ChrW(34) & "0" & Global.Microsoft.VisualBasic.ChrW(34) & ">" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "    " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "    <tr>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "        <td style=" & Global.Microsoft.VisualBasic.ChrW(34) & "vertical-align:top" & Global.Microsoft.VisualBasic.ChrW(34) & ">" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "            <div class=" & Global.Microsoft.VisualBasic.ChrW(34) & "div_panel" & Global.Microsoft.VisualBasic.ChrW(34) & ">" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "                ")

        __ctrl.TemplateControl = Me

        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 384, 155, True})
        Return __ctrl

    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>
    Private Function __BuildControlrGrid_brand0() As Global.Telerik.Web.UI.RadGrid

        Dim __ctrl As Global.Telerik.Web.UI.RadGrid

        __ctrl = New Global.Telerik.Web.UI.RadGrid()

        Me.rGrid_brand0 = __ctrl
        __ctrl.TemplateControl = Me

        __ctrl.ApplyStyleSheetSkin(Me)

        __ctrl.ID = "rGrid_brand0"

        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 539, 52, False})
        Return __ctrl

    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>
    Private Function __BuildControl__control5() As System.Web.UI.LiteralControl

        Dim __ctrl As System.Web.UI.LiteralControl

        __ctrl = New System.Web.UI.LiteralControl("" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "            </div>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "        </td>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "        ")

        __ctrl.TemplateControl = Me

        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 591, 45, True})
        Return __ctrl

    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>
    Private Function __BuildControl__control6() As System.Web.UI.LiteralControl

        Dim __ctrl As System.Web.UI.LiteralControl

        __ctrl = New System.Web.UI.LiteralControl("" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "            <div class=" & Global.Microsoft.VisualBasic.ChrW(34) & "div_panel" & Global.Microsoft.VisualBasic.ChrW(34) & ">" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "                ")

        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 700, 55, True})
        Return __ctrl

    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>
    Private Function __BuildControlrGrid_brand1() As Global.Telerik.Web.UI.RadGrid

        Dim __ctrl As Global.Telerik.Web.UI.RadGrid

        __ctrl = New Global.Telerik.Web.UI.RadGrid()

        Me.rGrid_brand1 = __ctrl

        __ctrl.ApplyStyleSheetSkin(Me)

        __ctrl.ID = "rGrid_brand1"

        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 755, 52, False})
        Return __ctrl

    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>
    Private Function __BuildControl__control7() As System.Web.UI.LiteralControl

        Dim __ctrl As System.Web.UI.LiteralControl

        __ctrl = New System.Web.UI.LiteralControl("" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "              </div>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "        ")

        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 807, 32, True})
        Return __ctrl

    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>
    Private Function __BuildControltd_01_brand1() As System.Web.UI.HtmlControls.HtmlTableCell

        Dim __ctrl As System.Web.UI.HtmlControls.HtmlTableCell

        __ctrl = New System.Web.UI.HtmlControls.HtmlTableCell("td")

        Me.td_01_brand1 = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ID = "td_01_brand1"
        CType(__ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("style", "vertical-align:top")
        Dim __parsed0 As System.Web.UI.LiteralControl = Me.__BuildControl__control6()
        Dim __parser1 As System.Web.UI.IParserAccessor = __ctrl
        __parser1.AddParsedSubObject(__parsed0)

        Dim __ctrl0 As Global.Telerik.Web.UI.RadGrid = Me.__BuildControlrGrid_brand1()
        __parser1.AddParsedSubObject(__ctrl0)

        Dim __parsed2 As System.Web.UI.LiteralControl = Me.__BuildControl__control7()
        __parser1.AddParsedSubObject(__parsed2)

        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 636, 208, False})
        Return __ctrl

    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>
    Private Function __BuildControl__control8() As System.Web.UI.LiteralControl

        Dim __ctrl As System.Web.UI.LiteralControl

        __ctrl = New System.Web.UI.LiteralControl("" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "    </tr>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "    <tr>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "        <td style=" & Global.Microsoft.VisualBasic.ChrW(34) & "vertical-align:top" & Global.Microsoft.VisualBasic.ChrW(34) & ">" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "            ")

        __ctrl.TemplateControl = Me

        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 844, 76, True})
        Return __ctrl

    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>
    Private Function __BuildControl__control9() As System.Web.UI.LiteralControl

        Dim __ctrl As System.Web.UI.LiteralControl

        __ctrl = New System.Web.UI.LiteralControl("" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "                <table cellpadding=" & Global.Microsoft.VisualBasic.ChrW(34) & "0" & Global.Microsoft.VisualBasic.ChrW(34) & " cellspacing=" & Global.Microsoft.VisualBasic.ChrW(34) & "0" & Global.Microsoft.VisualBasic.ChrW(34) & ">" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "                    <tr>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "                        <td>")

        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 982, 113, True})
        Return __ctrl

    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>
    Private Function __BuildControllbl_brand0_DownloadInfo() As System.Web.UI.WebControls.Label

        Dim __ctrl As System.Web.UI.WebControls.Label

        __ctrl = New System.Web.UI.WebControls.Label()

        Me.lbl_brand0_DownloadInfo = __ctrl

        __ctrl.ApplyStyleSheetSkin(Me)

        __ctrl.ID = "lbl_brand0_DownloadInfo"

        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 1095, 57, False})
        Return __ctrl

    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>
    Private Function __BuildControl__control10() As System.Web.UI.LiteralControl

        Dim __ctrl As System.Web.UI.LiteralControl

        __ctrl = New System.Web.UI.LiteralControl("</td>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "                    </tr>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "                    <tr>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "                        <td style=" & Global.Microsoft.VisualBasic.ChrW(34) & "text-align:center" & Global.Microsoft.VisualBasic.ChrW(34) & ">")

        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 1152, 114, True})
        Return __ctrl

    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>
    Private Function __BuildControlbtn_brand0_UpdateSoftware() As System.Web.UI.WebControls.ImageButton

        Dim __ctrl As System.Web.UI.WebControls.ImageButton

        __ctrl = New System.Web.UI.WebControls.ImageButton()

        Me.btn_brand0_UpdateSoftware = __ctrl

        __ctrl.ApplyStyleSheetSkin(Me)

        __ctrl.ID = "btn_brand0_UpdateSoftware"

        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 1266, 65, False})
        Return __ctrl

    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>
    Private Function __BuildControl__control11() As System.Web.UI.LiteralControl

        Dim __ctrl As System.Web.UI.LiteralControl

        __ctrl = New System.Web.UI.LiteralControl("</td>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "                    </tr>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "                    <tr>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "                        <td>")

        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 1331, 88, True})
        Return __ctrl

    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>
    Private Function __BuildControllbl_brand0_alertUpdate() As System.Web.UI.WebControls.Label

        Dim __ctrl As System.Web.UI.WebControls.Label

        __ctrl = New System.Web.UI.WebControls.Label()

        Me.lbl_brand0_alertUpdate = __ctrl

        __ctrl.ApplyStyleSheetSkin(Me)

        __ctrl.ID = "lbl_brand0_alertUpdate"

        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 1419, 56, False})
        Return __ctrl

    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>
    Private Function __BuildControl__control12() As System.Web.UI.LiteralControl

        Dim __ctrl As System.Web.UI.LiteralControl

        __ctrl = New System.Web.UI.LiteralControl("</td>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "                    </tr>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "                </table>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "            ")

        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 1475, 72, True})
        Return __ctrl

    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>
    Private Function __BuildControldiv_updateSoftware() As System.Web.UI.HtmlControls.HtmlGenericControl

        Dim __ctrl As System.Web.UI.HtmlControls.HtmlGenericControl

        __ctrl = New System.Web.UI.HtmlControls.HtmlGenericControl("div")

        Me.div_updateSoftware = __ctrl
        __ctrl.TemplateControl = Me
        CType(__ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("class", "div_panel")
        __ctrl.ID = "div_updateSoftware"
        Dim __parsed0 As System.Web.UI.LiteralControl = Me.__BuildControl__control9()
        Dim __parser1 As System.Web.UI.IParserAccessor = __ctrl
        __parser1.AddParsedSubObject(__parsed0)

        Dim __ctrl0 As System.Web.UI.WebControls.Label = Me.__BuildControllbl_brand0_DownloadInfo()
        __parser1.AddParsedSubObject(__ctrl0)

        Dim __parsed2 As System.Web.UI.LiteralControl = Me.__BuildControl__control10()
        __parser1.AddParsedSubObject(__parsed2)

        Dim __ctrl1 As System.Web.UI.WebControls.ImageButton = Me.__BuildControlbtn_brand0_UpdateSoftware()
        __parser1.AddParsedSubObject(__ctrl1)

        Dim __parsed4 As System.Web.UI.LiteralControl = Me.__BuildControl__control11()
        __parser1.AddParsedSubObject(__parsed4)

        Dim __ctrl2 As System.Web.UI.WebControls.Label = Me.__BuildControllbl_brand0_alertUpdate()
        __parser1.AddParsedSubObject(__ctrl2)

        Dim __parsed6 As System.Web.UI.LiteralControl = Me.__BuildControl__control12()
        __parser1.AddParsedSubObject(__parsed6)

        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 920, 633, False})
        Return __ctrl

    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>
    Private Function __BuildControl__control13() As System.Web.UI.LiteralControl

        Dim __ctrl As System.Web.UI.LiteralControl

        __ctrl = New System.Web.UI.LiteralControl("" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "        </td>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "        ")

        __ctrl.TemplateControl = Me

        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 1553, 25, True})
        Return __ctrl

    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>
    Private Function __BuildControl__control14() As System.Web.UI.LiteralControl

        Dim __ctrl As System.Web.UI.LiteralControl

        __ctrl = New System.Web.UI.LiteralControl("" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "            ")

        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 1642, 14, True})
        Return __ctrl

    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>
    Private Function __BuildControl__control15() As System.Web.UI.LiteralControl

        Dim __ctrl As System.Web.UI.LiteralControl

        __ctrl = New System.Web.UI.LiteralControl("" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "                <table cellpadding=" & Global.Microsoft.VisualBasic.ChrW(34) & "0" & Global.Microsoft.VisualBasic.ChrW(34) & " cellspacing=" & Global.Microsoft.VisualBasic.ChrW(34) & "0" & Global.Microsoft.VisualBasic.ChrW(34) & ">" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "                    <tr>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "                        <td>")

        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 1704, 113, True})
        Return __ctrl

    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>
    Private Function __BuildControllbl_brand1_DownloadInfo() As System.Web.UI.WebControls.Label

        Dim __ctrl As System.Web.UI.WebControls.Label

        __ctrl = New System.Web.UI.WebControls.Label()

        Me.lbl_brand1_DownloadInfo = __ctrl

        __ctrl.ApplyStyleSheetSkin(Me)

        __ctrl.ID = "lbl_brand1_DownloadInfo"

        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 1817, 57, False})
        Return __ctrl

    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>
    Private Function __BuildControl__control16() As System.Web.UI.LiteralControl

        Dim __ctrl As System.Web.UI.LiteralControl

        __ctrl = New System.Web.UI.LiteralControl("</td>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "                    </tr>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "                    <tr>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "                        <td style=" & Global.Microsoft.VisualBasic.ChrW(34) & "text-align:center" & Global.Microsoft.VisualBasic.ChrW(34) & ">")

        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 1874, 114, True})
        Return __ctrl

    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>
    Private Function __BuildControlbtn_brand1_UpdateSoftware() As System.Web.UI.WebControls.ImageButton

        Dim __ctrl As System.Web.UI.WebControls.ImageButton

        __ctrl = New System.Web.UI.WebControls.ImageButton()

        Me.btn_brand1_UpdateSoftware = __ctrl

        __ctrl.ApplyStyleSheetSkin(Me)

        __ctrl.ID = "btn_brand1_UpdateSoftware"

        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 1988, 65, False})
        Return __ctrl

    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>
    Private Function __BuildControl__control17() As System.Web.UI.LiteralControl

        Dim __ctrl As System.Web.UI.LiteralControl

        __ctrl = New System.Web.UI.LiteralControl("</td>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "                    </tr>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "                    <tr>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "                        <td>")

        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 2053, 88, True})
        Return __ctrl

    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>
    Private Function __BuildControllbl_brand1_alertUpdate() As System.Web.UI.WebControls.Label

        Dim __ctrl As System.Web.UI.WebControls.Label

        __ctrl = New System.Web.UI.WebControls.Label()

        Me.lbl_brand1_alertUpdate = __ctrl

        __ctrl.ApplyStyleSheetSkin(Me)

        __ctrl.ID = "lbl_brand1_alertUpdate"

        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 2141, 56, False})
        Return __ctrl

    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>
    Private Function __BuildControl__control18() As System.Web.UI.LiteralControl

        Dim __ctrl As System.Web.UI.LiteralControl

        __ctrl = New System.Web.UI.LiteralControl("</td>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "                    </tr>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "                </table>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "            ")

        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 2197, 72, True})
        Return __ctrl

    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>
    Private Function __BuildControldiv1() As System.Web.UI.HtmlControls.HtmlGenericControl

        Dim __ctrl As System.Web.UI.HtmlControls.HtmlGenericControl

        __ctrl = New System.Web.UI.HtmlControls.HtmlGenericControl("div")

        Me.div1 = __ctrl
        CType(__ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("class", "div_panel")
        __ctrl.ID = "div1"
        Dim __parsed0 As System.Web.UI.LiteralControl = Me.__BuildControl__control15()
        Dim __parser1 As System.Web.UI.IParserAccessor = __ctrl
        __parser1.AddParsedSubObject(__parsed0)

        Dim __ctrl0 As System.Web.UI.WebControls.Label = Me.__BuildControllbl_brand1_DownloadInfo()
        __parser1.AddParsedSubObject(__ctrl0)

        Dim __parsed2 As System.Web.UI.LiteralControl = Me.__BuildControl__control16()
        __parser1.AddParsedSubObject(__parsed2)

        Dim __ctrl1 As System.Web.UI.WebControls.ImageButton = Me.__BuildControlbtn_brand1_UpdateSoftware()
        __parser1.AddParsedSubObject(__ctrl1)

        Dim __parsed4 As System.Web.UI.LiteralControl = Me.__BuildControl__control17()
        __parser1.AddParsedSubObject(__parsed4)

        Dim __ctrl2 As System.Web.UI.WebControls.Label = Me.__BuildControllbl_brand1_alertUpdate()
        __parser1.AddParsedSubObject(__ctrl2)

        Dim __parsed6 As System.Web.UI.LiteralControl = Me.__BuildControl__control18()
        __parser1.AddParsedSubObject(__parsed6)

        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 1656, 619, False})
        Return __ctrl

    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>
    Private Function __BuildControl__control19() As System.Web.UI.LiteralControl

        Dim __ctrl As System.Web.UI.LiteralControl

        __ctrl = New System.Web.UI.LiteralControl("" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "        ")

        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 2275, 10, True})
        Return __ctrl

    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>
    Private Function __BuildControltd_02_brand1() As System.Web.UI.HtmlControls.HtmlTableCell

        Dim __ctrl As System.Web.UI.HtmlControls.HtmlTableCell

        __ctrl = New System.Web.UI.HtmlControls.HtmlTableCell("td")

        Me.td_02_brand1 = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ID = "td_02_brand1"
        CType(__ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("style", "vertical-align:top")
        Dim __parsed0 As System.Web.UI.LiteralControl = Me.__BuildControl__control14()
        Dim __parser1 As System.Web.UI.IParserAccessor = __ctrl
        __parser1.AddParsedSubObject(__parsed0)

        Dim __ctrl0 As System.Web.UI.HtmlControls.HtmlGenericControl = Me.__BuildControldiv1()
        __parser1.AddParsedSubObject(__ctrl0)

        Dim __parsed2 As System.Web.UI.LiteralControl = Me.__BuildControl__control19()
        __parser1.AddParsedSubObject(__parsed2)

        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 1578, 712, False})
        Return __ctrl

    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>
    Private Function __BuildControl__control20() As System.Web.UI.LiteralControl

        Dim __ctrl As System.Web.UI.LiteralControl

        __ctrl = New System.Web.UI.LiteralControl("" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "    </tr>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "    <tr>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "        <td>")

        __ctrl.TemplateControl = Me

        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 2290, 35, True})
        Return __ctrl

    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>
    Private Function __BuildControldiv_message_brand0() As System.Web.UI.HtmlControls.HtmlGenericControl

        Dim __ctrl As System.Web.UI.HtmlControls.HtmlGenericControl

        __ctrl = New System.Web.UI.HtmlControls.HtmlGenericControl("div")

        Me.div_message_brand0 = __ctrl
        __ctrl.TemplateControl = Me
        CType(__ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("class", "div_panel")
        __ctrl.ID = "div_message_brand0"
        CType(__ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("style", "display:none;")

        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 2325, 86, False})
        Return __ctrl

    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>
    Private Function __BuildControl__control21() As System.Web.UI.LiteralControl

        Dim __ctrl As System.Web.UI.LiteralControl

        __ctrl = New System.Web.UI.LiteralControl("</td>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "        <td>")

        __ctrl.TemplateControl = Me

        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 2411, 19, True})
        Return __ctrl

    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>
    Private Function __BuildControldiv_message_brand1() As System.Web.UI.HtmlControls.HtmlGenericControl

        Dim __ctrl As System.Web.UI.HtmlControls.HtmlGenericControl

        __ctrl = New System.Web.UI.HtmlControls.HtmlGenericControl("div")

        Me.div_message_brand1 = __ctrl
        __ctrl.TemplateControl = Me
        CType(__ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("class", "div_panel")
        __ctrl.ID = "div_message_brand1"
        CType(__ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("style", "display:none;")

        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 2430, 86, False})
        Return __ctrl

    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>
    Private Function __BuildControl__control22() As System.Web.UI.LiteralControl

        Dim __ctrl As System.Web.UI.LiteralControl

        __ctrl = New System.Web.UI.LiteralControl("</td>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "    </tr>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "</table>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10))

        __ctrl.TemplateControl = Me

        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 2516, 30, True})
        Return __ctrl

    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>
    Private Sub __BuildControlContent1(ByVal __ctrl As System.Web.UI.Control)

        Dim __parsed0 As System.Web.UI.LiteralControl = Me.__BuildControl__control2()
        Dim __parser1 As System.Web.UI.IParserAccessor = __ctrl
        __parser1.AddParsedSubObject(__parsed0)

        Dim __ctrl0 As System.Web.UI.WebControls.HiddenField = Me.__BuildControlhid_brand0_SoftwareTemplatePath()
        __parser1.AddParsedSubObject(__ctrl0)

        Dim __parsed2 As System.Web.UI.LiteralControl = Me.__BuildControl__control3()
        __parser1.AddParsedSubObject(__parsed2)

        Dim __ctrl1 As System.Web.UI.WebControls.HiddenField = Me.__BuildControlhid_brand1_SoftwareTemplatePath()
        __parser1.AddParsedSubObject(__ctrl1)

        Dim __parsed4 As System.Web.UI.LiteralControl = Me.__BuildControl__control4()
        __parser1.AddParsedSubObject(__parsed4)

        Dim __ctrl2 As Global.Telerik.Web.UI.RadGrid = Me.__BuildControlrGrid_brand0()
        __parser1.AddParsedSubObject(__ctrl2)

        Dim __parsed6 As System.Web.UI.LiteralControl = Me.__BuildControl__control5()
        __parser1.AddParsedSubObject(__parsed6)

        Dim __ctrl3 As System.Web.UI.HtmlControls.HtmlTableCell = Me.__BuildControltd_01_brand1()
        __parser1.AddParsedSubObject(__ctrl3)

        Dim __parsed8 As System.Web.UI.LiteralControl = Me.__BuildControl__control8()
        __parser1.AddParsedSubObject(__parsed8)

        Dim __ctrl4 As System.Web.UI.HtmlControls.HtmlGenericControl = Me.__BuildControldiv_updateSoftware()
        __parser1.AddParsedSubObject(__ctrl4)

        Dim __parsed10 As System.Web.UI.LiteralControl = Me.__BuildControl__control13()
        __parser1.AddParsedSubObject(__parsed10)

        Dim __ctrl5 As System.Web.UI.HtmlControls.HtmlTableCell = Me.__BuildControltd_02_brand1()
        __parser1.AddParsedSubObject(__ctrl5)

        Dim __parsed12 As System.Web.UI.LiteralControl = Me.__BuildControl__control20()
        __parser1.AddParsedSubObject(__parsed12)

        Dim __ctrl6 As System.Web.UI.HtmlControls.HtmlGenericControl = Me.__BuildControldiv_message_brand0()
        __parser1.AddParsedSubObject(__ctrl6)

        Dim __parsed14 As System.Web.UI.LiteralControl = Me.__BuildControl__control21()
        __parser1.AddParsedSubObject(__parsed14)

        Dim __ctrl7 As System.Web.UI.HtmlControls.HtmlGenericControl = Me.__BuildControldiv_message_brand1()
        __parser1.AddParsedSubObject(__ctrl7)

        Dim __parsed16 As System.Web.UI.LiteralControl = Me.__BuildControl__control22()
        __parser1.AddParsedSubObject(__parsed16)

    End Sub

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>
    Private Sub __BuildControlTree(ByVal __ctrl As editor_system_software_aspx)

        __ctrl.MasterPageFile = "~/editor/builder/mp_editor.master"

        Me.InitializeCulture()

        Me.AddContentTemplate("cph_01", New System.Web.UI.CompiledTemplateBuilder(AddressOf Me.__BuildControlContent1))

        Dim __parser1 As System.Web.UI.IParserAccessor = __ctrl
        __parser1.AddParsedSubObject(New System.Web.UI.LiteralControl("" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)))

    End Sub

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>
    Protected Overrides Sub FrameworkInitialize()

        MyBase.FrameworkInitialize()

        Me.__BuildControlTree(Me)

        Me.AddWrappedFileDependencies(__fileDependencies)


    End Sub

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>
    Public Overrides Function GetTypeHashCode() As Integer
        Return -861633691
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()>
    Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
        MyBase.ProcessRequest(context)

    End Sub

End Class

End Namespace
