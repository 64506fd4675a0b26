' Serves a setup page for one provisioning scheme, chosen by the "sid" query string, where a user
' downloads a branded EXE or MSI package as a zip or builds both packages for FTP delivery.
' Page_Init checks the session and page rights, loads the scheme and the application license, then
' runs LoadLabels, LoadObjects, LoadValues and LoadJS in that order, because LoadJS uses the
' loading text that LoadLabels sets. The image buttons post back to GenerateSoftware, which reads
' the scheme's stored parameters, builds APR data through GenerateAPR, and passes it to
' Setup.BuildSoftwarePackage. After each build, LoadValues runs again so the version info and
' permalinks are current.
Option Explicit On

Imports AutoprovConsts
Imports AutoprovLibs.v2
Imports AutoprovSharedLibs.Consts
Imports AutoprovSharedLibs.Enums
Imports HelpersAutoprov
Imports HelpersObnorelPublic
Imports System.Text
Imports Common = HelpersObnorelPublic.Common
Imports Software = HelpersAutoprov.Software

Partial Public Class editor_phone_params_setup
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Session-held user state, read in Page_Init and written back in Page_Unload.
    ''' </summary>
    Protected vars As SessionVars

    Private pInitPage As Boolean

    ''' <summary>
    ''' License taken from application state; branding, signing, brands and the autoprov URL all
    ''' come from it.
    ''' </summary>
    Private pLicense As XLicense.Lic
    Private gScheme As AutoprovLibs.v2.Structures.DB.Scheme

    ''' <summary>
    ''' Localized loading text, set by LoadLabels and shown by the client click handlers that LoadJS
    ''' builds.
    ''' </summary>
    Private pt_generateSoftware As String

    Protected Sub Page_Init(sender As Object, e As System.EventArgs) Handles Me.Init
        ' A failed session read is swallowed, so vars stays Nothing and the check below redirects.
        Try
            ' Recupero il riferimento all'oggetto di sessione 
            vars = CType(Session("SessionVariables"), SessionVars)
        Catch ex As Exception
        End Try

        ' With a missing session object or an empty agent GUID, the user is sent to the error
        ' page; a one-argument Response.Redirect ends the request, so the loaders below do not
        ' run.
        If vars Is Nothing OrElse vars.agent.GUID = "" Then
            Response.Redirect("../../editor/builder/error.aspx")
        End If

        ' Controllo di visibilità della pagina in base ai permessi 
        With vars.agent
            PageRights.HasPageRights(vars.agent, 81, 82, "You are not allowed to see this page!")
        End With

        ' An empty GUID on the returned scheme means no scheme matched the sid value.
        gScheme = AutoprovLibs.v2.Queries.Scheme.GetScheme(Request.QueryString("sid"), False, False)

        ' Exits before the license and the loaders, so the page stays cleared and shows only the
        ' dialog.
        If gScheme.GUID = "" Then
            PageRights.ClearPageControls("")
            Notification.DialogBox.ShowDialogBox("Cannot find scheme in the DB!", False, 0)
            Exit Sub
        End If

        ' Must be set before LoadValues, whose BuildDownloadLink calls read pLicense.autoprovURL.
        pLicense = CType(Application("AppVarName_License"), XLicense.Lic)

        LoadLabels()
        LoadObjects()
        LoadValues()
        LoadJS()
    End Sub

    ''' <summary>
    ''' Writes vars back so changes made to it during the request persist in the session.
    ''' </summary>
    Protected Sub Page_Unload(sender As Object, e As System.EventArgs) Handles Me.Unload
        ' Reimposto il riferimento all'oggetto di sessione 
        If Not vars Is Nothing Then Session("SessionVariables") = vars
    End Sub

    ''' <summary>
    ''' Builds a jQuery ready block that shows a loading overlay when any of the three buttons is
    ''' clicked; it is registered on every request because Page_Init always calls it.
    ''' </summary>
    Private Sub LoadJS()
        Dim stbScriptOnReady As New StringBuilder
        Dim br As String = Environment.NewLine
        stbScriptOnReady.Append(br & "$(function() {")
        stbScriptOnReady.AppendFormat(br & "  $('#{0}').click(function(e){{ akLoadingShow('{1}'); }});", btn_buildIt.ClientID, pt_generateSoftware)
        stbScriptOnReady.AppendFormat(br & "  $('#{0}').click(function(e){{ akLoadingShow('{1}', 5); }});", btn_directSetupEXE.ClientID, pt_generateSoftware)
        ' The MSI handler parses the selected template value, which LoadValues formats as
        ' "Version/Build". For "8.4.2/17", the part before '/' splits into 8, 4 and 2, giving
        ' 8*1000000 + 4*1000 + 2 = 8004002, which is below 8005000, so the dialog is shown and the
        ' postback is cancelled.
        stbScriptOnReady.AppendFormat(br & "  $('#{0}').click(function(e){{", btn_directSetupMSI.ClientID, pt_generateSoftware)
        stbScriptOnReady.AppendFormat(br & "      setupTemplate = $('#{0}').val();", dd_directSetupTemplates.ClientID)
        stbScriptOnReady.Append(br & "            splSetupTemplate = setupTemplate.split('/')[0].split('.');")
        stbScriptOnReady.Append(br & "            intVersion = 0;")
        stbScriptOnReady.Append(br & "            if (splSetupTemplate.length>0) intVersion += parseInt(splSetupTemplate[0]) * 1000000;")
        stbScriptOnReady.Append(br & "            if (splSetupTemplate.length>1) intVersion += parseInt(splSetupTemplate[1]) * 1000;")
        stbScriptOnReady.Append(br & "            if (splSetupTemplate.length>2) intVersion += parseInt(splSetupTemplate[2]);")
        stbScriptOnReady.Append(br & "            if (intVersion<8005000) {")
        stbScriptOnReady.Append(br & "                akDialogShow('Cannot create MSI pack for versions below 8.5.0...!', false, 10);")
        ' preventDefault stops the image button from submitting, so no server build starts.
        stbScriptOnReady.Append(br & "                e.preventDefault();")
        stbScriptOnReady.Append(br & "            } else {")
        stbScriptOnReady.AppendFormat(br & "          akLoadingShow('{0}', 5);", pt_generateSoftware)
        stbScriptOnReady.Append(br & "            }")
        stbScriptOnReady.Append(br & "        });")

        stbScriptOnReady.Append(br & "});")

        Scripts.RegStartupScript(stbScriptOnReady.ToString, "")
    End Sub

    Private Sub LoadLabels()
        ' Resource lookups use the session language; the text with index 31 becomes the loading
        ' message.
        Dim cRM As System.Resources.ResourceManager = Resources.GetResourceManager(vars.Language)
        Dim cText As String
        Dim cPageName As String = "editor_builder_phone_params_brandSetup"
        Dim cControlName As String = ""
        cText = Resources.GetString(cRM, cPageName, cControlName, 1, False)
        Resources.GetControlString(cRM, cPageName, cControlName, True, lbl_directSetup)

        pt_generateSoftware = Resources.GetString(cRM, cPageName, cControlName, 31, False)

        lbl_builtIt.Text = "Build Setup"
        div_permalinksText.InnerHtml = "Permalinks:"
    End Sub

    Private Sub LoadObjects()
        btn_directSetupEXE.ImageUrl = Consts.URLs.Images.Icons.x32.exe
        btn_directSetupMSI.ImageUrl = Consts.URLs.Images.Icons.x32.msi

        btn_buildIt.ImageUrl = Consts.URLs.Images.Icons.x32.software
    End Sub

    ''' <summary>
    ''' Called from Page_Init and again at the end of GenerateSoftware; the IsPostBack guard keeps
    ''' the second call from adding the template items again.
    ''' </summary>
    Private Sub LoadValues()
        If Not IsPostBack Then
            ' Caricamento delle Setup da poter utilizzare.
            Dim lstSetupTemplates As List(Of Structures.SetupTemplate) = Queries2.Schemes.GetSetupTemplates(pLicense.Brands)
            Dim tmpString As String

            ' brand delle setup
            For Each setupItem As Structures.SetupTemplate In lstSetupTemplates.FindAll(Function(x) x.BrandID = gScheme.brandId)
                ' Text and value are both "Version/Build", the format the client script splits on
                ' '/' and the EXE and MSI handlers post to GenerateSoftware as setupTemplate.
                tmpString = String.Format("{0}/{1}", setupItem.Version, setupItem.Build)

                dd_directSetupTemplates.Items.Add(New ListItem(tmpString, tmpString))
            Next
        End If

        ' The message texts are set before getBuildVersionNumber runs on the software folder and
        ' scheme GUID, and BuildInfo is read only after that call.
        With Helpers.BrandSetups
            .NoVersionInfoText = "No version data available!"
            .VersionInfoFormat = "Last generated setup version: <b>{0}</b> - build: <b>{1}</b> from <b>{2}</b>"
            .getBuildVersionNumber(vars.sys_softwareFolderPath(), gScheme.GUID, False)

            val_versionInfo.Text = .BuildInfo
        End With

        ' One permalink per package type; each call replaces the contents of its container.
        BuildDownloadLink(div_permalink_exe, ".exe")
        BuildDownloadLink(div_permalink_msi, ".msi")
    End Sub

    ''' <summary>
    ''' Renders a hyperlink to the Params service URL for this scheme and file extension. The link
    ''' wraps a div that holds the type icon, the extension text and the raw URL, and opens in a new
    ''' window.
    ''' </summary>
    Private Sub BuildDownloadLink(parentObject As Control, fileExtension As String)
        Dim lnkDownload As New WebControls.HyperLink
        Dim divImg As HtmlControls.HtmlGenericControl
        Dim divText As HtmlControls.HtmlGenericControl
        Dim divLink As HtmlControls.HtmlGenericControl
        Dim divFull As HtmlControls.HtmlGenericControl
        Dim srcImage As String
        Dim autoprovUrl As String

        divFull = New HtmlControls.HtmlGenericControl("div")
        divImg = New HtmlControls.HtmlGenericControl("div")
        divText = New HtmlControls.HtmlGenericControl("div")
        divLink = New HtmlControls.HtmlGenericControl("div")

        autoprovUrl = pLicense.autoprovURL

        ' An empty license URL falls back to an http address on the local host. Writing it to the
        ' pLicense field lets the second BuildDownloadLink call find it already set.
        If autoprovUrl = Nothing Or autoprovUrl = "" Then
            autoprovUrl = String.Format("http://{0}/NinjaAutoprov/", HTTP.GetLocalHostAddress())
            pLicense.autoprovURL = autoprovUrl
        End If

        Dim url As String = HelpersAutoprov.Services.BuildServiceURL(autoprovUrl, AutoprovSharedLibs.Enums.Services.ServiceType.Params, "", "", Helpers.BrandSetups.getCodedScheme(gScheme.GUID, fileExtension))

        With lnkDownload
            .Controls.Add(divFull)

            .Target = "_blank"
            .NavigateUrl = url
        End With

        With divFull
            .Controls.Add(divImg)
            .Controls.Add(divText)
            .Controls.Add(divLink)
        End With

        ' Only ".exe", in any case, gets the EXE icon; every other extension gets the MSI icon.
        srcImage = CStr(IIf(fileExtension.ToLower = ".exe", Consts.URLs.Images.Icons.x32.exe, Consts.URLs.Images.Icons.x32.msi))

        With divImg
            .Controls.Add(New WebControls.Image With {.ImageUrl = srcImage})
        End With

        divText.InnerHtml = fileExtension
        divLink.InnerHtml = url

        ' Clearing first keeps the repeated LoadValues calls in one request from stacking
        ' duplicate links.
        parentObject.Controls.Clear()
        parentObject.Controls.Add(lnkDownload)
    End Sub

    Private Sub btn_directSetupEXE_Click(sender As Object, e As ImageClickEventArgs) Handles btn_directSetupEXE.Click
        ' The template is read straight from the posted form value of the dropdown.
        GenerateSoftware(Setup.SoftwarePackageType.Brand32, Setup.OutputType.CreateZipFile, Request.Form(dd_directSetupTemplates.UniqueID))
    End Sub

    Private Sub btn_directSetupMSI_Click(sender As Object, e As ImageClickEventArgs) Handles btn_directSetupMSI.Click
        GenerateSoftware(Setup.SoftwarePackageType.BrandMSI, Setup.OutputType.CreateZipFile, Request.Form(dd_directSetupTemplates.UniqueID))
    End Sub

    Private Sub btn_buildIt_Click(sender As Object, e As ImageClickEventArgs) Handles btn_buildIt.Click
        ' The empty template is replaced inside GenerateSoftware by the scheme's own setup
        ' template, because this is the FTP output path.
        GenerateSoftware(Setup.SoftwarePackageType.CreateSoftwareSetup9, Setup.OutputType.CreateFTPPackage, "")
    End Sub

    ''' <summary>
    ''' Gathers the scheme parameters, resolves the brand name and the output file names, gets the
    ''' template version info, and builds the zip or FTP packages. Errors end up in a dialog, and
    ''' the page values are reloaded at the end.
    ''' </summary>
    Private Sub GenerateSoftware(softwarePackageType As Setup.SoftwarePackageType, outputType As Setup.OutputType, setupTemplate As String)
        ' The ACS flag is on only when the scheme enables it and the license has the ACS module.
        Dim blnEnabled As Boolean = gScheme.ACSActive And XLicense.ModuleIsenabled(pLicense, XLicense.Enums.Modules.ACS)
        Dim schemeBrandName, schemeParams As String
        Dim schemeBrandID As Integer
        Dim fileName As String = ""
        Dim archiveName As String = ""
        Dim fileNameExtension As String = ""
        Dim apr() As Byte
        Dim webAppParamSalt, checkExeName As String
        Dim fetchUrlSequence As AutoprovConsts.fetchUrlSequence
        Dim skipSipUserData As Boolean
        Dim skipSipUserPwd As Boolean
        Dim enableLowerThanMinVersion As Boolean
        Dim licenseValidation As Boolean

        fetchUrlSequence = gScheme.fetchUrlSequence
        ' Branding needs both the scheme flag and the license switch.
        Dim isBrand As Boolean = gScheme.isBrand And pLicense.enableBranding

        schemeBrandID = gScheme.brandId

        If outputType = Setup.OutputType.CreateFTPPackage Then setupTemplate = gScheme.setupTemplate

        schemeParams = Queries2.Params.getParams(gScheme.GUID, AutoprovConsts.ParamsTypes.Variables)

        If isBrand Then
            ' For a branded scheme the file name comes from CheckExeName, minus a three-letter
            ' extension. "Phone.exe" has the suffix ".exe" of length 4 and becomes "Phone";
            ' "Phone.setup" keeps its name because ".setup" has length 6.
            fileName = Params.GetParamValue(schemeParams, "\Brand\CheckExeName", Params.paramsListDelimiter.doubleQuote)

            If fileName > "" Then
                If fileName.IndexOf(".") > -1 Then
                    Dim ext As String = Right(fileName, fileName.Length - fileName.LastIndexOf("."))

                    If ext > "" AndAlso ext.Length = 4 Then
                        fileName = Left(fileName, fileName.LastIndexOf("."))
                    End If
                End If
            End If
        Else
            ' An unbranded scheme uses BrandFileName, and the same name plus ".exe" is passed to
            ' GenerateAPR as checkExeName; branded schemes pass an empty checkExeName.
            fileName = Params.GetParamValue(schemeParams, "\CompilerValue\BrandFileName", Params.paramsListDelimiter.doubleQuote)

            If fileName > "" Then
                fileNameExtension = String.Format("{0}.exe", fileName)
            End If
        End If

        archiveName = Params.GetParamValue(schemeParams, "\CompilerValue\ArchiveName", Params.paramsListDelimiter.doubleQuote)
        webAppParamSalt = Params.GetParamValue(schemeParams, "\WebApp\ParamSalt", Params.paramsListDelimiter.doubleQuote)

        ' The parameter flags count as true only when the stored value is exactly "1".
        skipSipUserData = "1" = Params.GetParamValue(schemeParams, "\CompilerValue\SkipSIPUserDatainFetchURL", Params.paramsListDelimiter.doubleQuote)
        skipSipUserPwd = "1" = Params.GetParamValue(schemeParams, "\CompilerValue\SkipSIPUserPWDinFetchURL", Params.paramsListDelimiter.doubleQuote)

        licenseValidation = "1" = Params.GetParamValue(schemeParams, "\CompilerValue\LicenseValidation\Enabled", Params.paramsListDelimiter.doubleQuote)

        schemeBrandName = ""
        Dim strTemplateURL As String = ""

        ' The second license brand is matched only if the license lists more than one brand and
        ' that brand is enabled with a positive ID.
        Dim blnBandHasValues As Boolean = pLicense.Brands.Count > 1 AndAlso pLicense.Brands(1).Enabled AndAlso pLicense.Brands(1).BrandID > 0

        If schemeBrandID = pLicense.Brands(0).BrandID Then
            schemeBrandName = pLicense.Brands(0).BrandName
            strTemplateURL = pLicense.Brands(0).TemplateURL
        ElseIf blnBandHasValues AndAlso schemeBrandID = pLicense.Brands(1).BrandID Then
            schemeBrandName = pLicense.Brands(1).BrandName
            strTemplateURL = pLicense.Brands(1).TemplateURL
        End If

        ' If no brand matched, schemeBrandName stays empty, so these fallbacks also leave the
        ' names empty.
        If fileName = "" Then fileName = schemeBrandName
        If archiveName = "" Then archiveName = schemeBrandName

        Dim alternativeSetup As String = Params.GetParamValue(schemeParams, "\CompilerValue\AlternativeSetup", Params.paramsListDelimiter.doubleQuote)

        ' A custom setup template is read only for branded schemes.
        Dim customTemplate As String = CStr(IIf(isBrand, Params.GetParamValue(schemeParams, "\CompilerValue\SetupTemplate", Params.paramsListDelimiter.doubleQuote), ""))

        Dim infoVersion As AutoprovLibs.v2.Structures.SoftwareTemplateFileInfo = SoftwareNEW.GetVersionInfo(schemeBrandName, setupTemplate, alternativeSetup, customTemplate)

        Dim exceptionError As Exception = Nothing
        apr = Nothing

        Dim signSoftware As Boolean = pLicense.enableSignSoftware

        Dim softwarePath As String = vars.sys_softwareFolderPath

        If exceptionError Is Nothing Then
            ' genero l'apr tenendo conto dei parametri che posso ancora passare tramite query string dei fetch
            ' preventivamente tutti disabilitati ma come gestione della funzione
            Dim minVersionActive As Boolean = infoVersion.MSIEnabled

            If outputType = Setup.OutputType.CreateZipFile Then
                Dim fileNameOut As String = ""
                Dim zipFile() As Byte = Nothing

                ' Zip path: one package of the requested type is built. On success, fileNameOut
                ' and zipFile are filled and streamed back as a download; APR error text goes to
                ' the discarded "" argument.
                apr = GenerateAPR("", softwarePackageType, infoVersion.SoftwareVersionInt, minVersionActive, gScheme.GUID, isBrand, schemeBrandID, skipSipUserData, skipSipUserPwd, blnEnabled, fetchUrlSequence, fileNameExtension, webAppParamSalt, licenseValidation)

                If Setup.BuildSoftwarePackage(softwarePackageType, gScheme.GUID, isBrand, schemeBrandName, fileName, archiveName, softwarePath, infoVersion, apr, schemeParams, signSoftware, Setup.OutputType.CreateZipFile, fileNameOut, zipFile, exceptionError) Then
                    ' visualizza il contenuto binario
                    HTTP.ResponseBYTE(zipFile, fileNameOut, HTTP.ResponseType.Attachment, Nothing)
                End If
            Else
                Dim tmpErr As String
                Dim generateEXE, generateMSI As Boolean

                tmpErr = ""
                ' FTP path: both EXE and MSI packages are always built, whatever package type the
                ' caller passed. They share tmpErr and exceptionError, so a later error overwrites
                ' an earlier one.
                apr = GenerateAPR(tmpErr, Setup.SoftwarePackageType.Brand32, infoVersion.SoftwareVersionInt, minVersionActive, gScheme.GUID, isBrand, schemeBrandID, skipSipUserData, skipSipUserPwd, blnEnabled, fetchUrlSequence, fileNameExtension, webAppParamSalt, licenseValidation)
                generateEXE = Setup.BuildSoftwarePackage(Setup.SoftwarePackageType.Brand32, gScheme.GUID, isBrand, schemeBrandName, fileName, archiveName, softwarePath, infoVersion, apr, schemeParams, signSoftware, Setup.OutputType.CreateFTPPackage, "", Nothing, exceptionError)

                apr = GenerateAPR(tmpErr, Setup.SoftwarePackageType.BrandMSI, infoVersion.SoftwareVersionInt, minVersionActive, gScheme.GUID, isBrand, schemeBrandID, skipSipUserData, skipSipUserPwd, blnEnabled, fetchUrlSequence, fileNameExtension, webAppParamSalt, licenseValidation)
                generateMSI = Setup.BuildSoftwarePackage(Setup.SoftwarePackageType.BrandMSI, gScheme.GUID, isBrand, schemeBrandName, fileName, archiveName, softwarePath, infoVersion, apr, schemeParams, signSoftware, Setup.OutputType.CreateFTPPackage, "", Nothing, exceptionError)

                ' Only the result of the MSI APR call decides whether tmpErr is shown instead of
                ' the success messages.
                If apr Is Nothing Then
                    Notification.DialogBox.ShowDialogBox(tmpErr, False, 0)
                Else
                    ' visualizzo messaggio con la corretta generazione del pack
                    Dim al As New ArrayList

                    If generateEXE Then al.Add("EXE software pack generated successfully")
                    If generateMSI Then al.Add("MSI software pack generated successfully")

                    If generateEXE Or generateMSI Then
                        ' Sets the master page's hid_update field when at least one pack was
                        ' built.
                        CType(Master.FindControl("hid_update"), HiddenField).Value = "1"
                        Notification.DialogBox.ShowDialogBox(Common.ArrayToString(al, "<br>"), True, 3)
                    End If
                End If
            End If
        End If

        ' Whatever error the builds left in exceptionError is shown here, after any success
        ' dialog.
        If Not exceptionError Is Nothing Then
            ' visualizzare errore
            Notification.DialogBox.ShowDialogBox(exceptionError.Message, False, 0)
        End If

        ' Refreshes the version info and permalinks after the build.
        LoadValues()
    End Sub

    Private Function GenerateAPR(ByRef err As String, _
                                 softwarePackageType As Setup.SoftwarePackageType, _
                                 templateVersion As Integer, _
                                 enableLowerThanMinVersion As Boolean, _
                                 schemeGUID As String, _
                                 isBrand As Boolean, _
                                 schemeBrandID As Integer, _
                                 skipSIPUserData As Boolean, _
                                 skipSIPUserPWD As Boolean, _
                                 acsActive As Boolean, _
                                 fetchUrlSequence As AutoprovConsts.fetchUrlSequence, _
                                 checkExeName As String, _
                                 webAppParamSalt As String, _
                                 licenseValidation As Boolean) As Byte()
        Dim outValue As Byte()
        Dim schemeParams, behaviors As String

        ' For an Integer, Nothing is 0, so a template version of 0 returns Nothing, and the caller
        ' treats that as failure.
        If templateVersion = Nothing Then
            outValue = Nothing
        Else
            ' For branded schemes, the variable and setup parameters are read again from the
            ' database and turned into an AprParam list, so the list overload is used. Otherwise
            ' the flags are passed to the other overload one by one.
            If pLicense.enableBranding And isBrand Then
                ' in questo caso ricostruisco la lista sulla base di ciò che è stato 
                ' effettivamente memorizzato nel DB in MODO DA SOSTITUIRE OGNI PARAM DOPPIO RIMASTO NEL DB
                ' passando dove possibile (provenendo il dato dal DB) il param doubleQuote
                schemeParams = Queries2.Params.getParams(schemeGUID, AutoprovConsts.ParamsTypes.Variables)
                behaviors = Queries2.Params.getParams(schemeGUID, AutoprovConsts.ParamsTypes.Setup)

                Dim aprPars As List(Of PhoneParams.AprParam) = PhoneParams.GetDbAprParams(schemeParams, behaviors, "")

                outValue = Software.GenerateAPR(err, softwarePackageType, templateVersion, enableLowerThanMinVersion, False, schemeGUID, aprPars, pLicense)
            Else
                outValue = Software.GenerateAPR(err, softwarePackageType, templateVersion, enableLowerThanMinVersion, False, schemeGUID, schemeBrandID, pLicense, fetchUrlSequence, checkExeName, licenseValidation, webAppParamSalt, skipSIPUserData, skipSIPUserPWD, acsActive, "", "", False, "")
            End If
        End If

        Return outValue
    End Function

End Class
