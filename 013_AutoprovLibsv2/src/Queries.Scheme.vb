Partial Public Class Queries

    Public Class Scheme
        ''' <summary>The scheme of the given GUID from the schemes table, or Nothing when there is none.
        ''' Every caller passes False for both flags, and they change nothing here.</summary>
        Public Shared Function GetScheme(ByVal schemeGUID As String, ByVal flag1 As Boolean, ByVal flag2 As Boolean) As Structures.DB.Scheme
            Dim dr As DataRow = HelpersObnorelPublic.SQL2.SELECT_ROW_FROM_TABLE(HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.Schemes), schemeGUID, "GUID")
            If dr Is Nothing Then Return Nothing
            Return HelpersObnorelPublic.Data.DataTableToList(Of Structures.DB.Scheme)(dr.Table)(0)
        End Function
    End Class

End Class
