Imports System.Text
Imports Xunit
Imports HelpersObnorelPublic
Imports AutoprovLibs.v2

''' <summary>Issue 6 (jobs J30–J43): account groups, accounts, contacts, brand files, setup and message templates, through the pages.</summary>
Public Class AccountsTests

    Private Shared ReadOnly _site As New Lazy(Of Boolean)(
        Function()
            TestDb.Ready()
            Harness.Invoke(GetType(Site), "PlaceLicence", HelpersAutoprov.XLicense.Enums.ServerType.Web2, False, False, "")
            Harness.Invoke(GetType(Site), "UseTestDatabase")
            Return True
        End Function)

    Public Sub New()
        Assert.True(_site.Value)
    End Sub

    ''' <summary>A browser whose session is an admin agent with the given rights.</summary>
    Private Shared Function SignedIn(rights As String) As Browser
        Dim b = Harness.Browser()
        b.Invoke(GetType(Site), "SignIn", Common.NewGUID(32), HelpersObnorelPublic.Enums.AgentType.Admin, rights, "")
        Return b
    End Function

    Private Shared Function NewScheme() As String
        Dim sid = Common.NewGUID(32)
        Assert.True(Queries2.Schemes.Save(sid, "Scheme " & sid.Substring(0, 6), 1, 0, "", 0, 30, 0, AutoprovConsts.Polls.None, 1, "", 0, "", 0, New Date(1899, 12, 31), 0, 0, 0, 0, 0, AutoprovConsts.fetchUrlSequence.PrimaryServer, 0, True))
        Return sid
    End Function

    <Fact>
    Public Sub GroupsPageShowsTheSchemesGroups()
        Dim sid = NewScheme()
        Assert.True(Queries2.Groups.Save(Common.NewGUID(32), sid, 1, "Sales team", 0, AutoprovConsts.Polls.None, "", 0, True))
        Dim b = SignedIn("33;34;35;36")
        Dim r = b.Get("/editor/phone_params/groups.v2.aspx?sid=" & sid)
        Assert.Equal(200, r.Status)
        Assert.Contains("Sales team", r.Text)
    End Sub

    ''' <summary>The event target of the link with the given text (a grid's "Add new record", "Save changes" …).</summary>
    Private Shared Function LinkTarget(html As String, linkText As String) As String
        Dim m = RegularExpressions.Regex.Match(html, "__doPostBack\(&#39;([^&]*)&#39;,&#39;&#39;\)""[^>]*>" & RegularExpressions.Regex.Escape(linkText) & "<")
        Assert.True(m.Success, "no link " & linkText)
        Return m.Groups(1).Value
    End Function

    ''' <summary>The names of the form fields whose name ends with $suffix, in page order.</summary>
    Private Shared Function FieldNames(html As String, suffix As String) As List(Of String)
        Return RegularExpressions.Regex.Matches(html, "name=""([^""]*\$" & RegularExpressions.Regex.Escape(suffix) & ")""").Cast(Of RegularExpressions.Match)().Select(Function(m) m.Groups(1).Value).ToList()
    End Function

    ''' <summary>The name of the image button with the given title in the table row that holds rowText ("" = any row).</summary>
    Private Shared Function ImageButton(html As String, title As String, Optional rowText As String = "") As String
        For Each row As RegularExpressions.Match In RegularExpressions.Regex.Matches(html, "<tr\b.*?</tr>", RegularExpressions.RegexOptions.Singleline)
            If Not row.Value.Contains(rowText) Then Continue For
            Dim m = RegularExpressions.Regex.Match(row.Value, "<input type=""image"" name=""([^""]*)""[^>]*title=""" & RegularExpressions.Regex.Escape(title) & """")
            If m.Success Then Return m.Groups(1).Value
        Next
        Throw New Xunit.Sdk.XunitException("no button " & title & " in a row with " & rowText)
    End Function

    ''' <summary>Clicks an image button: posts the form back with its click coordinates and the given fields.</summary>
    Private Shared Function Click(b As Browser, name As String, Optional fields As Dictionary(Of String, String) = Nothing) As HostResponse
        Dim all As New Dictionary(Of String, String) From {{name & ".x", "5"}, {name & ".y", "5"}}
        If fields IsNot Nothing Then
            For Each kv In fields
                all(kv.Key) = kv.Value
            Next
        End If
        Return b.PostBack(all)
    End Function

    Private Shared Function NewGroup(sid As String, description As String) As String
        Dim gid = Common.NewGUID(32)
        Assert.True(Queries2.Groups.Save(gid, sid, 1, description, 0, AutoprovConsts.Polls.None, "", 0, True))
        Return gid
    End Function

    Private Shared Function Scalar(t As AutoprovConsts.dbTables, field As String, where As String) As String
        Return CStr(SQL2.SELECT_SCALAR_FROM_TABLE(TestDb.Table(t), field, where, GetType(String)))
    End Function

    Private Shared Function Count(t As AutoprovConsts.dbTables, where As String) As Integer
        Return SQL2.SELECT_COUNT_FROM_TABLE(TestDb.Table(t), where)
    End Function

    Private Shared Function GroupsPage(sid As String) As Browser
        Dim b = SignedIn("33;34;35;36")
        Assert.Equal(200, b.Get("/editor/phone_params/groups.v2.aspx?sid=" & sid).Status)
        Return b
    End Function

    ' J30
    <Fact>
    Public Sub GroupCreatedInTheGridAndRenamed()
        Dim sid = NewScheme()
        Dim b = GroupsPage(sid)
        Dim r = b.PostBack(Nothing, LinkTarget(b.Last.Text, "Add new group"))
        r = Click(b, ImageButton(r.Text, "Insert"), New Dictionary(Of String, String) From {{FieldNames(r.Text, "TB_description")(0), "Support"}})
        Assert.Contains("Support", r.Text)
        Dim gid = Scalar(AutoprovConsts.dbTables.Groups, "GUID", String.Format("SchemeGUID='{0}' AND description='Support'", sid))
        Assert.False(String.IsNullOrEmpty(gid))

        r = Click(b, ImageButton(r.Text, "Edit group", "Support"))
        r = Click(b, ImageButton(r.Text, "Update"), New Dictionary(Of String, String) From {{FieldNames(r.Text, "TB_description")(0), "Support desk"}})
        Assert.Contains("Support desk", r.Text)
        Assert.Equal("Support desk", Scalar(AutoprovConsts.dbTables.Groups, "description", String.Format("GUID='{0}'", gid)))
        Assert.Equal(1, Count(AutoprovConsts.dbTables.Groups, String.Format("SchemeGUID='{0}'", sid)))
    End Sub

    ' J30: duplicate copies the group "(BIS)" with its accounts; delete removes a group with its accounts and credentials
    <Fact>
    Public Sub GroupDuplicatedWithItsAccountsThenDeleted()
        Dim sid = NewScheme()
        Dim gid = NewGroup(sid, "Field staff")
        Dim aid = Common.NewGUID(32)
        Assert.True(Queries2.Accounts.Save(aid, sid, gid, 1, "Ann", AutoprovConsts.Polls.None, "ann", "pw", "", "", True, 0, True))
        Assert.True(Queries2.Accounts.SaveCredentials(Common.NewGUID(32), aid, 0, "Ann", "200", "", "secret"))
        Dim b = GroupsPage(sid)

        Dim r = Click(b, ImageButton(b.Last.Text, "Duplicate group", "Field staff"))
        Assert.Equal(2, Count(AutoprovConsts.dbTables.Groups, String.Format("SchemeGUID='{0}'", sid)))
        Assert.Equal(2, Count(AutoprovConsts.dbTables.Accounts, String.Format("SchemeGUID='{0}'", sid)))

        r = Click(b, ImageButton(r.Text, "Delete group", ">Field staff<"))
        Assert.Equal(0, Count(AutoprovConsts.dbTables.Groups, String.Format("GUID='{0}'", gid)))
        Assert.Equal(0, Count(AutoprovConsts.dbTables.Accounts, String.Format("GroupGUID='{0}'", gid)))
        Assert.Equal(0, Count(AutoprovConsts.dbTables.Credentials, String.Format("AccountGUID='{0}'", aid)))
        Assert.Equal(1, Count(AutoprovConsts.dbTables.Groups, String.Format("SchemeGUID='{0}'", sid)))
    End Sub

    Private Const ImportedAccounts As String = "1;Peter Sample;;testuser;testpwd;;Sample|4382||3773" & vbLf &
                                               "0;Laura Example;1|PC-8378;laura;lpwd;CU7;Laura|2454|2454a|2455;Laura 2|2456||2457"

    Private Shared Function Import(b As Browser, gid As String, content As String) As HostResponse
        Return b.PostBackWithFile(New Dictionary(Of String, String) From {
            {"ctl00$cph_01$hid_AccountImportGroupGUID", gid}, {"ctl00$cph_01$btn_import.x", "5"}, {"ctl00$cph_01$btn_import.y", "5"}},
            "ctl00$cph_01$upl_import", "accounts.txt", Encoding.UTF8.GetBytes(content))
    End Function

    ' J34, J35
    <Fact>
    Public Sub AccountsImportedFromATextFileAreExportedAsTheSameCsv()
        Dim sid = NewScheme()
        Dim gid = NewGroup(sid, "Imported")
        Dim b = GroupsPage(sid)
        Dim r = Import(b, gid, ImportedAccounts)
        Assert.Equal(200, r.Status)
        Assert.Equal(2, Count(AutoprovConsts.dbTables.Accounts, String.Format("GroupGUID='{0}'", gid)))
        Dim laura = Scalar(AutoprovConsts.dbTables.Accounts, "GUID", String.Format("GroupGUID='{0}' AND description='Laura Example'", gid))
        Assert.Equal("2454a", Scalar(AutoprovConsts.dbTables.Credentials, "AuthUsername", String.Format("AccountGUID='{0}' AND CredentialsIndex=0", laura)))
        Assert.Equal("Laura 2", Scalar(AutoprovConsts.dbTables.Credentials, "DisplayName", String.Format("AccountGUID='{0}' AND CredentialsIndex=1", laura)))

        r = Click(b, ImageButton(r.Text, "Export accounts", "Imported"))
        Assert.Equal("text/plain", r.Header("Content-Type").Split(";"c)(0))
        Assert.Contains("accounts.csv", r.Header("Content-Disposition"))
        Dim lines = ImportedAccounts.Split(ControlChars.Lf)
        Assert.Equal({lines(1), lines(0)}, r.Text.Split(ControlChars.Lf))   ' ordered by description
    End Sub

    ' J34: a line whose "active" is not 1 or 0 is reported and skipped; an empty file imports nothing
    <Fact>
    Public Sub ImportReportsABadLineAndSkipsAnEmptyFile()
        Dim sid = NewScheme()
        Dim gid = NewGroup(sid, "Checked")
        Dim b = GroupsPage(sid)
        Dim r = Import(b, gid, "yes;Wrong;;u;p;;" & vbLf & "1;Right;;u2;p2;;")
        Assert.Contains("Error on line 0", r.Text)
        Assert.Contains("must be 1 or 0", r.Text)
        Assert.Equal("Right", Scalar(AutoprovConsts.dbTables.Accounts, "description", String.Format("GroupGUID='{0}'", gid)))
        Assert.Equal(1, Count(AutoprovConsts.dbTables.Accounts, String.Format("GroupGUID='{0}'", gid)))

        r = Import(b, gid, "")
        Assert.Equal(200, r.Status)
        Assert.Equal(1, Count(AutoprovConsts.dbTables.Accounts, String.Format("GroupGUID='{0}'", gid)))
    End Sub

    Private Shared Function NewAccount(sid As String, gid As String, description As String, username As String) As String
        Dim aid = Common.NewGUID(32)
        Assert.True(Queries2.Accounts.Save(aid, sid, gid, 1, description, AutoprovConsts.Polls.None, "int_" & username, "pw", "1|PC1", "CU1", True, 0, True))
        Assert.True(Queries2.Accounts.SaveCredentials(Common.NewGUID(32), aid, 0, description, username, "", "secret"))
        Return aid
    End Function

    ''' <summary>In a batch grid (accounts first, then the credentials of the expanded one): edits the first account and its first
    ''' credential, marks the second account for deletion and saves; then adds a new account and saves.</summary>
    Private Shared Sub BatchEdit(b As Browser, gridName As String)
        Dim r = b.PostBack(Nothing, gridName, "ExpandCollapse||0")
        Dim f As New Dictionary(Of String, String) From {
            {FieldNames(r.Text, "TB_description")(0), "Ann Lee"},
            {FieldNames(r.Text, "TB_Username")(0), "201"},
            {FieldNames(r.Text, "DeleteCheckBox")(1), "on"}}
        r = b.PostBack(f, LinkTarget(r.Text, "Save changes"))
        Assert.Equal(200, r.Status)
        r = b.PostBack(Nothing, LinkTarget(r.Text, "Add new record"))
        r = b.PostBack(New Dictionary(Of String, String) From {{FieldNames(r.Text, "TB_description")(0), "Carl"}}, LinkTarget(r.Text, "Save changes"))
        Assert.Equal(200, r.Status)
    End Sub

    Private Shared Sub AssertBatchEdited(sid As String, gid As String, ann As String, bob As String)
        Assert.Equal("Ann Lee", Scalar(AutoprovConsts.dbTables.Accounts, "description", String.Format("GUID='{0}'", ann)))
        Assert.Equal("201", Scalar(AutoprovConsts.dbTables.Credentials, "Username", String.Format("AccountGUID='{0}' AND CredentialsIndex=0", ann)))
        Assert.Equal(0, Count(AutoprovConsts.dbTables.Accounts, String.Format("GUID='{0}'", bob)))
        Assert.Equal(0, Count(AutoprovConsts.dbTables.Credentials, String.Format("AccountGUID='{0}'", bob)))
        Assert.Equal(1, Count(AutoprovConsts.dbTables.Accounts, String.Format("SchemeGUID='{0}' AND GroupGUID='{1}' AND description='Carl'", sid, gid)))
    End Sub

    ' J31
    <Fact>
    Public Sub AccountsAndCredentialsBatchEdited()
        Dim sid = NewScheme()
        Dim gid = NewGroup(sid, "Batch")
        Dim ann = NewAccount(sid, gid, "Ann", "200"), bob = NewAccount(sid, gid, "Bob", "300")
        Dim b = SignedIn("31;32;33;34")
        Assert.Contains("Bob", b.Get("/editor/phone_params/accounts.v2.aspx?sid=" & sid & "&gid=" & gid).Text)
        BatchEdit(b, "ctl00$cph_01$rGrid")
        AssertBatchEdited(sid, gid, ann, bob)
        Assert.Equal("1|PC1", Scalar(AutoprovConsts.dbTables.Accounts, "pcInfo", String.Format("GUID='{0}'", ann)))
    End Sub

    ' J36: the development page edits its fixed scheme and group, without a session
    <Fact>
    Public Sub DevelopmentBatchGridEditsItsFixedGroup()
        Const sid As String = "c721eadf1eba4460816db0b6e8db6867", gid As String = "5ec6627607c44c7b87907045872690b2"
        SQL2.ExecuteCommand(String.Format("DELETE FROM {0} WHERE GroupGUID='{1}'", TestDb.Table(AutoprovConsts.dbTables.Accounts), gid))
        Assert.True(Queries2.Groups.Save(gid, sid, 1, "Dev group", 0, AutoprovConsts.Polls.None, "", 0, True))
        Dim ann = NewAccount(sid, gid, "Ann", "200"), bob = NewAccount(sid, gid, "Bob", "300")
        Dim b = Harness.Browser()
        Assert.Contains("Bob", b.Get("/temp_dev/groups_accounts/groups_accounts.aspx").Text)
        BatchEdit(b, "rGrid")
        AssertBatchEdited(sid, gid, ann, bob)
    End Sub

End Class

''' <summary>File uploads for the import and upload tests: the last response's form sent back as multipart/form-data.</summary>
Partial Public Class Browser
    Public Function PostBackWithFile(fields As IDictionary(Of String, String), fileField As String, fileName As String, content As Byte()) As HostResponse
        Dim body = Last.Text.Substring(Last.Text.IndexOf("<form", StringComparison.OrdinalIgnoreCase))
        Dim form As New Dictionary(Of String, String)
        For Each m As RegularExpressions.Match In RegularExpressions.Regex.Matches(body, "<input\b([^>]*)>", RegularExpressions.RegexOptions.IgnoreCase)
            Dim name = Attr(m.Groups(1).Value, "name"), type = If(Attr(m.Groups(1).Value, "type"), "text").ToLowerInvariant()
            If name Is Nothing OrElse {"submit", "button", "image", "reset", "file"}.Contains(type) Then Continue For
            If (type = "checkbox" OrElse type = "radio") AndAlso Not RegularExpressions.Regex.IsMatch(m.Groups(1).Value, "\bchecked\b") Then Continue For
            form(name) = If(Attr(m.Groups(1).Value, "value"), If(type = "checkbox", "on", ""))
        Next
        For Each kv In fields
            form(kv.Key) = kv.Value
        Next
        Dim boundary = "----harness" & Guid.NewGuid().ToString("N")
        Using ms As New IO.MemoryStream
            Dim write = Sub(s As String)
                            Dim b = Encoding.UTF8.GetBytes(s)
                            ms.Write(b, 0, b.Length)
                        End Sub
            For Each kv In form
                write(String.Format("--{0}{1}Content-Disposition: form-data; name=""{2}""{1}{1}{3}{1}", boundary, vbCrLf, kv.Key, kv.Value))
            Next
            write(String.Format("--{0}{1}Content-Disposition: form-data; name=""{2}""; filename=""{3}""{1}Content-Type: application/octet-stream{1}{1}", boundary, vbCrLf, fileField, fileName))
            ms.Write(content, 0, content.Length)
            write(String.Format("{1}--{0}--{1}", boundary, vbCrLf))
            Dim req = Build("POST", LastUrl, Nothing)
            req.Body = ms.ToArray()
            req.Headers.Add(New String() {"Content-Type", "multipart/form-data; boundary=" & boundary})
            Dim r = _host.Process(req)
            KeepCookies(r)
            Last = r
            Return r
        End Using
    End Function
End Class
