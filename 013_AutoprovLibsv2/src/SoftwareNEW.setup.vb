' The application's helper library (HelpersAutoprov): the setup template a build of a scheme's softphone uses.
Imports System.Configuration

Namespace Global.HelpersAutoprov

    Partial Public Class SoftwareNEW

        ''' <summary>
        ''' The template a build uses, from the Templates folder of the app-data folder: the file named by customTemplate or else by
        ''' alternativeSetup when it exists there; otherwise the brand's templates (&lt;brandName&gt;*.exe), the one whose
        ''' "Version/Build" (product version / file version) is setupTemplate, or the highest version when setupTemplate is empty.
        ''' </summary>
        Public Shared Function GetVersionInfo(brandName As String, setupTemplate As String, alternativeSetup As String, customTemplate As String) As AutoprovLibs.v2.Structures.SoftwareTemplateFileInfo
            Dim folder As String = ConfigurationManager.AppSettings("APP_DATA_FOLDER") & "Templates\"
            Dim info As New AutoprovLibs.v2.Structures.SoftwareTemplateFileInfo
            Dim files As New List(Of String)
            For Each name As String In {customTemplate, alternativeSetup}
                If name > "" AndAlso IO.File.Exists(folder & name) Then files.Add(folder & name) : setupTemplate = "" : Exit For
            Next
            If files.Count = 0 AndAlso brandName > "" AndAlso IO.Directory.Exists(folder) Then files.AddRange(IO.Directory.GetFiles(folder, brandName & "*.exe"))

            Dim wanted() As String = Split(If(setupTemplate, ""), "/")
            For Each file As String In files
                Dim fvi As FileVersionInfo = FileVersionInfo.GetVersionInfo(file)
                Dim version As String = Trim(fvi.ProductVersion), build As String = Trim(fvi.FileVersion)
                If setupTemplate > "" AndAlso (version <> Trim(wanted(0)) OrElse (wanted.Length > 1 AndAlso build <> Trim(wanted(1)))) Then Continue For
                Dim versionInt As Integer = SoftwareVersionToInteger(version)
                If info.TemplatePath = "" OrElse versionInt > info.SoftwareVersionInt OrElse (versionInt = info.SoftwareVersionInt AndAlso Val(build) > Val(info.Build)) Then
                    info = New AutoprovLibs.v2.Structures.SoftwareTemplateFileInfo With {.TemplatePath = file, .Build = build, .SoftwareVersionInt = versionInt,
                                                      .MSIEnabled = versionInt >= SoftwareVersionToInteger("8.5.0")}
                End If
            Next
            Return info
        End Function

    End Class

End Namespace
