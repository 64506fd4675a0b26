Option Strict On
Option Explicit On


Namespace ASP
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class global_asax
        Inherits Global.AutoprovLibs.v2.Global

        Private Shared __initialized As Boolean

        Public Sub New()
            MyBase.New()
            ' The flag is Shared, so only the first global_asax built in the app domain sets it;
            ' later instances find it already True.
            If (global_asax.__initialized = False) Then
                global_asax.__initialized = True
            End If
        End Sub

    End Class
End Namespace
