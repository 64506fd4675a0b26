' The maker's general helper library (HelpersObnorelPublic): HTTP requests and responses.
Imports System.IO
Imports System.Net

Namespace HelpersObnorelPublic

    Public Class HTTP

        ''' <summary>How ResponseBYTE sends its data: as a file to save, as PDF, as text or as a spreadsheet.</summary>
        Public Enum ResponseType
            attachment = 1
            Download = 2
            asFILE = 3
            Force = 4
            pdf = 10
            application_pdf = 11
            TypeExcel2007 = 12
            PlainText = 15
        End Enum

        ''' <summary>
        ''' Sends <paramref name="data"/> (a Byte() or a StringBuilder, written in <paramref name="encoding"/>,
        ''' UTF-8 when Nothing) as the whole response, named <paramref name="fileName"/>, and ends the response.
        ''' <paramref name="inline"/> asks the browser to show it instead of saving it; <paramref name="noCache"/>
        ''' forbids caching.
        ''' </summary>
        Public Shared Sub ResponseBYTE(data As Object, fileName As String, type As ResponseType, encoding As Text.Encoding,
                                       Optional inline As Boolean = False, Optional noCache As Boolean = False)
            Dim bytes As Byte()
            If TypeOf data Is Byte() Then
                bytes = DirectCast(data, Byte())
            Else
                bytes = If(encoding, Text.Encoding.UTF8).GetBytes(If(data Is Nothing, "", data.ToString))
            End If
            If bytes Is Nothing Then bytes = New Byte() {}

            Dim response As HttpResponse = HttpContext.Current.Response
            response.Clear()
            response.ContentType = ContentType(type)
            If TypeOf data IsNot Byte() Then response.Charset = If(encoding, Text.Encoding.UTF8).WebName
            response.AddHeader("Content-Disposition", String.Format("{0}; filename=""{1}""", If(inline, "inline", "attachment"), fileName))
            If noCache Then response.Cache.SetCacheability(HttpCacheability.NoCache)
            If bytes.Length > 0 Then response.BinaryWrite(bytes)
            response.End()
        End Sub

        Private Shared Function ContentType(type As ResponseType) As String
            Select Case type
                Case ResponseType.pdf, ResponseType.application_pdf : Return "application/pdf"
                Case ResponseType.PlainText : Return "text/plain"
                Case ResponseType.TypeExcel2007 : Return "application/vnd.openxmlformats-officedocument.spreadsheetml.sheet"
                Case Else : Return "application/octet-stream"
            End Select
        End Function

        ''' <summary>Sends the value as text as the whole response and ends it.</summary>
        Public Shared Sub ResponseString(value As Object)
            Dim response As HttpResponse = HttpContext.Current.Response
            response.Clear()
            response.Write(Convert.ToString(value))
            response.End()
        End Sub

        ''' <summary>The URL with its host (and port) replaced by the host the browser asked for (HTTP_HOST).</summary>
        Public Shared Function Replace_HTTP_HOST(url As String) As String
            Dim host As String = HttpContext.Current.Request.ServerVariables("HTTP_HOST")
            If String.IsNullOrEmpty(host) Then Return url
            Dim uri As New Uri(url)
            Return uri.Scheme & "://" & host & uri.PathAndQuery & uri.Fragment
        End Function

        ''' <summary>An IPv4 address of this machine (127.0.0.1 when it has none).</summary>
        Public Shared Function GetLocalHostAddress() As String
            Try
                For Each address As IPAddress In Dns.GetHostAddresses(Dns.GetHostName())
                    If address.AddressFamily = Sockets.AddressFamily.InterNetwork Then Return address.ToString
                Next
            Catch ex As Sockets.SocketException
            End Try
            Return "127.0.0.1"
        End Function

        ''' <summary>GETs the URL as text; <paramref name="status"/> gets the HTTP status (0 when no answer came). Returns "" on failure.</summary>
        Public Shared Function ReadFromURL(ByRef status As HttpStatusCode, url As String, timeoutSeconds As Integer) As String
            status = 0
            Try
                Dim request As HttpWebRequest = DirectCast(WebRequest.Create(url), HttpWebRequest)
                request.Timeout = timeoutSeconds * 1000
                Using response As HttpWebResponse = DirectCast(request.GetResponse(), HttpWebResponse)
                    status = response.StatusCode
                    Using reader As New StreamReader(response.GetResponseStream())
                        Return reader.ReadToEnd()
                    End Using
                End Using
            Catch ex As WebException
                If ex.Response IsNot Nothing Then status = DirectCast(ex.Response, HttpWebResponse).StatusCode
            Catch ex As UriFormatException
            End Try
            Return ""
        End Function

        ''' <summary>Requests the URL (GET, or <paramref name="method"/>) and returns the answer's bytes, with credentials when a user name is given.</summary>
        Public Shared Function RequestBytes(url As String, username As String, password As String, domain As String,
                                            timeoutSeconds As Integer, method As String) As Byte()
            Dim request As HttpWebRequest = DirectCast(WebRequest.Create(url), HttpWebRequest)
            request.Timeout = timeoutSeconds * 1000
            request.ReadWriteTimeout = request.Timeout
            If Not String.IsNullOrEmpty(method) Then request.Method = method
            If Not String.IsNullOrEmpty(username) Then request.Credentials = New NetworkCredential(username, password, domain)
            Using response As WebResponse = request.GetResponse(), stream As Stream = response.GetResponseStream(), ms As New MemoryStream
                stream.CopyTo(ms)
                Return ms.ToArray
            End Using
        End Function

        ''' <summary>POSTs the bytes to the URL; <paramref name="report"/> gets the answer's text (or the error).</summary>
        Public Shared Sub PostBytes(url As String, data As Byte(), ByRef report As String)
            Try
                Using client As New WebClient
                    report = Text.Encoding.UTF8.GetString(client.UploadData(url, "POST", data))
                End Using
            Catch ex As WebException
                report = ex.Message
            End Try
        End Sub

        ''' <summary>Downloads the URL's bytes; with <paramref name="savePath"/> they are also saved there.</summary>
        ''' <returns>The bytes, or Nothing when the download failed and no path was given (with a path, the error is thrown).</returns>
        Public Shared Function DownloadFromURL(url As String, Optional savePath As String = "") As Byte()
            Try
                Using client As New WebClient
                    Dim bytes As Byte() = client.DownloadData(url)
                    If savePath <> "" Then File.WriteAllBytes(savePath, bytes)
                    Return bytes
                End Using
            Catch ex As WebException When savePath = ""
                Return Nothing
            End Try
        End Function

    End Class

End Namespace
