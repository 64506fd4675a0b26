' Builds a scheme's softphone setup: the brand's setup template of the app-data Templates folder (Structures.SoftwareTemplateFileInfo)
' with the setup's params (APR, HelpersAutoprov.Software.GenerateAPR) appended after it, followed by the APR's length (4 bytes,
' little-endian) and the marker "APR!", which is where the setup reads its params from on its first start.
' Stand-ins for the vendor's own tools, which are not to be had here: SignSoftware (code signing) signs nothing and leaves
' the file unsigned; Windows Installer packages (BrandMSI) are not authored here, BuildSoftwarePackage refuses them.
Imports System.IO
Imports System.IO.Compression

Partial Public Class Setup

    Public Enum SoftwarePackageType
        Brand32 = 0
        BrandMSI = 1
        CreateSoftwareSetup9 = 2
    End Enum

    Public Enum OutputType
        ''' <summary>A zip holding the setup, handed back to the caller.</summary>
        CreateZipFile = 0
        ''' <summary>The setup stored as the scheme's last build (&lt;software folder&gt;Setups/&lt;scheme GUID&gt;/), which the permalinks serve.</summary>
        CreateFTPPackage = 1
    End Enum

    ''' <summary>Stand-in for the vendor's code signing tool: signs nothing, leaves the file unsigned and returns False.</summary>
    Public Shared Function SignSoftware(path As String) As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Builds the setup &lt;fileName&gt;.exe (brandName when fileName is empty) from the template and the APR, signed when
    ''' signSoftware (see SignSoftware). CreateZipFile: zipFile holds it, fileNameOut is &lt;archiveName&gt;.zip; CreateFTPPackage:
    ''' it is stored in the scheme's build folder under softwarePath, fileNameOut is its path. False and exceptionError when the
    ''' template or the APR is missing or the package type is BrandMSI. isBrand and schemeParams are not read: the APR the caller
    ''' generated already carries the scheme's params.
    ''' </summary>
    Public Shared Function BuildSoftwarePackage(packageType As SoftwarePackageType, schemeGUID As String, isBrand As Boolean, brandName As String,
                                                fileName As String, archiveName As String, softwarePath As String, info As Structures.SoftwareTemplateFileInfo,
                                                apr As Byte(), schemeParams As String, signSoftware As Boolean, outputType As OutputType,
                                                ByRef fileNameOut As String, ByRef zipFile As Byte(), ByRef exceptionError As Exception) As Boolean
        Try
            If info Is Nothing OrElse info.TemplatePath = "" OrElse Not File.Exists(info.TemplatePath) Then
                Throw New FileNotFoundException(String.Format("No setup template of brand '{0}' in {1}Templates", brandName, Consts.ConfigManager.APP_DATA_FOLDER))
            End If
            If packageType = SoftwarePackageType.BrandMSI Then Throw New NotSupportedException("MSI packages are built by the vendor's own tool, which is not available on this server.")
            If apr Is Nothing Then Throw New ArgumentException("The setup's params (APR) could not be generated.")

            Dim folder As String = If(outputType = OutputType.CreateFTPPackage, Path.Combine(softwarePath, "Setups", schemeGUID),
                                      Path.Combine(Path.GetTempPath(), HelpersObnorelPublic.Common.NewGUID(32)))
            Directory.CreateDirectory(folder)
            Dim setupPath As String = Path.Combine(folder, If(fileName > "", fileName, brandName) & ".exe")
            Using fs As New FileStream(setupPath, FileMode.Create), w As New BinaryWriter(fs)
                w.Write(File.ReadAllBytes(info.TemplatePath))
                w.Write(apr)
                w.Write(apr.Length)
                w.Write(Text.Encoding.ASCII.GetBytes("APR!"))
            End Using
            If signSoftware Then Setup.SignSoftware(setupPath)

            If outputType = OutputType.CreateFTPPackage Then
                fileNameOut = setupPath
            Else
                fileNameOut = If(archiveName > "", archiveName, Path.GetFileNameWithoutExtension(setupPath)) & ".zip"
                Using ms As New MemoryStream
                    Using zip As New ZipArchive(ms, ZipArchiveMode.Create)
                        Using entry As Stream = zip.CreateEntry(Path.GetFileName(setupPath)).Open()
                            Dim bytes As Byte() = File.ReadAllBytes(setupPath)
                            entry.Write(bytes, 0, bytes.Length)
                        End Using
                    End Using
                    zipFile = ms.ToArray
                End Using
                Directory.Delete(folder, True)
            End If
            Return True
        Catch ex As Exception
            exceptionError = ex
            Return False
        End Try
    End Function

End Class
