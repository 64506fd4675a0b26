' The maker's general helper library (HelpersObnorelPublic): registers style sheets on the current page.
Imports System.Web.UI
Imports System.Web.UI.HtmlControls

Namespace HelpersObnorelPublic

    Public Class Styles

        ''' <summary>Adds a style sheet link to the page header once.</summary>
        Public Shared Sub RegisterStyleFile(page As Page, url As String, avoidCache As Boolean)
            AddLink(page, url, "stylesheet", "text/css", avoidCache)
        End Sub

        ''' <summary>Adds the page's icon to the header.</summary>
        Public Shared Sub RegisterFavIcon(page As Page, url As String, avoidCache As Boolean)
            AddLink(page, url, "shortcut icon", "image/x-icon", avoidCache)
        End Sub

        ''' <summary>Adds a style block (a String or StringBuilder) to the page header (once per key; an empty key always adds).</summary>
        Public Shared Sub RegisterStyleBlock(css As Object, key As String)
            Dim page As Page = Scripts.CurrentPage()
            If Not String.IsNullOrEmpty(key) AndAlso Not Scripts.FirstTime("style:" & key) Then Exit Sub
            Dim block As String = String.Format("<style type=""text/css"">{0}{1}{0}</style>{0}", Environment.NewLine, css.ToString)
            If page.Header Is Nothing Then
                page.ClientScript.RegisterClientScriptBlock(page.GetType, Scripts.ScriptKey(key), block, False)
            Else
                Scripts.HeaderPart(page, Scripts.HeadStyles).Controls.Add(New LiteralControl(block))
            End If
        End Sub

        Private Shared Sub AddLink(page As Page, url As String, rel As String, type As String, avoidCache As Boolean)
            Dim href As String = page.ResolveUrl(url)
            If avoidCache Then href &= If(href.Contains("?"), "&", "?") & "t=" & Now.Ticks
            If Not Scripts.FirstTime(rel & ":" & url) Then Exit Sub
            If page.Header Is Nothing Then
                page.ClientScript.RegisterClientScriptBlock(page.GetType, rel & ":" & url,
                    String.Format("<link rel=""{0}"" type=""{1}"" href=""{2}"" />", rel, type, HttpUtility.HtmlAttributeEncode(href)), False)
            Else
                Dim link As New HtmlLink()
                link.Href = href
                link.Attributes("rel") = rel
                link.Attributes("type") = type
                Scripts.HeaderPart(page, Scripts.HeadStyles).Controls.Add(link)
            End If
        End Sub

    End Class

End Namespace
