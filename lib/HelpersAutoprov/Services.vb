' The application's helper library (HelpersAutoprov): the URLs of the autoprovisioning service's commands.
' A namespace with a module (not a class), so that files importing both HelpersAutoprov and
' AutoprovSharedLibs.Enums still reach Services.ServiceType.
Namespace HelpersAutoprov.Services

    Public Module ServiceURLs

        ''' <summary>
        ''' The URL of a command of the autoprovisioning service at <paramref name="baseUrl"/> (a licence's
        ''' autoprovURL): <c>&lt;baseUrl&gt;svc.aspx?cmd=&lt;ServiceType name&gt;</c>, followed by
        ''' <c>&amp;arg=</c>, <c>&amp;server=</c> (the calling server's GUID) and <c>&amp;scheme=</c> (a coded
        ''' scheme) for each of those that is not empty.
        ''' </summary>
        Public Function BuildServiceURL(baseUrl As String, serviceType As AutoprovSharedLibs.Enums.Services.ServiceType,
                                        arg As String, serverGUID As String, scheme As String) As String
            Dim sb As New Text.StringBuilder(If(baseUrl, ""))
            If sb.Length > 0 AndAlso sb(sb.Length - 1) <> "/"c Then sb.Append("/"c)
            sb.Append("svc.aspx?cmd=").Append(serviceType.ToString)
            If Not String.IsNullOrEmpty(arg) Then sb.Append("&arg=").Append(Uri.EscapeDataString(arg))
            If Not String.IsNullOrEmpty(serverGUID) Then sb.Append("&server=").Append(Uri.EscapeDataString(serverGUID))
            If Not String.IsNullOrEmpty(scheme) Then sb.Append("&scheme=").Append(Uri.EscapeDataString(scheme))
            Return sb.ToString
        End Function

    End Module

End Namespace
