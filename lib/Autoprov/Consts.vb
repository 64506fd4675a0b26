' The application's constants (Autoprov.Consts).
Namespace Autoprov.Consts

    Public Class App
        ''' <summary>The proxy index of a device's own account credentials.</summary>
        Public Const DEVICE_ACCOUNT_INDEX As Integer = 0
    End Class

End Namespace
