' The rights the configuration page asks for, under its names (the numbers are those of Enums.Rights).
Partial Public Class Consts

    Public Enum Rights As Integer
        ManagementConfiguration_Show = 91
        ManagementConfiguration_Edit = 92
    End Enum

End Class
