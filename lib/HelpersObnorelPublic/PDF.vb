' The maker's general helper library (HelpersObnorelPublic): prints HTML (tables and lines of text) as a
' plain A4 PDF in a fixed-width font. Table cells are lined up in columns; the style sheet
' (Layout.CSS) is not applied, only the class "right" right-aligns a cell.
Imports System.IO
Imports System.Text.RegularExpressions

Namespace HelpersObnorelPublic

    Public Class PDF

        Public Class Layout

            Public Class CSS
                Public Shared Content As String = ""
            End Class

            Public Class Header
                Public Shared Show As Boolean
                Public Shared ShowOnEveryPage As Boolean
                ''' <summary>Millimetres kept free for the header at the top of the pages that show it.</summary>
                Public Shared Height As Integer
                Public Shared Content As String = ""
            End Class

            Public Class Footer
                ''' <summary>Shows "page / pages" at the bottom of each page.</summary>
                Public Shared Show As Boolean
            End Class

            Public Class Content
                ''' <summary>Adds an empty page when the page count is odd.</summary>
                Public Shared AddBlankPageForDuplex As Boolean
                Public Shared Content As String = ""
            End Class

        End Class

        Private Const PageWidth As Integer = 595, PageHeight As Integer = 842, Margin As Integer = 40
        Private Const FontSize As Integer = 9, Leading As Integer = 12

        ''' <summary>The PDF of Layout's header and content.</summary>
        Public Shared Function PrintPDF() As Byte()
            Dim header As List(Of String) = If(Layout.Header.Show, HtmlToLines(Layout.Header.Content), New List(Of String))
            Dim headerSpace As Integer = Math.Max(header.Count * Leading, CInt(Layout.Header.Height * 72 / 25.4)) + Leading
            Dim content As List(Of String) = HtmlToLines(Layout.Content.Content)

            Dim pages As New List(Of List(Of String))
            Dim index As Integer = 0
            Do
                Dim withHeader As Boolean = header.Count > 0 AndAlso (pages.Count = 0 OrElse Layout.Header.ShowOnEveryPage)
                Dim page As New List(Of String)
                If withHeader Then page.AddRange(header)
                Dim top As Integer = If(withHeader, headerSpace, 0)
                Dim room As Integer = (PageHeight - 2 * Margin - top - If(Layout.Footer.Show, 2 * Leading, 0)) \ Leading
                If withHeader Then
                    Do While page.Count * Leading < headerSpace
                        page.Add("")
                    Loop
                End If
                Dim n As Integer = Math.Min(room, content.Count - index)
                page.AddRange(content.GetRange(index, n))
                index += n
                pages.Add(page)
            Loop While index < content.Count
            If Layout.Content.AddBlankPageForDuplex AndAlso pages.Count Mod 2 = 1 Then pages.Add(New List(Of String))

            Return WritePdf(pages)
        End Function

        ''' <summary>One line for each table row (cells lined up in columns) and for each line of other text.</summary>
        Private Shared Function HtmlToLines(html As String) As List(Of String)
            Dim lines As New List(Of String)
            If String.IsNullOrEmpty(html) Then Return lines
            Dim position As Integer = 0
            For Each table As Match In Regex.Matches(html, "<table\b.*?</table>", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
                AddTextLines(html.Substring(position, table.Index - position), lines)
                AddTableLines(table.Value, lines)
                position = table.Index + table.Length
            Next
            AddTextLines(html.Substring(position), lines)
            Return lines
        End Function

        Private Shared Sub AddTextLines(html As String, lines As List(Of String))
            html = Regex.Replace(html, "<br\s*/?>|</p>|</div>|</h\d>", vbLf, RegexOptions.IgnoreCase)
            For Each line As String In PlainText(html).Split(ChrW(10))
                If line.Trim <> "" Then lines.Add(line.Trim)
            Next
        End Sub

        Private Shared Sub AddTableLines(html As String, lines As List(Of String))
            Dim rows As New List(Of List(Of String()))  ' per cell: text, colspan, "right" or ""
            For Each tr As Match In Regex.Matches(html, "<tr\b.*?</tr>", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
                Dim cells As New List(Of String())
                For Each td As Match In Regex.Matches(tr.Value, "<t[dh]\b([^>]*)>(.*?)</t[dh]>", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
                    Dim span As Match = Regex.Match(td.Groups(1).Value, "colspan\s*=\s*""?(\d+)", RegexOptions.IgnoreCase)
                    Dim right As Boolean = Regex.IsMatch(td.Groups(1).Value, "class\s*=\s*""[^""]*\bright\b", RegexOptions.IgnoreCase)
                    cells.Add({PlainText(td.Groups(2).Value).Replace(vbLf, " ").Trim, If(span.Success, span.Groups(1).Value, "1"), If(right, "right", "")})
                Next
                rows.Add(cells)
            Next
            ' Column widths from the cells that span one column.
            Dim widths As New List(Of Integer)
            For Each cells In rows
                Dim column As Integer = 0
                For Each cell In cells
                    Do While widths.Count <= column
                        widths.Add(0)
                    Loop
                    If cell(1) = "1" Then widths(column) = Math.Max(widths(column), cell(0).Length)
                    column += CInt(cell(1))
                Next
            Next
            For Each cells In rows
                Dim line As New Text.StringBuilder
                Dim column As Integer = 0
                For Each cell In cells
                    Dim width As Integer = -2
                    For c As Integer = column To Math.Min(column + CInt(cell(1)), widths.Count) - 1
                        width += widths(c) + 2
                    Next
                    width = Math.Max(width, cell(0).Length)
                    line.Append(If(cell(2) = "right", cell(0).PadLeft(width), cell(0).PadRight(width))).Append("  ")
                    column += CInt(cell(1))
                Next
                lines.Add(line.ToString.TrimEnd)
            Next
        End Sub

        Private Shared Function PlainText(html As String) As String
            Dim text As String = Regex.Replace(html, "<[^>]*>", "")
            Return HttpUtility.HtmlDecode(text).Replace(ChrW(160), " "c).Replace(vbCr, "")
        End Function

        Private Shared Function WritePdf(pages As List(Of List(Of String))) As Byte()
            Dim ansi As Text.Encoding = Text.Encoding.GetEncoding(1252)
            Dim objects As New List(Of String)
            Dim kids As New Text.StringBuilder
            For i As Integer = 0 To pages.Count - 1
                kids.AppendFormat("{0} 0 R ", 4 + 2 * i)
            Next
            objects.Add("<< /Type /Catalog /Pages 2 0 R >>")
            objects.Add(String.Format("<< /Type /Pages /Kids [{0}] /Count {1} >>", kids.ToString.Trim, pages.Count))
            objects.Add("<< /Type /Font /Subtype /Type1 /BaseFont /Courier /Encoding /WinAnsiEncoding >>")
            For i As Integer = 0 To pages.Count - 1
                Dim stream As New Text.StringBuilder
                stream.AppendFormat("BT /F1 {0} Tf {1} TL {2} {3} Td", FontSize, Leading, Margin, PageHeight - Margin)
                For Each line As String In pages(i)
                    stream.AppendFormat(" ({0}) '", line.Replace("\", "\\").Replace("(", "\(").Replace(")", "\)"))
                Next
                If Layout.Footer.Show Then
                    stream.AppendFormat(" ET BT /F1 {0} Tf {1} {2} Td ({3} / {4}) Tj", FontSize, PageWidth \ 2 - 20, Margin, i + 1, pages.Count)
                End If
                stream.Append(" ET")
                objects.Add(String.Format("<< /Type /Page /Parent 2 0 R /MediaBox [0 0 {0} {1}] /Resources << /Font << /F1 3 0 R >> >> /Contents {2} 0 R >>",
                                          PageWidth, PageHeight, 5 + 2 * i))
                objects.Add(String.Format("<< /Length {0} >>{1}stream{1}{2}{1}endstream", ansi.GetByteCount(stream.ToString), vbLf, stream))
            Next

            Using ms As New MemoryStream
                Dim write = Sub(s As String)
                                Dim b As Byte() = ansi.GetBytes(s)
                                ms.Write(b, 0, b.Length)
                            End Sub
                Dim offsets As New List(Of Long)
                write("%PDF-1.4" & vbLf)
                For i As Integer = 0 To objects.Count - 1
                    offsets.Add(ms.Position)
                    write(String.Format("{0} 0 obj{1}{2}{1}endobj{1}", i + 1, vbLf, objects(i)))
                Next
                Dim xref As Long = ms.Position
                write(String.Format("xref{0}0 {1}{0}0000000000 65535 f {0}", vbLf, objects.Count + 1))
                For Each offset As Long In offsets
                    write(offset.ToString("0000000000") & " 00000 n " & vbLf)
                Next
                write(String.Format("trailer{0}<< /Size {1} /Root 1 0 R >>{0}startxref{0}{2}{0}%%EOF{0}", vbLf, objects.Count + 1, xref))
                Return ms.ToArray
            End Using
        End Function

    End Class

End Namespace
