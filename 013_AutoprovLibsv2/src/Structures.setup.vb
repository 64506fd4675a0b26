' The setup template a softphone build uses (AutoprovLibs.v2.Setup.BuildSoftwarePackage), as
' HelpersAutoprov.SoftwareNEW.GetVersionInfo finds it in the app-data Templates folder.
Partial Public Class Structures

  Public Class SoftwareTemplateFileInfo
    Public TemplatePath As String = ""
    Public Version As String = ""
    Public Build As String = ""
    Public SoftwareVersionInt As Integer
    Public MSIEnabled As Boolean

    Public Shared Widening Operator CType(info As HelpersAutoprov.SoftwareNEW.TemplateFileInfo) As SoftwareTemplateFileInfo
      Return New SoftwareTemplateFileInfo With {.TemplatePath = info.TemplatePath, .Version = info.Version, .Build = info.Build,
                                                .SoftwareVersionInt = info.SoftwareVersionInt, .MSIEnabled = info.MSIEnabled}
    End Operator
  End Class

End Class
