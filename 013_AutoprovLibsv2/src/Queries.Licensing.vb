Imports HelpersObnorelPublic

''' <summary>Licensing queries the pages name under AutoprovLibs.v2.Queries.Licensing.</summary>
Partial Public Class Queries

    Public Class Licensing

        Private Shared Function Table(t As AutoprovConsts.dbTables) As String
            Return HelpersAutoprov.DB.GetTableName(t)
        End Function

        ''' <summary>The API IP restrictions ordered by description, all or the one of the GUID; with
        ''' loadSchemes their schemes' descriptions as well.</summary>
        Public Shared Function Get_API_IP_Restrictions(loadSchemes As Boolean, guid As String) As List(Of Structures.DB.ninja_keys_license_API_IP_restrictions)
            Dim dt As DataTable = SQL2.SELECT_FROM_TABLE(Table(AutoprovConsts.dbTables.ninja_keys_license_API_IP_restrictions), "*", "Description", SQL2.OrderBY.ASC)
            Dim list = Data.DataTableToList(Of Structures.DB.ninja_keys_license_API_IP_restrictions)(dt)
            If guid > "" Then list = list.FindAll(Function(r) r.GUID = guid)
            If loadSchemes Then
                Dim schemes As DataTable = Queries2.Schemes.getSchemesList(True, Nothing)
                For Each r In list
                    For Each schemeGUID As String In Split(r.SchemeGUIDs, ";")
                        Dim found As DataRow() = schemes.Select(String.Format("GUID='{0}'", schemeGUID.Replace("'", "''")))
                        If found.Length > 0 Then r.Schemes.Add(New Structures.DB.ninja_keys_license_API_IP_restrictions.Scheme With {.GUID = schemeGUID, .Description = CStr(found(0)("Description"))})
                    Next
                Next
            End If
            Return list
        End Function

        ''' <summary>The restriction of the GUID with its schemes; an empty one when there is none (a new one).</summary>
        Public Shared Function Get_API_IP_Restriction(guid As String) As Structures.DB.ninja_keys_license_API_IP_restrictions
            If guid > "" Then
                Dim found = Get_API_IP_Restrictions(True, guid)
                If found.Count > 0 Then Return found(0)
            End If
            Return New Structures.DB.ninja_keys_license_API_IP_restrictions
        End Function

        ''' <summary>Saves the restriction (a new one when guid is ""); the ';'-lists are stored without empty
        ''' or repeated entries.</summary>
        Public Shared Function SaveAPI_IP_Restriction(guid As String, description As String, ipAddresses As String, schemeGUIDs As String) As Boolean
            Dim clean = Function(list As String) String.Join(";", Split(list, ";").Select(Function(s) s.Trim).Where(Function(s) s <> "").Distinct)
            Dim fields As New List(Of SQL2.FieldValue)
            fields.Add(New SQL2.FieldValue("Description", If(description, "")))
            fields.Add(New SQL2.FieldValue("IPAddresses", clean(ipAddresses)))
            fields.Add(New SQL2.FieldValue("SchemeGUIDs", clean(schemeGUIDs)))
            Return SQL2.SaveRow(Table(AutoprovConsts.dbTables.ninja_keys_license_API_IP_restrictions), fields, "GUID", If(guid, ""), False)
        End Function

        ''' <summary>The paging of the forced-demo poll logs.</summary>
        Public Class logs_poll_force_demo_filter
            Public Property PageIndex As Integer
            Public Property PageSize As Integer

            Public Sub New(pageSize As Integer)
                Me.New(0, pageSize)
            End Sub

            Public Sub New(pageIndex As Integer, pageSize As Integer)
                Me.PageIndex = pageIndex
                Me.PageSize = pageSize
            End Sub
        End Class

        ''' <summary>One page of the forced-demo poll logs, newest first, with the scheme's description; count:
        ''' the number of all logs.</summary>
        Public Shared Function Get_logs_poll_force_demo(ByRef count As Integer, filter As logs_poll_force_demo_filter) As DataTable
            Dim logs As String = Table(AutoprovConsts.dbTables.logs_poll_force_demo)
            count = SQL2.SELECT_COUNT_FROM_TABLE(logs)
            Dim sql As String = String.Format("SELECT l.LicenseKey, l.PhoneId, l.Counter, l.Reason, IFNULL(s.Description, '') AS SchemeDescription, l.SchemeGUID, l.ParentTagStr, l.robotimestamp AS RoboTimeStamp" &
                                              " FROM {0} AS l LEFT JOIN {1} AS s ON s.GUID=l.SchemeGUID ORDER BY l.robotimestamp DESC LIMIT {2}, {3}",
                                              logs, Table(AutoprovConsts.dbTables.Schemes), Math.Max(0, filter.PageIndex * filter.PageSize), Math.Max(1, filter.PageSize))
            Return SQL2.GetDataTable(sql)
        End Function

        ''' <summary>The billing customers (GUID, Company) ordered by company.</summary>
        Public Shared Function GetRequestCustomers() As DataTable
            Return SQL2.SELECT_FROM_TABLE(Table(AutoprovConsts.dbTables.RequestCustomers), "GUID, Company", "Company", SQL2.OrderBY.ASC)
        End Function

    End Class

End Class
