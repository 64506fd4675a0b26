Imports System.Web

Namespace Global.HelpersAutoprov

    ''' <summary>The editor's application-wide values in Application state.</summary>
    Public Module Application

        ''' <summary>Sets the named application value when it is missing, or always when reload is set.</summary>
        Public Sub SetApplicationGlobalVariable(ByVal name As String, ByVal reload As Boolean)
            Dim app As HttpApplicationState = HttpContext.Current.Application
            If app(name) IsNot Nothing AndAlso Not reload Then Return
            Select Case name
                Case "Application_BaseURL"
                    Dim req As HttpRequest = HttpContext.Current.Request
                    app(name) = req.Url.GetLeftPart(UriPartial.Authority) & req.ApplicationPath.TrimEnd("/"c) & "/"
                Case "Application_NinjaToolsHelper"
                    app(name) = New HelpersNinjaTools
                Case "AppVarName_License"
                    app(name) = New XLicense.Lic(True, True, "")
                Case "AppAllowCloseDbConnection"
                    app(name) = True
                Case "Application_Context"
                    app(name) = HttpRuntime.AppDomainAppVirtualPath
            End Select
        End Sub

        ''' <summary>Loads the stored database connections into Application("AppDbConnections") (and the data layer's own list).</summary>
        Public Sub SetDbConnectionsII(ByVal reload As Boolean)
            Dim app As HttpApplicationState = HttpContext.Current.Application
            If app("AppDbConnections") IsNot Nothing AndAlso Not reload Then Return
            Dim list As List(Of HelpersObnorelPublic.SQL2.DB_Connection) = AutoprovLibs.v2.Config.GenericConverters.ConvertDbConnections(reload)
            app("AppDbConnections") = list
            HelpersObnorelPublic.SQL2.Connections = list
        End Sub

        Public Class Service
            ''' <summary>The editor runs as the web GUI of the autoprovisioning system.</summary>
            Public Shared Function GetServiceType() As AutoprovSharedLibs.Enums.Services.ServiceType
                Return AutoprovSharedLibs.Enums.Services.ServiceType.WebGUI
            End Function
        End Class

    End Module

End Namespace
