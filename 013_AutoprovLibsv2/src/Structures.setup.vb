' The setup template a softphone build uses (AutoprovLibs.v2.Setup.BuildSoftwarePackage), as
' HelpersAutoprov.SoftwareNEW.GetVersionInfo finds it in the app-data Templates folder.
Partial Public Class Structures

  Public Class SoftwareTemplateFileInfo
    Public TemplatePath As String = ""
    Public Build As String = ""
    Public SoftwareVersionInt As Integer
    ''' <summary>Templates from 8.5.0 on can be packed as MSI.</summary>
    Public MSIEnabled As Boolean
  End Class

End Class
