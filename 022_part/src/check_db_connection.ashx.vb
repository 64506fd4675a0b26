Option Explicit On
Option Infer On
Option Strict On

Imports HelpersObnorelPublic

Public Class check_db_connection : Implements System.Web.IHttpHandler

	Public Sub ProcessRequest(ByVal context As System.Web.HttpContext) Implements System.Web.IHttpHandler.ProcessRequest
		' The "data" query-string value is expected to hold a JSON DbConnection request, which is
		' deserialized on the next lines.
		Dim handlerData As String = context.Request.QueryString("data")
		Dim jss As New System.Web.Script.Serialization.JavaScriptSerializer
		Dim request As AutoprovLibs.v2.Structures.HandlerRequest.DbConnection = jss.Deserialize(Of AutoprovLibs.v2.Structures.HandlerRequest.DbConnection)(handlerData)
		Dim response As AutoprovLibs.v2.Structures.HandlerResponse.DbConnection = New AutoprovLibs.v2.Structures.HandlerResponse.DbConnection

		Select Case request.ConnectionType
			Case SQL2.dbTypes.MYSQL
				Dim ConnectionString As String = HelpersObnorelPublic.SQL2.BuildConnectionString_MYSQL(request.Host, request.Port, request.Database, request.User, request.Password, request.Timeout, False, True)
				Dim conn As Devart.Data.Universal.UniConnection = New Devart.Data.Universal.UniConnection(ConnectionString)
				Try
					conn.Open()
					' CouldOpenConnection is set true only when the state reads Open right after
					' Open; if Open throws, it keeps its initial value.
					response.CouldOpenConnection = conn.State = System.Data.ConnectionState.Open
					conn.Close()
				Catch ex As Devart.Data.Universal.UniException
					' Only UniException is caught here, and its message goes into the response's
					' error list; any other exception type leaves the handler.
					response.Errors.Add(New AutoprovLibs.v2.Structures.HandlerResponse.DbConnection.Error(AutoprovLibs.v2.Structures.HandlerResponse.DbConnection.ErrorType.Cannot_open_database_connection, ex.Message))
				End Try
			' No connection is attempted for these types, so the response is written with its
			' initial values.
			Case SQL2.dbTypes.SQLEXPRESS
			Case SQL2.dbTypes.MSSQL
			Case SQL2.dbTypes.DB2
		End Select
		' The response is serialized as JSON for every connection type, whether or not errors were
		' added.
		context.Response.Write(jss.Serialize(response))

	End Sub

	''' <summary>
	''' Returning False makes ASP.NET create a new handler instance for each request.
	''' </summary>
	ReadOnly Property IsReusable() As Boolean Implements System.Web.IHttpHandler.IsReusable
		Get
			Return False
		End Get
	End Property

End Class
