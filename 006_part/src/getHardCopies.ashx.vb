Imports System.Data
Imports System.Data.SqlClient

Imports HelpersObnorelPublic.SQL2
Imports Structures

Imports AutoprovLibs.v2
Imports AutoprovLibs.v2.Web
Imports HelpersObnorelPublic
Imports HelpersAutoprov
Imports HelpersAutoprov.Web

''' <summary>
''' Answers with a JSON list of the stored hard-copy calculation records for one customer and
''' scheme, writing nothing at all when any access check fails.
''' </summary>
Public Class licenseCalcHardCopies
    Implements System.Web.IHttpHandler, System.Web.SessionState.IRequiresSessionState

    Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
        Dim sessionVariables As SessionVars = System.Web.HttpContext.Current.Session("SessionVariables")
        ' A missing session or an agent with an empty GUID ends the request here, with an empty
        ' response.
        If (sessionVariables Is Nothing OrElse sessionVariables.agent.GUID = "") Then
            Exit Sub
        End If

        Dim CurrentLicense As HelpersAutoprov.XLicense.Lic = HttpContext.Current.Application("AppVarName_License")

        If (CurrentLicense Is Nothing) Then
            Exit Sub
        End If

        ' The check uses the licensed customer GUID and the agent type, so passing it depends on
        ' both the license and the agent, not just on having a session.
        If (Not HelpersAutoprov.Common.IsMelvaRexSuperAdmin(CurrentLicense.customerGUID, sessionVariables.agent.AgentType)) Then
            Exit Sub
        End If

        Dim req As HttpRequest = HttpContext.Current.Request()

        Dim CustomerGUID As String = req.QueryString("cid")
        Dim SchemeGUID As String = req.QueryString("sid")

        Dim tableName As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.ninja_keys_request_license_calculation_hardcopy)

        ' Single quotes in the query values are doubled so they stay inside the SQL string
        ' literals, e.g. a value a'b becomes a''b.
        Dim sqlWhere As String = String.Format("CustomerGUID='{0}' AND SchemeGUID='{1}'", Replace(CustomerGUID, "'", "''"), Replace(SchemeGUID, "'", "''"))
        ' Only the PDF's length is read, not its content, so the list reports each record's size;
        ' the calculation month is split into separate year and month numbers.
        Dim sqlFields As String = "GUID, YEAR(CalculationMonth) AS Year, Month(CalculationMonth) AS Month, LENGTH(PDF) AS DataLength"
        Dim dt As DataTable

        dt = SELECT_FROM_TABLE(tableName, sqlFields, "", Nothing, sqlWhere, 0)

        Dim o As IList(Of AutoprovLibs.v2.Structures.DB.ninja_keys_request_license_calculation_hardcopy)
        o = HelpersObnorelPublic.Data.DataTableToList(Of AutoprovLibs.v2.Structures.DB.ninja_keys_request_license_calculation_hardcopy)(dt)

        ResponseJSonObject(o)
    End Sub

    ReadOnly Property IsReusable() As Boolean Implements IHttpHandler.IsReusable
        Get
            ' False makes the runtime create a new handler instance for each request.
            Return False
        End Get
    End Property

End Class
