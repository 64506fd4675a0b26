' Stand-in for the autoprovisioning service: the separate program the phones poll, which the editor calls at
' the licence's autoprovURL. It is not part of this repository. This stand-in answers only the commands the
' editor sends (URLs made by HelpersAutoprov.Services.BuildServiceURL, and cmd.aspx's buffer command):
'   svc.aspx?cmd=ShowBufferHttpIncomingRequests[&token=…]  a token, then the buffer of received requests (encrypted)
'   svc.aspx?cmd=ExportDatabase_NoPollData                  the .bin of its database (Queries2.ImportExport.ExportDatabase)
'   svc.aspx?cmd=ImportDatabase (POST a .bin)              Queries2.ImportExport.ImportData into its database, a report
'   svc.aspx?cmd=Params&scheme=…                           404: it builds no setup packages
'   svc.aspx?cmd=<any other ServiceType name>              reload acknowledged: "OK"
'   any path with the query word "echo"                    the path and query it received
' Usage: mono AutoprovService.exe "<MySQL connection string of its database>" [port, default 9310]
'   e.g. mono AutoprovService.exe "Provider=MySQL;Data Source=127.0.0.1;Port=3306;Database=svc_try;User Id=autoprov;Password=autoprov" 9310
' It listens on 127.0.0.1 only and stops on SIGTERM or SIGINT, after the request in hand.
Imports System.IO
Imports System.Net
Imports System.Security.Cryptography
Imports System.Text
Imports System.Xml.Serialization
Imports AutoprovConsts
Imports AutoprovLibs.v2
Imports AutoprovLibs.v2.Structures.Application
Imports AutoprovSharedLibs.Enums.Services
Imports HelpersObnorelPublic
Imports Mono.Unix
Imports Mono.Unix.Native

Module Program

    ''' <summary>The prefix of the key the buffer is encrypted with (the editor's cmd.aspx uses the same).</summary>
    Private Const SharedKeyPrefix As String = "SHARED_KEY_PREFIX_PLACEHOLDER"
    Private Const BufferSize As Integer = 1000

    ''' <summary>The tables sent on ExportDatabase_NoPollData: the editor's own list for a server copy.</summary>
    Private ReadOnly _exportTables As dbTables() = {dbTables.primates, dbTables.agents, dbTables.groups, dbTables.messages, dbTables.params,
                                                    dbTables.profiles, dbTables.box2i, dbTables.codec, dbTables.templates, dbTables.socials, dbTables.pictures}

    Private ReadOnly _buffer As New List(Of HttpIncomingRequest)
    Private ReadOnly _tokens As New HashSet(Of String)
    Private ReadOnly _lock As New Object
    Private _listener As HttpListener
    Private _stopping As Boolean

    Function Main(args As String()) As Integer
        If args.Length < 1 OrElse args.Length > 2 Then
            Console.Error.WriteLine("Usage: mono AutoprovService.exe ""<MySQL connection string of its database>"" [port, default 9310]")
            Return 2
        End If
        SQL2.Connections = New List(Of SQL2.DB_Connection) From {New SQL2.DB_Connection(0, "", SQL2.dbTypes.MySQL, args(0))}
        Dim port As Integer = If(args.Length > 1, CInt(args(1)), 9310)

        _listener = New HttpListener
        _listener.Prefixes.Add(String.Format("http://127.0.0.1:{0}/", port))
        _listener.Start()
        Dim worker As New Threading.Thread(AddressOf Serve)
        worker.Start()
        Console.WriteLine("Autoprovisioning service stand-in listening on http://127.0.0.1:{0}/", port)

        UnixSignal.WaitAny({New UnixSignal(Signum.SIGTERM), New UnixSignal(Signum.SIGINT)})
        SyncLock _lock
            _stopping = True
            _listener.Close()
        End SyncLock
        worker.Join()
        Console.WriteLine("Autoprovisioning service stand-in stopped")
        Return 0
    End Function

    Private Sub Serve()
        Do
            Dim ctx As HttpListenerContext
            Try
                ctx = _listener.GetContext()
            Catch ex As Exception When _stopping
                Exit Do
            End Try
            SyncLock _lock
                Try
                    Answer(ctx)
                Catch ex As Exception
                    Console.Error.WriteLine("{0} {1}: {2}", ctx.Request.HttpMethod, ctx.Request.RawUrl, ex)
                    Try
                        Reply(ctx, 500, Encoding.UTF8.GetBytes(ex.Message), "text/plain")
                    Catch
                    End Try
                End Try
            End SyncLock
        Loop
    End Sub

    Private Sub Answer(ctx As HttpListenerContext)
        Dim req As HttpListenerRequest = ctx.Request
        _buffer.Add(New HttpIncomingRequest With {.timestamp = Now.Ticks \ 10000000L, .pathAndQuery = req.RawUrl})
        If _buffer.Count > BufferSize Then _buffer.RemoveAt(0)

        Dim query As Specialized.NameValueCollection = req.QueryString
        If Array.IndexOf(req.Url.Query.TrimStart("?"c).Split("&"c), "echo") >= 0 Then
            Reply(ctx, 200, Encoding.UTF8.GetBytes(req.RawUrl), "text/plain")
            Exit Sub
        End If
        If Not req.Url.AbsolutePath.EndsWith("/svc.aspx", StringComparison.OrdinalIgnoreCase) Then
            Reply(ctx, 404, Encoding.UTF8.GetBytes("Not found"), "text/plain")
            Exit Sub
        End If

        Dim cmd As String = If(query("cmd"), "")
        If cmd = "ShowBufferHttpIncomingRequests" Then
            ShowBuffer(ctx, query("token"))
            Exit Sub
        End If
        Dim serviceType As ServiceType
        If Not [Enum].TryParse(cmd, False, serviceType) OrElse IsNumeric(cmd) Then
            Reply(ctx, 400, Encoding.UTF8.GetBytes("Unknown command: " & cmd), "text/plain")
            Exit Sub
        End If
        Select Case serviceType
            Case ServiceType.ExportDatabase_NoPollData
                Reply(ctx, 200, Queries2.ImportExport.ExportDatabase(_exportTables, Nothing), "application/octet-stream")
            Case ServiceType.ImportDatabase
                Reply(ctx, 200, Encoding.UTF8.GetBytes(ImportDatabase(req)), "text/plain")
            Case ServiceType.Params
                Reply(ctx, 404, Encoding.UTF8.GetBytes("No setup package here for scheme " & query("scheme")), "text/plain")
            Case Else
                Reply(ctx, 200, Encoding.UTF8.GetBytes("OK"), "text/plain")
        End Select
    End Sub

    ''' <summary>Without a token: a new 33-character token, encrypted with the key of "". With a token it issued: the
    ''' buffer (XML of List(Of HttpIncomingRequest)), encrypted with the key of SharedKeyPrefix and the token.</summary>
    Private Sub ShowBuffer(ctx As HttpListenerContext, token As String)
        If String.IsNullOrEmpty(token) Then
            token = HelpersObnorelPublic.Common.NewGUID(33)
            _tokens.Add(token)
            Reply(ctx, 200, Encrypt(Encoding.UTF8.GetBytes(token), ""), "application/octet-stream")
        ElseIf _tokens.Remove(token) Then
            Using ms As New MemoryStream
                Call New XmlSerializer(GetType(List(Of HttpIncomingRequest))).Serialize(ms, _buffer)
                Reply(ctx, 200, Encrypt(ms.ToArray, SharedKeyPrefix & token), "application/octet-stream")
            End Using
        Else
            Reply(ctx, 403, Encoding.UTF8.GetBytes("Unknown token"), "text/plain")
        End If
    End Sub

    ''' <summary>AES-256 CBC with the key and IV cmd.aspx derives from the key text (its DecryptData reverses this).</summary>
    Private Function Encrypt(data As Byte(), keyText As String) As Byte()
        Dim sKey As String = Crypt.SHA.GenerateSHAString(keyText, Crypt.SHA.SHALength.SHA256)
        Using cipher As Aes = Aes.Create()
            cipher.KeySize = 256
            cipher.Mode = CipherMode.CBC
            cipher.Padding = PaddingMode.PKCS7
            cipher.Key = Encoding.UTF8.GetBytes(sKey.Substring(0, 32))
            cipher.IV = Encoding.UTF8.GetBytes(sKey.Substring(31, 16))
            Using encryptor As ICryptoTransform = cipher.CreateEncryptor()
                Return encryptor.TransformFinalBlock(data, 0, data.Length)
            End Using
        End Using
    End Function

    ''' <summary>Imports the posted .bin as a server copy does (tables cleared first, automatic backup recorded) and
    ''' answers the report, one line per count.</summary>
    Private Function ImportDatabase(req As HttpListenerRequest) As String
        Dim data As Byte()
        Using ms As New MemoryStream
            req.InputStream.CopyTo(ms)
            data = ms.ToArray
        End Using
        If data.Length = 0 Then Return "Imported data buffer seems to be empty!"

        Dim cntTables, cntCleared, cntRows, cntErrors As Integer
        Dim agentsImported, schemesImported As Boolean
        If Not Queries2.ImportExport.ImportData(data, True, cntTables, cntCleared, cntRows, cntErrors, agentsImported, schemesImported) Then
            Return "Import failed"
        End If
        Queries2.ImportExport.SaveAutoBackup(data.Length, cntTables, cntRows, cntErrors)
        Return String.Join(Environment.NewLine, {
            String.Format("{0} tables affected", cntTables),
            String.Format("{0} tables cleared", cntCleared),
            String.Format("{0} inserts done", cntRows),
            String.Format("{0} skip errors", cntErrors)})
    End Function

    Private Sub Reply(ctx As HttpListenerContext, status As Integer, body As Byte(), contentType As String)
        ctx.Response.StatusCode = status
        ctx.Response.ContentType = contentType
        ctx.Response.ContentLength64 = body.Length
        ctx.Response.OutputStream.Write(body, 0, body.Length)
        ctx.Response.Close()
    End Sub

End Module
