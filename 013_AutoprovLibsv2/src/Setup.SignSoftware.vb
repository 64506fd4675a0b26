' The software setup's code signing, as wt-accounts' Setup.vb has it (same member; this file goes when that one lands).
Partial Public Class Setup

    ''' <summary>Stand-in for the vendor's code signing tool: signs nothing, leaves the file unsigned and returns False.</summary>
    Public Shared Function SignSoftware(path As String) As Boolean
        Return False
    End Function

End Class
