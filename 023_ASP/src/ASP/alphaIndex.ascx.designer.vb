Imports System.Web.UI
Imports System.Web.UI.HtmlControls

Namespace ASP
    Public Class editor_builder_alphaindex_ascx
        Inherits Global.editor_builder_alphaIndex

        Public Sub New()
            Me.AppRelativeVirtualPath = "~/editor/builder/alphaIndex.ascx"
        End Sub

        Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
            Get
                Return False
            End Get
        End Property

        Private Function BuildControlDivAlpha() As HtmlGenericControl
            Dim ctrl As New HtmlGenericControl("div")
            div_alpha = ctrl
            ctrl.ID = "div_alpha"
            Return ctrl
        End Function

        Private Sub BuildControlTree(ByVal ctrl As editor_builder_alphaindex_ascx)
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(BuildControlDivAlpha())
        End Sub

        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            BuildControlTree(Me)
        End Sub
    End Class
End Namespace
