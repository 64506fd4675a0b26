' The application's licence (HelpersAutoprov.XLicense). The licence file's format is the maker's and is
' not known here, so no licence read here is valid: a Lic holds the unlicensed values (server type none,
' no brands, no modules, licensing off) unless a caller sets its fields itself.
Namespace HelpersAutoprov

    Public Class XLicense

        Public Class Enums
            Public Enum ServerType
                none = 0
                Web2 = 1
                Web2_UserHub = 2
                Client = 3
                Secondary = 5
                Scalable = 7
                Live = Web2
                FallBack = Web2_UserHub
                Hosted = Scalable
                Primary = Client
            End Enum

            Public Enum Modules
                mod_contacts = 1
                mod_ACS = 2
                ACSProvision = mod_ACS
                ACS = mod_ACS
            End Enum
        End Class

        <Serializable>
        Public Class LicBrand
            Public BrandID As Integer
            Public BrandName As String = ""
            Public Enabled As Boolean
            Public TemplateURL As String = ""
        End Class

        <Serializable>
        Public Class LicModule
            Public Name As String = ""
            Public Enabled As Boolean
        End Class

        <Serializable>
        Public Class LicNfon
            Public SchemeGUID As String = ""
            Public Description As String = ""
        End Class

        <Serializable>
        Public Class LicParam
            Public Name As String = ""
            Public Value As String = ""
        End Class

        <Serializable>
        Public Class LicPrimaryServer
            Public ServerGUID As String = ""
            Public Description As String = ""
            Public AutoprovURL As String = ""
            Public Enabled As Boolean
        End Class

        <Serializable>
        Public Class LicLicensing
            Public Enabled As Boolean
            Public UseInternRequest As Boolean
            Public TrialDays As Integer
            Public RequestURL As String = ""
            Public RequestRemoteIPs As String = ""
        End Class

        <Serializable>
        Public Class Lic
            Public serverType As Enums.ServerType = Enums.ServerType.none
            Public serverGUID As String = ""
            Public customerGUID As String = ""
            Public cpuID As String = ""
            Public holderCpuID As String = ""
            Public seats As Integer = -1
            Public pollTimer As Integer = -1
            Public activatePollTimer As Boolean
            Public allowDisablePolling As Boolean
            Public licenseDate As Date = New Date(1899, 12, 31)
            Public isDemoLicense As Boolean
            Public saltKey As String = ""
            Public autoprovURL As String = ""
            Public fallbackAutoprovURL As String = ""
            Public enableFallback As Boolean
            Public enableBranding As Boolean
            Public enableSignSoftware As Boolean
            Public enableXWCGEchos As Boolean
            Public Brands As New List(Of LicBrand)
            Public Modules As New List(Of LicModule)
            Public Params As New List(Of LicParam)
            Public nFon As New List(Of LicNfon)
            Public PrimaryServers As New List(Of LicPrimaryServer)
            Public Licensing As New LicLicensing

            ''' <summary>An unlicensed Lic, for a caller that fills it in.</summary>
            Public Sub New()
            End Sub

            ''' <summary>Reads licence.lic from the app-data folder (or the given path). The format is not
            ''' known here, so whatever the file holds, the licence stays unlicensed.</summary>
            Public Sub New(readFile As Boolean, checkCpu As Boolean, path As String)
                If Not readFile Then Return
                If path = "" Then path = IO.Path.Combine(If(System.Configuration.ConfigurationManager.AppSettings("APP_DATA_FOLDER"), ""), "licence.lic")
                If IO.File.Exists(path) Then Log.WriteLog("XLicense.Lic", "The licence file " & path & " is not valid.")
            End Sub
        End Class

        ''' <summary>True when the licence holds the module and it is enabled.</summary>
        Public Shared Function ModuleIsenabled(lic As Lic, mdl As Enums.Modules) As Boolean
            If lic Is Nothing Then Return False
            Return lic.Modules.Exists(Function(m) m.Enabled AndAlso [Enum].IsDefined(GetType(Enums.Modules), m.Name) AndAlso
                                          CInt([Enum].Parse(GetType(Enums.Modules), m.Name)) = CInt(mdl))
        End Function

    End Class

End Namespace
