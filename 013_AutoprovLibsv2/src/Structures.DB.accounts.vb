' Rows of the accounts and credentials tables as the batch grids read them (HelpersObnorelPublic.Data.DataTableToList
' fills them column by column; pcInfo "type|value" is split by the caller into PcInfoType and PcInfoString), and the
' contact fields a CSV import line carries beyond the table (web site and e-mail; not stored).
Partial Public Class Structures

  Partial Public Class DB

    Public Class Accounts
      Public GUID As String = ""
      Public SchemeGUID As String = ""
      Public GroupGUID As String = ""
      Public Active As Boolean
      Public description As String = ""
      Public pollIndex As Integer
      Public intUsername As String = ""
      Public intPassword As String = ""
      Public PcInfo As String = ""
      Public PcInfoType As Integer
      Public PcInfoString As String = ""
      Public CostUnit As String = ""
    End Class

    Public Class AccountCredentials
      Public GUID As String = ""
      Public AccountGUID As String = ""
      Public CredentialsIndex As Integer
      Public DisplayName As String = ""
      Public Username As String = ""
      Public AuthUsername As String = ""
      Public Password As String = ""
    End Class

    Partial Public Class Contact
      Public WebSite As String = ""
      Public Email As String = ""
    End Class

  End Class

End Class
