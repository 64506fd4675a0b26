' Stand-in for Devart dotConnect Universal's command, parameters and data adapter: SQL text run on the
' MySQL connection of a UniConnection through MySqlConnector (parameters named "@name"); provider
' errors come back as UniException.
Imports System.Data.Common
Imports MySqlConnector

Public Class UniParameter
    Public Property ParameterName As String
    Public Property Value As Object

    Public Sub New(parameterName As String, value As Object)
        Me.ParameterName = parameterName
        Me.Value = value
    End Sub
End Class

Public Class UniParameterCollection
    Inherits List(Of UniParameter)

    Public Function AddWithValue(parameterName As String, value As Object) As UniParameter
        Dim p As New UniParameter(parameterName, value)
        Add(p)
        Return p
    End Function
End Class

Public Class UniCommand
    Public Property CommandText As String
    Public Property Connection As UniConnection
    Public Property Transaction As DbTransaction
    Public ReadOnly Property Parameters As New UniParameterCollection

    Public Sub New(commandText As String, connection As UniConnection, transaction As DbTransaction)
        Me.CommandText = commandText
        Me.Connection = connection
        Me.Transaction = transaction
    End Sub

    Friend Function ToMySql() As MySqlCommand
        Dim cmd As New MySqlCommand(CommandText, Connection.Inner, TryCast(Transaction, MySqlTransaction))
        For Each p In Parameters
            cmd.Parameters.AddWithValue(p.ParameterName, If(p.Value, DBNull.Value))
        Next
        Return cmd
    End Function

    Public Function ExecuteNonQuery() As Integer
        Try
            Using cmd = ToMySql()
                Return cmd.ExecuteNonQuery()
            End Using
        Catch ex As MySqlException
            Throw New UniException(ex.Message, ex)
        End Try
    End Function

    Public Function ExecuteScalar() As Object
        Try
            Using cmd = ToMySql()
                Return cmd.ExecuteScalar()
            End Using
        Catch ex As MySqlException
            Throw New UniException(ex.Message, ex)
        End Try
    End Function
End Class

Public Class UniDataAdapter
    Private ReadOnly _command As UniCommand

    Public Sub New(command As UniCommand)
        _command = command
    End Sub

    Public Function Fill(table As DataTable) As Integer
        Try
            Using cmd = _command.ToMySql(), adapter As New MySqlDataAdapter(cmd)
                Return adapter.Fill(table)
            End Using
        Catch ex As MySqlException
            Throw New UniException(ex.Message, ex)
        End Try
    End Function
End Class
