' Groups plain data classes used across the library as nested types: scheme and setup template
' records, XML-mapped contact entries, a licensing query filter, and request and response shapes
' for database connection checks, license statistics and poll-reload results. Most members are
' auto-properties with no logic. The behaviour lies in SetupTemplate.SetValues, the two Filter
' constructors and the error classes, which turn an enum value into readable text.
Imports HelpersObnorelPublic
Imports HelpersAutoprov

Public Class Structures

  Public Class Schemes

    Public Class Scheme
      Public Property SchemeGUID As String
      Public Property Description As String
    End Class

  End Class

  Public Class SetupTemplate

    Public Property BrandID As Integer
    Public Property BrandName As String
    Public Property Version As String
    Public Property Build As String
    Public Property IntSoftwareVersion As Integer
    Public Property FilePath As String

    ''' <summary>
    ''' Normalises the template after its properties are filled. Version and Build are trimmed
    ''' first, so IntSoftwareVersion is computed from the trimmed Version. VB's Trim turns Nothing
    ''' into an empty string, so both text fields are non-Nothing afterwards.
    ''' </summary>
    Public Sub SetValues()

      Me.Version = Trim(Me.Version)
      Me.Build = Trim(Me.Build)
      Me.IntSoftwareVersion = SoftwareNEW.SoftwareVersionToInteger(Me.Version)
    End Sub
  End Class

  Public Class Contacts
    ''' <summary>
    ''' The XmlElement and XmlAttribute names fix how XmlSerializer maps these classes to XML.
    ''' Renaming a property keeps the XML name given in its attribute, while changing an attribute
    ''' string changes the document format.
    ''' </summary>
    <Xml.Serialization.XmlElement("Group")>
    Public Property Group As xGroup

    Public Class xGroup
      <Xml.Serialization.XmlAttribute("ID")> Public Property ID As String
      <Xml.Serialization.XmlAttribute("Designation")> Public Property Designation As String
      <Xml.Serialization.XmlAttribute("Expanded")> Public Property Expanded As Boolean
    End Class

    Public Class xContactItem
      <Xml.Serialization.XmlAttribute("ID")> Public Property ID As String
      <Xml.Serialization.XmlAttribute("FirstName")> Public Property FirstName As String
      <Xml.Serialization.XmlAttribute("LastName")> Public Property LastName As String
      <Xml.Serialization.XmlAttribute("Company")> Public Property Company As String
      <Xml.Serialization.XmlAttribute("Position")> Public Property Position As String
      <Xml.Serialization.XmlAttribute("EMail")> Public Property EMail As String
      <Xml.Serialization.XmlAttribute("WebSite")> Public Property WebSite As String
      <Xml.Serialization.XmlAttribute("Street")> Public Property Street As String
      <Xml.Serialization.XmlAttribute("Zip")> Public Property Zip As String
      <Xml.Serialization.XmlAttribute("City")> Public Property City As String
      <Xml.Serialization.XmlAttribute("Country")> Public Property Country As String
      <Xml.Serialization.XmlAttribute("Phone1")> Public Property Phone1 As String
      <Xml.Serialization.XmlAttribute("Phone2")> Public Property Phone2 As String
      <Xml.Serialization.XmlAttribute("Phone3")> Public Property Phone3 As String
      <Xml.Serialization.XmlAttribute("Phone4")> Public Property Phone4 As String
      <Xml.Serialization.XmlAttribute("Remark")> Public Property Remark As String
      <Xml.Serialization.XmlAttribute("SDI")> Public Property SDI As Integer
      <Xml.Serialization.XmlElement("BuddyInfo")> Public Property BuddyInfo As xBuddyInfo

    End Class

    Public Class xBuddyInfo
      <Xml.Serialization.XmlAttribute("Entity")> Public Property Entity As String
      <Xml.Serialization.XmlAttribute("EntityAlias")> Public Property EntityAlias As String
      <Xml.Serialization.XmlAttribute("AccountSlot")> Public Property AccountSlot As Integer
      <Xml.Serialization.XmlAttribute("IsPresenceActive")> Public Property IsPresenceActive As Boolean
      <Xml.Serialization.XmlAttribute("IsBLFActive")> Public Property IsBLFActive As Boolean
    End Class

  End Class

  Public Class Licensing

    Public Class Filter
      Public Property SchemeGUID As String
      Public Property CustomerNumber As String
      Public Property InvoiceNumber As String
      Public Property LicenseKey As String
      Public Property PhoneID As String
      Public Property TrialKeys As ShowTrials
      Public Property Deleted As ShowDeleted
      Public Property PageIndex As Integer
      Public Property PageSize As Integer

      ''' <summary>
      ''' -1 means no filtering on the flag, and 0 or 1 selects one side. Because 0 is the enum
      ''' default, a Filter built with the parameterless constructor already has ShowNotTrials and
      ''' ShowOnlyNotDeleted.
      ''' </summary>
      Public Enum ShowTrials
        All = -1
        ShowNotTrials = 0
        ShowOnlyTrials = 1
      End Enum

      Public Enum ShowDeleted
        All = -1
        ShowOnlyNotDeleted = 0
        ShowOnlyDeleted = 1
      End Enum

      ''' <summary>
      ''' Leaves every string Nothing and PageIndex and PageSize at 0. The other overload sets empty
      ''' strings and an explicit page size.
      ''' </summary>
      Sub New()

      End Sub

      ''' <summary>
      ''' Starts at the first page (PageIndex 0), with text criteria empty rather than Nothing, and
      ''' hides trial and deleted keys by default.
      ''' </summary>
      Sub New(mPageSize As Integer)
        Me.SchemeGUID = ""
        Me.CustomerNumber = ""
        Me.InvoiceNumber = ""
        Me.LicenseKey = ""
        Me.PhoneID = ""
        Me.TrialKeys = ShowTrials.ShowNotTrials
        Me.Deleted = ShowDeleted.ShowOnlyNotDeleted
        Me.PageIndex = 0
        Me.PageSize = mPageSize
      End Sub

    End Class

  End Class

  Public Class HandlerRequest

    Public Class DbConnection
      Public Property ConnectionType As SQL2.dbTypes
      Public Property FilePath As String
      Public Property Host As String
      Public Property Port As Integer
      Public Property Database As String
      Public Property User As String
      Public Property Password As String
      Public Property Timeout As Integer
    End Class

  End Class

  Public Class HandlerResponse

    Public Class DbConnection
      ''' <summary>
      ''' Initialised inline, so Errors is an empty list rather than Nothing on a new instance.
      ''' </summary>
      Public Property Errors As New List(Of [Error])
      Public Property CouldOpenConnection As Boolean

      Public Class [Error]
        Public ErrorType As ErrorType
        Public ErrorTypeString As String

        Public Sub New(aErrorType As ErrorType, Optional additionalErrorString As String = "")
          Me.ErrorType = aErrorType
          ' Builds readable text from the enum name, so Cannot_open_database_connection becomes
          ' "Cannot open database connection".
          Me.ErrorTypeString = Replace(ErrorType.GetName(GetType(ErrorType), Me.ErrorType), "_", " ")

          ' Extra text is appended after a space only when it compares greater than "". With
          ' "timeout" the result is "Cannot open database connection timeout", while Nothing or ""
          ' leaves the name unchanged.
          If additionalErrorString > "" Then Me.ErrorTypeString = String.Format("{0} {1}", Me.ErrorTypeString, additionalErrorString)
        End Sub
      End Class

      Public Enum ErrorType
        Cannot_open_database_connection
      End Enum
    End Class

    Public Class LicenseStats
      Public Property LicenseDay As Date
      Public Property LicenseCounter As Decimal
      Public Property SchemeGUID As String
      Public Property SchemeDescription As String
    End Class

    Public Class PollReload
      ''' <summary>
      ''' Errors starts as an empty list, and Done is False until it is set.
      ''' </summary>
      Public Property Errors As New List(Of [Error])
      Public Property Done As Boolean

      Public Class [Error]
        Public ErrorType As ErrorType
        Public ErrorTypeString As String

        Public Sub New(aErrorType As ErrorType, Optional additionalErrorString As String = "")
          Me.ErrorType = aErrorType
          ' Follows the same text rule as DbConnection.Error: Session_expired with "x" gives
          ' "Session expired x", and Not_enough_rights_to_proceed with no extra text gives "Not
          ' enough rights to proceed".
          Me.ErrorTypeString = Replace(ErrorType.GetName(GetType(ErrorType), Me.ErrorType), "_", " ")

          If additionalErrorString > "" Then Me.ErrorTypeString = String.Format("{0} {1}", Me.ErrorTypeString, additionalErrorString)
        End Sub
      End Class

      Public Enum ErrorType
        Session_expired
        Not_enough_rights_to_proceed
      End Enum

    End Class

  End Class

End Class
