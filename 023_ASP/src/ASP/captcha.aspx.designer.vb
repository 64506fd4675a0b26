Option Strict On
Option Explicit On


Namespace ASP
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class editor_builder_captcha_aspx
        Inherits Global.editor_builder_captcha

        Public Sub New()
            Me.AppRelativeVirtualPath = "~/editor/builder/captcha.aspx"
            Server.ScriptTimeout = 30000000
        End Sub

        Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
            Get
                Return False
            End Get
        End Property

        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            InitializeCulture()
        End Sub

        Public Overrides Function GetTypeHashCode() As Integer
            Return 5381
        End Function

    End Class
End Namespace
