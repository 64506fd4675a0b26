Imports HelpersObnorelPublic
Imports Xunit

''' <summary>The test database, its tables made by CheckDB, as 013's queries reach it outside a request.</summary>
Public Class TestDb
    ''' <summary>
    ''' Lazy runs the setup once per test run, on the first Ready call, and later calls reuse its
    ''' result. If the setup throws, the default Lazy mode caches the exception, so every later test
    ''' fails the same way.
    ''' </summary>
    Private Shared ReadOnly _ready As New Lazy(Of Boolean)(
        Function()
            ' SQL2's connection list is replaced with one MySQL connection built from the Harness
            ' database settings.
            SQL2.Connections = New List(Of SQL2.DB_Connection) From {New SQL2.DB_Connection(0, "", SQL2.dbTypes.MySQL,
                SQL2.BuildConnectionString_MYSQL(Harness.DbHost, Harness.DbPort, Harness.DbName, Harness.DbUser, Harness.DbPassword, 300, False, True))}
            ' This comes after the connection list is set, so the table check reaches the test
            ' database.
            HelpersAutoprov.Queries.CheckDB.CheckDbTables(HelpersAutoprov.XLicense.Enums.ServerType.Web2, True, True)
            Return True
        End Function)

    Public Shared Sub Ready()
        Assert.True(_ready.Value)
    End Sub

    Public Shared Function Table(t As AutoprovConsts.dbTables) As String
        Return HelpersAutoprov.DB.GetTableName(t)
    End Function
End Class

Public Class DataLayerTests

    ''' <summary>
    ''' xUnit makes a new instance for each test, so this runs before every test; only the first
    ''' call does the setup.
    ''' </summary>
    Public Sub New()
        TestDb.Ready()
    End Sub

    <Fact>
    Public Sub AgentSavedIsFoundByItsLoginAndNotByAWrongPassword()
        Dim guid As String = Common.NewGUID(32)
        ' The login is taken from the fresh GUID, so reruns against the same database save logins
        ' that differ.
        Dim login As String = "agent_" & guid.Substring(0, 8)
        Assert.True(AutoprovLibs.v2.Queries2.Agents.Save(guid, 1, 0, "21;22", True, "", True, login, "secret", True, "Ann", "Lee", "ann@example.com", 0, True))

        Dim row As DataRow = AutoprovLibs.v2.Queries2.Agents.GetAgent(login, "secret")
        Assert.NotNull(row)
        Assert.Equal(guid, CStr(row("GUID")))
        Assert.Equal("21;22", CStr(row("Rights")))
        ' The same login with another password yields Nothing rather than a row.
        Assert.Null(AutoprovLibs.v2.Queries2.Agents.GetAgent(login, "wrong"))
    End Sub

    <Fact>
    Public Sub SaveRowInsertsANewKeyAndUpdatesAnExistingOne()
        Dim guid As String = Common.NewGUID(32)
        Dim table As String = TestDb.Table(AutoprovConsts.dbTables.Agents)
        Assert.True(AutoprovLibs.v2.Queries2.Agents.Save(guid, 1, 0, "", False, "", False, "upd_" & guid.Substring(0, 8), "a", True, "First", "X", "", 0, True))
        ' The same GUID is saved again with an empty password and False after it; the checks below
        ' expect an update of the first row.
        Assert.True(AutoprovLibs.v2.Queries2.Agents.Save(guid, 1, 0, "", False, "", False, "upd_" & guid.Substring(0, 8), "", False, "Second", "X", "", 0, True))

        ' A count of 1 shows that the second save did not insert a second row.
        Assert.Equal(1, SQL2.SELECT_COUNT_FROM_TABLE(table, String.Format("GUID='{0}'", guid)))
        Assert.Equal("Second", CStr(SQL2.SELECT_SCALAR_FROM_TABLE(table, "Firstname", String.Format("GUID='{0}'", guid), GetType(String))))
        ' The password was not part of the second save, so the first one stays.
        Assert.Equal("a", AutoprovLibs.v2.Queries2.Agents.GetLoginPsw(guid))
    End Sub

    <Fact>
    Public Sub PagedSelectReturnsTheRequestedSliceInOrder()
        Dim table As String = TestDb.Table(AutoprovConsts.dbTables.Agents)
        ' The random tag prefixes every Lastname written below, so the LIKE filter sees only these
        ' five rows.
        Dim tag As String = "pg" & Common.NewGUID(6)
        For i As Integer = 1 To 5
            AutoprovLibs.v2.Queries2.Agents.Save(Common.NewGUID(32), 1, 0, "", False, "", False, tag & i, "p", True, "F", tag & i, "", 0, True)
        Next
        ' Descending order gives tag5, tag4, tag3, tag2, tag1. The expected tag3 and tag2 show
        ' that the last two arguments pick the second slice of two.
        Dim page As DataTable = SQL2.SELECT_FROM_TABLE(table, "Lastname", "Lastname", SQL2.OrderBY.DESC, String.Format("Lastname LIKE '{0}%'", tag), 2, 2)
        Assert.Equal({tag & "3", tag & "2"}, page.Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))).ToArray)
    End Sub

    <Fact>
    Public Sub ExistingValueMatchesTextWithQuotesAndBackslashesOnMySql()
        Dim guid As String = Common.NewGUID(32)
        ' The quote and backslash are special inside MySQL string literals, so the lookup must
        ' still match them literally.
        Dim login As String = "o'brien\" & guid.Substring(0, 6)
        AutoprovLibs.v2.Queries2.Agents.Save(guid, 1, 0, "", False, "", False, login, "p", True, "O", "B", "", 0, True)

        ' With an empty first argument no row is excluded, so the saved row counts.
        Assert.True(AutoprovLibs.v2.Queries2.Common.ExistingValue("", AutoprovConsts.dbTables.Agents, "LoginName", login, GetType(String)))
        ' The row itself does not count as another row holding the value.
        Assert.False(AutoprovLibs.v2.Queries2.Common.ExistingValue(guid, AutoprovConsts.dbTables.Agents, "LoginName", login, GetType(String)))
    End Sub

End Class
