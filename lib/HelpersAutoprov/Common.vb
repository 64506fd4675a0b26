' The application's helper library (HelpersAutoprov): checks on the licence's customer.
Namespace HelpersAutoprov

    Public Class Common

        ''' <summary>The customer GUID of the editor's maker, whose licences may use the vendor's own pages.</summary>
        Private Const VendorCustomerGUID As String = "9f3c1a7e5b2d4c8e8a6f0b1d2e3c4a5f"

        ''' <summary>True when the licence's customer is the editor's maker.</summary>
        Public Shared Function IsMelvaRex(customerGUID As Object) As Boolean
            Return String.Equals(CStr(If(customerGUID, "")), VendorCustomerGUID, StringComparison.OrdinalIgnoreCase)
        End Function

        ''' <summary>True when the licence is the maker's and the agent is a super-admin.</summary>
        Public Shared Function IsMelvaRexSuperAdmin(customerGUID As Object, agentType As Object) As Boolean
            Return IsMelvaRex(customerGUID) AndAlso CInt(agentType) = HelpersObnorelPublic.Enums.AgentType.SuperAdmin
        End Function

        Public Shared Function IsGlobalIpTelSuperAdmin(customerGUID As Object, agentType As Object) As Boolean
            Return IsMelvaRexSuperAdmin(customerGUID, agentType)
        End Function

        Public Shared Function IsGlobalAldeVanSuperAdmin(customerGUID As Object, agentType As Object) As Boolean
            Return IsMelvaRexSuperAdmin(customerGUID, agentType)
        End Function

        ''' <summary>True when the licence's CPU id is one of this machine's (holderCpuID: ';'-separated).</summary>
        Public Shared Function IsValidCpuId(cpuID As Object, holderCpuID As Object) As Boolean
            Dim id As String = CStr(If(cpuID, ""))
            If id = "" Then Return False
            Return Array.Exists(CStr(If(holderCpuID, "")).Split(";"c), Function(h) String.Equals(h.Trim, id, StringComparison.OrdinalIgnoreCase))
        End Function

    End Class

End Namespace
