' Holds per-session settings for the calling code: page sizes for several record lists, a page
' title, a software folder path, account and contact filters, the current agent, the UI language
' and a brands flag. The constructor seeds defaults from Consts.ConfigManager. The getters then
' add a second layer of fallbacks, so readers get a usable value when a field is zero, empty or
' Nothing.
Imports HelpersObnorelPublic
Imports HelpersAutoprov

Public Class SessionVars

#Region "PROPERTIES"

#Region "Initialisation"

  ''' <summary>
  ''' Backing fields for the recordset counts. New seeds them, and their getters below turn a stored
  ''' 0 into 20.
  ''' </summary>
  Private pSys_recordsetCountSchemes As Integer
  Private pSys_recordsetCountGroups As Integer
  Private pSys_recordsetCountAccounts As Integer
  Private pSys_recordsetCountAgents As Integer
  Private pSys_recordsetCountLogs As Integer
  Private pSys_recordsetCountAllLogs As Integer
  Private pSys_pageTitle As String
  ''' <summary>
  ''' Stays empty until sys_softwareFolderPath is first read or explicitly set.
  ''' </summary>
  Private pSys_softwareFolderPath As String
  Private pBrands As Boolean
#End Region

#Region "Filter"

  Private _filterAccounts As Consts.Filter.Accounts
  Public Property filterAccounts() As Consts.Filter.Accounts
    Get
      ' When the field is Nothing, a fresh Accounts is returned but not stored, so edits made to
      ' it are kept only if it is assigned back through the setter. IIf evaluates both arguments,
      ' so a new Accounts is constructed on every read, even when the field is set.
      Return IIf(_filterAccounts Is Nothing, New Consts.Filter.Accounts, _filterAccounts)
    End Get
    Set(ByVal value As Consts.Filter.Accounts)
      ' Assigning Nothing stores an empty filter instead, so after any set the getter returns the
      ' stored object.
      If value Is Nothing Then value = New Consts.Filter.Accounts
      _filterAccounts = value
    End Set
  End Property

  Private _filterContacts As Consts.Filter.Contacts
  Public Property filterContacts() As Consts.Filter.Contacts
    Get
      ' Same fallback as filterAccounts: a new, unstored Contacts is returned while the field is
      ' Nothing.
      Return IIf(_filterContacts Is Nothing, New Consts.Filter.Contacts, _filterContacts)
    End Get
    Set(ByVal value As Consts.Filter.Contacts)
      If value Is Nothing Then value = New Consts.Filter.Contacts
      _filterContacts = value
    End Set
  End Property

#End Region

#Region "Agent"

  Private _agent As HelpersObnorelPublic.Structures.Agent
  Public Property agent() As HelpersObnorelPublic.Structures.Agent
    Get
      ' Unlike the filters, the lazily created agent is stored. Later reads return the same
      ' instance, and changes made to it persist.
      If _agent Is Nothing Then
        _agent = New HelpersObnorelPublic.Structures.Agent
      End If
      Return _agent
    End Get
    Set(value As HelpersObnorelPublic.Structures.Agent)
      ' Nothing may be assigned here; the next read then replaces it with a new Agent.
      _agent = value
    End Set
  End Property

#End Region

  Private _language As Enums.Language
  Public Property Language() As Enums.Language
    Get
      Return _language
    End Get
    Set(value As Enums.Language)
      _language = value
    End Set
  End Property

#End Region

  Public Sub New()

    ' These defaults are in place before any caller can assign. The getters' own fallbacks still
    ' apply if a default constant is 0 or empty.
    _language = Enums.Language.English_UnitedStates
    pSys_pageTitle = Consts.ConfigManager.DEFAULT_PAGE_TITLE
    pSys_recordsetCountSchemes = Consts.ConfigManager.DEFAULT_COUNT_SCHEMES
    pSys_recordsetCountGroups = Consts.ConfigManager.DEFAULT_COUNT_GROUPS
    pSys_recordsetCountAccounts = Consts.ConfigManager.DEFAULT_COUNT_ACCOUNTS
    pSys_recordsetCountAgents = Consts.ConfigManager.DEFAULT_COUNT_AGENTS
    pSys_recordsetCountLogs = Consts.ConfigManager.DEFAULT_COUNT_LOGS
    pSys_recordsetCountAllLogs = Consts.ConfigManager.DEFAULT_COUNT_ALL_LOGS

    ' Assigned through the property, so pBrands starts False.
    Brands = False
  End Sub

#Region "PROPERTIES"

#Region "Initialisation"

  Public Property sys_recordsetCountSchemes() As Integer
    Get
      ' A stored 0 reads back as 20; for example, setting 0 and then reading gives 20. Negative
      ' values pass through unchanged. The same rule applies to each recordset count below.
      Return IIf(pSys_recordsetCountSchemes = 0, 20, pSys_recordsetCountSchemes)
    End Get
    Set(value As Integer)
      pSys_recordsetCountSchemes = value
    End Set
  End Property

  Public Property sys_recordsetCountGroups() As Integer
    Get
      Return IIf(pSys_recordsetCountGroups = 0, 20, pSys_recordsetCountGroups)
    End Get
    Set(value As Integer)
      pSys_recordsetCountGroups = value
    End Set
  End Property

  Public Property sys_recordsetCountAccounts() As Integer
    Get
      Return IIf(pSys_recordsetCountAccounts = 0, 20, pSys_recordsetCountAccounts)
    End Get
    Set(value As Integer)
      pSys_recordsetCountAccounts = value
    End Set
  End Property

  Public Property sys_recordsetCountAgents() As Integer
    Get
      Return IIf(pSys_recordsetCountAgents = 0, 20, pSys_recordsetCountAgents)
    End Get
    Set(value As Integer)
      pSys_recordsetCountAgents = value
    End Set
  End Property

  Public Property sys_recordsetCountLogs() As Integer
    Get
      Return IIf(pSys_recordsetCountLogs = 0, 20, pSys_recordsetCountLogs)
    End Get
    Set(value As Integer)
      pSys_recordsetCountLogs = value
    End Set
  End Property

  Public Property sys_recordsetCountAllLogs() As Integer
    Get
      Return IIf(pSys_recordsetCountAllLogs = 0, 20, pSys_recordsetCountAllLogs)
    End Get
    Set(value As Integer)
      pSys_recordsetCountAllLogs = value
    End Set
  End Property

  Public Property sys_pageTitle() As String
    Get
      ' In VB, Nothing compares equal to "", so both an unset title and an empty title read as the
      ' fixed fallback text.
      Return IIf(pSys_pageTitle = "", "Autoprovisioning Cloud", pSys_pageTitle)
    End Get
    Set(value As String)
      pSys_pageTitle = value
    End Set
  End Property

  Public Property sys_softwareFolderPath As String
    Get
      ' While the path is empty, every read hands the field to Config.GetAppConfiguration and
      ' returns whatever the field then holds. Once the path is non-empty, it is returned as is
      ' and not reloaded.
      If pSys_softwareFolderPath = "" Then
        Config.GetAppConfiguration(pSys_softwareFolderPath)
      End If
      Return pSys_softwareFolderPath
    End Get
    Set(value As String)
      pSys_softwareFolderPath = value
    End Set
  End Property

#End Region

  Public Property Brands As Boolean
    Get
      Return pBrands
    End Get
    Set(value As Boolean)
      pBrands = value
    End Set
  End Property

#End Region

End Class
