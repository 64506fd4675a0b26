Imports System.Web.UI
Imports Telerik.Web.UI

Namespace ASP

    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class editor_licensing_api_ip_restrictions_aspx
        Inherits Global.editor_licensing_API_IP_Restrictions
        Implements System.Web.SessionState.IRequiresSessionState

        Private Shared __initialized As Boolean
        Private Shared __fileDependencies As Object

        <DebuggerNonUserCode()>
        Public Sub New()
            MyBase.New()
            Me.AppRelativeVirtualPath = "~/editor/licensing/API_IP_Restrictions.aspx"
            If Not __initialized Then
                Dim dependencies(3) As String
                dependencies(0) = "~/editor/licensing/API_IP_Restrictions.aspx"
                dependencies(1) = "~/editor/builder/mp_editor.master"
                dependencies(2) = "~/editor/builder/mp_editor.master.vb"
                dependencies(3) = "~/editor/licensing/API_IP_Restrictions.aspx.vb"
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

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control2() As LiteralControl
            Dim literal As New LiteralControl(vbCrLf & "    <style type=""text/css"">" & vbCrLf &
                "        .ip, .scheme { display: inline-block; border: solid 1px silver; padding: 2px; margin: 0 2px; border-radius: 3px; }" & vbCrLf &
                "        .number { color: silver; margin: 0 4px; }" & vbCrLf &
                "        .remove { cursor: pointer; vertical-align: middle; }" & vbCrLf &
                "    </style>" & vbCrLf & "    ")
            literal.TemplateControl = Me
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlrGrid() As RadGrid
            Dim grid As New RadGrid()
            Me.rGrid = grid
            grid.TemplateControl = Me
            grid.ApplyStyleSheetSkin(Me)
            grid.ID = "rGrid"
            Return grid
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control3() As LiteralControl
            Dim literal As New LiteralControl(vbCrLf)
            literal.TemplateControl = Me
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControlContent1(ByVal __ctrl As Control)
            Dim styleLiteral As LiteralControl = Me.__BuildControl__control2()
            Dim grid As RadGrid
            Dim endLiteral As LiteralControl
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(styleLiteral)
            grid = Me.__BuildControlrGrid()
            parser.AddParsedSubObject(grid)
            endLiteral = Me.__BuildControl__control3()
            parser.AddParsedSubObject(endLiteral)
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal __ctrl As editor_licensing_api_ip_restrictions_aspx)
            __ctrl.Title = ""
            __ctrl.MasterPageFile = "~/editor/builder/mp_editor.master"
            Me.InitializeCulture()
            Me.AddContentTemplate("cph_01", New CompiledTemplateBuilder(AddressOf Me.__BuildControlContent1))
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf))
        End Sub

        <DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            Me.__BuildControlTree(Me)
            Me.AddWrappedFileDependencies(__fileDependencies)
        End Sub

        <DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            Return 778408110
        End Function

        <DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub

    End Class

End Namespace
