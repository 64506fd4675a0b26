' The maker's general helper library (HelpersObnorelPublic): data conversions and the serialized
' data-set format (.bin): the data set's XML with its schema, gzip-compressed when asked, and
' AES-encrypted with a key derived from the password the caller names.
Imports System.IO
Imports System.IO.Compression
Imports System.Reflection
Imports System.Security.Cryptography
Imports System.Xml.Serialization

Namespace HelpersObnorelPublic

    Public Class Data

        ''' <summary>
        ''' Fixed salt for the password key derivation in Pack and Unpack; both must use the same
        ''' bytes, or data written earlier no longer decrypts.
        ''' </summary>
        Private Shared ReadOnly _salt As Byte() = System.Text.Encoding.ASCII.GetBytes("HelpersObnorelPublic.Data")

        ''' <summary>
        ''' Finds a public instance field first, then a writable property, by case-insensitive name.
        ''' A read-only property counts as no match, so its column is skipped.
        ''' </summary>
        Private Shared Function Member(t As Type, name As String) As MemberInfo
            Const flags As BindingFlags = BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase
            Dim f As MemberInfo = t.GetField(name, flags)
            If f Is Nothing Then
                Dim p As PropertyInfo = t.GetProperty(name, flags)
                If p IsNot Nothing AndAlso p.CanWrite Then f = p
            End If
            Return f
        End Function

        ''' <summary>
        ''' Unwraps Nullable first. Enums go through Int32, so an Int64 column value 3 becomes the
        ''' member numbered 3. A non-Boolean becomes True when its number is non-zero (1 or "1") and
        ''' False for 0. Other values pass as they are when already assignable; otherwise
        ''' Convert.ChangeType converts them with invariant culture and throws when it cannot.
        ''' </summary>
        Private Shared Function ConvertTo(value As Object, target As Type) As Object
            Dim u As Type = If(Nullable.GetUnderlyingType(target), target)
            If u.IsEnum Then Return [Enum].ToObject(u, Convert.ToInt32(value))
            If u Is GetType(Boolean) AndAlso Not TypeOf value Is Boolean Then Return Convert.ToInt32(value) <> 0
            If u.IsAssignableFrom(value.GetType) Then Return value
            Return Convert.ChangeType(value, u, Globalization.CultureInfo.InvariantCulture)
        End Function

        ''' <summary>One object of T per row; columns fill the fields or properties of the same name.</summary>
        Public Shared Function DataTableToList(Of T As New)(dt As DataTable) As List(Of T)
            Dim list As New List(Of T)
            If dt Is Nothing Then Return list
            ' Maps each column to its member once, before the rows; columns without a member are
            ' ignored.
            Dim members As New Dictionary(Of DataColumn, MemberInfo)
            For Each c As DataColumn In dt.Columns
                Dim m = Member(GetType(T), c.ColumnName)
                If m IsNot Nothing Then members(c) = m
            Next
            For Each r As DataRow In dt.Rows
                Dim o As Object = New T
                For Each kv In members
                    Dim v As Object = r(kv.Key)
                    ' A DBNull cell leaves the member at the value New T gave it.
                    If IsDBNull(v) Then Continue For
                    If TypeOf kv.Value Is FieldInfo Then
                        Dim f = DirectCast(kv.Value, FieldInfo)
                        f.SetValue(o, ConvertTo(v, f.FieldType))
                    Else
                        Dim p = DirectCast(kv.Value, PropertyInfo)
                        p.SetValue(o, ConvertTo(v, p.PropertyType), Nothing)
                    End If
                Next
                list.Add(DirectCast(o, T))
            Next
            Return list
        End Function

        ''' <summary>A table with a column per public field or property of T and a row per item.</summary>
        Public Shared Function ListToDataTable(Of T)(list As List(Of T), tableName As String) As DataTable
            Dim dt As New DataTable(tableName)
            Dim members As New List(Of MemberInfo)
            ' Only fields and parameterless properties become columns, and only primitives,
            ' String, Date and Decimal after Nullable is unwrapped; enums are stored as Integer.
            ' Column order follows the order reflection returns.
            For Each m As MemberInfo In GetType(T).GetMembers(BindingFlags.Public Or BindingFlags.Instance)
                Dim mt As Type = Nothing
                If TypeOf m Is FieldInfo Then mt = DirectCast(m, FieldInfo).FieldType
                If TypeOf m Is PropertyInfo AndAlso DirectCast(m, PropertyInfo).GetIndexParameters.Length = 0 Then mt = DirectCast(m, PropertyInfo).PropertyType
                If mt Is Nothing Then Continue For
                mt = If(Nullable.GetUnderlyingType(mt), mt)
                If mt.IsEnum Then mt = GetType(Integer)
                If Not (mt.IsPrimitive OrElse mt Is GetType(String) OrElse mt Is GetType(Date) OrElse mt Is GetType(Decimal)) Then Continue For
                dt.Columns.Add(m.Name, mt)
                members.Add(m)
            Next
            ' A Nothing list still gives the empty table with its columns.
            If list Is Nothing Then Return dt
            For Each item In list
                Dim r As DataRow = dt.NewRow
                For Each m In members
                    Dim v As Object = If(TypeOf m Is FieldInfo, DirectCast(m, FieldInfo).GetValue(item), DirectCast(m, PropertyInfo).GetValue(item, Nothing))
                    ' Nothing becomes DBNull; an enum value converts to its number through
                    ' Convert.ChangeType.
                    r(m.Name) = If(v Is Nothing, DBNull.Value, ConvertTo(v, dt.Columns(m.Name).DataType))
                Next
                dt.Rows.Add(r)
            Next
            Return dt
        End Function

        ''' <summary>
        ''' Compresses first and encrypts second, the order Unpack undoes. The key is 32 bytes from
        ''' PBKDF2 (1000 rounds) over the password, so AES-256, and a fresh random IV is written in
        ''' clear as the first 16 bytes. An empty or Nothing password leaves the data unencrypted.
        ''' </summary>
        Private Shared Function Pack(raw As Byte(), compress As Boolean, password As String) As Byte()
            If compress Then
                Using ms As New MemoryStream
                    Using gz As New GZipStream(ms, CompressionMode.Compress)
                        gz.Write(raw, 0, raw.Length)
                    End Using
                    ' Read after the GZipStream is closed, which flushes its last block; reading
                    ' inside the inner Using would cut the data.
                    raw = ms.ToArray
                End Using
            End If
            If String.IsNullOrEmpty(password) Then Return raw
            Using aes As Aes = Aes.Create(), kdf As New Rfc2898DeriveBytes(password, _salt, 1000)
                aes.Key = kdf.GetBytes(32)
                aes.GenerateIV()
                Using ms As New MemoryStream
                    ms.Write(aes.IV, 0, aes.IV.Length)
                    Using cs As New CryptoStream(ms, aes.CreateEncryptor, CryptoStreamMode.Write)
                        cs.Write(raw, 0, raw.Length)
                    End Using
                    ' Closing the CryptoStream wrote the final padded block; ToArray still works
                    ' on the closed MemoryStream.
                    Return ms.ToArray
                End Using
            End Using
        End Function

        ''' <summary>
        ''' Reverses Pack lazily: it reads the 16-byte IV, then wraps the rest in a decrypting
        ''' stream and, when asked, a gzip stream, so nothing is decrypted until the caller reads.
        ''' Both compress and password must match what Pack was given.
        ''' </summary>
        Private Shared Function Unpack(data As Byte(), compress As Boolean, password As String) As Stream
            Dim s As Stream = New MemoryStream(data)
            If Not String.IsNullOrEmpty(password) Then
                Dim aes As Aes = Aes.Create()
                Using kdf As New Rfc2898DeriveBytes(password, _salt, 1000)
                    aes.Key = kdf.GetBytes(32)
                End Using
                Dim iv(15) As Byte
                s.Read(iv, 0, 16)
                aes.IV = iv
                s = New CryptoStream(s, aes.CreateDecryptor, CryptoStreamMode.Read)
            End If
            If compress Then s = New GZipStream(s, CompressionMode.Decompress)
            Return s
        End Function

        ''' <summary>
        ''' The schema is written with the data so DeserializeDataset can restore column types.
        ''' </summary>
        Public Shared Function SerializeDataset(ds As DataSet, compress As Boolean, password As String) As Byte()
            Using ms As New MemoryStream
                ds.WriteXml(ms, XmlWriteMode.WriteSchema)
                Return Pack(ms.ToArray, compress, password)
            End Using
        End Function

        ''' <summary>Reads a data set written by SerializeDataset with the same password; Nothing for a wrong password or damaged data.</summary>
        Public Shared Function DeserializeDataset(data As Byte(), compress As Boolean, password As String) As DataSet
            Dim ds As New DataSet
            Try
                ' A compress flag that does not match the packing also ends in the catch below.
                Using s = Unpack(data, compress, password)
                    ds.ReadXml(s, XmlReadMode.ReadSchema)
                End Using
            Catch ex As Exception
                Return Nothing
            End Try
            Return ds
        End Function

        ''' <summary>Reads a list written as XML (XmlSerializer), packed as SerializeDataset packs.</summary>
        Public Shared Function DeserializeList(Of T)(data As Byte(), compress As Boolean, password As String) As List(Of T)
            ' Unlike DeserializeDataset, errors here are thrown to the caller.
            Using s = Unpack(data, compress, password)
                Return DirectCast(New XmlSerializer(GetType(List(Of T))).Deserialize(s), List(Of T))
            End Using
        End Function

        Public Shared Function XmlToDataset(stream As Stream) As DataSet
            Dim ds As New DataSet
            ' Without a schema mode, ReadXml takes an inline schema when one is present and
            ' otherwise infers tables and columns, all as strings.
            ds.ReadXml(stream)
            Return ds
        End Function

        ''' <summary>Reads the XML text into a T whose root element has the given name; on failure Nothing, and the error in ex.</summary>
        Public Shared Function XMLtoGeneric(Of T)(xml As String, rootName As String, Optional ByRef ex As Exception = Nothing) As T
            Try
                Using sr As New StringReader(xml)
                    ' The root attribute replaces the root name that T's own mapping would expect.
                    Return DirectCast(New XmlSerializer(GetType(T), New XmlRootAttribute(rootName)).Deserialize(sr), T)
                End Using
            Catch e As Exception
                ex = e
                ' For a value type T this returns its default value.
                Return Nothing
            End Try
        End Function

    End Class

End Namespace
