' The editor's own web-site helpers (Helpers): the initial letter a list is filtered by.
Imports System.Web

Namespace Helpers

    Partial Public Class Common
        ''' <summary>The letter (or "0" for digits) of the page's ?alphaIndex=, empty when there is none.</summary>
        Public Shared Function GetAlphaIndex() As String
            Return If(HttpContext.Current.Request.QueryString("alphaIndex"), "")
        End Function
    End Class

End Namespace
