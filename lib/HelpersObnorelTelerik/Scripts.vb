Imports System.Web
Imports System.Web.UI.WebControls

Namespace HelpersObnorelTelerik.Scripts

    ''' <summary>Scripts that open a page in a window (see HelpersObnorelTelerik.RadWindow.SetOpenWindowScript).</summary>
    Public Class RadWindow

        ''' <summary>
        ''' The onclick script that opens url in a window (height "" or Nothing = fit the browser). The grid's UniqueID is put into
        ''' hiddenField first: when the window closes with changes, the page's ajax request rebinds that grid.
        ''' </summary>
        Public Shared Function OpenWindow(url As String, title As String, width As Integer, height As Object, hiddenField As HiddenField, grid As Telerik.Web.UI.RadGrid, additionalScript As String) As String
            Dim js As New Text.StringBuilder
            If hiddenField IsNot Nothing AndAlso grid IsNot Nothing Then
                js.AppendFormat("document.getElementById('{0}').value='{1}';", hiddenField.ClientID, PageResources.JsText(grid.UniqueID))
            End If
            Dim h As String = "null"
            If height IsNot Nothing AndAlso Not TypeOf height Is DBNull AndAlso CStr(height).Trim() <> "" Then h = CStr(CInt(height))
            js.AppendFormat("radWin_Open('{0}', '{1}', {2}, {3}, null);", PageResources.JsText(ResolveUrl(url)), PageResources.JsText(title), If(width > 0, CStr(width), "null"), h)
            If Not String.IsNullOrEmpty(additionalScript) Then js.Append(additionalScript)
            js.Append("return false;")
            Return js.ToString()
        End Function

        ''' <summary>"~/…" as an absolute path of the application; other URLs as they are.</summary>
        Private Shared Function ResolveUrl(url As String) As String
            If String.IsNullOrEmpty(url) OrElse Not url.StartsWith("~") Then Return url
            Dim q As Integer = url.IndexOf("?"c)
            If q < 0 Then Return VirtualPathUtility.ToAbsolute(url)
            Return VirtualPathUtility.ToAbsolute(url.Substring(0, q)) & url.Substring(q)
        End Function

    End Class

End Namespace
