' The application's helper library (HelpersAutoprov): the params a softphone setup carries (APR), which the setup hands to
' the phone client on its first start: "\APR\…=value" lines (UTF-8) naming the scheme, the autoprovisioning server and how
' the client fetches its params, followed by the scheme's own params for branded setups.
Namespace HelpersAutoprov

    Partial Public Class Software

        ''' <summary>The APR of a branded setup: the scheme, the server and the scheme's params (PhoneParams.GetDbAprParams).
        ''' reserved: the callers pass False; it is not used. Nothing (and err) when there is no licence or scheme.</summary>
        Public Shared Function GenerateAPR(ByRef err As String, packageType As Integer, templateVersion As Integer, enableLowerThanMinVersion As Boolean,
                                           reserved As Boolean, schemeGUID As String, aprParams As List(Of PhoneParams.AprParam), lic As XLicense.Lic) As Byte()
            Dim sb As Text.StringBuilder = Header(err, packageType, templateVersion, enableLowerThanMinVersion, schemeGUID, lic)
            If sb Is Nothing Then Return Nothing
            For Each p As PhoneParams.AprParam In If(aprParams, New List(Of PhoneParams.AprParam))
                sb.Append(p.Name).Append("="c).Append(p.Value).Append(vbCrLf)
            Next
            Return Text.Encoding.UTF8.GetBytes(sb.ToString)
        End Function

        ''' <summary>The APR of a setup: the scheme, the server, the brand and how the client fetches its params. reserved and the
        ''' trailing arguments (the callers pass "", "", False, "") are not used. Nothing (and err) when there is no licence or scheme.</summary>
        Public Shared Function GenerateAPR(ByRef err As String, packageType As Integer, templateVersion As Integer, enableLowerThanMinVersion As Boolean,
                                           reserved As Boolean, schemeGUID As String, brandID As Integer, lic As XLicense.Lic,
                                           fetchUrlSequence As AutoprovConsts.fetchUrlSequence, checkExeName As String, licenseValidation As Boolean,
                                           paramSalt As String, skipSIPUserData As Boolean, skipSIPUserPWD As Boolean, acsActive As Boolean,
                                           ParamArray notUsed() As Object) As Byte()
            Dim sb As Text.StringBuilder = Header(err, packageType, templateVersion, enableLowerThanMinVersion, schemeGUID, lic)
            If sb Is Nothing Then Return Nothing
            Line(sb, "BrandID", brandID)
            Line(sb, "FetchUrlSequence", CInt(fetchUrlSequence))
            Line(sb, "CheckExeName", checkExeName)
            Line(sb, "LicenseValidation", licenseValidation)
            Line(sb, "ParamSalt", paramSalt)
            Line(sb, "SkipSIPUserData", skipSIPUserData)
            Line(sb, "SkipSIPUserPWD", skipSIPUserPWD)
            Line(sb, "ACSActive", acsActive)
            Return Text.Encoding.UTF8.GetBytes(sb.ToString)
        End Function

        Private Shared Function Header(ByRef err As String, packageType As Integer, templateVersion As Integer, enableLowerThanMinVersion As Boolean,
                                       schemeGUID As String, lic As XLicense.Lic) As Text.StringBuilder
            If lic Is Nothing OrElse String.IsNullOrEmpty(schemeGUID) Then
                err = "The setup's params need a licence and a scheme."
                Return Nothing
            End If
            Dim sb As New Text.StringBuilder
            Line(sb, "SchemeGUID", schemeGUID)
            Line(sb, "PackageType", packageType)
            Line(sb, "TemplateVersion", templateVersion)
            Line(sb, "EnableLowerThanMinVersion", enableLowerThanMinVersion)
            Line(sb, "AutoprovURL", lic.autoprovURL)
            If lic.enableFallback Then Line(sb, "FallbackAutoprovURL", lic.fallbackAutoprovURL)
            Return sb
        End Function

        Private Shared Sub Line(sb As Text.StringBuilder, name As String, value As Object)
            If TypeOf value Is Boolean Then value = If(CBool(value), 1, 0)
            sb.Append("\APR\").Append(name).Append("="c).Append(Convert.ToString(value)).Append(vbCrLf)
        End Sub

    End Class

End Namespace
