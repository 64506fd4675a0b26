' The editor's own web-site helpers (Helpers): the scheme's code in the setup permalinks (setup.aspx).
Namespace Helpers

    Partial Public Class BrandSetupInfo
        ''' <summary>The scheme as the autoprovisioning service's setup permalink names it: its GUID and the setup's extension.</summary>
        Public Function getCodedScheme(schemeGUID As String, extension As String) As String
            Return schemeGUID & extension
        End Function
    End Class

End Namespace
