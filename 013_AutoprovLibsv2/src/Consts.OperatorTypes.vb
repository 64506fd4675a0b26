Partial Public Class Consts

    ''' <summary>The right numbers the legacy accounts page checks (Enums.Rights: groups 33/34, group params 35/36, accounts 31/32).</summary>
    Public Class OperatorTypes
        Public Class Rights
            Public Const Accounts_AccountsAuth_Show As Integer = 31
            Public Const Accounts_AccountsAuth_Edit As Integer = 32
            Public Const Accounts_Groups_Show As Integer = 33
            Public Const Accounts_Groups_Edit As Integer = 34
            Public Const Accounts_GroupsParams_Show As Integer = 35
            Public Const Accounts_GroupsParams_Edit As Integer = 36
        End Class
    End Class

End Class
