' Rows of the licensing tables as the licensing pages and handlers read them.
Partial Public Class Structures

  Partial Public Class DB

    ''' <summary>An API IP restriction: the addresses and the schemes they may ask for (';'-lists).</summary>
    Public Class ninja_keys_license_API_IP_restrictions
      Public Property GUID As String = ""
      Public Property Description As String = ""
      Public Property IPAddresses As String = ""
      Public Property SchemeGUIDs As String = ""
      ''' <summary>The schemes of SchemeGUIDs with their descriptions (filled by the query when asked).</summary>
      Public Property Schemes As New List(Of Scheme)

      Public ReadOnly Property IPs As List(Of String)
        Get
          Return Split(IPAddresses, ";").Where(Function(s) s.Trim <> "").ToList
        End Get
      End Property

      Public Class Scheme
        Public Property GUID As String = ""
        Public Property Description As String = ""
      End Class
    End Class

    ''' <summary>A billing hard copy without its PDF, as the hard-copy list gives it.</summary>
    Public Class ninja_keys_request_license_calculation_hardcopy
      Public Property GUID As String = ""
      Public Property Year As Integer
      Public Property Month As Integer
      Public Property DataLength As Integer
    End Class

  End Class

End Class
