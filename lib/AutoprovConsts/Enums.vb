' The application's constants library (AutoprovConsts): the enums and constants the code names.
' Right numbers are those of AutoprovLibs.v2.Enums.Rights (view right odd, edit right the next number).
Namespace AutoprovConsts

    ''' <summary>
    ''' Params.paramsType stores these as plain integers, so rows carry the numbers, not the names;
    ''' libParams.GetParams asks for DefaultParams, 10.
    ''' </summary>
    Public Enum ParamsTypes
        none = 0
        ParamsOnErrorMessages = 1
        Company = 2
        ''' <summary>
        ''' The brackets let the keyword Default serve as a member name; code refers to it as
        ''' ParamsTypes.Default.
        ''' </summary>
        [Default] = 3
        Variables = 4
        Setup = 5
        Accounts = 6
        gpo = 7
        XmlParametersEditor = 8
        AlternativeSetup = 9
        DefaultParams = 10
        DefaultModificationsRemove = 11
        DefaultModificationsDefault = 12
    End Enum

    Public Enum Polls
        ''' <summary>
        ''' -1 lies below None, so an unknown poll state stays distinct from an explicit 0.
        ''' </summary>
        Undefined = -1
        None = 0
        IDLE = 1
        ''' <summary>2: scheme.aspx leaves this value out of a scheme's choices, as Queries2.Accounts does by name.</summary>
        Disabled_by_scheme = 2
        HOLD = 3
        Reload = 4
        OnedriveDownloadLog = 5
    End Enum

    ''' <summary>
    ''' Scheme.fetchUrlSequence uses this enum, and a new Scheme starts at 0, PrimaryServer.
    ''' </summary>
    Public Enum fetchUrlSequence
        PrimaryServer = 0
        FullbackServer = 1
    End Enum

    Public Enum FormType
        None = 0
        Popup = 1
    End Enum

    Public Enum MessageTypes
        Welcome = 1
        Information = 2
        Warning = 3
        [Error] = 4
    End Enum

    Public Enum ErrorTypes
        None = 0
        Unknown_Account = 1
        Wrong_Password = 2
        Scheme_Not_Active = 3
        Scheme_Deleted = 4
        No_Licence = 5
        Polling_Disabled = 6
    End Enum

    ''' <summary>
    ''' Accounts.PcInfoType holds one of these after the caller splits pcInfo: "2|PC01" gives
    ''' PcInfoType 2, ComputerName, and PcInfoString "PC01".
    ''' </summary>
    Public Enum PcInfoTypes
        Disabled = 0
        All = 1
        ComputerName = 2
        User = 3
        Domain = 4
        Workgroup = 5
        Ip = 6
    End Enum

    Public Enum PhoneActivationStatus
        Unregistered = 0
        Registered = 1
    End Enum

    ''' <summary>The param types of base_params.xml (the numbers 008's BaseParams reads too); the editor draws a
    ''' type by one name and its save reads it by the other.</summary>
    Public Enum XmlParamsTypes
        ''' <summary>
        ''' Each number has two names. Parsing either name gives the same value, but ToString or
        ''' GetName on a value may return either name, so code should compare values, not names.
        ''' Numbers 6 to 8 have no name and print as digits.
        ''' </summary>
        str = 1
        textbox_s = 1
        bool = 2
        checkbox_b_s = 2
        list = 3
        combobox_s = 3
        password = 4
        password_encrypted_sip = 4
        uploadFile = 5
        integer_u_b = 5
        multiLineStr = 9
        listmbox_u_s = 9
        hiddenStr = 10
        ignored = 10
        separator = 11
        separatorLine = 12
        separatorText = 13
    End Enum

    Public Class AgentRights
        Public Const phoneParamsSchemes_show As Integer = 21
        Public Const phoneParamsSchemes_edit As Integer = 22
        Public Const contacts_show As Integer = 25
        Public Const groups_show As Integer = 33
        Public Const phoneParams_show As Integer = 41
        Public Const phoneParams_edit As Integer = 42
        Public Const editor_builder_phone_params_errorParams_show As Integer = 45
        Public Const editor_builder_phone_params_errorParams_edit As Integer = 46
        Public Const statsSchemes_show As Integer = 67
        ''' <summary>
        ''' brandFiles_show and brandSetups_show share 81, so a check on one is a check on the
        ''' other.
        ''' </summary>
        Public Const brandFiles_show As Integer = 81
        Public Const brandSetups_show As Integer = 81

        Public Class LicenseCalculation
            Public Const show As Integer = 131
            Public Const edit As Integer = 132
        End Class
    End Class

    Public Class AgentTypes
        Public Const ResellerAdmin As Integer = 3
    End Class

    Public Class Permits
        Public Const Show_MessagesEditor As Integer = 51
        Public Const Edit_MessagesEditor As Integer = 52
    End Class

    Public Class RightTypes
        Public Const Builder_GroupParameters_Accounts_Credentials_Show As Integer = 31
        Public Const Builder_GroupParameters_Accounts_Credentials_Edit As Integer = 32
    End Class

    Public Class EditorRights
        Public Class Scheme
            ''' <summary>
            ''' This 22 and the 32 under Account equal AgentRights.phoneParamsSchemes_edit and
            ''' RightTypes.Builder_GroupParameters_Accounts_Credentials_Edit, so a check by number
            ''' cannot tell these rights apart.
            ''' </summary>
            Public Const Send_Poll_Messages As Integer = 22
        End Class
        Public Class Group
            Public Const Send_Poll_Messages As Integer = 34
        End Class
        Public Class Account
            Public Const Send_Poll_Messages As Integer = 32
        End Class
    End Class

    Public Class Software
        Public Class FetchURL
            ' Query-string names of a phone's fetch URL, and their values: the placeholders the phone fills in, joined by '|'.
            Public Class Names
                ''' <summary>
                ''' Each name pairs with the Values constant of the same member name, giving for
                ''' example sippwd=%%intpassword%%|%%password%%.
                ''' </summary>
                Public Const Base As String = "base"
                Public Const SipUserData As String = "sipuser"
                Public Const SipUserPwd As String = "sippwd"
            End Class
            Public Class Values
                Public Const Base As String = "%%winuser%%|%%winworkgroup%%|%%windomain%%|%%wincomputername%%|%%winlocalip%%|%%license_id%%|%%oldlicense_id%%|%%lcid%%|%%tagstr%%"
                Public Const SipUserData As String = "%%intusername%%|%%userid%%|%%authusername%%|%%displayname%%"
                Public Const SipUserPwd As String = "%%intpassword%%|%%password%%"
            End Class
        End Class
    End Class

    Public Class Intern
        Public Enum SettingType
            LOGO_BIG = 1
            Setting_Global_LogoForDlg = 2
        End Enum

        Public Enum MessageLevel
            Scheme = 1
            Group = 2
            Account = 3
            ''' <summary>
            ''' These alias the three levels above: EMessageLevel_SelectedScheme and Scheme are both
            ''' 1, and either can be used.
            ''' </summary>
            EMessageLevel_SelectedScheme = Scheme
            EMessageLevel_SelectedGroup = Group
            EMessageLevel_SelectedAccount = Account
        End Enum

        Public Enum MessagePosition
            ''' <summary>
            ''' Center is 0, so a MessagePosition that is never set means Center.
            ''' </summary>
            Center = 0
            Top = 1
            Bottom = 2
        End Enum

        Public Class Application
            ' The date this build of the editor was made.
            Public Shared ReadOnly CompilationDate As Date = IO.File.GetLastWriteTime(GetType(Application).Assembly.Location)
        End Class
    End Class

End Namespace
