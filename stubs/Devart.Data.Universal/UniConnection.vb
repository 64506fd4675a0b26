' Stand-in for Devart dotConnect Universal (Devart.Data.Universal), a commercial ADO.NET provider
' that cannot be had here. Only what the application calls is written. A "Provider=MySQL" connection
' is handed on to the NuGet package MySqlConnector; any other provider (OleDb/Access, SQL Server,
' SQLite …) cannot be opened here and answers with a UniException naming it.
Imports System.Data.Common
Imports MySqlConnector

Public Class UniConnection
    Inherits DbConnection

    Private _connectionString As String = ""
    Private ReadOnly _parts As New DbConnectionStringBuilder()
    Friend Inner As MySqlConnection

    Public Sub New()
    End Sub

    Public Sub New(connectionString As String)
        Me.ConnectionString = connectionString
    End Sub

    Public Overrides Property ConnectionString As String
        Get
            Return _connectionString
        End Get
        Set(value As String)
            _connectionString = If(value, "")
            _parts.ConnectionString = _connectionString
        End Set
    End Property

    Private Function Part(ParamArray names() As String) As String
        For Each n In names
            Dim v As Object = Nothing
            If _parts.TryGetValue(n, v) Then Return CStr(v)
        Next
        Return ""
    End Function

    Public ReadOnly Property Provider As String
        Get
            Return Part("Provider")
        End Get
    End Property

    Public Overrides ReadOnly Property DataSource As String
        Get
            Return Part("Data Source", "Host", "Server")
        End Get
    End Property

    Public Overrides ReadOnly Property Database As String
        Get
            Return Part("Database", "Initial Catalog")
        End Get
    End Property

    Public ReadOnly Property Port As Integer
        Get
            Dim p As Integer
            Return If(Integer.TryParse(Part("Port"), p), p, 3306)
        End Get
    End Property

    Public ReadOnly Property UserId As String
        Get
            Return Part("User Id", "User", "Uid")
        End Get
    End Property

    Public ReadOnly Property Password As String
        Get
            Return Part("Password", "Pwd")
        End Get
    End Property

    Public Overrides ReadOnly Property ConnectionTimeout As Integer
        Get
            Dim t As Integer
            Return If(Integer.TryParse(Part("Connection Timeout", "Connect Timeout"), t), t, 15)
        End Get
    End Property

    Public Overrides ReadOnly Property State As ConnectionState
        Get
            Return If(Inner Is Nothing, ConnectionState.Closed, Inner.State)
        End Get
    End Property

    Public Overrides ReadOnly Property ServerVersion As String
        Get
            Return If(Inner Is Nothing, "", Inner.ServerVersion)
        End Get
    End Property

    Public Overrides Sub Open()
        If Not String.Equals(Provider, "MySQL", StringComparison.OrdinalIgnoreCase) Then
            Throw New UniException(String.Format("The provider '{0}' is not available on this machine.", Provider))
        End If
        ' TINYINT flags come back as numbers and CHAR(36) columns as text: the application compares
        ' flags with 1 and keys as strings.
        Dim b As New MySqlConnectionStringBuilder() With {
            .Server = DataSource, .Port = CUInt(Port), .Database = Database, .UserID = UserId, .Password = Password,
            .ConnectionTimeout = CUInt(Math.Max(1, ConnectionTimeout)), .AllowUserVariables = True,
            .ConvertZeroDateTime = True, .CharacterSet = "utf8mb4", .TreatTinyAsBoolean = False,
            .GuidFormat = MySqlGuidFormat.None, .Pooling = Not String.Equals(Part("Pooling"), "False", StringComparison.OrdinalIgnoreCase)}
        Inner = New MySqlConnection(b.ConnectionString)
        Try
            Inner.Open()
        Catch ex As MySqlException
            Throw New UniException(ex.Message, ex)
        End Try
    End Sub

    Public Overrides Sub Close()
        If Inner IsNot Nothing Then Inner.Close()
    End Sub

    Public Overrides Sub ChangeDatabase(databaseName As String)
        Inner.ChangeDatabase(databaseName)
    End Sub

    Protected Overrides Function BeginDbTransaction(isolationLevel As IsolationLevel) As DbTransaction
        Return Inner.BeginTransaction(isolationLevel)
    End Function

    ''' <summary>
    ''' This stub hands back MySqlConnector's own command, whereas Devart's UniConnection gives a
    ''' UniCommand from CreateCommand.
    ''' </summary>
    Protected Overrides Function CreateDbCommand() As DbCommand
        Return Inner.CreateCommand()
    End Function

    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing AndAlso Inner IsNot Nothing Then Inner.Dispose()
        MyBase.Dispose(disposing)
    End Sub
End Class

Public Class UniException
    Inherits DbException

    Public Sub New(message As String)
        MyBase.New(message)
    End Sub

    Public Sub New(message As String, inner As Exception)
        MyBase.New(message, inner)
    End Sub
End Class
