Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Web.Hosting

' Tests run one at a time: they share one host, and two hosts of one site compiling markup at once fail now and then.
<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The in-process test harness (DESIGN.md, "Tests"): lays out the site once per test run with scripts/layout.sh,
''' copies this test assembly into its bin/, and hosts it in an ASP.NET AppDomain of its own.
''' Use Harness.Browser() for requests and Harness.Invoke(...) to run a shared method of the tests inside the host.
''' </summary>
Public NotInheritable Class Harness

    Private Shared ReadOnly _shared As New Lazy(Of Harness)(Function() New Harness())

    ''' <summary>The repository root, the laid-out site, and the folder web.config names as APP_DATA_FOLDER.</summary>
    Public ReadOnly Root As String
    Public ReadOnly Site As String
    Public ReadOnly AppData As String
    Public ReadOnly Host As Host

    ''' <summary>The test database (env vars AUTOPROV_DB_HOST/PORT/NAME/USER/PASSWORD, defaults as in CI).</summary>
    Public Shared ReadOnly DbHost As String = Env("AUTOPROV_DB_HOST", "127.0.0.1")
    Public Shared ReadOnly DbPort As Integer = CInt(Env("AUTOPROV_DB_PORT", "3306"))
    Public Shared ReadOnly DbName As String = Env("AUTOPROV_DB_NAME", "autoprov_test")
    Public Shared ReadOnly DbUser As String = Env("AUTOPROV_DB_USER", "autoprov")
    Public Shared ReadOnly DbPassword As String = Env("AUTOPROV_DB_PASSWORD", "autoprov")

    Private Shared Function Env(name As String, fallback As String) As String
        Dim v = Environment.GetEnvironmentVariable(name)
        Return If(String.IsNullOrEmpty(v), fallback, v)
    End Function

    ''' <summary>The one harness of this test run, made on first use.</summary>
    Public Shared ReadOnly Property [Shared] As Harness
        Get
            Return _shared.Value
        End Get
    End Property

    ''' <summary>A new browser (own cookies, so its own session) on the shared host.</summary>
    Public Shared Function Browser() As Browser
        Return New Browser([Shared].Host)
    End Function

    ''' <summary>
    ''' Runs the shared method t.methodName(args) inside the host AppDomain, within a request, so that
    ''' HttpContext.Current.Application is the site's application state (e.g. to place a licence object
    ''' in Application("AppVarName_License") before the first .aspx request). Returns its serializable result.
    ''' </summary>
    Public Shared Function Invoke(t As Type, methodName As String, ParamArray args As Object()) As Object
        Return [Shared].Host.Invoke(t.FullName, methodName, args)
    End Function

    Private Sub New()
        ' CodeBase, not Location: the test runner may run a shadow copy.
        Dim testDll = New Uri(GetType(Harness).Assembly.CodeBase).LocalPath
        Dim testDir = Path.GetDirectoryName(testDll)
        Dim dir = testDir
        Do Until File.Exists(Path.Combine(dir, "scripts", "layout.sh"))
            dir = Path.GetDirectoryName(dir)
            If dir Is Nothing Then Throw New InvalidOperationException("scripts/layout.sh not found above " & testDir)
        Loop
        Root = dir

        ' The App project's output mirrors this one's: tests/bin[.slot]/<cfg>/net48 -> 023_ASP/src/bin[.slot]/<cfg>/net48.
        Dim rel = testDir.Substring(Path.Combine(Root, "tests").Length).TrimStart(Path.DirectorySeparatorChar)
        Dim appBin = Path.Combine(Root, "023_ASP", "src", rel)
        Dim slot = Environment.GetEnvironmentVariable("BUILD_SLOT")
        Dim suffix = If(String.IsNullOrEmpty(slot), "", "-" & slot)
        Site = Path.Combine(Root, ".run", "test-site" & suffix)
        AppData = Path.Combine(Root, ".run", "test-appdata" & suffix) & Path.DirectorySeparatorChar

        Dim psi As New ProcessStartInfo("bash", String.Format("""{0}"" ""{1}"" ""{2}"" ""{3}""", Path.Combine(Root, "scripts", "layout.sh"), appBin, Site, AppData)) With {
            .UseShellExecute = False, .RedirectStandardError = True, .RedirectStandardOutput = True}
        Using p = Process.Start(psi)
            Dim err = p.StandardError.ReadToEndAsync()
            Dim out = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            If p.ExitCode <> 0 Then Throw New InvalidOperationException("scripts/layout.sh failed: " & out & err.Result)
        End Using

        For Each f In {testDll, Path.ChangeExtension(testDll, ".pdb")}
            If File.Exists(f) Then File.Copy(f, Path.Combine(Site, "bin", Path.GetFileName(f)), True)
        Next
        Dim invokeFile = Path.Combine(Site, Host.InvokePath.TrimStart("/"c).Replace("/"c, Path.DirectorySeparatorChar))
        Directory.CreateDirectory(Path.GetDirectoryName(invokeFile))
        File.WriteAllText(invokeFile, String.Format("<%@ WebHandler Class=""{0}"" %>", GetType(HostInvokeHandler).FullName))

        Host = CType(ApplicationHost.CreateApplicationHost(GetType(Host), "/", Site), Host)
    End Sub
End Class

''' <summary>
''' A client of the host, like a browser: keeps its cookies (the session cookie among them) and the last response, and
''' posts forms back with their fields, __VIEWSTATE, __EVENTVALIDATION, __EVENTTARGET and __EVENTARGUMENT.
''' </summary>
Public Class Browser
    Private ReadOnly _host As Host

    Public ReadOnly Cookies As New Dictionary(Of String, String)
    ''' <summary>Sent with every request; tests may add or change entries.</summary>
    Public ReadOnly Headers As New Dictionary(Of String, String) From {
        {"User-Agent", "Mozilla/5.0 (X11; Linux x86_64) AutoprovTests"},
        {"Accept-Language", "en-US,en;q=0.9"}}
    Public Property Last As HostResponse
    ''' <summary>Path and query of the last request, e.g. "/editor/builder/login.aspx?x=1".</summary>
    Public Property LastUrl As String = "/"

    Public Sub New(host As Host)
        _host = host
    End Sub

    ''' <summary>GET a path ("/editor/builder/login.aspx", may hold "?query", may be relative to the last URL).</summary>
    Public Function [Get](url As String, Optional query As IDictionary(Of String, String) = Nothing) As HostResponse
        Return Send("GET", Combine(Resolve(url), query), Nothing)
    End Function

    ''' <summary>POST form fields (application/x-www-form-urlencoded) to a path.</summary>
    Public Function Post(url As String, form As IDictionary(Of String, String)) As HostResponse
        Return Send("POST", Resolve(url), Encoding.UTF8.GetBytes(Encode(form)))
    End Function

    ''' <summary>GET where the last response redirected to.</summary>
    Public Function Follow() As HostResponse
        If Last?.Location Is Nothing Then Throw New InvalidOperationException("the last response is no redirect")
        Return [Get](Last.Location)
    End Function

    ''' <summary>
    ''' Posts the form of the last response back to its action: its hidden fields, inputs, selects and textareas as a
    ''' browser would send them, then the given fields over them (a button's name and value to press it), and
    ''' __EVENTTARGET/__EVENTARGUMENT.
    ''' </summary>
    Public Function PostBack(Optional fields As IDictionary(Of String, String) = Nothing, Optional eventTarget As String = "", Optional eventArgument As String = "") As HostResponse
        Dim action As String = Nothing
        Dim form = CollectForm(fields, eventTarget, eventArgument, action)
        Return Post(action, form)
    End Function

    ''' <summary>As PostBack, as multipart/form-data with one file in fileField (a FileUpload's name).</summary>
    Public Function PostBackWithFile(fields As IDictionary(Of String, String), fileField As String, fileName As String, content As Byte()) As HostResponse
        Dim action As String = Nothing
        Dim form = CollectForm(fields, "", "", action)
        Dim boundary = "----harness" & Guid.NewGuid().ToString("N")
        Using ms As New MemoryStream
            Dim write = Sub(text As String)
                            Dim b = Encoding.UTF8.GetBytes(text)
                            ms.Write(b, 0, b.Length)
                        End Sub
            For Each kv In form
                write(String.Format("--{0}{1}Content-Disposition: form-data; name=""{2}""{1}{1}{3}{1}", boundary, vbCrLf, kv.Key, kv.Value))
            Next
            write(String.Format("--{0}{1}Content-Disposition: form-data; name=""{2}""; filename=""{3}""{1}Content-Type: application/octet-stream{1}{1}", boundary, vbCrLf, fileField, fileName))
            ms.Write(content, 0, content.Length)
            write(String.Format("{1}--{0}--{1}", boundary, vbCrLf))
            Dim url = Resolve(action)
            Dim req = Build("POST", url, Nothing)
            req.Body = ms.ToArray()
            req.Headers.Add(New String() {"Content-Type", "multipart/form-data; boundary=" & boundary})
            Dim r = _host.Process(req)
            KeepCookies(r)
            Last = r
            LastUrl = url
            Return r
        End Using
    End Function

    ''' <summary>The fields of the last response's form as a browser sends them, the given fields over them; action: where it posts to.</summary>
    Private Function CollectForm(fields As IDictionary(Of String, String), eventTarget As String, eventArgument As String, ByRef actionUrl As String) As Dictionary(Of String, String)
        If Last Is Nothing Then Throw New InvalidOperationException("nothing to post back")
        Dim html = Last.Text
        Dim formMatch = Regex.Match(html, "<form\b([^>]*)>(.*?)</form>", RegexOptions.Singleline Or RegexOptions.IgnoreCase)
        Dim body = If(formMatch.Success, formMatch.Groups(2).Value, html)
        Dim action = If(formMatch.Success, Attr(formMatch.Groups(1).Value, "action"), Nothing)

        Dim form As New Dictionary(Of String, String)
        For Each m As Match In Regex.Matches(body, "<input\b([^>]*)>", RegexOptions.IgnoreCase)
            Dim a = m.Groups(1).Value
            Dim name = Attr(a, "name")
            If name Is Nothing Then Continue For
            Dim type = If(Attr(a, "type"), "text").ToLowerInvariant()
            Select Case type
                Case "submit", "button", "image", "reset", "file"
                    Continue For
                Case "checkbox", "radio"
                    If Not Regex.IsMatch(a, "\bchecked\b", RegexOptions.IgnoreCase) Then Continue For
                    form(name) = If(Attr(a, "value"), "on")
                Case Else
                    form(name) = If(Attr(a, "value"), "")
            End Select
        Next
        For Each m As Match In Regex.Matches(body, "<select\b([^>]*)>(.*?)</select>", RegexOptions.Singleline Or RegexOptions.IgnoreCase)
            Dim name = Attr(m.Groups(1).Value, "name")
            If name Is Nothing Then Continue For
            Dim options = Regex.Matches(m.Groups(2).Value, "<option\b([^>]*)>(.*?)</option>", RegexOptions.Singleline Or RegexOptions.IgnoreCase)
            For Each o As Match In options
                If Regex.IsMatch(o.Groups(1).Value, "\bselected\b", RegexOptions.IgnoreCase) OrElse Not form.ContainsKey(name) Then
                    form(name) = If(Attr(o.Groups(1).Value, "value"), WebUtility.HtmlDecode(o.Groups(2).Value))
                End If
            Next
        Next
        For Each m As Match In Regex.Matches(body, "<textarea\b([^>]*)>(.*?)</textarea>", RegexOptions.Singleline Or RegexOptions.IgnoreCase)
            Dim name = Attr(m.Groups(1).Value, "name")
            If name IsNot Nothing Then form(name) = WebUtility.HtmlDecode(m.Groups(2).Value).TrimStart(ControlChars.Cr, ControlChars.Lf)
        Next
        form("__EVENTTARGET") = eventTarget
        form("__EVENTARGUMENT") = eventArgument
        If fields IsNot Nothing Then
            For Each kv In fields
                form(kv.Key) = kv.Value
            Next
        End If
        actionUrl = If(String.IsNullOrEmpty(action), LastUrl, action)
        Return form
    End Function

    ''' <summary>The value of a hidden field or other input of the last response, or Nothing.</summary>
    Public Function Field(name As String) As String
        For Each m As Match In Regex.Matches(If(Last?.Text, ""), "<input\b([^>]*)>", RegexOptions.IgnoreCase)
            If Attr(m.Groups(1).Value, "name") = name Then Return If(Attr(m.Groups(1).Value, "value"), "")
        Next
        Return Nothing
    End Function

    ''' <summary>Runs the shared method t.methodName(args) inside the host within a request of this browser, so
    ''' HttpContext.Current.Session is its session (e.g. to place the logged-in agent's SessionVars).</summary>
    Public Function Invoke(t As Type, methodName As String, ParamArray args As Object()) As Object
        Dim result = _host.InvokeIn(Build("GET", Host.InvokePath, Nothing), t.FullName, methodName, args)
        KeepCookies(DirectCast(result(1), HostResponse))
        Return result(0)
    End Function

    Private Function Build(verb As String, url As String, body As Byte()) As HostRequest
        Dim q = url.IndexOf("?"c)
        Dim req As New HostRequest With {
            .Verb = verb,
            .Path = If(q < 0, url, url.Substring(0, q)),
            .Query = If(q < 0, "", url.Substring(q + 1))}
        For Each kv In Headers
            req.Headers.Add(New String() {kv.Key, kv.Value})
        Next
        If Cookies.Count > 0 Then req.Headers.Add(New String() {"Cookie", String.Join("; ", Cookies.Select(Function(c) c.Key & "=" & c.Value))})
        If body IsNot Nothing Then
            req.Body = body
            req.Headers.Add(New String() {"Content-Type", "application/x-www-form-urlencoded; charset=utf-8"})
        End If
        Return req
    End Function

    Private Function Send(verb As String, url As String, body As Byte()) As HostResponse
        Dim r = _host.Process(Build(verb, url, body))
        KeepCookies(r)
        Last = r
        LastUrl = url
        Return r
    End Function

    Private Sub KeepCookies(r As HostResponse)
        For Each h In r.Headers
            If Not h(0).Equals("Set-Cookie", StringComparison.OrdinalIgnoreCase) Then Continue For
            Dim pair = h(1).Split(";"c)(0)
            Dim eq = pair.IndexOf("="c)
            If eq <= 0 Then Continue For
            Dim name = pair.Substring(0, eq).Trim()
            Dim value = pair.Substring(eq + 1).Trim()
            If value = "" OrElse Regex.IsMatch(h(1), "expires=[^;]*19[0-9][0-9]", RegexOptions.IgnoreCase) Then
                Cookies.Remove(name)
            Else
                Cookies(name) = value
            End If
        Next
    End Sub

    ''' <summary>An absolute path for url, which may be relative to the last URL ("../../x.aspx", "x.aspx?y=1").</summary>
    Private Function Resolve(url As String) As String
        Dim u As New Uri(New Uri("http://127.0.0.1" & LastUrl), WebUtility.HtmlDecode(url))
        Return u.PathAndQuery
    End Function

    Private Shared Function Combine(url As String, query As IDictionary(Of String, String)) As String
        If query Is Nothing OrElse query.Count = 0 Then Return url
        Return url & If(url.Contains("?"), "&", "?") & Encode(query)
    End Function

    Private Shared Function Encode(fields As IDictionary(Of String, String)) As String
        Return String.Join("&", fields.Select(Function(kv) WebUtility.UrlEncode(kv.Key) & "=" & WebUtility.UrlEncode(If(kv.Value, ""))))
    End Function

    Private Shared Function Attr(attributes As String, name As String) As String
        Dim m = Regex.Match(attributes, "(?:^|\s)" & name & "\s*=\s*(?:""([^""]*)""|'([^']*)'|([^\s>]+))", RegexOptions.IgnoreCase)
        If Not m.Success Then Return Nothing
        Return WebUtility.HtmlDecode(If(m.Groups(1).Success, m.Groups(1).Value, If(m.Groups(2).Success, m.Groups(2).Value, m.Groups(3).Value)))
    End Function
End Class
