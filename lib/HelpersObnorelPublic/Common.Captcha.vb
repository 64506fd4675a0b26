' The maker's general helper library (HelpersObnorelPublic): the captcha image of the login page.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Web

Namespace HelpersObnorelPublic

    Partial Public Module Common

        ''' <summary>
        ''' Writes the code as a PNG image of width x height (resolution in dpi) as the current response: the text in
        ''' textColor over a hatch of hatchColor on backColor, with dots of noiseColor.
        ''' </summary>
        Public Sub Captcha(code As Object, width As Integer, height As Integer, resolution As Integer, backColor As Color, hatchColor As Color, noiseColor As Color, textColor As Color)
            Dim text As String = If(code Is Nothing, "", code.ToString)
            Using bmp As New Bitmap(Math.Max(width, 1), Math.Max(height, 1), PixelFormat.Format32bppArgb)
                bmp.SetResolution(resolution, resolution)
                Using g As Graphics = Graphics.FromImage(bmp)
                    g.SmoothingMode = SmoothingMode.AntiAlias
                    Using back As New HatchBrush(HatchStyle.SmallConfetti, hatchColor, backColor)
                        g.FillRectangle(back, 0, 0, bmp.Width, bmp.Height)
                    End Using
                    Using font As New Font(FontFamily.GenericSansSerif, Math.Max(bmp.Height * 0.6F, 1.0F), FontStyle.Bold, GraphicsUnit.Pixel),
                          brush As New SolidBrush(textColor),
                          format As New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center}
                        g.DrawString(text, font, brush, New RectangleF(0, 0, bmp.Width, bmp.Height), format)
                    End Using
                    Dim rnd As New Random()
                    Using noise As New SolidBrush(noiseColor)
                        For i As Integer = 1 To bmp.Width * bmp.Height \ 30
                            g.FillEllipse(noise, rnd.Next(bmp.Width), rnd.Next(bmp.Height), 1, 1)
                        Next
                    End Using
                End Using
                Using ms As New IO.MemoryStream()
                    bmp.Save(ms, ImageFormat.Png)
                    Dim response As HttpResponse = HttpContext.Current.Response
                    response.Clear()
                    response.ContentType = "image/png"
                    response.BinaryWrite(ms.ToArray)
                End Using
            End Using
        End Sub

    End Module

End Namespace
