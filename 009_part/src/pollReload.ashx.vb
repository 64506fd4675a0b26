Imports HelpersObnorelPublic.json
Imports System.Web

''' <summary>
''' Handler that requests a poll reload for a scheme, group or account and returns a PollReload
''' object as JSON.
''' </summary>
Public Class pollReload
    Implements System.Web.IHttpHandler, System.Web.SessionState.IRequiresSessionState

    Private Sub SetResponse(retObj As Object)
        ResponseJSonObject(retObj)
    End Sub

    Public Sub ProcessRequest(context As HttpContext) Implements System.Web.IHttpHandler.ProcessRequest
        Dim response As New Structures.HandlerResponse.PollReload
        Dim sv As SessionVars = HttpContext.Current.Session("SessionVariables")

        ' An expired session and a missing poll_reload right are each added to response.Errors.
        ' Either one ends the request before any query runs.
        If sv Is Nothing Then response.Errors.Add(New Structures.HandlerResponse.PollReload.Error(Structures.HandlerResponse.PollReload.ErrorType.Session_expired, "")) : SetResponse(response) : Exit Sub
        If Not HelpersObnorelPublic.PageRights.HasRight(sv.agent, Structures.PageRight.poll_reload) Then response.Errors.Add(New Structures.HandlerResponse.PollReload.Error(Structures.HandlerResponse.PollReload.ErrorType.Not_enough_rights_to_proceed, "")) : SetResponse(response) : Exit Sub

        ' The three GUIDs are read from the query string as they are. Any of them is Nothing when
        ' its parameter is absent.
        Dim schemeGUID As String = context.Request.QueryString("schemeGUID")
        Dim groupGUID As String = context.Request.QueryString("groupGUID")
        Dim accountGUID As String = context.Request.QueryString("accountGUID")

        ' The scheme is loaded only to supply its pollTimer to SetReloadPoll.
        Dim scheme As AutoprovLibs.v2.Structures.DB.Scheme = AutoprovLibs.v2.Queries.Scheme.GetScheme(schemeGUID, False, False)
        ' Done takes SetReloadPoll's result, and Errors stays empty on this path.
        response.Done = AutoprovLibs.v2.Queries.PollReload.SetReloadPoll(schemeGUID, groupGUID, accountGUID, scheme.pollTimer)

        SetResponse(response)

    End Sub

    Public ReadOnly Property IsReusable As Boolean Implements System.Web.IHttpHandler.IsReusable
        Get
            ' False means each request gets a fresh handler instance.
            Return False
        End Get
    End Property

End Class
