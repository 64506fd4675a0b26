Option Strict On
Option Explicit On


Namespace ASP
Public Class editor_builder_editor_aspx
    Inherits Global.editor_builder_editor
    Implements System.Web.SessionState.IRequiresSessionState

    Public Sub New()
        Me.AppRelativeVirtualPath = "~/editor/builder/editor.aspx"
    End Sub

    Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
        Get
            Return False
        End Get
    End Property

    Private Sub BuildContent(ByVal container As System.Web.UI.Control)
        Dim literal As New System.Web.UI.LiteralControl(vbCrLf)
        literal.TemplateControl = Me
        Dim parser As System.Web.UI.IParserAccessor = container
        parser.AddParsedSubObject(literal)
    End Sub

    Private Sub BuildControlTree(ByVal target As editor_builder_editor_aspx)
        target.MasterPageFile = "~/editor/builder/mp_editor.master"
        InitializeCulture()
        AddContentTemplate("cph_01", New System.Web.UI.CompiledTemplateBuilder(AddressOf BuildContent))
        Dim parser As System.Web.UI.IParserAccessor = target
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbCrLf))
    End Sub

    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        BuildControlTree(Me)
    End Sub
End Class
End Namespace
