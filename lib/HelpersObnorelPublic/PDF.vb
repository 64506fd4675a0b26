' The maker's general helper library (HelpersObnorelPublic): prints HTML (tables and lines of text) as an
' A4 PDF through the NuGet package PDFsharp 6.2.4 (MIT), in the font the package ships (Segoe WP, taken for
' every font name by its fail-safe font resolver). Table cells are lined up in measured columns (a table
' wider than the page is printed smaller); the style sheet (Layout.CSS) is not applied, only the class
' "right" right-aligns a cell. Content streams stay uncompressed, so the text can be found in the file.
Imports System.IO
Imports System.Text.RegularExpressions
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf

Namespace HelpersObnorelPublic

    ''' <summary>
    ''' Every setting is read from Layout's Shared fields, which all callers in the process share,
    ''' so a caller sets them before PrintPDF and they stay set for later calls.
    ''' </summary>
    Public Class PDF

        Public Class Layout

            Public Class CSS
                Public Shared Content As String = ""
            End Class

            Public Class Header
                Public Shared Show As Boolean
                ''' <summary>
                ''' False prints the header on the first page only (see withHeader in PrintPDF).
                ''' </summary>
                Public Shared ShowOnEveryPage As Boolean
                ''' <summary>Millimetres kept free for the header at the top of the pages that show it.</summary>
                Public Shared Height As Integer
                ''' <summary>
                ''' HTML turned into lines like the content; its line count or Height, whichever is
                ''' larger, sets the header's space.
                ''' </summary>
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

        ''' <summary>
        ''' A4 in points with a 40-point margin on every side, so a line is 515 points wide and a
        ''' page 762 points high.
        ''' </summary>
        Private Const PageWidth As Double = 595, PageHeight As Double = 842, Margin As Double = 40
        ''' <summary>
        ''' Each line, table rows included, takes one Leading of height; CellGap separates table
        ''' columns before any shrinking.
        ''' </summary>
        Private Const FontSize As Double = 9, Leading As Double = 12, CellGap As Double = 8

        ''' <summary>A piece of text of a line, placed from the left margin (points), printed at Size.</summary>
        Private Class Cell
            Public Text As String
            Public X As Double
            Public Width As Double
            ''' <summary>
            ''' Aligns the text to the right edge of its Width box instead of the left.
            ''' </summary>
            Public Right As Boolean
            ''' <summary>
            ''' Table cells get a smaller size when their table is shrunk to fit the page.
            ''' </summary>
            Public Size As Double = FontSize
        End Class

        ''' <summary>
        ''' Installs the fail-safe resolver only when no resolver is set yet, so one the application
        ''' installed is kept.
        ''' </summary>
        Shared Sub New()
            If PdfSharp.Fonts.GlobalFontSettings.FontResolver Is Nothing Then
                PdfSharp.Fonts.GlobalFontSettings.FontResolver = New PdfSharp.Snippets.Font.FailsafeFontResolver()
            End If
        End Sub

        Private Shared Function NewFont(size As Double) As XFont
            Return New XFont("Segoe WP", size, XFontStyleEx.Regular, New XPdfFontOptions(PdfFontEncoding.WinAnsi))
        End Function

        ''' <summary>The PDF of Layout's header and content.</summary>
        Public Shared Function PrintPDF() As Byte()
            ' Measures text without a page; AddTableLines uses it to size columns.
            Dim measure As XGraphics = XGraphics.CreateMeasureContext(New XSize(PageWidth, PageHeight), XGraphicsUnit.Point, XPageDirection.Downwards)
            Dim header As List(Of List(Of Cell)) = If(Layout.Header.Show, HtmlToLines(Layout.Header.Content, measure), New List(Of List(Of Cell)))
            ' With 3 header lines and Height 20 mm: Max(36, 56.7) + 12 = 68.7 points.
            Dim headerSpace As Double = Math.Max(header.Count * Leading, Layout.Header.Height * 72 / 25.4) + Leading
            Dim content As List(Of List(Of Cell)) = HtmlToLines(Layout.Content.Content, measure)

            Dim pages As New List(Of List(Of List(Of Cell)))
            Dim index As Integer = 0
            ' The loop runs at least once, so empty content still gives one page (with the header,
            ' if any).
            Do
                Dim withHeader As Boolean = header.Count > 0 AndAlso (pages.Count = 0 OrElse Layout.Header.ShowOnEveryPage)
                Dim page As New List(Of List(Of Cell))
                If withHeader Then page.AddRange(header)
                Dim top As Double = If(withHeader, headerSpace, 0)
                ' Lines that fit below the header, keeping two Leadings for the footer when shown:
                ' without a header and with a footer, Floor((842 - 80 - 24) / 12) = 61.
                Dim room As Integer = CInt(Math.Floor((PageHeight - 2 * Margin - top - If(Layout.Footer.Show, 2 * Leading, 0)) / Leading))
                If withHeader Then
                    ' Pads the header with empty lines until they cover headerSpace: 68.7 points
                    ' takes 6 lines, so content starts on the page's seventh line.
                    Do While page.Count * Leading < headerSpace
                        page.Add(New List(Of Cell))
                    Loop
                End If
                ' The last page takes what is left of the content.
                Dim n As Integer = Math.Min(room, content.Count - index)
                page.AddRange(content.GetRange(index, n))
                index += n
                pages.Add(page)
            Loop While index < content.Count
            ' Three pages become four; the footer counts the blank page too ("4 / 4").
            If Layout.Content.AddBlankPageForDuplex AndAlso pages.Count Mod 2 = 1 Then pages.Add(New List(Of List(Of Cell)))

            Using doc As New PdfDocument
                doc.Options.CompressContentStreams = False
                For i As Integer = 0 To pages.Count - 1
                    Dim page As PdfPage = doc.AddPage()
                    page.Width = XUnit.FromPoint(PageWidth)
                    page.Height = XUnit.FromPoint(PageHeight)
                    Using g As XGraphics = XGraphics.FromPdfPage(page)
                        ' Header, padding and content lines are all drawn alike, one Leading apart
                        ' from the top margin.
                        Dim y As Double = Margin
                        For Each line In pages(i)
                            For Each c In line
                                Dim format As XStringFormat = If(c.Right, XStringFormats.TopRight, XStringFormats.TopLeft)
                                ' The text is placed in a box Width wide and one Leading high;
                                ' TopRight puts it against the box's right edge.
                                g.DrawString(c.Text, NewFont(c.Size), XBrushes.Black, New XRect(Margin + c.X, y, c.Width, Leading), format)
                            Next
                            y += Leading
                        Next
                        If Layout.Footer.Show Then
                            ' Centred across the whole page width, one Leading above the bottom
                            ' margin, inside the space room kept free.
                            g.DrawString(String.Format("{0} / {1}", i + 1, pages.Count), NewFont(FontSize), XBrushes.Black,
                                         New XRect(0, PageHeight - Margin - Leading, PageWidth, Leading), XStringFormats.TopCenter)
                        End If
                    End Using
                Next
                Using ms As New MemoryStream
                    ' False leaves the stream open for ToArray; the Using block disposes it.
                    doc.Save(ms, False)
                    Return ms.ToArray
                End Using
            End Using
        End Function

        ''' <summary>One line for each table row (cells lined up in columns) and for each line of other text.</summary>
        Private Shared Function HtmlToLines(html As String, measure As XGraphics) As List(Of List(Of Cell))
            Dim lines As New List(Of List(Of Cell))
            If String.IsNullOrEmpty(html) Then Return lines
            Dim position As Integer = 0
            ' Text before, between and after the tables goes through AddTextLines, so the lines
            ' keep the HTML's order.
            For Each table As Match In Regex.Matches(html, "<table\b.*?</table>", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
                AddTextLines(html.Substring(position, table.Index - position), lines)
                AddTableLines(table.Value, lines, measure)
                position = table.Index + table.Length
            Next
            AddTextLines(html.Substring(position), lines)
            Return lines
        End Function

        Private Shared Sub AddTextLines(html As String, lines As List(Of List(Of Cell)))
            ' Block-ending tags become line breaks before all tags are stripped; blank lines are
            ' dropped.
            html = Regex.Replace(html, "<br\s*/?>|</p>|</div>|</h\d>", vbLf, RegexOptions.IgnoreCase)
            For Each line As String In PlainText(html).Split(ChrW(10))
                ' Plain text lines span the full text width, left-aligned and never shrunk.
                If line.Trim <> "" Then lines.Add(New List(Of Cell) From {New Cell With {.Text = line.Trim, .Width = PageWidth - 2 * Margin}})
            Next
        End Sub

        Private Shared Sub AddTableLines(html As String, lines As List(Of List(Of Cell)), measure As XGraphics)
            Dim font As XFont = NewFont(FontSize)
            Dim rows As New List(Of List(Of Cell))
            Dim spans As New List(Of List(Of Integer))
            For Each tr As Match In Regex.Matches(html, "<tr\b.*?</tr>", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
                Dim cells As New List(Of Cell)
                Dim rowSpans As New List(Of Integer)
                ' Header and data cells count alike; group 1 holds the attributes, group 2 the
                ' cell's inner HTML.
                For Each td As Match In Regex.Matches(tr.Value, "<t[dh]\b([^>]*)>(.*?)</t[dh]>", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
                    ' The span may be quoted or not; a span of 0 counts as 1.
                    Dim span As Match = Regex.Match(td.Groups(1).Value, "colspan\s*=\s*""?(\d+)", RegexOptions.IgnoreCase)
                    Dim right As Boolean = Regex.IsMatch(td.Groups(1).Value, "class\s*=\s*""[^""]*\bright\b", RegexOptions.IgnoreCase)
                    ' A row prints as one line, so line breaks inside a cell become spaces.
                    cells.Add(New Cell With {.Text = PlainText(td.Groups(2).Value).Replace(vbLf, " ").Trim, .Right = right})
                    rowSpans.Add(If(span.Success, Math.Max(1, CInt(span.Groups(1).Value)), 1))
                Next
                rows.Add(cells)
                spans.Add(rowSpans)
            Next
            ' Column widths from the cells that span one column.
            Dim widths As New List(Of Double)
            For r As Integer = 0 To rows.Count - 1
                Dim column As Integer = 0
                For c As Integer = 0 To rows(r).Count - 1
                    ' Widths grows as columns are reached; a column covered only by spanning cells
                    ' keeps width 0.
                    Do While widths.Count < column + spans(r)(c)
                        widths.Add(0)
                    Loop
                    If spans(r)(c) = 1 Then widths(column) = Math.Max(widths(column), measure.MeasureString(rows(r)(c).Text, font).Width)
                    column += spans(r)(c)
                Next
            Next
            ' Columns of 300, 200 and 100 points give 600 + 2 * 8 = 616.
            Dim total As Double = widths.Sum + CellGap * Math.Max(0, widths.Count - 1)
            ' 515 / 616 ≈ 0.836 shrinks that table; narrower tables keep 1. Max(1, ...) guards an
            ' empty table against dividing by zero.
            Dim scale As Double = Math.Min(1, (PageWidth - 2 * Margin) / Math.Max(1, total))
            For r As Integer = 0 To rows.Count - 1
                Dim column As Integer = 0
                For c As Integer = 0 To rows(r).Count - 1
                    Dim cell As Cell = rows(r)(c)
                    ' Earlier columns plus their gaps, scaled: the third column above starts at
                    ' (500 + 16) * 0.836 ≈ 431 points.
                    cell.X = (widths.Take(column).Sum + CellGap * column) * scale
                    ' A spanning cell covers its columns and the gaps between them.
                    cell.Width = (widths.Skip(column).Take(spans(r)(c)).Sum + CellGap * (spans(r)(c) - 1)) * scale
                    ' Text shrinks by the same factor as the columns (9 * 0.836 ≈ 7.5 points), so
                    ' measured widths still fit.
                    cell.Size = FontSize * scale
                    column += spans(r)(c)
                Next
                lines.Add(rows(r))
            Next
        End Sub

        Private Shared Function PlainText(html As String) As String
            Dim text As String = Regex.Replace(html, "<[^>]*>", "")
            ' Decoding after stripping keeps encoded brackets as text; non-breaking spaces become
            ' spaces so Trim removes them, and CRs go so splitting on LF leaves none behind.
            Return HttpUtility.HtmlDecode(text).Replace(ChrW(160), " "c).Replace(vbCr, "")
        End Function

    End Class

End Namespace
