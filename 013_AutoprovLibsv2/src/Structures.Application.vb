' Structures the editor shares with the autoprovisioning service (it reads them from the service's answers).
Partial Public Class Structures

  Public Class Application

    ''' <summary>A request the autoprovisioning service received (its buffer, shown by cmd.aspx).</summary>
    Public Class HttpIncomingRequest
      ''' <summary>When it arrived, in seconds (Date.Ticks / 10000000).</summary>
      Public timestamp As Long
      Public pathAndQuery As String
    End Class

  End Class

End Class
