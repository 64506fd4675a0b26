Imports System.Web
Imports System.Web.UI

Namespace HelpersObnorelTelerik

    ''' <summary>Registers the scripts and styles of the helpers on the page being processed (once per key).</summary>
    Friend Module PageResources

        Friend Function CurrentPage() As Page
            If HttpContext.Current Is Nothing Then Return Nothing
            Return TryCast(HttpContext.Current.Handler, Page)
        End Function

        Friend Sub RegisterScript(key As String, script As String)
            Dim page As Page = CurrentPage()
            If page Is Nothing Then Return
            page.ClientScript.RegisterClientScriptBlock(GetType(PageResources), key, script & vbLf, True)
        End Sub

        Friend Sub RegisterStyle(key As String, css As String)
            Dim page As Page = CurrentPage()
            If page Is Nothing Then Return
            page.ClientScript.RegisterClientScriptBlock(GetType(PageResources), "css_" & key, "<style type=""text/css"">" & css & "</style>", False)
        End Sub

        ''' <summary>A string as the content of a single-quoted JavaScript literal that may stand in an HTML attribute.</summary>
        Friend Function JsText(value As String) As String
            Return HttpUtility.JavaScriptStringEncode(If(value, "")).Replace("\""", "\u0022")
        End Function

    End Module

End Namespace
