' Returns poll statistics as JSON for the sid, period and interval query values, but only when the
' session holds SessionVars with a non-empty agent GUID.
Imports System.Web
Imports System.Web.Services
Imports System.Web.SessionState
Imports AutoprovLibs.v2.Structures.DB
Imports Logging

Public Class polling
    Implements System.Web.IHttpHandler, IRequiresSessionState

    Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest

        Dim sv As SessionVars = Nothing

        ' A missing or wrongly typed session entry leaves sv as Nothing, so the request below ends
        ' with nothing written.
        Try
            sv = CType(context.Session("SessionVariables"), SessionVars)
        Catch
        End Try

        If sv Is Nothing OrElse sv.agent.GUID = "" Then
            Exit Sub
        End If

        Dim sessionid As String = context.Request.QueryString("sid")

        Dim period As Integer = 1

        Dim interval As Integer = 300

        ' A failed TryParse sets period to 0, so the default of 1 is put back here; interval falls
        ' back to 300 in the same way.
        If Integer.TryParse(context.Request.QueryString("period"), period) = False Then
            period = 1
        End If

        If Integer.TryParse(context.Request.QueryString("interval"), interval) = False Then
            interval = 300
        End If

        Dim lstPoll As List(Of poll_counter) = Queries2.Stats.Polling.GetPollStats(sessionid, period, interval)

        HelpersObnorelPublic.json.ResponseJSonObject(lstPoll)

    End Sub

    ReadOnly Property IsReusable() As Boolean Implements IHttpHandler.IsReusable
        Get
            Return False
        End Get
    End Property

End Class
