' The maker's general helper library (HelpersObnorelPublic): files, folders and streams.
' Where a first ByRef parameter "errorMessage" is given, it gets "" on success or the error's message.
Imports System.IO

Namespace HelpersObnorelPublic

    Public Class InOut

        ''' <summary>The file's text (UTF-8 unless it has another byte order mark); "" on error.</summary>
        Public Shared Function FileToString(ByRef errorMessage As String, path As String) As String
            errorMessage = ""
            Try
                Return File.ReadAllText(path)
            Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is UnauthorizedAccessException OrElse TypeOf ex Is ArgumentException
                errorMessage = ex.Message
                Return ""
            End Try
        End Function

        ''' <summary>The file's bytes; Nothing on error.</summary>
        Public Shared Function FileToByteArray(ByRef errorMessage As String, path As String) As Byte()
            errorMessage = ""
            Try
                Return File.ReadAllBytes(path)
            Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is UnauthorizedAccessException OrElse TypeOf ex Is ArgumentException
                errorMessage = ex.Message
                Return Nothing
            End Try
        End Function

        ''' <summary>The file's text; on error "" and the exception in <paramref name="readError"/> (else Nothing).</summary>
        Public Shared Function ReadTextData(path As String, ByRef readError As Exception) As String
            readError = Nothing
            Try
                Return File.ReadAllText(path)
            Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is UnauthorizedAccessException OrElse TypeOf ex Is ArgumentException
                readError = ex
                Return ""
            End Try
        End Function

        ''' <summary>Writes the bytes to the file (its folder is made when missing); True on success.</summary>
        Public Shared Function BytesToFile(ByRef errorMessage As String, bytes As Byte(), path As String) As Boolean
            errorMessage = ""
            Try
                Dim folder As String = IO.Path.GetDirectoryName(path)
                If folder <> "" Then Directory.CreateDirectory(folder)
                File.WriteAllBytes(path, bytes)
                Return True
            Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is UnauthorizedAccessException OrElse TypeOf ex Is ArgumentException
                errorMessage = ex.Message
                Return False
            End Try
        End Function

        ''' <summary>Deletes the folder with all it holds; a missing folder is left alone.</summary>
        Public Shared Sub DeleteDirectory(path As String)
            If Directory.Exists(path) Then Directory.Delete(path, True)
        End Sub

        ''' <summary>Deletes the file; a missing file is left alone.</summary>
        Public Shared Sub DeleteFile(path As String)
            If File.Exists(path) Then File.Delete(path)
        End Sub

        ''' <summary>
        ''' Moves the files of <paramref name="sourceFolder"/> that match the patterns into
        ''' <paramref name="targetFolder"/> (made when missing). A file that exists in the target is
        ''' replaced, or kept (and the source file left) when <paramref name="checkExist"/> is True.
        ''' </summary>
        Public Shared Sub MoveAllFiles(ByRef errorMessage As String, sourceFolder As String, targetFolder As String,
                                       Optional checkExist As Boolean = True, Optional searchPattern As String() = Nothing)
            errorMessage = ""
            If Not Directory.Exists(sourceFolder) Then Exit Sub
            If searchPattern Is Nothing Then searchPattern = {"*"}
            Try
                Directory.CreateDirectory(targetFolder)
                For Each pattern As String In searchPattern
                    For Each source As String In Directory.GetFiles(sourceFolder, pattern)
                        Dim target As String = IO.Path.Combine(targetFolder, IO.Path.GetFileName(source))
                        If File.Exists(target) Then
                            If checkExist Then Continue For
                            File.Delete(target)
                        End If
                        File.Move(source, target)
                    Next
                Next
            Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is UnauthorizedAccessException
                errorMessage = ex.Message
            End Try
        End Sub

        ''' <summary>Reads <paramref name="length"/> bytes (at most) from the stream.</summary>
        Public Shared Function StreamToByteArray(stream As Stream, length As Integer) As Byte()
            Dim bytes(length - 1) As Byte
            Dim read As Integer = 0
            Do While read < length
                Dim n As Integer = stream.Read(bytes, read, length - read)
                If n = 0 Then Exit Do
                read += n
            Loop
            If read < length Then Array.Resize(bytes, read)
            Return bytes
        End Function

        ''' <summary>The stream's text (UTF-8 unless it has another byte order mark).</summary>
        Public Shared Function StreamToString(stream As Stream) As String
            Using reader As New StreamReader(stream)
                Return reader.ReadToEnd()
            End Using
        End Function

    End Class

End Namespace
