' Serves a stored calculation PDF as a download. A request needs a session with an agent GUID, and
' the application license must pass the check in HelpersAutoprov.Common. The PDF bytes are read
' from the session-files table by the guid query value. The file name is built from the remaining
' query values.
Imports System.Web
Imports System.Web.Services
Imports System.Web.SessionState
Imports HelpersAutoprov.XLicense
Imports HelpersObnorelPublic

Public Class licenseCalcDownloadPDF
    Implements System.Web.IHttpHandler
    Implements IRequiresSessionState

    Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
        Dim sv As SessionVars = HttpContext.Current.Session("SessionVariables")
        ' Each early exit returns without writing a body, so the client gets an empty response.
        If sv Is Nothing OrElse sv.agent.GUID = "" Then
            Exit Sub
        End If

        Dim licInfo As Lic = HttpContext.Current.Application("AppVarName_License")
        If licInfo Is Nothing Then Exit Sub
        If Not HelpersAutoprov.Common.IsGlobalIpTelSuperAdmin(licInfo.customerGUID, sv.agent.AgentType) Then Exit Sub

        Dim request As HttpRequest = HttpContext.Current.Request

        Dim guid As String = request.QueryString("guid")
        Dim table_lptSessionFiles As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.lptSessionFiles)
        ' Doubling single quotes keeps the guid inside the SQL string literal, and a missing guid
        ' is searched as an empty string.
        Dim bytes() As Byte = SQL2.SELECT_SCALAR_FROM_TABLE(table_lptSessionFiles, "PDF", String.Format("GUID='{0}'", If(guid, "").Replace("'", "''")), GetType(Byte))

        Dim y As String = request.QueryString("y")
        Dim m As String = request.QueryString("m")
        Dim cus As String = request.QueryString("cus")
        Dim sch As String = request.QueryString("sch")
        ' Missing query values format as empty, so a request with only y=5 yields
        ' calculation_5___.pdf.
        Dim outputFileName As String = Me.RemoveInvalidFileNameChars(String.Format("calculation_{0}_{1}_{2}_{3}.pdf", y, m, cus, sch))

        HTTP.ResponseBYTE(bytes, outputFileName, HTTP.ResponseType.application_pdf, Nothing, False, True)
    End Sub

    Private Function RemoveInvalidFileNameChars(fileName As String) As String

        Dim invalid As Char() = System.IO.Path.GetInvalidFileNameChars()
        For Each c As Char In invalid
            fileName = fileName.Replace(c, "*")
        Next
        Return fileName
    End Function

    ' ================================================================================================================= ' METHOD: IsReusable
    '
    Public ReadOnly Property IsReusable() As Boolean Implements IHttpHandler.IsReusable
        Get
            ' False makes ASP.NET create a new handler instance for each request.
            IsReusable = False
        End Get
    End Property

End Class
