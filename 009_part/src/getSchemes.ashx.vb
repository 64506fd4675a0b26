Imports HelpersObnorelPublic.json
Imports System.Web.SessionState
Imports System.Web
Imports HelpersAutoprov.XLicense
Imports AutoprovLibs.v2.Structures.DB
Imports System.IO

''' <summary>
''' HTTP handler that writes a JSON list of schemes for the current agent. IRequiresSessionState
''' gives it access to the session that holds the SessionVars.
''' </summary>
Public Class getSchemes
    Implements System.Web.IHttpHandler, IRequiresSessionState

    Private Sub SetResponse(retObj As Object)
        ResponseJSonObject(retObj)
    End Sub

    Public Sub ProcessRequest(context As HttpContext) Implements System.Web.IHttpHandler.ProcessRequest
        Dim schemes As New List(Of AutoprovLibs.v2.Structures.DB.Scheme)

        Dim sv As SessionVars = HttpContext.Current.Session("SessionVariables")
        Dim lic As Lic = HttpContext.Current.Application("AppVarName_License")

        ' A missing session, a missing license or a lacking viewer_schemeSelector right each
        ' return an empty list, not an error. Callers therefore see the same result as when no
        ' schemes match.
        If sv Is Nothing Then SetResponse(schemes) : Exit Sub
        If lic Is Nothing Then SetResponse(schemes) : Exit Sub

        If Not HelpersObnorelPublic.PageRights.HasRight(sv.agent, Structures.PageRight.viewer_schemeSelector) Then
            SetResponse(schemes) : Exit Sub
        End If

        ' True for Administrator and for every agent type with a lower enum value. Other agents
        ' are limited to the schemes passed in sv.agent.Schemes.
        Dim all As Boolean = (sv.agent.AgentType <= Agent.enumAgentType.Administrator)
        Dim softwareFolderPath As String = Path.Combine({sv.sys_softwareFolderPath})

        ' If alpha_index is absent, QueryString returns Nothing, and that value is passed on
        ' unchanged.
        Dim alphaIndex As String = HttpContext.Current.Request.QueryString("alpha_index")
        schemes = AutoprovLibs.v2.Queries.SchemesV2.getSchemes(all, sv.agent.Schemes, "", sv.Brands, False, alphaIndex, lic.pollTimer, lic.Brands, softwareFolderPath)
        SetResponse(schemes)

    End Sub

    Public ReadOnly Property IsReusable As Boolean Implements System.Web.IHttpHandler.IsReusable
        Get
            ' With False, ASP.NET does not reuse an instance across requests.
            Return False
        End Get
    End Property

End Class
