' The maker's general helper library (HelpersObnorelPublic): languages by their LCID, for formatting.
Namespace HelpersObnorelPublic

    Public Enum LanguageCodes
        German = 1031
        Deutsch = German
        deDE = German
        ITA = 1040
    End Enum

End Namespace
