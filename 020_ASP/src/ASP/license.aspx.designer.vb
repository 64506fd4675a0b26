Option Strict On
Option Explicit On

Namespace ASP
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class editor_system_license_aspx
        Inherits Global.editor_system_license
        Implements System.Web.SessionState.IRequiresSessionState

        Private Shared __initialized As Boolean
        Private Shared __fileDependencies As Object
        Private Shared __PageInspector_SetTraceDataMethod As System.Reflection.MethodInfo = __PageInspector_LoadHelper("SetTraceData")

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Sub New()
            Me.AppRelativeVirtualPath = "~/editor/system/license.aspx"
            If Not __initialized Then
                Dim dependencies(3) As String
                dependencies(0) = "~/editor/system/license.aspx"
                dependencies(1) = "~/editor/builder/mp_editor.master"
                dependencies(2) = "~/editor/builder/mp_editor.master.vb"
                dependencies(3) = "~/editor/system/license.aspx.vb"
                __fileDependencies = GetWrappedFileDependencies(dependencies)
                __initialized = True
            End If
            Server.ScriptTimeout = 30000000
        End Sub

        Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
            Get
                Return False
            End Get
        End Property

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control2() As System.Web.UI.LiteralControl
            Dim literal As New System.Web.UI.LiteralControl(vbCrLf & vbCrLf & "<div class=""div_holder"" style=""position:relative"">" & vbCrLf & "    ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 234, 60, True})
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
        Private Function __BuildControllbl_licenseInfo() As System.Web.UI.WebControls.Label
            Dim label As New System.Web.UI.WebControls.Label()
            lbl_licenseInfo = label
            label.TemplateControl = Me
            label.ApplyStyleSheetSkin(Me)
            label.ID = "lbl_licenseInfo"
            Me.__PageInspector_SetTraceData(New Object() {label, Nothing, 294, 49, False})
            Return label
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control3() As System.Web.UI.LiteralControl
            Dim literal As New System.Web.UI.LiteralControl(vbCrLf & "    ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 343, 6, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlbtn_downloadLicense() As System.Web.UI.WebControls.ImageButton
            Dim button As New System.Web.UI.WebControls.ImageButton()
            btn_downloadLicense = button
            button.TemplateControl = Me
            button.ApplyStyleSheetSkin(Me)
            button.ID = "btn_downloadLicense"
            CType(button, System.Web.UI.IAttributeAccessor).SetAttribute("style", "position:absolute;bottom:4px;right:4px;")
            Me.__PageInspector_SetTraceData(New Object() {button, Nothing, 349, 107, False})
            Return button
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control4() As System.Web.UI.LiteralControl
            Dim literal As New System.Web.UI.LiteralControl(vbCrLf & "</div>" & vbCrLf & vbCrLf & "<div class=""div_holder"">" & vbCrLf & "    ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 456, 42, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControllbl_Upload() As System.Web.UI.WebControls.Label
            Dim label As New System.Web.UI.WebControls.Label()
            lbl_Upload = label
            label.ApplyStyleSheetSkin(Me)
            label.ID = "lbl_Upload"
            Me.__PageInspector_SetTraceData(New Object() {label, Nothing, 621, 44, False})
            Return label
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control8() As System.Web.UI.HtmlControls.HtmlTableCell
            Dim cell As New System.Web.UI.HtmlControls.HtmlTableCell("td")
            Dim label As System.Web.UI.WebControls.Label = __BuildControllbl_Upload()
            Dim parser As System.Web.UI.IParserAccessor = cell
            parser.AddParsedSubObject(label)
            Me.__PageInspector_SetTraceData(New Object() {cell, Nothing, 617, 53, False})
            Return cell
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control7(ByVal __ctrl As System.Web.UI.HtmlControls.HtmlTableCellCollection)
            Dim cell As System.Web.UI.HtmlControls.HtmlTableCell = __BuildControl__control8()
            __ctrl.Add(cell)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control6() As System.Web.UI.HtmlControls.HtmlTableRow
            Dim row As New System.Web.UI.HtmlControls.HtmlTableRow()
            __BuildControl__control7(row.Cells)
            Me.__PageInspector_SetTraceData(New Object() {row, Nothing, 599, 86, False})
            Return row
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlupl_Upload() As System.Web.UI.WebControls.FileUpload
            Dim upload As New System.Web.UI.WebControls.FileUpload()
            upl_Upload = upload
            upload.ApplyStyleSheetSkin(Me)
            upload.ID = "upl_Upload"
            Me.__PageInspector_SetTraceData(New Object() {upload, Nothing, 717, 49, False})
            Return upload
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control11() As System.Web.UI.HtmlControls.HtmlTableCell
            Dim cell As New System.Web.UI.HtmlControls.HtmlTableCell("td")
            Dim upload As System.Web.UI.WebControls.FileUpload = __BuildControlupl_Upload()
            Dim parser As System.Web.UI.IParserAccessor = cell
            parser.AddParsedSubObject(upload)
            Me.__PageInspector_SetTraceData(New Object() {cell, Nothing, 713, 58, False})
            Return cell
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control10(ByVal __ctrl As System.Web.UI.HtmlControls.HtmlTableCellCollection)
            Dim cell As System.Web.UI.HtmlControls.HtmlTableCell = __BuildControl__control11()
            __ctrl.Add(cell)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control9() As System.Web.UI.HtmlControls.HtmlTableRow
            Dim row As New System.Web.UI.HtmlControls.HtmlTableRow()
            __BuildControl__control10(row.Cells)
            Me.__PageInspector_SetTraceData(New Object() {row, Nothing, 695, 91, False})
            Return row
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlbtn_Load() As System.Web.UI.WebControls.Button
            Dim button As New System.Web.UI.WebControls.Button()
            btn_Load = button
            button.ApplyStyleSheetSkin(Me)
            button.ID = "btn_Load"
            Me.__PageInspector_SetTraceData(New Object() {button, Nothing, 818, 43, False})
            Return button
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control14() As System.Web.UI.HtmlControls.HtmlTableCell
            Dim cell As New System.Web.UI.HtmlControls.HtmlTableCell("td")
            Dim button As System.Web.UI.WebControls.Button = __BuildControlbtn_Load()
            Dim parser As System.Web.UI.IParserAccessor = cell
            parser.AddParsedSubObject(button)
            Me.__PageInspector_SetTraceData(New Object() {cell, Nothing, 814, 52, False})
            Return cell
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control13(ByVal __ctrl As System.Web.UI.HtmlControls.HtmlTableCellCollection)
            Dim cell As System.Web.UI.HtmlControls.HtmlTableCell = __BuildControl__control14()
            __ctrl.Add(cell)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control12() As System.Web.UI.HtmlControls.HtmlTableRow
            Dim row As New System.Web.UI.HtmlControls.HtmlTableRow()
            __BuildControl__control13(row.Cells)
            Me.__PageInspector_SetTraceData(New Object() {row, Nothing, 796, 85, False})
            Return row
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control5(ByVal __ctrl As System.Web.UI.HtmlControls.HtmlTableRowCollection)
            Dim uploadRow As System.Web.UI.HtmlControls.HtmlTableRow = __BuildControl__control6()
            __ctrl.Add(uploadRow)
            Dim fileRow As System.Web.UI.HtmlControls.HtmlTableRow = __BuildControl__control9()
            __ctrl.Add(fileRow)
            Dim buttonRow As System.Web.UI.HtmlControls.HtmlTableRow = __BuildControl__control12()
            __ctrl.Add(buttonRow)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControltbl_upload() As System.Web.UI.HtmlControls.HtmlTable
            Dim table As New System.Web.UI.HtmlControls.HtmlTable()
            tbl_upload = table
            table.TemplateControl = Me
            table.CellPadding = 3
            table.CellSpacing = 0
            table.ID = "tbl_upload"
            CType(table, System.Web.UI.IAttributeAccessor).SetAttribute("style", "margin:10px;")
            __BuildControl__control5(table.Rows)
            Me.__PageInspector_SetTraceData(New Object() {table, Nothing, 498, 397, False})
            Return table
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control15() As System.Web.UI.LiteralControl
            Dim literal As New System.Web.UI.LiteralControl(vbCrLf & "</div>" & vbCrLf & vbCrLf)
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 895, 12, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlContent1(ByVal __ctrl As System.Web.UI.Control)
            Dim openHolder As System.Web.UI.LiteralControl = __BuildControl__control2()
            Dim infoLabel As System.Web.UI.WebControls.Label
            Dim spacer As System.Web.UI.LiteralControl
            Dim downloadButton As System.Web.UI.WebControls.ImageButton
            Dim nextHolder As System.Web.UI.LiteralControl
            Dim uploadTable As System.Web.UI.HtmlControls.HtmlTable
            Dim closeHolder As System.Web.UI.LiteralControl
            Dim parser As System.Web.UI.IParserAccessor = __ctrl
            parser.AddParsedSubObject(openHolder)
            infoLabel = __BuildControllbl_licenseInfo()
            parser.AddParsedSubObject(infoLabel)
            spacer = __BuildControl__control3()
            parser.AddParsedSubObject(spacer)
            downloadButton = __BuildControlbtn_downloadLicense()
            parser.AddParsedSubObject(downloadButton)
            nextHolder = __BuildControl__control4()
            parser.AddParsedSubObject(nextHolder)
            uploadTable = __BuildControltbl_upload()
            parser.AddParsedSubObject(uploadTable)
            closeHolder = __BuildControl__control15()
            parser.AddParsedSubObject(closeHolder)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal __ctrl As editor_system_license_aspx)
            __ctrl.MasterPageFile = "~/editor/builder/mp_editor.master"
            InitializeCulture()
            AddContentTemplate("cph_01", New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf __BuildControlContent1)))
            Dim parser As System.Web.UI.IParserAccessor = __ctrl
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbCrLf))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            __BuildControlTree(Me)
            AddWrappedFileDependencies(__fileDependencies)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            Return -817354527
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
