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

        Public Class v2
            ''' <summary>Asks the autoprovisioning service at the licence's autoprovURL to reload its data of the given kind
            ''' (HelpersAutoprov.Services.BuildServiceURL); True when it answered "OK".</summary>
            Public Shared Function ReloadAutoprovAppicationData(serviceType As AutoprovSharedLibs.Enums.Services.ServiceType) As Boolean
                If HttpContext.Current Is Nothing Then Return False
                Dim lic As XLicense.Lic = TryCast(HttpContext.Current.Application("AppVarName_License"), XLicense.Lic)
                If lic Is Nothing OrElse String.IsNullOrEmpty(lic.autoprovURL) Then Return False
                Dim status As Net.HttpStatusCode = 0
                Dim answer As String = HelpersObnorelPublic.HTTP.ReadFromURL(status, Services.BuildServiceURL(lic.autoprovURL, serviceType, "", "", ""), 3)
                Return status = Net.HttpStatusCode.OK AndAlso answer.Trim = "OK"
            End Function
        End Class

        Public Class Service
            ''' <summary>The editor runs as the web GUI of the autoprovisioning system.</summary>
            Public Shared Function GetServiceType() As AutoprovSharedLibs.Enums.Services.ServiceType
                Return AutoprovSharedLibs.Enums.Services.ServiceType.WebGUI
            End Function
        End Class

    End Module

End Namespace
