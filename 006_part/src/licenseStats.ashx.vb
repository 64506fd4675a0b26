Imports System.Data.SqlClient

Imports HelpersObnorelPublic.SQL2
Imports AutoprovLibs.v2.Structures

Imports AutoprovLibs.v2
Imports AutoprovLibs.v2.Web
Imports HelpersObnorelPublic
Imports HelpersAutoprov
Imports HelpersAutoprov.Web

Public Class licenseStats
    Implements System.Web.IHttpHandler, System.Web.SessionState.IRequiresSessionState

    Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
        Dim sessionVariables As SessionVars = Nothing
        ' A failing session lookup is swallowed, so it leaves sessionVariables as Nothing and the
        ' request ends silently below.
        Try
            sessionVariables = context.Session("SessionVariables")
        Catch
        End Try

        If (sessionVariables Is Nothing OrElse sessionVariables.agent.GUID = "") Then
            Exit Sub
        End If

        ' The schemes parameter is a semicolon-separated list, e.g. "a;b" gives two entries, and a
        ' trailing semicolon adds an empty entry.
        Dim schemes() As String = Split(context.Request.QueryString("schemes"), ";")
        Dim dtStart As Date = Converts.Date.StringToDate(context.Request.QueryString("date_start"))
        Dim dtEnd As Date = Converts.Date.StringToDate(context.Request.QueryString("date_end"))

        ' Correct the end date, so that both the start and end dates are included in the query, as period, i.e. the time includes the whole day.
        dtEnd = dtEnd.AddDays(1).AddSeconds(-1)

        ' The array is copied into an ArrayList because GetLicenseStats takes that type.
        Dim arSchemes As ArrayList = New ArrayList()
        For Each s As String In schemes
            arSchemes.Add(s)
        Next

        Dim res As List(Of HandlerResponse.LicenseStats) = Queries2.Licensing.Stats.GetLicenseStats(arSchemes, dtStart, dtEnd)

        ' Dates in the result are serialized as day.month.year.
        ResponseJSonObject(res, "dd.MM.yyyy")
    End Sub

    ReadOnly Property IsReusable() As Boolean Implements IHttpHandler.IsReusable
        Get
            Return False
        End Get
    End Property

End Class
