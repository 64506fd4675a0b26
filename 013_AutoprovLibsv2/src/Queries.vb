''' <summary>Queries of the editor that other parts name under AutoprovLibs.v2.Queries.</summary>
Public Class Queries

    Public Class GlobalQueries
        ''' <summary>The GUID of the first agent in the database, or "" when none can be read.</summary>
        Public Shared ReadOnly Property GetFirstAgentGUID As String
            Get
                Try
                    Dim tableName As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.Agents)
                    Dim value As Object = HelpersObnorelPublic.SQL2.GetScalar(String.Format("SELECT GUID FROM {0} ORDER BY GUID LIMIT 1", tableName))
                    Return If(value Is Nothing OrElse IsDBNull(value), "", CStr(value))
                Catch ex As Exception
                    Return ""
                End Try
            End Get
        End Property
    End Class

End Class
