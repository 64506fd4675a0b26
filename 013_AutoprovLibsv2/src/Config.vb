Imports HelpersObnorelPublic

''' <summary>
''' The application configuration store: config.ini in the app-data folder, holding the database
''' connections and the application flags. Read once and kept; GetConfig(True, …) reads it again.
''' </summary>
Public Class Config

    ''' <summary>
    ''' This is the one cached configuration for the whole app domain. It stays Nothing until the
    ''' first GetConfig or SaveConfig.
    ''' </summary>
    Private Shared _config As Structures.Config
    ''' <summary>
    ''' The lock guards both the cache swap and the file write, so a reload never runs while a save
    ''' is in progress.
    ''' </summary>
    Private Shared ReadOnly _lock As New Object

    Private Shared ReadOnly Property FilePath As String
        Get
            Return IO.Path.Combine(Consts.ConfigManager.APP_DATA_FOLDER, "config.ini")
        End Get
    End Property

    ''' <summary>The stored configuration (index: the configuration set; the editor has set 0 only).</summary>
    Public Shared Function GetConfig(ByVal reload As Boolean, ByVal index As Integer) As Structures.Config
        ' index is not read: every call returns the same single configuration.
        SyncLock _lock
            ' A reload replaces the cached object; callers that still hold the old one keep their
            ' old values.
            If _config Is Nothing OrElse reload Then _config = Read()
            Return _config
        End SyncLock
    End Function

    Private Shared Function Read() As Structures.Config
        Dim conf As New Structures.Config
        ' A missing file gives a default configuration rather than an error.
        If Not IO.File.Exists(FilePath) Then Return conf
        Dim section As String = ""
        Dim conn As Structures.Config.dbConnection = Nothing
        For Each line As String In IO.File.ReadAllLines(FilePath)
            line = line.Trim
            ' Each section named DbConnection… (e.g. [DbConnection0]) starts a new connection,
            ' appended in file order. Any other section ends it, and its keys count only if the
            ' section is App.
            If line.StartsWith("[") AndAlso line.EndsWith("]") Then
                section = line.Substring(1, line.Length - 2)
                conn = Nothing
                If section.StartsWith("DbConnection") Then
                    conn = New Structures.Config.dbConnection
                    conf.dbConnections.Add(conn)
                End If
                Continue For
            End If
            Dim pos As Integer = line.IndexOf("="c)
            ' This skips lines without '=' and lines with an empty key. Keys are not trimmed, so
            ' "ID = x" gives key "ID ", which matches nothing. The value is everything after the
            ' first '=', so "ConnectionString=a=b" keeps "a=b".
            If pos < 1 Then Continue For
            Dim key As String = line.Substring(0, pos), value As String = line.Substring(pos + 1)
            If conn IsNot Nothing Then
                Select Case key
                    ' CInt throws on a non-numeric Index or Type, and the exception leaves
                    ' GetConfig.
                    Case "Index" : conn.Index = CInt(value)
                    Case "ID" : conn.ID = value
                    Case "Type" : conn.Type = CInt(value)
                    Case "ConnectionString" : conn.ConnectionString = value
                End Select
            ElseIf section = "App" Then
                Select Case key
                    ' A flag is True only for exactly "1"; "true" reads as False.
                    Case "AppCheckDB" : conf.AppCheckDB = (value = "1")
                    Case "AppInit" : conf.AppInit = (value = "1")
                    Case "AutoBackup" : conf.AutoBackup = (value = "1")
                    Case "AutoBackupTimer" : conf.AutoBackupTimer = CInt(value)
                End Select
            End If
        Next
        Return conf
    End Function

    ''' <summary>
    ''' Sections are numbered by list position, not by c.Index. Read ignores that number, so order
    ''' alone matters.
    ''' </summary>
    Public Shared Sub SaveConfig(ByVal conf As Structures.Config)
        Dim sb As New Text.StringBuilder
        sb.AppendLine("[App]")
        sb.AppendLine("AppCheckDB=" & If(conf.AppCheckDB, "1", "0"))
        sb.AppendLine("AppInit=" & If(conf.AppInit, "1", "0"))
        sb.AppendLine("AutoBackup=" & If(conf.AutoBackup, "1", "0"))
        sb.AppendLine("AutoBackupTimer=" & conf.AutoBackupTimer)
        For i As Integer = 0 To conf.dbConnections.Count - 1
            Dim c = conf.dbConnections(i)
            sb.AppendLine("[DbConnection" & i & "]")
            sb.AppendLine("Index=" & c.Index)
            sb.AppendLine("ID=" & c.ID)
            sb.AppendLine("Type=" & c.Type)
            sb.AppendLine("ConnectionString=" & c.ConnectionString)
        Next
        ' The text is built outside the lock. The cache becomes conf itself, not a re-read of the
        ' file.
        SyncLock _lock
            IO.Directory.CreateDirectory(Consts.ConfigManager.APP_DATA_FOLDER)
            IO.File.WriteAllText(FilePath, sb.ToString)
            _config = conf
        End SyncLock
    End Sub

    ''' <summary>The folder the scheme setups are built in: DEFAULT_SOFTWARE_FOLDER_PATH, else the app-data folder.</summary>
    Public Shared Sub GetAppConfiguration(ByRef softwareFolderPath As String)
        softwareFolderPath = Consts.ConfigManager.DEFAULT_SOFTWARE_FOLDER_PATH
        ' An empty or Nothing default falls back to the app-data folder.
        If String.IsNullOrEmpty(softwareFolderPath) Then softwareFolderPath = Consts.ConfigManager.APP_DATA_FOLDER
    End Sub

    Public Class GenericConverters
        ''' <summary>The stored connections as the data layer takes them.</summary>
        Public Shared Function ConvertDbConnections(ByVal reload As Boolean) As List(Of SQL2.DB_Connection)
            Dim list As New List(Of SQL2.DB_Connection)
            ' reload here re-reads the file for every later GetConfig caller too. Type is cast to
            ' SQL2.dbTypes without a range check.
            For Each c In GetConfig(reload, 0).dbConnections
                list.Add(New SQL2.DB_Connection(c.Index, c.ID, CType(c.Type, SQL2.dbTypes), c.ConnectionString))
            Next
            Return list
        End Function
    End Class

End Class
