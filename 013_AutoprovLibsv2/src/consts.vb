' Gathers the web editor's fixed values in nested shared classes: session keys, cookie names,
' control ID prefixes, CSS class names, skin names, script, style, handler, page and image paths,
' and settings read from the application's appSettings. Most members are literal constants, but
' the ConfigManager, CSS and image members are shared fields computed once, when their class is
' first touched. Those field initializers run top to bottom, so a field that others build on, such
' as a folder path, must be declared above them. The style and image paths derive from Style.Skin,
' so changing that one constant moves them all together.
Imports Microsoft.VisualBasic
Imports System.Web
Imports SharedLibraries.Settings

Imports System.Configuration

''' <summary>
''' Summary description for Consts
''' </summary>
Public Class Consts

    ''' <summary>
    ''' Application-wide names that are not paths: session keys, the logo file name and the fallback
    ''' interface language.
    ''' </summary>
    Public Class Application

        ''' <summary>
        ''' Key strings for session state; readers and writers must use these exact keys, because a
        ''' mismatched key yields Nothing rather than an error.
        ''' </summary>
        Public Class SessionItems

            ''' <summary>
            ''' The key names differ from the constant names, so search for the constant, not the
            ''' literal, when tracing session use.
            ''' </summary>
            Public Const SessionVariables As String = "SessionVariables"
            Public Const LoginCaptcha As String = "SessionLoginCaptcha"
        End Class

        ''' <summary>
        ''' Holds the same file name as Images.Logo.LogoBig_FileName, which is what the logo paths
        ''' are built from; changing only this one leaves the two out of step.
        ''' </summary>
        Public Const LogoBigName As String = "LogoBig.jpg"


        ''' <summary>
        ''' Typed as the shared library's Language enum rather than a number, so it can be compared
        ''' directly with other values of that enum.
        ''' </summary>
        Public Const DefaultLangauge As Global.HelpersObnorelPublic.Enums.Language = Global.HelpersObnorelPublic.Enums.Language.English


    End Class

    ''' <summary>
    ''' Fixed user-facing texts that are not localized here.
    ''' </summary>
    Public Class Strings

        Public Const NoRightText As String = "You are not allowed to see this page!"


    End Class

    ''' <summary>
    ''' Typed settings read once from appSettings; a change to the config file takes effect only
    ''' when the application restarts and these shared fields are initialized again.
    ''' </summary>
    Public Class ConfigManager

        ''' <summary>
        ''' Declared first because the fields below read it in their initializers; shared
        ''' initializers run in textual order, so it would still be Nothing if it came later.
        ''' </summary>
        Private Shared appSetts As Specialized.NameValueCollection = ConfigurationManager.AppSettings

        ''' <summary>
        ''' A missing key gives Nothing, and IsNumeric(Nothing) is False, so the fallback applies;
        ''' for example no key or "abc" gives 120, while "45" is converted to the Integer 45. IIf
        ''' evaluates both branches before choosing, which is harmless here because neither has side
        ''' effects.
        ''' </summary>
        Public Shared SESSION_TIMEOUT_MINUTES As Integer = IIf(IsNumeric(appSetts("SESSION_TIMEOUT_MINUTES")), appSetts("SESSION_TIMEOUT_MINUTES"), 120)

        Public Shared DEFAULT_PAGE_TITLE As String = appSetts("DEFAULT_PAGE_TITLE")
        Public Shared DEFAULT_SOFTWARE_FOLDER_PATH As String = appSetts("DEFAULT_SOFTWARE_FOLDER_PATH")

        ''' <summary>
        ''' Unlike its neighbours this field is a String: numeric text such as "30" is kept as
        ''' given, and the fallback 20 becomes the text "20".
        ''' </summary>
        Public Shared DEFAULT_COUNT_SCHEMES As String = IIf(IsNumeric(appSetts("DEFAULT_COUNT_SCHEMES")), appSetts("DEFAULT_COUNT_SCHEMES"), 20)
        ''' <summary>
        ''' Same pattern as the timeout: non-numeric or missing text falls back to 10, and numeric
        ''' text is converted to Integer.
        ''' </summary>
        Public Shared DEFAULT_COUNT_GROUPS As Integer = IIf(IsNumeric(appSetts("DEFAULT_COUNT_GROUPS")), appSetts("DEFAULT_COUNT_GROUPS"), 10)
        Public Shared DEFAULT_COUNT_ACCOUNTS As Integer = IIf(IsNumeric(appSetts("DEFAULT_COUNT_ACCOUNTS")), appSetts("DEFAULT_COUNT_ACCOUNTS"), 10)
        Public Shared DEFAULT_COUNT_AGENTS As Integer = IIf(IsNumeric(appSetts("DEFAULT_COUNT_AGENTS")), appSetts("DEFAULT_COUNT_AGENTS"), 10)
        ''' <summary>
        ''' Fallback 50 for this count and 200 for the one below, both used only when the configured
        ''' text is not numeric.
        ''' </summary>
        Public Shared DEFAULT_COUNT_LOGS As Integer = IIf(IsNumeric(appSetts("DEFAULT_COUNT_LOGS")), appSetts("DEFAULT_COUNT_LOGS"), 50)
        Public Shared DEFAULT_COUNT_ALL_LOGS As Integer = IIf(IsNumeric(appSetts("DEFAULT_COUNT_ALL_LOGS")), appSetts("DEFAULT_COUNT_ALL_LOGS"), 200)

        ''' <summary>
        ''' True only for the exact text "1"; "true", "yes", " 1" or a missing key all give False,
        ''' since Nothing compares equal to an empty string here.
        ''' </summary>
        Public Shared WRITE_DB_LOGS As Boolean = appSetts("WRITE_DB_LOGS") = "1"

        ''' <summary>
        ''' Same rule as WRITE_DB_LOGS: only the exact value "1" turns this switch on.
        ''' </summary>
        Public Shared LICENSING_USE_FORM_2 As Boolean = appSetts("LICENSING_USE_FORM_2") = "1"

        ''' <summary>The folder of the application's data (licence, templates, setups, config.ini), ending in a separator.</summary>
        Public Shared APP_DATA_FOLDER As String = If(appSetts("APP_DATA_FOLDER"), "C:\NinjaAutoprovAppData\")


    End Class

    ''' <summary>
    ''' Shared definitions for base parameter handling.
    ''' </summary>
    Public Class BaseParams

        ''' <summary>
        ''' Values start at 1 with explicit numbers, so a default zero value matches no member, and
        ''' any stored numeric form depends on these numbers staying fixed.
        ''' </summary>
        Public Enum RadioboxType
            Always = 1
            DontUseIfExists = 2
            UseIfDoesNotExists = 3
            PhoneValue = 4
            DefaultValue = 5
        End Enum

    End Class

    ''' <summary>
    ''' Names used when building or finding controls on pages.
    ''' </summary>
    Public Class Controls


        Public Class Prefix
            ''' <summary>
            ''' ID prefixes for the dynamically built parameter editor controls; each ends in an
            ''' underscore so the part appended after it can be split off again.
            ''' </summary>
            Public Class ParamEditor

                ''' <summary>
                ''' Each prefix is a distinct string, so a control ID can be matched back to its
                ''' kind by testing which prefix it starts with; a new prefix must not be the start
                ''' of an existing one.
                ''' </summary>
                Public Const CheckBox As String = "cBox_"
                Public Const TextBox As String = "tBox_"
                Public Const DropDownList As String = "dd_"
                Public Const TextBoxFile As String = "file_"
                ''' <summary>
                ''' A prefix for hidden fields that go with password inputs.
                ''' </summary>
                Public Const HiddenPassword As String = "hid_psw_"

                Public Const RadEditor As String = "rEdit_"

                ''' <summary>
                ''' A prefix for the group name of a set of radio buttons, kept separate from the
                ''' prefixes of the individual buttons below.
                ''' </summary>
                Public Const RadioButtonGroup As String = "group_"

                ''' <summary>
                ''' Five radio prefixes, one per name in BaseParams.RadioboxType; only the names
                ''' line up, and the code here links neither the values nor the order.
                ''' </summary>
                Public Const RadioSkipListALWAYS As String = "radAllways_"
                Public Const RadioSkipListNOTEXISTS As String = "radNotExists_"
                Public Const RadioSkipListEXISTS As String = "radExists_"
                Public Const RadioSkipListPHONEVALUE As String = "radPhoneValue_"
                Public Const RadioSkipListDEFAULTVALUE As String = "radDefaultValue_"

                ''' <summary>
                ''' Checkbox prefixes, kept apart from the CheckBox prefix above so their IDs do not
                ''' collide with plain parameter checkboxes.
                ''' </summary>
                Public Const CheckBoxSkipListALWAYS As String = "cBoxAlways_"
                Public Const CheckBoxEnable As String = "cBoxEnable_"
            End Class
        End Class

        ''' <summary>
        ''' A name for the copy-to-clipboard markup; it pairs with the zclip CSS class in
        ''' CssClasses.Common.
        ''' </summary>
        Public Class ZClip
            Public Const CopyAttribute As String = "zclip_copy"
        End Class
    End Class

    ''' <summary>
    ''' Cookie names shared by every page that reads or writes them; renaming one makes existing
    ''' cookies unreadable.
    ''' </summary>
    Public Class Cookies

        ''' <summary>
        ''' The root cookie and the language value use separate constants, so either name can change
        ''' on its own.
        ''' </summary>
        Public Const CookieName_Root As String = "NinjaAutoprovisioningEditor"
        Public Const CookieName_Language As String = "LCID"

    End Class

    ''' <summary>
    ''' Resource locations. Paths starting with "~/" are application-relative and need server-side
    ''' resolution, while "../../" paths are relative and only resolve correctly from pages two
    ''' folders below the application root.
    ''' </summary>
    Public Class URLs
        Public Class Javascript


            ''' <summary>
            ''' Script paths are fixed and do not depend on the skin.
            ''' </summary>
            Public Const jQuery As String = "~/js/jquery.js"
            Public Const jQueryAK As String = "~/js/jquery.ak.js"
            Public Const jQueryUI As String = "~/js/jquery-ui.js"
            Public Const jQueryClock As String = "~/js/jquery.clock.2.0.1.js"
            Public Const jQueryImageRadio As String = "~/js/jquery.imageradio.js"
            Public Const jQueryClipboard As String = "~/js/jquery.clipboard.js"
            Public Const jqueryListnav_ As String = "~/js/jquery.listnav.js"
            Public Const jQuery_infieldlabel As String = "~/js/jquery.infieldlabel.min.js"
            Public Const jQuaryTableDnD As String = "~/js/jquery.tablednd.js"
            Public Const tablednd As String = "~/js/tablednd.js"
            Public Const kendo As String = "~/js/kendo.all.min.js"
            Public Const jQRangeSliders As String = "~/js/jQAllRangeSliders-min.js"
        End Class

        ''' <summary>
        ''' Style sheet paths for the current skin, computed once from Style.Skin.
        ''' </summary>
        Public Class CSS
            ''' <summary>
            ''' Must stay above the fields that use it: if it were declared later it would still be
            ''' Nothing when they run, String.Format would put an empty string in its place, and the
            ''' paths would lose their folder.
            ''' </summary>
            Private Shared FolderPath As String = String.Format("../../skins/{0}/css/", Consts.Style.Skin)

            ''' <summary>
            ''' With Skin = "default" this gives "../../skins/default/css/common.css".
            ''' </summary>
            Public Shared Common As String = String.Format("{0}common.css", FolderPath)
            Public Shared Master As String = String.Format("{0}master.css", FolderPath)
            Public Shared Popup As String = String.Format("{0}popup.css", FolderPath)
            Public Shared Login As String = String.Format("{0}login.css", FolderPath)
            Public Shared listNav As String = String.Format("{0}listNav.css", FolderPath)
            Public Shared gh_buttons As String = String.Format("{0}gh-buttons.css", FolderPath)
            Public Shared jQueryUI As String = String.Format("{0}jquery-ui.css", FolderPath)
            Public Shared ParamsEditor As String = String.Format("{0}paramsEditor.css", FolderPath)

            ''' <summary>
            ''' Fixed paths outside the skin folder, so they do not change when Style.Skin changes.
            ''' </summary>
            Public Shared kendoCommon As String = "../../skins/kendo/kendo.common.min.css"
            Public Shared kendoSilver As String = "../../skins/kendo/kendo.silver.min.css"

            Public Shared jQRangeSliders As String = "../../skins/jQRangeSliders/classic.css"
        End Class

        ''' <summary>
        ''' Handler endpoint paths, grouped by feature area.
        ''' </summary>
        Public Class Handlers
            ''' <summary>
            ''' A relative path, so it resolves correctly only from a page two folders deep, unlike
            ''' the "~/" handler paths below.
            ''' </summary>
            Public Const removeCalculation As String = "../../handlers/removeCalculation.ashx"

            Public Class Licensing
                Public Const LicenseStats As String = "../../handlers/licensing/licenseStats.ashx"


            End Class


            Public Class Stats

                ''' <summary>
                ''' App-relative, so it works from any folder but must be resolved on the server
                ''' before it is sent to the browser.
                ''' </summary>
                Public Const Polling As String = "~/handlers/stats/polling.ashx"

            End Class

            Public Class schemes
                Public Const pollReload As String = "~/handlers/schemes/pollReload.ashx"
            End Class

        End Class


        ''' <summary>
        ''' Page and user-control paths grouped by editor area; members holding {0} placeholders are
        ''' format strings and must go through String.Format before use.
        ''' </summary>
        Public Class Pages

            Public Class builder

                Public Const [error] As String = "../../editor/builder/error.aspx"
                Public Const login As String = "../../editor/builder/login.aspx"
                ''' <summary>
                ''' A format string: String.Format(captcha, 200, 60) gives
                ''' "...captcha.aspx?w=200&amp;h=60".
                ''' </summary>
                Public Const captcha As String = "../../editor/builder/captcha.aspx?w={0}&h={1}"
                Public Const editor As String = "../../editor/builder/editor.aspx"
                Public Const alphaIndex As String = "../../editor/builder/alphaIndex.ascx"

                Public Const autoReloader As String = "../../editor/builder/autoReloader.aspx"

                Public Const popupLoading As String = "../../editor/builder/popupLoading.aspx"

                ''' <summary>
                ''' The one app-relative path in this group; the others are relative to a page two
                ''' folders deep.
                ''' </summary>
                Public Const cmd As String = "~/editor/builder/cmd.aspx"
            End Class
            Public Class licensing

                Public Const API_IP_Restrictions As String = "../../editor/licensing/API_IP_Restrictions.aspx"
                Public Const API_IP_Restriction As String = "~/editor/licensing/API_IP_Restriction.ascx"
                Public Const licenseKeys As String = "../../editor/licensing/licenseKeys.aspx"
                ''' <summary>
                ''' Ends with an empty query value, so the caller appends the value itself, for
                ''' example licenseKey &amp; someGuid, instead of formatting it.
                ''' </summary>
                Public Const licenseKey As String = "../../editor/licensing/licenseKey.aspx?guid="
                Public Const licenseCalculation As String = "../../editor/licensing/licenseCalculation.aspx"
                Public Const licensePricing As String = "../../editor/licensing/licensePricing.aspx"
                ''' <summary>
                ''' Like licenseKey, this path ends at "key=" and the value is appended by the
                ''' caller.
                ''' </summary>
                Public Const licenseErrorLogs As String = "../../editor/licensing/licenseErrorLogs.aspx?key="
                Public Const licenseStats As String = "../../editor/licensing/licenseStats.aspx"

                Public Const logsPoll As String = "../../editor/licensing/logsPoll.aspx"
            End Class
            Public Class logs

                Public Const logsUC As String = "../../editor/logs/logs.ascx"
                Public Const z As String = "../../editor/logs/logs.aspx"
                Public Const logsScheme As String = "../../editor/logs/logsScheme.aspx"


            End Class
            Public Class phone_params

                Public Const scheme As String = "../../editor/phone_params/scheme.aspx"
                Public Const schemeExtend As String = "../../editor/phone_params/schemeExtend.aspx"
                Public Const errorParams As String = "../../editor/phone_params/errorParams.aspx"
                Public Const messages As String = "../../editor/phone_params/messages.aspx"
                Public Const messageEditor As String = "../../editor/phone_params/messageEditor.aspx"
                Public Const schemes As String = "../../editor/phone_params/schemes.aspx"
                Public Const params As String = "../../editor/phone_params/params.aspx"
                Public Const paramsEditor As String = "../../editor/phone_params/paramsEditor.aspx"
                Public Const [paramsEditorGroup] As String = "../../editor/phone_params/paramsEditorGroup.ascx"

                Public Const accounts As String = "../../editor/phone_params/accounts.aspx"

                Public Const groups_v2 As String = "../../editor/phone_params/groups.v2.aspx"
                ''' <summary>
                ''' Two placeholders filled in order: String.Format(accounts_v2, 3, 7) gives
                ''' "...accounts.v2.aspx?sid=3&amp;gid=7".
                ''' </summary>
                Public Const accounts_v2 As String = "../../editor/phone_params/accounts.v2.aspx?sid={0}&gid={1}"
                ''' <summary>
                ''' Three placeholders, for guid, group and scheme in that order; argument order
                ''' must match.
                ''' </summary>
                Public Const account As String = "~/editor/phone_params/account.aspx?guid={0}&group={1}&scheme={2}"
                Public Const brandFiles As String = "../../editor/phone_params/brandFiles.aspx"
                Public Const setup As String = "../../editor/phone_params/setup.aspx"
                Public Const contacts As String = "../../editor/phone_params/contacts.aspx"
                Public Const contact As String = "../../editor/phone_params/contact.ascx"

            End Class
            Public Class Stats
                Public Const statsPolling As String = "~/editor/stats/statsPolling.ascx"
                Public Const statsPollingAll As String = "~/editor/stats/statsPollingAll.aspx"
                Public Const statsPollingScheme As String = "~/editor/stats/statsPollingScheme.aspx"
            End Class
            Public Class system

                ''' <summary>
                ''' A format string with a single placeholder for the guid query value.
                ''' </summary>
                Public Const agent As String = "~/editor/system/agent.aspx?guid={0}"
                Public Const agents As String = "../../editor/system/agents.aspx"
                Public Const configuration As String = "../../editor/system/configuration.aspx"
                Public Const license As String = "../../editor/system/license.aspx"
                Public Const importExport As String = "../../editor/system/importExport.aspx"
                Public Const software As String = "../../editor/system/software.aspx"
                Public Const dbConnection As String = "../../editor/system/dbConnection.ascx"

            End Class
            Public Class wizard

                Public Const aa As String = "../../editor/wizard/wizard.aspx"
                Public Const [wizard_fallback] As String = "../../editor/wizard/wizard_fallback.aspx"

            End Class
        End Class

        ''' <summary>
        ''' Image locations for the current skin.
        ''' </summary>
        Public Class Images
            ''' <summary>
            ''' Public, so the nested classes below can build on it; reading it from them causes
            ''' Images to initialize first, which keeps their initializers from seeing an unset
            ''' value.
            ''' </summary>
            Public Shared FolderPath As String = String.Format("../../skins/{0}/images/", Consts.Style.Skin)

            ''' <summary>
            ''' The logo's web path and a format string for locating the same file from another
            ''' root.
            ''' </summary>
            Public Class Logo
                Private Const LogoBig_FileName As String = "LogoBig.jpg"
                ''' <summary>
                ''' Replace turns the leading "../../" into "{0}", giving
                ''' "{0}skins/default/images/LogoBig.jpg"; String.Format then supplies the root.
                ''' Replace changes every "../../" in the string, which matches only the leading one
                ''' as long as the skin name contains none.
                ''' </summary>
                Public Shared LogoBig_PhysicalPathFormat As String = Replace(String.Format("{0}{1}", Consts.URLs.Images.FolderPath, LogoBig_FileName), "../../", "{0}")
                ''' <summary>
                ''' The relative web path, "../../skins/default/images/LogoBig.jpg" with the default
                ''' skin.
                ''' </summary>
                Public Shared LogoBig_Path As String = String.Format("{0}{1}", Consts.URLs.Images.FolderPath, LogoBig_FileName)

            End Class

            Public Class Others
                ''' <summary>
                ''' A skin image named "_.png", also named by Files.null_1x1.
                ''' </summary>
                Public Shared null As String = String.Format("{0}_.png", Consts.URLs.Images.FolderPath)

                Public Shared favicon As String = String.Format("{0}AutoProv.ico", Consts.URLs.Images.FolderPath)

                Public Shared loading16 As String = String.Format("{0}loading16.gif", Consts.URLs.Images.FolderPath)
                Public Shared loading32 As String = String.Format("{0}loading32.gif", Consts.URLs.Images.FolderPath)
                Public Shared loading48 As String = String.Format("{0}loading48.gif", Consts.URLs.Images.FolderPath)

                Public Shared bgTimer As String = String.Format("{0}bg_timer.png", Consts.URLs.Images.FolderPath)
                Public Shared bgTimer_000 As String = String.Format("{0}bg_timer_000.png", Consts.URLs.Images.FolderPath)
                Public Shared bgTimer_033 As String = String.Format("{0}bg_timer_033.png", Consts.URLs.Images.FolderPath)
                Public Shared bgTimer_066 As String = String.Format("{0}bg_timer_066.png", Consts.URLs.Images.FolderPath)
                Public Shared bgTimer_100 As String = String.Format("{0}bg_timer_100.png", Consts.URLs.Images.FolderPath)

            End Class

            ''' <summary>
            ''' Bare image file names with no folder; combine them with Images.FolderPath, as the
            ''' x16 members do, to get a usable path.
            ''' </summary>
            Public Class Files

                ''' <summary>
                ''' Shared by name with Icons.x16.null_1x1, so renaming the file here changes both.
                ''' </summary>
                Public Const null_1x1 As String = "_.png"
                Public Const edit As String = "ico16_edit.png"
                Public Const update As String = "ico16_update.png"
                Public Const cancel As String = "ico16_cancel.png"
                Public Const clear As String = "ico16_clear.png"
                Public Const delete As String = "ico16_delete.png"
                Public Const delete_ As String = "ico16_delete_.png"
                Public Const duplicate As String = "ico16_duplicate.png"
                Public Const restore As String = "ico16_restore.png"
                Public Const remove As String = "ico16_remove.png"
                Public Const rename As String = "ico16_rename.png"
                ''' <summary>
                ''' Unlike its neighbours this refers to the 32-pixel file; the 16-pixel add icon is
                ''' add_s.
                ''' </summary>
                Public Const add As String = "ico32_add.png"
                Public Const add_s As String = "ico16_add.png"
                Public Const close As String = "ico16_close.png"
                Public Const close_ As String = "ico16_close_.png"
                Public Const open As String = "ico16_open.png"
                Public Const pdf As String = "ico16_pdf.png"
                Public Const export As String = "ico16_export.png"
                Public Const reload As String = "ico16_reload.png"
                Public Const download As String = "ico16_download.png"
                Public Const setup As String = "ico16_setup.png"
                Public Const brandX As String = "ico16_brandX.gif"
                Public Const brand_ As String = "ico16_brand_.gif"
                Public Const accounts As String = "ico16_accounts.png"

                Public Const unregister As String = "ico16_unregister.png"


                Public Const lock As String = "ico16_lock.png"
                Public Const unlock As String = "ico16_unlock.png"

            End Class

            ''' <summary>
            ''' Full image paths grouped by pixel size, the prefix that each file name carries.
            ''' </summary>
            Public Class Icons

                Public Class x12
                    Public Shared edit As String = String.Format("{0}ico12_edit.png", Consts.URLs.Images.FolderPath)
                    Public Shared calendar As String = String.Format("{0}ico12_calendar.png", Consts.URLs.Images.FolderPath)

                End Class

                ''' <summary>
                ''' 16-pixel icon paths, built on the file names in Files where one exists and
                ''' written inline otherwise.
                ''' </summary>
                Public Class x16
                    ''' <summary>
                    ''' Built from a Files name rather than a literal, so the file name is defined
                    ''' in one place.
                    ''' </summary>
                    Public Shared null_1x1 As String = String.Format("{0}{1}", Consts.URLs.Images.FolderPath, Consts.URLs.Images.Files.null_1x1)
                    ''' <summary>
                    ''' Uses add_s, the 16-pixel file, not Files.add, which is the 32-pixel one.
                    ''' </summary>
                    Public Shared add As String = String.Format("{0}{1}", Consts.URLs.Images.FolderPath, Consts.URLs.Images.Files.add_s)
                    Public Shared edit As String = String.Format("{0}{1}", Consts.URLs.Images.FolderPath, Consts.URLs.Images.Files.edit)
                    Public Shared export As String = String.Format("{0}{1}", Consts.URLs.Images.FolderPath, Consts.URLs.Images.Files.export)
                    Public Shared cancel As String = String.Format("{0}{1}", Consts.URLs.Images.FolderPath, Consts.URLs.Images.Files.cancel)
                    Public Shared delete As String = String.Format("{0}{1}", Consts.URLs.Images.FolderPath, Consts.URLs.Images.Files.delete)
                    Public Shared delete_ As String = String.Format("{0}{1}", Consts.URLs.Images.FolderPath, Consts.URLs.Images.Files.delete_)
                    Public Shared duplicate As String = String.Format("{0}{1}", Consts.URLs.Images.FolderPath, Consts.URLs.Images.Files.duplicate)
                    Public Shared restore As String = String.Format("{0}{1}", Consts.URLs.Images.FolderPath, Consts.URLs.Images.Files.restore)
                    Public Shared remove As String = String.Format("{0}{1}", Consts.URLs.Images.FolderPath, Consts.URLs.Images.Files.remove)
                    Public Shared rename As String = String.Format("{0}{1}", Consts.URLs.Images.FolderPath, Consts.URLs.Images.Files.rename)
                    Public Shared close As String = String.Format("{0}{1}", Consts.URLs.Images.FolderPath, Consts.URLs.Images.Files.close)
                    Public Shared open As String = String.Format("{0}{1}", Consts.URLs.Images.FolderPath, Consts.URLs.Images.Files.open)
                    Public Shared reload As String = String.Format("{0}{1}", Consts.URLs.Images.FolderPath, Consts.URLs.Images.Files.reload)
                    Public Shared download As String = String.Format("{0}{1}", Consts.URLs.Images.FolderPath, Consts.URLs.Images.Files.download)
                    Public Shared setup As String = String.Format("{0}{1}", Consts.URLs.Images.FolderPath, Consts.URLs.Images.Files.setup)
                    Public Shared unregister As String = String.Format("{0}{1}", Consts.URLs.Images.FolderPath, Consts.URLs.Images.Files.unregister)

                    Public Shared lock As String = String.Format("{0}{1}", Consts.URLs.Images.FolderPath, Consts.URLs.Images.Files.lock)
                    Public Shared unlock As String = String.Format("{0}{1}", Consts.URLs.Images.FolderPath, Consts.URLs.Images.Files.unlock)

                    Public Shared brandX As String = String.Format("{0}{1}", Consts.URLs.Images.FolderPath, Consts.URLs.Images.Files.brandX)
                    Public Shared brand_ As String = String.Format("{0}{1}", Consts.URLs.Images.FolderPath, Consts.URLs.Images.Files.brand_)


                    ''' <summary>
                    ''' The doubled braces survive the first String.Format as "{0}", leaving a
                    ''' second format string: String.Format(true_false, "true") gives
                    ''' ".../ico16_true.png", the same as the [true] field below.
                    ''' </summary>
                    Public Shared true_false As String = String.Format("{0}ico16_{{0}}.png", Consts.URLs.Images.FolderPath)
                    Public Shared [true] As String = String.Format("{0}ico16_true.png", Consts.URLs.Images.FolderPath)
                    Public Shared [false] As String = String.Format("{0}ico16_false.png", Consts.URLs.Images.FolderPath)

                    Public Shared true_ As String = String.Format("{0}ico16_true_.png", Consts.URLs.Images.FolderPath)
                    Public Shared false_ As String = String.Format("{0}ico16_false_.png", Consts.URLs.Images.FolderPath)
                    ''' <summary>
                    ''' Another two-stage format string; String.Format(billing_true_false, "false")
                    ''' gives ".../ico16_billing_false.png".
                    ''' </summary>
                    Public Shared billing_true_false As String = String.Format("{0}ico16_billing_{{0}}.png", Consts.URLs.Images.FolderPath)
                    Public Shared billing_true As String = String.Format("{0}ico16_billing_true.png", Consts.URLs.Images.FolderPath)
                    Public Shared billing_false As String = String.Format("{0}ico16_billing_false.png", Consts.URLs.Images.FolderPath)

                    Public Shared params As String = String.Format("{0}ico16_params.png", Consts.URLs.Images.FolderPath)
                    Public Shared params_ As String = String.Format("{0}ico16_params_.png", Consts.URLs.Images.FolderPath)

                    Public Shared paramsEditor As String = String.Format("{0}ico16_paramsEditor.png", Consts.URLs.Images.FolderPath)
                    Public Shared paramsEditor_ As String = String.Format("{0}ico16_paramsEditor_.png", Consts.URLs.Images.FolderPath)

                    Public Shared accounts As String = String.Format("{0}ico16_accounts.png", Consts.URLs.Images.FolderPath)
                    Public Shared accounts_ As String = String.Format("{0}ico16_accounts_.png", Consts.URLs.Images.FolderPath)
                    Public Shared calendar As String = String.Format("{0}ico16_calendar.png", Consts.URLs.Images.FolderPath)

                    Public Shared contacts As String = String.Format("{0}ico16_contacts.png", Consts.URLs.Images.FolderPath)
                    Public Shared contacts_ As String = String.Format("{0}ico16_contacts_.png", Consts.URLs.Images.FolderPath)

                    Public Shared copy As String = String.Format("{0}ico16_copy.png", Consts.URLs.Images.FolderPath)
                    Public Shared link As String = String.Format("{0}ico16_link.png", Consts.URLs.Images.FolderPath)

                    Public Shared logs As String = String.Format("{0}ico16_logs.png", Consts.URLs.Images.FolderPath)
                    Public Shared logs_ As String = String.Format("{0}ico16_logs_.png", Consts.URLs.Images.FolderPath)
                    Public Shared folder As String = String.Format("{0}ico16_folder.png", Consts.URLs.Images.FolderPath)
                    Public Shared folder_ As String = String.Format("{0}ico16_folder_.png", Consts.URLs.Images.FolderPath)

                    Public Shared setup_ As String = String.Format("{0}ico16_setup_.png", Consts.URLs.Images.FolderPath)
                    Public Shared import As String = String.Format("{0}ico16_import.png", Consts.URLs.Images.FolderPath)
                    Public Shared sendMessage As String = String.Format("{0}ico16_sendMessage.png", Consts.URLs.Images.FolderPath)
                    Public Shared reassign As String = String.Format("{0}ico16_reassign.png", Consts.URLs.Images.FolderPath)
                    Public Shared clear As String = String.Format("{0}ico16_clear.png", Consts.URLs.Images.FolderPath)

                    Public Shared search As String = String.Format("{0}ico16_search.png", Consts.URLs.Images.FolderPath)
                    Public Shared info As String = String.Format("{0}ico16_info.png", Consts.URLs.Images.FolderPath)
                    Public Shared filter As String = String.Format("{0}ico16_filter.png", Consts.URLs.Images.FolderPath)
                    Public Shared filter_ As String = String.Format("{0}ico16_filter_.png", Consts.URLs.Images.FolderPath)

                    Public Shared update As String = String.Format("{0}ico16_update.png", Consts.URLs.Images.FolderPath)
                    Public Shared deleteAll As String = String.Format("{0}ico16_deleteAll.png", Consts.URLs.Images.FolderPath)

                    Public Shared stats As String = String.Format("{0}ico16_stats.png", Consts.URLs.Images.FolderPath)
                    Public Shared stats_ As String = String.Format("{0}ico16_stats_.png", Consts.URLs.Images.FolderPath)

                    Public Shared play As String = String.Format("{0}ico16_play.png", Consts.URLs.Images.FolderPath)

                    Public Shared compile As String = String.Format("{0}ico16_compile.png", Consts.URLs.Images.FolderPath)

                End Class

                ''' <summary>
                ''' 24-pixel icon paths built inline.
                ''' </summary>
                Public Class x24
                    Public Shared passwordTrue As String = String.Format("{0}ico24_passwordTrue.png", Consts.URLs.Images.FolderPath)
                    Public Shared passwordFalse As String = String.Format("{0}ico24_passwordFalse.png", Consts.URLs.Images.FolderPath)


                End Class

                ''' <summary>
                ''' 32-pixel icon paths; several are format strings with a "{0}" left in them.
                ''' </summary>
                Public Class x32

                    ''' <summary>
                    ''' true_false and format_flag hold the same pattern, ".../ico32_{0}.png"; only
                    ''' the name tells them apart.
                    ''' </summary>
                    Public Shared true_false As String = String.Format("{0}ico32_{{0}}.png", Consts.URLs.Images.FolderPath)
                    ''' <summary>
                    ''' For example String.Format(format_flag, 1033) gives ".../ico32_1033.png", the
                    ''' same path as flag_1033 below.
                    ''' </summary>
                    Public Shared format_flag As String = String.Format("{0}ico32_{{0}}.png", Consts.URLs.Images.FolderPath)
                    Public Shared format_flag_ As String = String.Format("{0}ico32_{{0}}_.png", Consts.URLs.Images.FolderPath)
                    ''' <summary>
                    ''' The placeholder sits after "help_", so the filled value becomes the end of
                    ''' the file name.
                    ''' </summary>
                    Public Shared format_help As String = String.Format("{0}ico32_help_{{0}}.png", Consts.URLs.Images.FolderPath)
                    Public Shared [true] As String = String.Format("{0}ico32_true.png", Consts.URLs.Images.FolderPath)
                    Public Shared [false] As String = String.Format("{0}ico32_false.png", Consts.URLs.Images.FolderPath)

                    Public Shared [refresh] As String = String.Format("{0}ico32_refresh.png", Consts.URLs.Images.FolderPath)

                    ''' <summary>
                    ''' Written out by number; each has a matching underscore-suffixed file, the
                    ''' same naming as format_flag_.
                    ''' </summary>
                    Public Shared flag_1031 As String = String.Format("{0}ico32_1031.png", Consts.URLs.Images.FolderPath)
                    Public Shared flag_1033 As String = String.Format("{0}ico32_1033.png", Consts.URLs.Images.FolderPath)

                    Public Shared flag_1031_ As String = String.Format("{0}ico32_1031_.png", Consts.URLs.Images.FolderPath)
                    Public Shared flag_1033_ As String = String.Format("{0}ico32_1033_.png", Consts.URLs.Images.FolderPath)

                    Public Shared logout As String = String.Format("{0}ico32_logout.png", Consts.URLs.Images.FolderPath)
                    Public Shared passwordTrue As String = String.Format("{0}ico32_passwordTrue.png", Consts.URLs.Images.FolderPath)
                    Public Shared passwordFalse As String = String.Format("{0}ico32_passwordFalse.png", Consts.URLs.Images.FolderPath)
                    Public Shared duplicate As String = String.Format("{0}ico32_duplicate.png", Consts.URLs.Images.FolderPath)

                    Public Shared upload As String = String.Format("{0}ico32_upload.png", Consts.URLs.Images.FolderPath)
                    Public Shared export As String = String.Format("{0}ico32_export.png", Consts.URLs.Images.FolderPath)
                    Public Shared import As String = String.Format("{0}ico32_import.png", Consts.URLs.Images.FolderPath)
                    Public Shared search As String = String.Format("{0}ico32_search.png", Consts.URLs.Images.FolderPath)

                    Public Shared clearLogs As String = String.Format("{0}ico32_clearLogs.png", Consts.URLs.Images.FolderPath)
                    Public Shared sendMessage As String = String.Format("{0}ico32_sendMessage.png", Consts.URLs.Images.FolderPath)
                    Public Shared sendMessage_ As String = String.Format("{0}ico32_sendMessage_.png", Consts.URLs.Images.FolderPath)
                    Public Shared info As String = String.Format("{0}ico32_info.png", Consts.URLs.Images.FolderPath)
                    Public Shared cmd As String = String.Format("{0}ico32_cmd.png", Consts.URLs.Images.FolderPath)

                    Public Shared generate As String = String.Format("{0}ico32_generate.png", Consts.URLs.Images.FolderPath)

                    Public Shared exe As String = String.Format("{0}ico32_exe.png", Consts.URLs.Images.FolderPath)
                    Public Shared msi As String = String.Format("{0}ico32_msi.png", Consts.URLs.Images.FolderPath)
                    Public Shared software As String = String.Format("{0}ico32_software.png", Consts.URLs.Images.FolderPath)


                End Class

                ''' <summary>
                ''' 48-pixel icon paths.
                ''' </summary>
                Public Class x48
                    ''' <summary>
                    ''' The menu's format string: String.Format(menuIconsFormat, "save") gives
                    ''' ".../ico48_save.png", so any value passed needs a matching file in the
                    ''' images folder.
                    ''' </summary>
                    Public Shared menuIconsFormat As String = String.Format("{0}ico48_{{0}}.png", Consts.URLs.Images.FolderPath)


                    Public Shared alert As String = String.Format("{0}ico48_alert.png", Consts.URLs.Images.FolderPath)
                    Public Shared info As String = String.Format("{0}ico48_info.png", Consts.URLs.Images.FolderPath)
                    Public Shared cancel As String = String.Format("{0}ico48_cancel.png", Consts.URLs.Images.FolderPath)
                    Public Shared save As String = String.Format("{0}ico48_save.png", Consts.URLs.Images.FolderPath)
                    Public Shared save_ As String = String.Format("{0}ico48_save_.png", Consts.URLs.Images.FolderPath)
                    Public Shared saveAndClose As String = String.Format("{0}ico48_saveAndClose.png", Consts.URLs.Images.FolderPath)
                    Public Shared saveAndClose_ As String = String.Format("{0}ico48_saveAndClose_.png", Consts.URLs.Images.FolderPath)

                    Public Shared software As String = String.Format("{0}ico48_software.png", Consts.URLs.Images.FolderPath)

                    Public Shared link As String = String.Format("{0}ico48_link.png", Consts.URLs.Images.FolderPath)
                    Public Shared link_ As String = String.Format("{0}ico48_link_.png", Consts.URLs.Images.FolderPath)

                    Public Shared zip As String = String.Format("{0}ico48_zip.png", Consts.URLs.Images.FolderPath)

                    Public Shared gpo As String = String.Format("{0}ico48_gpo.png", Consts.URLs.Images.FolderPath)
                    Public Shared gpo_ As String = String.Format("{0}ico48_gpo_.png", Consts.URLs.Images.FolderPath)

                    Public Shared export As String = String.Format("{0}ico48_export.png", Consts.URLs.Images.FolderPath)
                    Public Shared import As String = String.Format("{0}ico48_import.png", Consts.URLs.Images.FolderPath)

                    Public Shared dbToServer As String = String.Format("{0}ico48_dbToServer.png", Consts.URLs.Images.FolderPath)
                    Public Shared serverToDb As String = String.Format("{0}ico48_serverToDb.png", Consts.URLs.Images.FolderPath)
                    Public Shared sync As String = String.Format("{0}ico48_sync.png", Consts.URLs.Images.FolderPath)
                    Public Shared sync_ As String = String.Format("{0}ico48_sync_.png", Consts.URLs.Images.FolderPath)
                    Public Shared checkDb As String = String.Format("{0}ico48_checkDb.png", Consts.URLs.Images.FolderPath)
                    Public Shared pdf As String = String.Format("{0}ico48_pdf.png", Consts.URLs.Images.FolderPath)
                    Public Shared downloadfile As String = String.Format("{0}ico48_downloadfile.png", Consts.URLs.Images.FolderPath)

                    Public Shared generate As String = String.Format("{0}ico48_generate.png", Consts.URLs.Images.FolderPath)


                End Class

                Public Class x128
                End Class
            End Class
        End Class
    End Class

    ''' <summary>
    ''' Skin and CSS class names used throughout the pages.
    ''' </summary>
    Public Class Style
        ''' <summary>
        ''' A compile-time constant that the CSS and image folder paths are built from; being a
        ''' Const, it has no initialization order of its own.
        ''' </summary>
        Public Const Skin As String = "default"

        ''' <summary>
        ''' Skin names for the Telerik controls, one per control type so each can be changed on its
        ''' own; all are currently the same value.
        ''' </summary>
        Public Class Telerik
            Public Class Skins

                Public Const Ajax As String = "Default"
                Public Const ComboBox As String = "Default"
                Public Const Editor As String = "Default"
                Public Const Grid As String = "Default"
                Public Const TabStrip As String = "Default"
                Public Const Upload As String = "Default"
                Public Const Window As String = "Default"
                Public Const DatePicker As String = "Default"

            End Class
        End Class

        ''' <summary>
        ''' CSS class names; each must match a class defined in the skin's style sheets.
        ''' </summary>
        Public Class CssClasses

            Public Class Login

                Public Const div_login As String = "div_login"

            End Class

            ''' <summary>
            ''' Classes shared across pages.
            ''' </summary>
            Public Class Common

                Public Const hidUpdate As String = "hidUpdate"
                ''' <summary>
                ''' Pairs with Controls.ZClip.CopyAttribute for the copy-to-clipboard markup.
                ''' </summary>
                Public Const ZClip As String = "zclip"
                Public Const WizardBox As String = "wizardBox"
                Public Const WizardBox2 As String = "wizardBox2"

                Public Const tBoxDisabled As String = "tBoxDisabled"

                Public Const filterResultCuNr As String = "filterResultCuNr"
                Public Const filterResultInvNr As String = "filterResultInvNr"
                Public Const filterResultLicenseKey As String = "filterResultLicenseKey"
                Public Const filterResultPhoneId As String = "filterResultPhoneId"
                Public Const valInputSimul As String = "valInputSimul"
            End Class

            ''' <summary>
            ''' Classes used by the master page layout.
            ''' </summary>
            Public Class MasterPage
                Public Const masterpage As String = "masterpage"
                Public Const table_w100 As String = "table_w100"
                Public Const table_h100 As String = "table_h100"

                Public Const div_serverInfo As String = "div_serverInfo"
                Public Const div_nav As String = "div_nav"
                Public Const div_info As String = "div_info"
                Public Const div_demo As String = "div_demo"
                Public Const div_buttons As String = "div_buttons"
                Public Const nav_item As String = "nav_item"
                Public Const nav_wrapper As String = "nav_wrapper"
                Public Const nav_caption As String = "nav_caption"

                ''' <summary>
                ''' alertGreen and alertRed use the same class names as in Popup, so one style sheet
                ''' rule can serve both.
                ''' </summary>
                Public Const lbl_alert As String = "lbl_alert"
                Public Const alertGreen As String = "alertGreen"
                Public Const alertRed As String = "alertRed"
            End Class

            ''' <summary>
            ''' Duplicates of the MasterPage alert names, kept separate so popup pages need not
            ''' refer to the master page group.
            ''' </summary>
            Public Class Popup
                Public Const alertGreen As String = "alertGreen"
                Public Const alertRed As String = "alertRed"

            End Class

        End Class

    End Class

    ''' <summary>
    ''' Types for import and export.
    ''' </summary>
    Public Class ImportExport
        ''' <summary>
        ''' No explicit values, so members number from 0 in declaration order; inserting a member
        ''' renumbers those after it and any stored numbers would shift.
        ''' </summary>
        Public Enum ExportType
            WholeDatabase
            Schemes
            Groups
            Accounts
        End Enum

    End Class

    ''' <summary>
    ''' Simple filter objects with a field to match and a text value.
    ''' </summary>
    Public Class Filter
        ''' <summary>
        ''' A filter on a single account field.
        ''' </summary>
        Public Class Accounts

            ''' <summary>
            ''' NotSet comes first and so is 0, which is also the default of a fresh fieldType
            ''' variable.
            ''' </summary>
            Public Enum fieldType
                NotSet
                Description
                DisplayName
                Username
                IntUsername
                CostUnit
            End Enum

            ''' <summary>
            ''' Public mutable fields; the parameterless constructor leaves NotSet and "" in place,
            ''' so code using this filter should treat NotSet as no filter.
            ''' </summary>
            Public field As fieldType = fieldType.NotSet
            Public value As String = ""
            Public Sub New()

            End Sub

            ''' <summary>
            ''' Copies both arguments as given; a Nothing value is stored as Nothing, replacing the
            ''' "" default.
            ''' </summary>
            Public Sub New(ByVal filterField As fieldType, ByVal filterValue As String)
                [field] = filterField
                value = filterValue
            End Sub
        End Class

        ''' <summary>
        ''' A contact filter that also carries a group value alongside the field and value.
        ''' </summary>
        Public Class Contacts

            Public Enum fieldType
                NotSet
                Name
                PhoneNumber
                Entity
                AccountSlot
            End Enum

            ''' <summary>
            ''' Defaults mirror Accounts: NotSet and empty strings until a constructor or caller
            ''' sets them.
            ''' </summary>
            Public field As fieldType = fieldType.NotSet
            Public value As String = ""
            Public group As String = ""
            Public Sub New()

            End Sub

            ''' <summary>
            ''' Sets all three fields in one call, with no checks; the arguments are stored
            ''' unchanged.
            ''' </summary>
            Public Sub New(ByVal filterField As fieldType, ByVal filterValue As String, ByVal filterGroup As String)
                [field] = filterField
                value = filterValue
                group = filterGroup
            End Sub
        End Class

    End Class

End Class
