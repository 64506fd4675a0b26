' The application's shared library (AutoprovSharedLibs): helpers of the licence keys.
Namespace AutoprovSharedLibs

    Public Class Helpers

        ''' <summary>The billing multiple of a licence key: its counter (at least 1); 0 for a test key.</summary>
        Public Shared Function GetFactor(isTestKey As Boolean, licenseCounter As Integer) As Double
            If isTestKey Then Return 0
            Return Math.Max(1, licenseCounter)
        End Function

    End Class

End Namespace
