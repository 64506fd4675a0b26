''' <summary>Why the licence service answered a phone's poll in demo mode (column Reason of the forced-demo
''' poll logs).</summary>
Partial Public Module Enums

    Public Enum ForceDemoReason
        Unknown = 0
        KeyNotFound = 1
        KeyInactive = 2
        KeyExpired = 3
        KeyDeleted = 4
        NoFreeSeat = 5
    End Enum

End Module
