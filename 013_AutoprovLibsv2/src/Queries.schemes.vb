''' <summary>The scheme queries the schemes, params and poll pages name under AutoprovLibs.v2.Queries.</summary>
Partial Public Class Queries

    Public Class Scheme
        ''' <summary>
        ''' The scheme with the given GUID, or a new, empty one (GUID "") when there is none or it is left out by
        ''' onlyActive/onlyNotDeleted. Its alternative setup template is the "\CompilerValue\AlternativeSetup" param
        ''' of its AlternativeSetup params.
        ''' </summary>
        Public Shared Function GetScheme(ByVal schemeGUID As String, ByVal onlyActive As Boolean, ByVal onlyNotDeleted As Boolean) As Structures.DB.Scheme
            Dim dt As DataTable = Nothing
            Dim row As DataRow = HelpersObnorelPublic.SQL2.SELECT_ROW_FROM_TABLE(HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.Schemes), If(schemeGUID, ""), "GUID")
            If row IsNot Nothing AndAlso Not (onlyActive AndAlso CInt(row("active")) = 0) AndAlso Not (onlyNotDeleted AndAlso CInt(row("Deleted")) <> 0) Then
                dt = row.Table
            End If
            Dim scheme As Structures.DB.Scheme = If(HelpersObnorelPublic.Data.DataTableToList(Of Structures.DB.Scheme)(dt).FirstOrDefault, New Structures.DB.Scheme)
            If scheme.GUID > "" Then
                scheme.AlternativeSetupTemplate = libParams.GetParamValue(New libParams(Queries2.Params.getParams(scheme.GUID, AutoprovConsts.ParamsTypes.AlternativeSetup)).AprParams, "\CompilerValue\AlternativeSetup")
                scheme.HasAlternativeSetupTemplate = scheme.AlternativeSetupTemplate > ""
            End If
            Return scheme
        End Function
    End Class

    ''' <summary>The scheme list of Queries2.SchemesV2, under this name too.</summary>
    Public Class SchemesV2
        Inherits Queries2.SchemesV2
    End Class

    Public Class PollReload
        ''' <summary>
        ''' Asks the phones of a scheme, or of one of its groups or accounts, to reload their poll: sends the poll
        ''' keeper of the autoprovisioning service (the licence's autoprovURL) "PollReload;scheme;group;account;pollTimer"
        ''' (the phones take it within one poll period). True when the service answered "OK".
        ''' </summary>
        Public Shared Function SetReloadPoll(ByVal schemeGUID As String, ByVal groupGUID As String, ByVal accountGUID As String, ByVal pollTimer As Integer) As Boolean
            If HttpContext.Current Is Nothing Then Return False
            Dim lic As HelpersAutoprov.XLicense.Lic = TryCast(HttpContext.Current.Application("AppVarName_License"), HelpersAutoprov.XLicense.Lic)
            If lic Is Nothing OrElse String.IsNullOrEmpty(lic.autoprovURL) OrElse String.IsNullOrEmpty(schemeGUID) Then Return False
            Dim arg As String = String.Join(";", {"PollReload", schemeGUID, If(groupGUID, ""), If(accountGUID, ""), CStr(pollTimer)})
            Dim status As Net.HttpStatusCode = 0
            Dim answer As String = HelpersObnorelPublic.HTTP.ReadFromURL(status, HelpersAutoprov.Services.BuildServiceURL(lic.autoprovURL, AutoprovSharedLibs.Enums.Services.ServiceType.PollKeeper, arg, "", ""), 3)
            Return status = Net.HttpStatusCode.OK AndAlso If(answer, "").Trim = "OK"
        End Function
    End Class

End Class
