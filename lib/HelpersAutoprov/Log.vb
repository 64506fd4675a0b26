' The application's helper library (HelpersAutoprov): the error log, a text file in the app-data folder.
Namespace HelpersAutoprov

    Public Class Log

        ''' <summary>
        ''' One lock for the whole process serializes the appends, so lines from concurrent requests
        ''' are not interleaved.
        ''' </summary>
        Private Shared ReadOnly _lock As New Object

        Public Shared Sub WriteLog(source As String, message As String)
            Dim folder As String = System.Configuration.ConfigurationManager.AppSettings("APP_DATA_FOLDER")
            ' Each entry is one line: the timestamp, the source and the message, separated by
            ' tabs.
            Dim line As String = String.Format("{0:yyyy-MM-dd HH:mm:ss}{1}{2}{1}{3}{4}", Now, vbTab, source, message, Environment.NewLine)
            Try
                SyncLock _lock
                    If String.IsNullOrEmpty(folder) Then
                        Trace.Write(line)
                    Else
                        IO.Directory.CreateDirectory(folder)
                        IO.File.AppendAllText(IO.Path.Combine(folder, "autoprov.log"), line)
                    End If
                End SyncLock
            Catch ex As Exception
                ' A failure creating the folder or appending to the file falls back to the trace
                ' output, so such a failure never reaches the caller.
                Trace.Write(line)
            End Try
        End Sub

        Public Shared Sub WriteLog(ex As Exception)
            ' Without a TargetSite, the exception's Source names the origin; with one, the
            ' declaring type and method do.
            WriteLog(If(ex.TargetSite Is Nothing, ex.Source, ex.TargetSite.DeclaringType.Name & "." & ex.TargetSite.Name), ex.ToString)
        End Sub

    End Class

End Namespace
