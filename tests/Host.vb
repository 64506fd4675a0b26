Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports System.Web
Imports System.Web.Hosting

' The ASP.NET side of the in-process harness (DESIGN.md, "Tests"). ApplicationHost.CreateApplicationHost makes an
' instance of Host inside the site's own AppDomain; the tests talk to it through remoting, so everything that crosses
' over is a String, a Byte array or one of the <Serializable> classes below.

<Serializable>
Public Class HostRequest
    Public Verb As String = "GET"
    Public Path As String = "/"
    Public Query As String = ""
    Public Headers As New List(Of String())   ' {name, value}
    Public Body As Byte() = New Byte() {}
End Class

<Serializable>
Public Class HostResponse
    Public Status As Integer
    Public Headers As New List(Of String())   ' {name, value}, in the order sent
    Public Body As Byte() = New Byte() {}

    Public ReadOnly Property Text As String
        Get
            Return System.Text.Encoding.UTF8.GetString(Body)
        End Get
    End Property

    ''' <summary>The value of the first header of that name, or Nothing.</summary>
    Public Function Header(name As String) As String
        Dim h = Headers.Find(Function(x) String.Equals(x(0), name, StringComparison.OrdinalIgnoreCase))
        Return If(h Is Nothing, Nothing, h(1))
    End Function

    ''' <summary>Where a redirect points (the Location header), or Nothing.</summary>
    Public ReadOnly Property Location As String
        Get
            Return Header("Location")
        End Get
    End Property
End Class

Public Class Host
    Inherits MarshalByRefObject

    ' The call Invoke hands to the handler at InvokePath, which runs it inside a request.
    Friend Shared PendingCall As Func(Of Object)
    Public Const InvokePath As String = "/__harness/invoke.ashx"

    Public Overrides Function InitializeLifetimeService() As Object
        Return Nothing ' lives as long as the test run
    End Function

    Public Function Process(request As HostRequest) As HostResponse
        Dim wr As New HostWorkerRequest(request)
        HttpRuntime.ProcessRequest(wr)
        If Not wr.Done.WaitOne(TimeSpan.FromMinutes(5)) Then Throw New TimeoutException(request.Verb & " " & request.Path)
        Return wr.Response
    End Function

    ''' <summary>
    ''' Runs the shared method typeName.methodName(args) in this AppDomain, inside a request (an .ashx one, so Global
    ''' loads nothing), where HttpContext.Current.Application is the application's state. The result must be
    ''' serializable or Nothing.
    ''' </summary>
    Public Function Invoke(typeName As String, methodName As String, args As Object()) As Object
        Return InvokeIn(New HostRequest With {.Path = InvokePath}, typeName, methodName, args)(0)
    End Function

    ''' <summary>As Invoke, within the given request (a browser's, so with its session cookie); answers {result, response}.</summary>
    Public Function InvokeIn(request As HostRequest, typeName As String, methodName As String, args As Object()) As Object()
        Dim t As Type = Type.GetType(typeName)
        If t Is Nothing Then
            For Each a In AppDomain.CurrentDomain.GetAssemblies()
                t = a.GetType(typeName)
                If t IsNot Nothing Then Exit For
            Next
        End If
        If t Is Nothing Then Throw New ArgumentException("type not found in the host: " & typeName)
        Dim m = t.GetMethod(methodName, BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Static)
        If m Is Nothing Then Throw New ArgumentException("shared method not found: " & typeName & "." & methodName)

        Dim result As Object = Nothing
        Dim failure As Exception = Nothing
        PendingCall = Function()
                          Try
                              result = m.Invoke(Nothing, args)
                          Catch ex As TargetInvocationException
                              failure = ex.InnerException
                          End Try
                          Return Nothing
                      End Function
        Dim r As HostResponse
        Try
            r = Process(request)
            If failure IsNot Nothing Then Throw New InvalidOperationException(typeName & "." & methodName & " failed in the host: " & failure.ToString())
            If r.Status <> 200 Then Throw New InvalidOperationException("invoke request answered " & r.Status & ": " & r.Text)
        Finally
            PendingCall = Nothing
        End Try
        Return New Object() {result, r}
    End Function
End Class

''' <summary>The handler behind Host.InvokePath (the harness writes its one-line .ashx into the site).</summary>
Public Class HostInvokeHandler
    Implements IHttpHandler, SessionState.IRequiresSessionState

    Public Sub ProcessRequest(context As HttpContext) Implements IHttpHandler.ProcessRequest
        Dim c = Host.PendingCall
        If c Is Nothing Then
            context.Response.StatusCode = 404
            Return
        End If
        c()
        context.Response.ContentType = "text/plain"
        context.Response.Write("ok")
    End Sub

    Public ReadOnly Property IsReusable As Boolean Implements IHttpHandler.IsReusable
        Get
            Return False
        End Get
    End Property
End Class

''' <summary>
''' Mono's own SimpleWorkerRequest cannot address pages in sub-folders: this one answers the paths itself, feeds the
''' request headers and body, and collects status, headers and body of the response.
''' </summary>
Friend Class HostWorkerRequest
    Inherits SimpleWorkerRequest

    Private ReadOnly _req As HostRequest
    Private ReadOnly _body As New MemoryStream()
    Friend ReadOnly Response As New HostResponse With {.Status = 200}
    Friend ReadOnly Done As New ManualResetEvent(False)

    Public Sub New(request As HostRequest)
        MyBase.New(request.Path.TrimStart("/"c), request.Query, TextWriter.Null)
        _req = request
    End Sub

    Public Overrides Function GetUriPath() As String
        Return _req.Path
    End Function

    Public Overrides Function GetFilePath() As String
        Return _req.Path
    End Function

    Public Overrides Function GetPathInfo() As String
        Return ""
    End Function

    Public Overrides Function GetFilePathTranslated() As String
        Return Path.Combine(HttpRuntime.AppDomainAppPath, _req.Path.TrimStart("/"c).Replace("/"c, Path.DirectorySeparatorChar))
    End Function

    Public Overrides Function GetQueryString() As String
        Return _req.Query
    End Function

    Public Overrides Function GetRawUrl() As String
        Return If(_req.Query = "", _req.Path, _req.Path & "?" & _req.Query)
    End Function

    Public Overrides Function GetHttpVerbName() As String
        Return _req.Verb
    End Function

    Public Overrides Function GetServerName() As String
        Return "127.0.0.1"
    End Function

    Public Overrides Function GetLocalPort() As Integer
        Return 80
    End Function

    Private Function RequestHeader(name As String) As String
        Dim h = _req.Headers.Find(Function(x) String.Equals(x(0), name, StringComparison.OrdinalIgnoreCase))
        Return If(h Is Nothing, Nothing, h(1))
    End Function

    Public Overrides Function GetKnownRequestHeader(index As Integer) As String
        Select Case index
            Case HeaderContentLength
                Return If(_req.Body.Length > 0, _req.Body.Length.ToString(), RequestHeader("Content-Length"))
            Case HeaderHost
                Return If(RequestHeader("Host"), "127.0.0.1")
            Case Else
                Return RequestHeader(GetKnownRequestHeaderName(index))
        End Select
    End Function

    Public Overrides Function GetUnknownRequestHeader(name As String) As String
        Return RequestHeader(name)
    End Function

    Public Overrides Function GetUnknownRequestHeaders() As String()()
        Return _req.Headers.Where(Function(h) GetKnownRequestHeaderIndex(h(0)) < 0).Select(Function(h) New String() {h(0), h(1)}).ToArray()
    End Function

    Public Overrides Function GetPreloadedEntityBody() As Byte()
        Return _req.Body
    End Function

    Public Overrides Function IsEntireEntityBodyIsPreloaded() As Boolean
        Return True
    End Function

    Public Overrides Function GetTotalEntityBodyLength() As Integer
        Return _req.Body.Length
    End Function

    Public Overrides Function ReadEntityBody(buffer As Byte(), size As Integer) As Integer
        Return 0
    End Function

    Public Overrides Sub SendStatus(statusCode As Integer, statusDescription As String)
        Response.Status = statusCode
    End Sub

    Public Overrides Sub SendKnownResponseHeader(index As Integer, value As String)
        Response.Headers.Add(New String() {GetKnownResponseHeaderName(index), value})
    End Sub

    Public Overrides Sub SendUnknownResponseHeader(name As String, value As String)
        Response.Headers.Add(New String() {name, value})
    End Sub

    Public Overrides Sub SendResponseFromMemory(data As Byte(), length As Integer)
        _body.Write(data, 0, length)
    End Sub

    Public Overrides Sub SendResponseFromFile(filename As String, offset As Long, length As Long)
        Using f = File.OpenRead(filename)
            f.Seek(offset, SeekOrigin.Begin)
            Dim buf(CInt(If(length < 0, f.Length - offset, length)) - 1) As Byte
            Dim n = f.Read(buf, 0, buf.Length)
            _body.Write(buf, 0, n)
        End Using
    End Sub

    Public Overrides Sub SendResponseFromFile(handle As IntPtr, offset As Long, length As Long)
        Throw New NotSupportedException()
    End Sub

    Public Overrides Sub FlushResponse(finalFlush As Boolean)
    End Sub

    Public Overrides Sub EndOfRequest()
        Response.Body = _body.ToArray()
        Done.Set()
    End Sub
End Class
