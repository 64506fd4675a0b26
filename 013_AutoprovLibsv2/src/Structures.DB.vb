' Structures of the editor's tables and files that the rest of the code names (rows are read into
' them by HelpersObnorelPublic.Data.DataTableToList, column by column of the same name).
Partial Public Class Structures

  ''' <summary>The stored application configuration (see AutoprovLibs.v2.Config).</summary>
  <Serializable>
  Public Class Config
    ''' <summary>
    ''' Each entry is one configured database connection. Config is marked Serializable, so every
    ''' type reachable from its fields must be serializable too, which is why dbConnection below
    ''' carries the attribute.
    ''' </summary>
    Public dbConnections As New List(Of dbConnection)
    Public AppCheckDB As Boolean
    Public AppInit As Boolean
    Public AutoBackup As Boolean
    Public AutoBackupTimer As Integer

    <Serializable>
    Public Class dbConnection
      Public Index As Integer
      Public ID As String = ""
      ''' <summary>
      ''' Starts at -1 rather than 0, so an entry whose type was never assigned can be told apart
      ''' from one assigned 0.
      ''' </summary>
      Public Type As Integer = -1
      Public ConnectionString As String = ""
    End Class
  End Class

  Public Class DB

    ''' <summary>
    ''' DataTableToList fills these fields by matching column names, so renaming a field cuts it off
    ''' from its column. Flags such as active, isBrand, disablePoll and Deleted are Integer, not
    ''' Boolean, and are compared as numbers. Structures.schemes.vb adds the
    ''' AlternativeSetupTemplate field to this class.
    ''' </summary>
    Public Class Scheme
      Public GUID As String = ""
      Public Description As String = ""
      Public active As Integer
      Public isBrand As Integer
      Public phoneId As String = ""
      Public disablePoll As Integer
      Public pollTimer As Integer
      Public priorPoll As Integer
      Public pollIndex As Integer
      ''' <summary>
      ''' Takes the form SoftwareNEW.GetVersionInfo matches: "8.5.0/1234" needs product version
      ''' 8.5.0 and file version 1234, "8.5.0" alone accepts any build, and "" takes the highest
      ''' version found.
      ''' </summary>
      Public setupTemplate As String = ""
      Public brandId As Integer
      Public ACSActive As Integer
      Public ACSServer As String = ""
      Public maxLicences As Integer
      Public validUntil As Date = New Date(1899, 12, 31)
      Public trialDays As Integer
      Public forceDisplayName As Integer
      Public forceUsername As Integer
      Public forceAuthUsername As Integer
      Public forcePassword As Integer
      ''' <summary>
      ''' A column value of 0 maps to PrimaryServer and 1 to FullbackServer, and a field that is
      ''' never set is also PrimaryServer.
      ''' </summary>
      Public fetchUrlSequence As AutoprovConsts.fetchUrlSequence
      Public Deleted As Integer
      Public HasAlternativeSetupTemplate As Boolean
    End Class

    Public Class Params
      Public GUID As String = ""
      Public SchemeGUID As String = ""
      Public paramsType As Integer
      Public params As String = ""
    End Class

    Public Class poll_counter
      Public TimeSlice As Date
      Public PollCount As Integer
    End Class

    ''' <summary>A poll count per time slice as the query returns it (epoch seconds).</summary>
    Public Class poll_counter_temp
      Public TimeSlice As Long
      Public PollCount As Integer
    End Class

    ''' <summary>
    ''' Structures.DB.accounts.vb adds WebSite and Email to this class. They have no table column,
    ''' so rows read into this class leave them at "".
    ''' </summary>
    Public Class Contact
      Public GUID As String = ""
      Public SchemeGUID As String = ""
      Public GroupGUID As String = ""
      Public ExternGUID As String = ""
      Public Persistent As Boolean
      Public [ReadOnly] As Boolean
      Public Firstname As String = ""
      Public Lastname As String = ""
      Public Company As String = ""
      Public Position As String = ""
      Public SDI As String = ""
      Public Street As String = ""
      Public Zip As String = ""
      Public City As String = ""
      Public Country As String = ""
      Public Phone1 As String = ""
      Public Phone2 As String = ""
      Public Phone3 As String = ""
      Public Phone4 As String = ""
      Public Entity As String = ""
      Public AccountSlot As Integer
      Public IsPresenceRelevant As Boolean
      Public Remark As String = ""
    End Class

    Public Class ContactGroup
      Public Property GUID As String = ""
      Public Property SchemeGUID As String = ""
      Public Property ExternGUID As String = ""
      Public Property Persistent As Boolean
      Public Property [ReadOnly] As Boolean
      Public Property Expanded As Boolean
      Public Property Designation As String = ""
    End Class

  End Class

  Public Class LicenseCalculationScheme
    Public SchemeGUID As String = ""
    Public SchemeDesc As String = ""
    Public CustomerGUID As String = ""
    Public CustomerDesc As String = ""
  End Class

  Public Class LicensePricing
    Public GUID As String = ""
    Public CustomerGUID As String = ""
    Public SchemeGUID As String = ""
    Public SchemeDesc As String = ""
    Public CalculationStart As Date
    Public UnitPrice As Double
  End Class

  ''' <summary>The billing customers and their schemes, read from extern_scheme_definitions.xml.</summary>
  Public Class ExternSchemesDefinition
    ''' <summary>
    ''' With no XmlRoot attribute, the root element must be named ExternSchemesDefinition.
    ''' XmlElement on the list makes each customer a repeated &lt;customer&gt; child with no
    ''' wrapping element.
    ''' </summary>
    <Xml.Serialization.XmlElement("customer")>
    Public Customers As New List(Of Customer)

    Public Class Customer
      ''' <summary>
      ''' An attribute missing from the XML leaves its field at the "" default.
      ''' </summary>
      <Xml.Serialization.XmlAttribute("guid")> Public CustomerGUID As String = ""
      <Xml.Serialization.XmlAttribute("description")> Public Description As String = ""
      <Xml.Serialization.XmlElement("scheme")> Public ExternSchemes As New List(Of ExternScheme)

      Public Class ExternScheme
        <Xml.Serialization.XmlAttribute("guid")> Public SchemeGUID As String = ""
        <Xml.Serialization.XmlAttribute("description")> Public Description As String = ""
      End Class
    End Class
  End Class

End Class
