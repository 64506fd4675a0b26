Option Strict On
Option Explicit On

Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls
Imports Telerik.Web.UI

Namespace ASP
<CompilerGlobalScope>
Public Class editor_phone_params_brandfiles_aspx
    Inherits Global.editor_phone_params_brandFiles
    Implements System.Web.SessionState.IRequiresSessionState

    Private Shared __initialized As Boolean
    Private Shared __fileDependencies As Object
    Private Shared __PageInspector_SetTraceDataMethod As MethodInfo = __PageInspector_LoadHelper("SetTraceData")

    <DebuggerNonUserCode>
    Public Sub New()
        Me.AppRelativeVirtualPath = "~/editor/phone_params/brandFiles.aspx"
        If Not __initialized Then
            Dim dependencies(3) As String
            dependencies(0) = "~/editor/phone_params/brandFiles.aspx"
            dependencies(1) = "~/editor/builder/mp_popup.master"
            dependencies(2) = "~/editor/builder/mp_popup.master.vb"
            dependencies(3) = "~/editor/phone_params/brandFiles.aspx.vb"
            __fileDependencies = GetWrappedFileDependencies(dependencies)
            __initialized = True
        End If
        Server.ScriptTimeout = 30000000
    End Sub

    Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
        Get
            Return False
        End Get
    End Property

    <DebuggerNonUserCode>
    Private Function __BuildControl__control2() As LiteralControl
        Dim literal As New LiteralControl(vbCrLf & vbCrLf)
        literal.TemplateControl = Me
        Dim traceData(4) As Object
        traceData(0) = literal
        traceData(1) = Nothing
        traceData(2) = 269
        traceData(3) = 4
        traceData(4) = True
        Me.__PageInspector_SetTraceData(traceData)
        Return literal
    End Function

    Private Shared Function __PageInspector_LoadHelper(helperName As String) As MethodInfo
        Dim helperType As Type = Type.GetType("Microsoft.WebTools.BrowserLink.Runtime.WebForms.TraceHelpers, Microsoft.WebTools.BrowserLink.Tracing, Version=16.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", False, False)
        If helperType IsNot Nothing Then
            Return helperType.GetMethod(helperName)
        Else
            Return Nothing
        End If
    End Function

    Private Sub __PageInspector_SetTraceData(parameters As Object())
        If __PageInspector_SetTraceDataMethod IsNot Nothing Then
            __PageInspector_SetTraceDataMethod.Invoke(Nothing, parameters)
        End If
    End Sub

    <DebuggerNonUserCode>
    Private Function __BuildControlhid_SchemeGUID() As HiddenField
        Dim hiddenField As New HiddenField()
        hid_SchemeGUID = hiddenField
        hiddenField.TemplateControl = Me
        hiddenField.ID = "hid_SchemeGUID"
        Dim traceData(4) As Object
        traceData(0) = hiddenField
        traceData(1) = Nothing
        traceData(2) = 273
        traceData(3) = 54
        traceData(4) = False
        Me.__PageInspector_SetTraceData(traceData)
        Return hiddenField
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control3() As LiteralControl
        Dim literal As New LiteralControl(vbCrLf & vbCrLf & "<table cellspacing=""0"" cellpadding=""0"" class=""holderContent"">" & vbCrLf & vbTab)
        literal.TemplateControl = Me
        Dim traceData(4) As Object
        traceData(0) = literal
        traceData(1) = Nothing
        traceData(2) = 327
        traceData(3) = 68
        traceData(4) = True
        Me.__PageInspector_SetTraceData(traceData)
        Return literal
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control6() As LiteralControl
        Dim literal As New LiteralControl(vbCrLf & vbTab & "        <table cellpadding=""3"" cellspacing=""0"">" & vbCrLf & vbTab & "            <tr>" & vbCrLf & "                    <td>")
        Dim traceData(4) As Object
        traceData(0) = literal
        traceData(1) = Nothing
        traceData(2) = 440
        traceData(3) = 95
        traceData(4) = True
        Me.__PageInspector_SetTraceData(traceData)
        Return literal
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControlupl_file() As HtmlInputFile
        Dim inputFile As New HtmlInputFile()
        upl_file = inputFile
        CType(inputFile, IAttributeAccessor).SetAttribute("type", "file")
        inputFile.ID = "upl_file"
        CType(inputFile, IAttributeAccessor).SetAttribute("class", "tBox")
        inputFile.Size = 40
        Dim traceData(4) As Object
        traceData(0) = inputFile
        traceData(1) = Nothing
        traceData(2) = 535
        traceData(3) = 73
        traceData(4) = False
        Me.__PageInspector_SetTraceData(traceData)
        Return inputFile
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control7() As LiteralControl
        Dim literal As New LiteralControl("</td>" & vbCrLf & "                    <td style=""padding-left:20px;"">")
        Dim traceData(4) As Object
        traceData(0) = literal
        traceData(1) = Nothing
        traceData(2) = 608
        traceData(3) = 58
        traceData(4) = True
        Me.__PageInspector_SetTraceData(traceData)
        Return literal
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControlbtn_Upload() As ImageButton
        Dim button As New ImageButton()
        btn_Upload = button
        button.ApplyStyleSheetSkin(Me)
        button.ID = "btn_Upload"
        Dim traceData(4) As Object
        traceData(0) = button
        traceData(1) = Nothing
        traceData(2) = 666
        traceData(3) = 50
        traceData(4) = False
        Me.__PageInspector_SetTraceData(traceData)
        Return button
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control8() As LiteralControl
        Dim literal As New LiteralControl("</td>" & vbCrLf & "                </tr>" & vbCrLf & vbTab & "        </table>" & vbCrLf & vbTab & "    ")
        Dim traceData(4) As Object
        traceData(0) = literal
        traceData(1) = Nothing
        traceData(2) = 716
        traceData(3) = 54
        traceData(4) = True
        Me.__PageInspector_SetTraceData(traceData)
        Return literal
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control5() As HtmlTableCell
        Dim cell As New HtmlTableCell("td")
        Dim openLiteral As LiteralControl = __BuildControl__control6()
        Dim inputFile As HtmlInputFile
        Dim middleLiteral As LiteralControl
        Dim button As ImageButton
        Dim closeLiteral As LiteralControl
        Dim parser As IParserAccessor = cell
        parser.AddParsedSubObject(openLiteral)
        inputFile = __BuildControlupl_file()
        parser.AddParsedSubObject(inputFile)
        middleLiteral = __BuildControl__control7()
        parser.AddParsedSubObject(middleLiteral)
        button = __BuildControlbtn_Upload()
        parser.AddParsedSubObject(button)
        closeLiteral = __BuildControl__control8()
        parser.AddParsedSubObject(closeLiteral)
        Dim traceData(4) As Object
        traceData(0) = cell
        traceData(1) = Nothing
        traceData(2) = 436
        traceData(3) = 339
        traceData(4) = False
        Me.__PageInspector_SetTraceData(traceData)
        Return cell
    End Function

    <DebuggerNonUserCode>
    Private Sub __BuildControl__control4(__ctrl As HtmlTableCellCollection)
        Dim cell As HtmlTableCell = __BuildControl__control5()
        __ctrl.Add(cell)
    End Sub

    <DebuggerNonUserCode>
    Private Function __BuildControltr_upload() As HtmlTableRow
        Dim row As New HtmlTableRow()
        tr_upload = row
        row.TemplateControl = Me
        row.ID = "tr_upload"
        __BuildControl__control4(row.Cells)
        Dim traceData(4) As Object
        traceData(0) = row
        traceData(1) = Nothing
        traceData(2) = 395
        traceData(3) = 388
        traceData(4) = False
        Me.__PageInspector_SetTraceData(traceData)
        Return row
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control9() As LiteralControl
        Dim literal As New LiteralControl(vbCrLf & vbTab & "<tr>" & vbCrLf & vbTab & vbTab & "<td class=""gridHolder"">")
        literal.TemplateControl = Me
        Dim traceData(4) As Object
        traceData(0) = literal
        traceData(1) = Nothing
        traceData(2) = 783
        traceData(3) = 34
        traceData(4) = True
        Me.__PageInspector_SetTraceData(traceData)
        Return literal
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControlrGrid() As RadGrid
        Dim grid As New RadGrid()
        rGrid = grid
        grid.TemplateControl = Me
        grid.ApplyStyleSheetSkin(Me)
        grid.ID = "rGrid"
        Dim traceData(4) As Object
        traceData(0) = grid
        traceData(1) = Nothing
        traceData(2) = 817
        traceData(3) = 45
        traceData(4) = False
        Me.__PageInspector_SetTraceData(traceData)
        Return grid
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control10() As LiteralControl
        Dim literal As New LiteralControl("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf & "</table>" & vbCrLf & vbCrLf)
        literal.TemplateControl = Me
        Dim traceData(4) As Object
        traceData(0) = literal
        traceData(1) = Nothing
        traceData(2) = 862
        traceData(3) = 27
        traceData(4) = True
        Me.__PageInspector_SetTraceData(traceData)
        Return literal
    End Function

    <DebuggerNonUserCode>
    Private Sub __BuildControlContent1(__ctrl As Control)
        Dim startLiteral As LiteralControl = __BuildControl__control2()
        Dim hiddenField As HiddenField
        Dim tableLiteral As LiteralControl
        Dim row As HtmlTableRow
        Dim gridLiteral As LiteralControl
        Dim grid As RadGrid
        Dim endLiteral As LiteralControl
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(startLiteral)
        hiddenField = __BuildControlhid_SchemeGUID()
        parser.AddParsedSubObject(hiddenField)
        tableLiteral = __BuildControl__control3()
        parser.AddParsedSubObject(tableLiteral)
        row = __BuildControltr_upload()
        parser.AddParsedSubObject(row)
        gridLiteral = __BuildControl__control9()
        parser.AddParsedSubObject(gridLiteral)
        grid = __BuildControlrGrid()
        parser.AddParsedSubObject(grid)
        endLiteral = __BuildControl__control10()
        parser.AddParsedSubObject(endLiteral)
    End Sub

    <DebuggerNonUserCode>
    Private Sub __BuildControlTree(__ctrl As editor_phone_params_brandfiles_aspx)
        __ctrl.MasterPageFile = "~/editor/builder/mp_popup.master"
        InitializeCulture()
        AddContentTemplate("cph_01", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlContent1)))
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf))
    End Sub

    <DebuggerNonUserCode>
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        __BuildControlTree(Me)
        AddWrappedFileDependencies(__fileDependencies)
    End Sub

    <DebuggerNonUserCode>
    Public Overrides Function GetTypeHashCode() As Integer
        Return -1148885647
    End Function

    <DebuggerNonUserCode>
    Public Overrides Sub ProcessRequest(context As HttpContext)
        MyBase.ProcessRequest(context)
    End Sub
End Class
End Namespace
