' The editor's own web-site helpers (Helpers): the version of the setup last built for a scheme, read from the
' software folder (Setups\<scheme GUID>\, where the setup builder puts a scheme's .exe/.msi).
Imports System.Web

Namespace Helpers

    Public Module BrandSetupsModule
        ''' <summary>The setup information of the current request (Helpers.BrandSetups.…): set the texts, call
        ''' getBuildVersionNumber, then read BuildInfo and BuildDate.</summary>
        Public ReadOnly Property BrandSetups As BrandSetupInfo
            Get
                If HttpContext.Current Is Nothing Then Return New BrandSetupInfo
                Dim info As BrandSetupInfo = TryCast(HttpContext.Current.Items("Helpers.BrandSetups"), BrandSetupInfo)
                If info Is Nothing Then
                    info = New BrandSetupInfo
                    HttpContext.Current.Items("Helpers.BrandSetups") = info
                End If
                Return info
            End Get
        End Property
    End Module

    Partial Public Class BrandSetupInfo
        ''' <summary>BuildInfo when no setup was built for the scheme.</summary>
        Public NoVersionInfoText As String = ""
        ''' <summary>BuildInfo's format: {0} the product version, {1} the build (file version), {2} the date built.</summary>
        Public VersionInfoFormat As String = "{0}/{1}"
        Public BuildInfo As String = ""
        ''' <summary>When the setup was built; 1899-12-31 when none was.</summary>
        Public BuildDate As Date = New Date(1899, 12, 31)

        ''' <summary>
        ''' Reads the newest .exe/.msi of &lt;softwareFolderPath&gt;Setups\&lt;schemeGUID&gt;\ into BuildInfo and BuildDate.
        ''' dateApart (the caller shows BuildDate in a column of its own) leaves the result as it is: the format
        ''' decides what BuildInfo shows.
        ''' </summary>
        Public Sub getBuildVersionNumber(softwareFolderPath As String, schemeGUID As String, dateApart As Boolean)
            BuildInfo = NoVersionInfoText
            BuildDate = New Date(1899, 12, 31)
            Dim folder As String = IO.Path.Combine(If(softwareFolderPath, ""), "Setups", If(schemeGUID, ""))
            If String.IsNullOrEmpty(schemeGUID) OrElse Not IO.Directory.Exists(folder) Then Exit Sub
            Dim setup As IO.FileInfo = New IO.DirectoryInfo(folder).GetFiles().
                Where(Function(f) f.Extension.Equals(".exe", StringComparison.OrdinalIgnoreCase) OrElse f.Extension.Equals(".msi", StringComparison.OrdinalIgnoreCase)).
                OrderByDescending(Function(f) f.LastWriteTime).FirstOrDefault
            If setup Is Nothing Then Exit Sub
            Dim version As FileVersionInfo = FileVersionInfo.GetVersionInfo(setup.FullName)
            BuildDate = setup.LastWriteTime
            BuildInfo = String.Format(VersionInfoFormat, version.ProductVersion, version.FileVersion, HelpersObnorelPublic.Common.FormatDate(BuildDate, True))
        End Sub
    End Class

End Namespace
