' The maker's general helper library (HelpersObnorelPublic): registers client scripts on the current page.
Imports System.Web.UI
Imports System.Web.UI.HtmlControls

Namespace HelpersObnorelPublic

    Public Class Scripts

        Public Class Ajax
            ''' <summary>The HTTP method of a jQuery request (see jQuery.jQueryAjax).</summary>
            Public Enum reqType
                post = 5
            End Enum
        End Class

        ''' <summary>The page that handles the current request.</summary>
        Friend Shared Function CurrentPage() As Page
            Return TryCast(HttpContext.Current.CurrentHandler, Page)
        End Function

        ''' <summary>The key, or a new unique one when no key is given.</summary>
        Friend Shared Function ScriptKey(key As String) As String
            If String.IsNullOrEmpty(key) Then Return "obn_" & Guid.NewGuid.ToString("N")
            Return key
        End Function

        ''' <summary>Adds a script file to the page header once (the header needs runat="server").</summary>
        Public Shared Sub RegisterFileHeader(page As Page, url As String, avoidCache As Boolean)
            Dim src As String = page.ResolveUrl(url)
            If avoidCache Then src &= If(src.Contains("?"), "&", "?") & "t=" & Now.Ticks
            If Not FirstTime("file:" & url) Then Exit Sub
            If page.Header Is Nothing Then
                page.ClientScript.RegisterClientScriptInclude(page.GetType, url, src)
            Else
                Dim script As New HtmlGenericControl("script")
                script.Attributes("type") = "text/javascript"
                script.Attributes("src") = src
                HeaderPart(page, HeadScriptFiles).Controls.Add(script)
            End If
        End Sub

        ''' <summary>Adds a script block to the page header (once per key; an empty key always adds).</summary>
        Public Shared Sub RegisterBlockHeader(script As String, key As String)
            Dim page As Page = CurrentPage()
            If Not String.IsNullOrEmpty(key) AndAlso Not FirstTime("block:" & key) Then Exit Sub
            If page.Header Is Nothing Then
                RegisterClientScriptBlock(script, key)
            Else
                HeaderPart(page, HeadScriptBlocks).Controls.Add(New LiteralControl(String.Format("<script type=""text/javascript"">{0}{1}{0}</script>{0}", Environment.NewLine, script)))
            End If
        End Sub

        ''' <summary>As RegisterBlockHeader with no key; with <paramref name="useScriptManager"/> the page's ScriptManager registers it.</summary>
        Public Shared Sub RegisterBlockHeader(script As String, useScriptManager As Boolean)
            Dim page As Page = CurrentPage()
            If useScriptManager AndAlso ScriptManager.GetCurrent(page) IsNot Nothing Then
                ScriptManager.RegisterClientScriptBlock(page, page.GetType, ScriptKey(""), script, True)
            Else
                RegisterBlockHeader(script, "")
            End If
        End Sub

        ''' <summary>Adds a script block at the start of the form (through the ScriptManager during partial postbacks).</summary>
        Public Shared Sub RegisterClientScriptBlock(script As String, key As String)
            Dim page As Page = CurrentPage()
            key = ScriptKey(key)
            If InAsyncPostBack(page) Then
                ScriptManager.RegisterClientScriptBlock(page, page.GetType, key, script, True)
            Else
                page.ClientScript.RegisterClientScriptBlock(page.GetType, key, script, True)
            End If
        End Sub

        ''' <summary>Adds a script that runs when the page has loaded (through the ScriptManager during partial postbacks).</summary>
        Public Shared Sub RegStartupScript(script As String, key As String)
            Dim page As Page = CurrentPage()
            key = ScriptKey(key)
            If InAsyncPostBack(page) Then
                ScriptManager.RegisterStartupScript(page, page.GetType, key, script, True)
            Else
                page.ClientScript.RegisterStartupScript(page.GetType, key, script, True)
            End If
        End Sub

        ''' <summary>As RegStartupScript with a new key; with <paramref name="useScriptManager"/> the page's ScriptManager registers it.</summary>
        Public Shared Sub RegStartupScript(script As String, useScriptManager As Boolean)
            Dim page As Page = CurrentPage()
            If useScriptManager AndAlso ScriptManager.GetCurrent(page) IsNot Nothing Then
                ScriptManager.RegisterStartupScript(page, page.GetType, ScriptKey(""), script, True)
            Else
                RegStartupScript(script, "")
            End If
        End Sub

        Private Shared Function InAsyncPostBack(page As Page) As Boolean
            Dim sm As ScriptManager = ScriptManager.GetCurrent(page)
            Return sm IsNot Nothing AndAlso sm.IsInAsyncPostBack
        End Function

        Friend Const HeadStyles As Integer = 0
        Friend Const HeadScriptFiles As Integer = 1
        Friend Const HeadScriptBlocks As Integer = 2

        ''' <summary>
        ''' One of three places added to the page header at the first registration: styles, script files,
        ''' script blocks. So script files come before the blocks that use them, whichever control
        ''' registers first (user controls start before the master page that registers jQuery).
        ''' </summary>
        Friend Shared Function HeaderPart(page As Page, index As Integer) As Control
            Dim parts As Control() = TryCast(HttpContext.Current.Items("HelpersObnorelPublic.Header"), Control())
            If parts Is Nothing Then
                parts = {New WebControls.PlaceHolder, New WebControls.PlaceHolder, New WebControls.PlaceHolder}
                For Each part As Control In parts
                    page.Header.Controls.Add(part)
                Next
                HttpContext.Current.Items("HelpersObnorelPublic.Header") = parts
            End If
            Return parts(index)
        End Function

        ''' <summary>True the first time a name is seen during the current request.</summary>
        Friend Shared Function FirstTime(name As String) As Boolean
            Dim seen As HashSet(Of String) = TryCast(HttpContext.Current.Items("HelpersObnorelPublic.Registered"), HashSet(Of String))
            If seen Is Nothing Then
                seen = New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
                HttpContext.Current.Items("HelpersObnorelPublic.Registered") = seen
            End If
            Return seen.Add(name)
        End Function

    End Class

End Namespace
