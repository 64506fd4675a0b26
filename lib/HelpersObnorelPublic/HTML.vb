' The maker's general helper library (HelpersObnorelPublic): small HTML pieces.
Imports System.IO
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace HelpersObnorelPublic

    Public Class HTML

        ''' <summary>
        ''' Only Blank exists; LinkTag writes target="_blank" for it.
        ''' </summary>
        Public Enum LinkTarget
            Blank
        End Enum

        ''' <summary>Adds a cell with the text (HTML) to the table's last row, or to a new row.</summary>
        Public Shared Sub AddTD(tbl As Table, newRow As Boolean, text As String, Optional cssClass As String = "",
                                Optional style As String = "", Optional colspan As Integer = 1)
            ' Appends to the last row unless a new row is asked for or the table has none yet. The
            ' text is set without encoding, so it may carry markup; a colspan of 1 or less leaves
            ' the default.
            Dim tr As TableRow
            If newRow OrElse tbl.Rows.Count = 0 Then
                tr = New TableRow
                tbl.Rows.Add(tr)
            Else
                tr = tbl.Rows(tbl.Rows.Count - 1)
            End If
            Dim td As New TableCell
            tr.Cells.Add(td)
            td.Text = text
            If cssClass <> "" Then td.CssClass = cssClass
            If style <> "" Then td.Attributes("style") = style
            If colspan > 1 Then td.ColumnSpan = colspan
        End Sub

        ''' <summary>An img tag with the tooltip; with <paramref name="onClick"/> it is clickable.</summary>
        Public Shared Function ImageTag(src As String, toolTip As String, onClick As String, cssClass As String) As String
            Dim sb As New Text.StringBuilder
            ' Source and tooltip are attribute-encoded; the tooltip serves as both alt and title.
            sb.AppendFormat("<img src=""{0}"" alt=""{1}"" title=""{1}"" border=""0""", HttpUtility.HtmlAttributeEncode(src), HttpUtility.HtmlAttributeEncode(toolTip))
            ' VB compares Nothing as equal to "", so an empty or Nothing onClick or cssClass adds
            ' nothing.
            If onClick <> "" Then sb.AppendFormat(" onclick=""{0}"" style=""cursor:pointer""", HttpUtility.HtmlAttributeEncode(onClick))
            If cssClass <> "" Then sb.AppendFormat(" class=""{0}""", HttpUtility.HtmlAttributeEncode(cssClass))
            sb.Append(" />")
            Return sb.ToString
        End Function

        ''' <summary>A link around <paramref name="innerHtml"/>.</summary>
        Public Shared Function LinkTag(url As String, innerHtml As String, toolTip As String, target As LinkTarget) As String
            Dim sb As New Text.StringBuilder
            sb.AppendFormat("<a href=""{0}""", HttpUtility.HtmlAttributeEncode(url))
            If toolTip <> "" Then sb.AppendFormat(" title=""{0}""", HttpUtility.HtmlAttributeEncode(toolTip))
            If target = LinkTarget.Blank Then sb.Append(" target=""_blank""")
            ' Only the URL and tooltip are encoded; innerHtml goes into the link exactly as given.
            sb.AppendFormat(">{0}</a>", innerHtml)
            Return sb.ToString
        End Function

        ''' <summary>The control's HTML.</summary>
        Public Shared Function RenderControl(ctrl As Control) As String
            ' Renders into a string buffer; the text is taken before both writers are disposed.
            Using sw As New StringWriter, writer As New HtmlTextWriter(sw)
                ctrl.RenderControl(writer)
                Return sw.ToString
            End Using
        End Function

    End Class

End Namespace
