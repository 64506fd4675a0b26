' HelpersObnorelPublic.SQL2: the maker's SQL access library, written from its callers. It runs on the current
' database connection through Devart.Data.Universal (UniConnection/UniCommand/UniDataAdapter). Where it builds
' SQL itself, the values it is handed go in as command parameters; a WHERE text or SQL handed in by the caller
' runs as given. Reads throw on a database error; the writes that answer a Boolean answer False instead. A
' field whose value is Nothing is written as the column's DEFAULT (empty grid cells come as Nothing). With
' WriteDbLogs on, every write statement is logged into the table DbLogsTableName, columns GUID,
' CallerFunction, CommandText, CreatedDate.
Imports System.Data.Common
Imports System.Text
Imports System.Web
Imports Devart.Data.Universal

Namespace HelpersObnorelPublic

    Public Class SQL2

        ''' <summary>Kinds of database. -1 (no member) means no database is defined.</summary>
        Public Enum dbTypes
            MySQL = 0
            OleDB = 1
            SQLite = 2
            MSSQL = 3
            SQLEXPRESS = 4
            DB2 = 5
            ACCESS = OleDB
            MSAccess = OleDB
            SQLServer = MSSQL
        End Enum

        Public Enum OrderBY
            None = 0
            ASC = 1
            DESC = 2
            Ascending = ASC
        End Enum

        ''' <summary>One database connection of the application (one per licensed server).</summary>
        Public Class DB_Connection
            Public Property Index As Integer
            Public Property ServerID As String
            Public Property DBType As dbTypes
            Public Property ConnectionString As String

            Public Sub New(Index As Integer, ServerID As String, DBType As dbTypes, ConnectionString As String)
                Me.Index = Index
                Me.ServerID = ServerID
                Me.DBType = DBType
                Me.ConnectionString = ConnectionString
            End Sub
        End Class

        ''' <summary>A column name and the value to write into it.</summary>
        Public Class FieldValue
            Public Property Name As String
            Public Property Value As Object

            Public Sub New(name As String, value As Object)
                Me.Name = name
                Me.Value = value
            End Sub
        End Class

        ''' <summary>The connections used when there is no HttpContext (or it holds none).</summary>
        Public Shared Connections As New List(Of DB_Connection)
        Public Shared WriteDbLogs As Boolean = False
        Public Shared DbLogsTableName As String = ""
        Public Shared CallerFunction As String = ""

#Region "Connection"
        ''' <summary>Application("AppDbConnections") picked by Session("SessDbConnectionIndex") (default 0),
        ''' else the shared Connections.</summary>
        Private Shared Function CurrentConnection() As DB_Connection
            Dim list As List(Of DB_Connection) = Nothing
            Dim index As Integer = 0
            Dim ctx As HttpContext = HttpContext.Current
            If ctx IsNot Nothing Then
                list = TryCast(ctx.Application("AppDbConnections"), List(Of DB_Connection))
                If ctx.Session IsNot Nothing AndAlso ctx.Session("SessDbConnectionIndex") IsNot Nothing Then
                    index = CInt(ctx.Session("SessDbConnectionIndex"))
                End If
            End If
            If list Is Nothing OrElse list.Count = 0 Then list = Connections
            If list Is Nothing OrElse list.Count = 0 Then Return Nothing
            Dim conn As DB_Connection = list.Find(Function(x) x IsNot Nothing AndAlso x.Index = index)
            Return If(conn, list(0))
        End Function

        Private Shared Function OpenConnection() As UniConnection
            Dim c As DB_Connection = CurrentConnection()
            If c Is Nothing Then Throw New UniException("No database connection is defined.")
            Dim conn As New UniConnection(c.ConnectionString)
            Try
                conn.Open()
            Catch
                conn.Dispose()
                Throw
            End Try
            Return conn
        End Function

        ''' <summary>The kind of the current connection; -1 when none is defined.</summary>
        Public Shared Function GetDbType() As dbTypes
            Dim c As DB_Connection = CurrentConnection()
            If c Is Nothing Then Return CType(-1, dbTypes)
            Return c.DBType
        End Function

        ''' <summary>True when the current connection can be opened.</summary>
        Public Shared ReadOnly Property DbIsAccessible As Boolean
            Get
                Try
                    Using conn As UniConnection = OpenConnection()
                        Return conn.State = ConnectionState.Open
                    End Using
                Catch ex As Exception
                    Return False
                End Try
            End Get
        End Property

        Public Shared Function BuildConnectionString_MYSQL(host As String, port As Object, database As String, user As String, password As String, timeout As Object, pooling As Boolean, unicode As Boolean) As String
            Return String.Format("Provider=MySQL;Data Source={0};Port={1};Database={2};User Id={3};Password={4};Connection Timeout={5};Pooling={6};Unicode={7}",
                                 host, port, database, user, password, timeout, pooling, unicode)
        End Function

        Public Shared Function BuildConnectionString_OLEDB(path As String) As String
            Return String.Format("Provider=Access;Data Source={0}", path)
        End Function

        Public Shared Function BuildConnectionString_SQLITE(path As String) As String
            Return String.Format("Provider=SQLite;Data Source={0}", path)
        End Function
#End Region

#Region "Plain SQL"
        Public Shared Function GetDataTable(sql As Object) As DataTable
            Return Query(sql.ToString, Nothing)
        End Function

        ''' <summary>The first column of the first row; Nothing when there is no row or it is NULL.</summary>
        Public Shared Function GetScalar(sql As Object) As Object
            Using conn As UniConnection = OpenConnection()
                Return Scalar(conn, Nothing, sql.ToString, Nothing)
            End Using
        End Function

        ''' <summary>The first column of every row.</summary>
        Public Shared Function GetArrayList(sql As Object) As ArrayList
            Dim al As New ArrayList
            For Each dr As DataRow In GetDataTable(sql).Rows
                al.Add(If(TypeOf dr(0) Is DBNull, Nothing, dr(0)))
            Next
            Return al
        End Function

        Public Shared Function ExecuteCommand(sql As String) As Boolean
            Return Write(sql, Nothing)
        End Function
#End Region

#Region "SELECT"
        ''' <summary>SELECT * FROM table [WHERE where] [ORDER BY orderBy]; where: a WHERE text, or a list of
        ''' conditions joined with AND.</summary>
        Public Shared Function SELECT_FROM_TABLE(tableName As String) As DataTable
            Return SelectAll(tableName, "", "")
        End Function

        Public Shared Function SELECT_FROM_TABLE(tableName As String, where As String) As DataTable
            Return SelectAll(tableName, where, "")
        End Function

        Public Shared Function SELECT_FROM_TABLE(tableName As String, where As String, orderBy As String) As DataTable
            Return SelectAll(tableName, where, orderBy)
        End Function

        Public Shared Function SELECT_FROM_TABLE(tableName As String, where As ICollection, Optional orderBy As String = "") As DataTable
            Return SelectAll(tableName, where, orderBy)
        End Function

        Private Shared Function SelectAll(tableName As String, where As Object, orderBy As String) As DataTable
            Dim sql As String = "SELECT * FROM " & tableName & WhereText(where)
            If orderBy > "" Then sql &= " ORDER BY " & orderBy
            Return Query(sql, Nothing)
        End Function

        ''' <summary>SELECT fields FROM table [WHERE where] [ORDER BY orderField ASC|DESC]; with a pageSize,
        ''' pageSize rows from row startRow on (callers pass PageSize*PageIndex).</summary>
        Public Shared Function SELECT_FROM_TABLE(tableName As String, fields As String, Optional orderField As Object = "", Optional orderBy As OrderBY = OrderBY.None, Optional where As Object = "", Optional startRow As Integer = 0, Optional pageSize As Integer = 0) As DataTable
            Dim f As String = If(fields, "").Trim
            Dim sql As String = "SELECT " & If(f = "", "*", f) & " FROM " & tableName & WhereText(where)
            Dim o As String = If(orderField Is Nothing, "", orderField.ToString.Trim)
            If o > "" Then
                sql &= " ORDER BY " & o
                If orderBy = OrderBY.ASC Then sql &= " ASC"
                If orderBy = OrderBY.DESC Then sql &= " DESC"
            End If
            If pageSize > 0 Then
                sql &= String.Format(" LIMIT {0}, {1}", Math.Max(0, startRow), pageSize)
            ElseIf startRow > 0 Then
                sql &= String.Format(" LIMIT {0}, 18446744073709551615", startRow)
            End If
            Return Query(sql, Nothing)
        End Function

        ''' <summary>The row whose keyField holds keyValue; Nothing when there is none.</summary>
        Public Shared Function SELECT_ROW_FROM_TABLE(tableName As String, keyValue As Object, keyField As String, Optional fields As String = "") As DataRow
            Dim values As New List(Of Object)
            Dim sql As String = String.Format("SELECT {0} FROM {1} WHERE {2}={3}", If(fields > "", fields, "*"), tableName, Q(keyField), P(values, keyValue))
            Return FirstRow(Query(sql, values))
        End Function

        ''' <summary>The first row that matches the WHERE text; Nothing when there is none.</summary>
        Public Shared Function SELECT_ROW_FROM_TABLE(tableName As String, where As String, isWhere As Boolean) As DataRow
            Return FirstRow(Query("SELECT * FROM " & tableName & WhereText(where), Nothing))
        End Function

        ''' <summary>SELECT field FROM table WHERE where, converted to returnType (see ConvertValue).</summary>
        Public Shared Function SELECT_SCALAR_FROM_TABLE(tableName As String, field As String, where As Object, returnType As Type) As Object
            Return SELECT_SCALAR_FROM_TABLE("SELECT " & field & " FROM " & tableName & WhereText(where), returnType)
        End Function

        Public Shared Function SELECT_SCALAR_FROM_TABLE(sql As String, returnType As Type) As Object
            Return ConvertValue(GetScalar(sql), returnType)
        End Function

        Public Shared Function SELECT_COUNT_FROM_TABLE(tableName As String, Optional where As Object = "") As Integer
            Return CInt(ConvertValue(GetScalar("SELECT COUNT(*) FROM " & tableName & WhereText(where)), GetType(Integer)))
        End Function

        ''' <summary>No rows, only the columns of the table.</summary>
        Public Shared Function SELECT_FROM_TABLE_LIMIT_0(tableName As String) As DataTable
            Return Query("SELECT * FROM " & tableName & " LIMIT 0", Nothing)
        End Function
#End Region

#Region "Write"
        ''' <summary>Deletes the rows whose keyField holds keyValue, or any value of keyValue when it is a list.</summary>
        Public Shared Function DELETE_FROM_TABLE(tableName As String, keyValue As Object, keyField As String) As Boolean
            Dim values As New List(Of Object)
            Dim condition As String
            If IsList(keyValue) Then
                Dim names As New List(Of String)
                For Each v As Object In CType(keyValue, IEnumerable)
                    names.Add(P(values, v))
                Next
                If names.Count = 0 Then Return True
                condition = String.Format("{0} IN ({1})", Q(keyField), String.Join(",", names))
            Else
                condition = String.Format("{0}={1}", Q(keyField), P(values, keyValue))
            End If
            Return Write(String.Format("DELETE FROM {0} WHERE {1}", tableName, condition), values)
        End Function

        ''' <summary>Deletes the rows that match the WHERE text.</summary>
        Public Shared Function DELETE_FROM_TABLE(tableName As String, where As Object) As Boolean
            Return Write("DELETE FROM " & tableName & WhereText(where), Nothing)
        End Function

        Public Shared Function CLEAR_TABLE(tableName As String) As Boolean
            Return Write("DELETE FROM " & tableName, Nothing)
        End Function

        ''' <summary>Updates the row whose keyField holds keyValue, or inserts it when there is none.
        ''' An empty keyValue (and no key among the fields) inserts a row under a new 32-character GUID;
        ''' isNew inserts without looking for the row. fields: FieldValues (ArrayList or List) or an
        ''' object whose public properties are the columns.</summary>
        Public Shared Function SaveRow(tableName As String, fields As Object, keyField As String, keyValue As Object, Optional isNew As Boolean = False) As Boolean
            Try
                Using conn As UniConnection = OpenConnection()
                    StoreRow(conn, Nothing, tableName, ToFieldValues(fields), keyField, keyValue, isNew, GetType(String))
                End Using
                Return True
            Catch ex As Exception
                Trace.TraceError("SQL2.SaveRow({0}): {1}", tableName, ex.Message)
                Return False
            End Try
        End Function

        ''' <summary>Inserts the rows in one transaction; a row without a key value gets a new GUID when
        ''' keyType is String (else the database numbers it). count: the rows inserted.</summary>
        Public Shared Function SaveMultiRows(tableName As String, rows As List(Of List(Of FieldValue)), keyField As String, keyType As Type, Optional ByRef count As Integer = 0) As Boolean
            Return StoreRows(tableName, rows, keyField, keyType, True, count)
        End Function

        ''' <summary>As SaveMultiRows, but each row with a key value found in the table is updated.
        ''' count: the rows saved.</summary>
        Public Shared Function UpdateMultiRows(tableName As String, rows As List(Of List(Of FieldValue)), keyField As String, keyType As Type, Optional ByRef count As Integer = 0) As Boolean
            Return StoreRows(tableName, rows, keyField, keyType, False, count)
        End Function

        Private Shared Function StoreRows(tableName As String, rows As List(Of List(Of FieldValue)), keyField As String, keyType As Type, insertOnly As Boolean, ByRef count As Integer) As Boolean
            count = 0
            If rows Is Nothing OrElse rows.Count = 0 Then Return True
            Try
                Using conn As UniConnection = OpenConnection()
                    Using tx As DbTransaction = conn.BeginTransaction()
                        Dim n As Integer = 0
                        For Each row As List(Of FieldValue) In rows
                            If row Is Nothing OrElse row.Count = 0 Then Continue For
                            StoreRow(conn, tx, tableName, row, keyField, Nothing, insertOnly, keyType)
                            n += 1
                        Next
                        tx.Commit()
                        count = n
                    End Using
                End Using
                Return True
            Catch ex As Exception
                Trace.TraceError("SQL2.SaveMultiRows({0}): {1}", tableName, ex.Message)
                Return False
            End Try
        End Function

        Private Shared Sub StoreRow(conn As UniConnection, tx As DbTransaction, tableName As String, fields As List(Of FieldValue), keyField As String, keyValue As Object, insertOnly As Boolean, keyType As Type)
            Dim others As New List(Of FieldValue)
            For Each f As FieldValue In fields
                If String.Equals(f.Name, keyField, StringComparison.OrdinalIgnoreCase) Then
                    If IsEmptyKey(keyValue) Then keyValue = f.Value
                Else
                    others.Add(f)
                End If
            Next
            If IsEmptyKey(keyValue) Then
                insertOnly = True
                keyValue = If(keyType Is Nothing OrElse keyType Is GetType(String), Guid.NewGuid().ToString("N"), Nothing)
            End If

            Dim values As New List(Of Object)
            If Not insertOnly Then
                Dim where As String = String.Format(" WHERE {0}={1}", Q(keyField), P(values, keyValue))
                If CLng(Scalar(conn, tx, "SELECT COUNT(*) FROM " & tableName & where, values)) > 0 Then
                    If others.Count = 0 Then Return
                    values = New List(Of Object)
                    Dim sets As New List(Of String)
                    For Each f As FieldValue In others
                        sets.Add(Q(f.Name) & "=" & If(f.Value Is Nothing, "DEFAULT", P(values, f.Value)))
                    Next
                    Execute(conn, tx, String.Format("UPDATE {0} SET {1} WHERE {2}={3}", tableName, String.Join(", ", sets), Q(keyField), P(values, keyValue)), values)
                    Return
                End If
                values = New List(Of Object)
            End If

            Dim names As New List(Of String)
            Dim params As New List(Of String)
            If keyValue IsNot Nothing Then
                names.Add(Q(keyField))
                params.Add(P(values, keyValue))
            End If
            For Each f As FieldValue In others
                names.Add(Q(f.Name))
                params.Add(If(f.Value Is Nothing, "DEFAULT", P(values, f.Value)))
            Next
            Execute(conn, tx, String.Format("INSERT INTO {0} ({1}) VALUES ({2})", tableName, String.Join(", ", names), String.Join(", ", params)), values)
        End Sub
#End Region

#Region "Helpers"
        Private Shared Function Query(sql As String, values As List(Of Object)) As DataTable
            Using conn As UniConnection = OpenConnection()
                Dim dt As New DataTable
                Dim adapter As New UniDataAdapter(NewCommand(conn, Nothing, sql, values))
                adapter.Fill(dt)
                Return dt
            End Using
        End Function

        Private Shared Function Scalar(conn As UniConnection, tx As DbTransaction, sql As String, values As List(Of Object)) As Object
            Dim value As Object = NewCommand(conn, tx, sql, values).ExecuteScalar()
            Return If(TypeOf value Is DBNull, Nothing, value)
        End Function

        ''' <summary>Runs one write statement on its own connection; False on a database error.</summary>
        Private Shared Function Write(sql As String, values As List(Of Object)) As Boolean
            Try
                Using conn As UniConnection = OpenConnection()
                    Execute(conn, Nothing, sql, values)
                End Using
                Return True
            Catch ex As Exception
                Trace.TraceError("SQL2: {0} ({1})", ex.Message, sql)
                Return False
            End Try
        End Function

        Private Shared Function Execute(conn As UniConnection, tx As DbTransaction, sql As String, values As List(Of Object)) As Integer
            Dim n As Integer = NewCommand(conn, tx, sql, values).ExecuteNonQuery()
            WriteLog(conn, tx, sql)
            Return n
        End Function

        Private Shared Sub WriteLog(conn As UniConnection, tx As DbTransaction, sql As String)
            If Not WriteDbLogs OrElse String.IsNullOrEmpty(DbLogsTableName) Then Exit Sub
            Try
                Dim values As New List(Of Object)
                Dim logSql As String = String.Format("INSERT INTO {0} (GUID, CallerFunction, CommandText, CreatedDate) VALUES ({1}, {2}, {3}, {4})",
                                                     DbLogsTableName, P(values, Guid.NewGuid().ToString("N")), P(values, CallerFunction), P(values, sql), P(values, Now))
                NewCommand(conn, tx, logSql, values).ExecuteNonQuery()
            Catch ex As Exception
                Trace.TraceError("SQL2: the DB log could not be written: {0}", ex.Message)
            End Try
        End Sub

        Private Shared Function NewCommand(conn As UniConnection, tx As DbTransaction, sql As String, values As List(Of Object)) As UniCommand
            Dim cmd As New UniCommand(sql, conn, tx)
            If values IsNot Nothing Then
                For i As Integer = 0 To values.Count - 1
                    cmd.Parameters.AddWithValue("@p" & i, values(i))
                Next
            End If
            Return cmd
        End Function

        ''' <summary>Adds a parameter value and returns its name for the SQL text.</summary>
        Private Shared Function P(values As List(Of Object), value As Object) As String
            If value Is Nothing Then
                value = DBNull.Value
            ElseIf TypeOf value Is [Enum] Then
                value = Convert.ChangeType(value, [Enum].GetUnderlyingType(value.GetType()))
            End If
            values.Add(value)
            Return "@p" & (values.Count - 1)
        End Function

        ''' <summary>A column name quoted for MySQL.</summary>
        Private Shared Function Q(name As String) As String
            Return "`" & Replace(name, "`", "``") & "`"
        End Function

        Private Shared Function WhereText(where As Object) As String
            Dim s As String = ""
            If IsList(where) Then
                Dim parts As New List(Of String)
                For Each o As Object In CType(where, IEnumerable)
                    If o IsNot Nothing AndAlso o.ToString.Trim > "" Then parts.Add(o.ToString)
                Next
                s = String.Join(" AND ", parts)
            ElseIf where IsNot Nothing AndAlso Not TypeOf where Is DBNull Then
                s = where.ToString
            End If
            s = s.Trim
            Return If(s = "", "", " WHERE " & s)
        End Function

        Private Shared Function IsList(value As Object) As Boolean
            Return TypeOf value Is IEnumerable AndAlso Not TypeOf value Is String AndAlso Not TypeOf value Is Byte()
        End Function

        Private Shared Function IsEmptyKey(value As Object) As Boolean
            Return value Is Nothing OrElse TypeOf value Is DBNull OrElse (TypeOf value Is String AndAlso CStr(value) = "")
        End Function

        Private Shared Function FirstRow(dt As DataTable) As DataRow
            Return If(dt.Rows.Count > 0, dt.Rows(0), Nothing)
        End Function

        Private Shared Function ToFieldValues(fields As Object) As List(Of FieldValue)
            Dim list As New List(Of FieldValue)
            If fields Is Nothing Then Return list
            If IsList(fields) Then
                For Each o As Object In CType(fields, IEnumerable)
                    If o Is Nothing Then Continue For
                    If Not TypeOf o Is FieldValue Then Throw New ArgumentException("SaveRow takes FieldValue items, not " & o.GetType().Name)
                    list.Add(CType(o, FieldValue))
                Next
            Else
                For Each pi As Reflection.PropertyInfo In fields.GetType().GetProperties(Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance)
                    If pi.CanRead AndAlso pi.GetIndexParameters().Length = 0 Then list.Add(New FieldValue(pi.Name, pi.GetValue(fields, Nothing)))
                Next
            End If
            Return list
        End Function

        ''' <summary>A scalar as returnType. NULL or no row gives "" for String, 1899-12-31 (the
        ''' application's "no date") for Date, Nothing for Byte/Byte() and 0/False for other values;
        ''' GetType(Byte) stands for a byte array.</summary>
        Private Shared Function ConvertValue(value As Object, returnType As Type) As Object
            If returnType Is Nothing Then Return value
            If value Is Nothing OrElse TypeOf value Is DBNull Then
                If returnType Is GetType(String) Then Return ""
                If returnType Is GetType(Date) Then Return New Date(1899, 12, 31)
                If returnType Is GetType(Byte) OrElse returnType Is GetType(Byte()) Then Return Nothing
                If returnType.IsValueType Then Return Activator.CreateInstance(returnType)
                Return Nothing
            End If
            If TypeOf value Is Byte() AndAlso (returnType Is GetType(Byte) OrElse returnType Is GetType(Byte())) Then Return value
            If returnType.IsInstanceOfType(value) Then Return value
            If returnType.IsEnum Then Return [Enum].ToObject(returnType, value)
            Return CTypeDynamic(value, returnType)
        End Function
#End Region

    End Class

End Namespace
