Imports System.Text
Imports Xunit
Imports HelpersObnorelPublic
Imports AutoprovLibs.v2

''' <summary>Account groups, accounts, contacts, brand files, setup and message templates, through the pages.</summary>
Public Class AccountsTests

    ''' <summary>
    ''' Built once for the whole test run, because Lazy(Of T) built from a function runs it a single
    ''' time even when several tests ask for the value at once. It prepares the test database, then
    ''' calls the member "UseTestDatabase" on Site by name. If the function throws, Lazy keeps that
    ''' exception and throws it again for every later test.
    ''' </summary>
    Private Shared ReadOnly _site As New Lazy(Of Boolean)(
        Function()
            TestDb.Ready()
            Harness.Invoke(GetType(Site), "UseTestDatabase")
            Return True
        End Function)

    ' The licence (brand "Brand1") is placed before each test, as the setup page changes its service address when it has
    ' none. Nothing listens at this one: the reload requests the pages send to the service fail at once.
    Public Sub New()
        ' xUnit creates a new instance for each test, so this runs before every test. Reading
        ' Value forces the one-time setup to finish first; the value itself is always True once it
        ' returns.
        Assert.True(_site.Value)
        Harness.Invoke(GetType(Site), "PlaceLicence", HelpersAutoprov.XLicense.Enums.ServerType.Web2, False, False, "http://127.0.0.1:9/")
    End Sub

    Private Shared Function NewScheme() As String
        ' Each test makes its own scheme, so the rows of one test never match the filters of
        ' another in the shared database. The description takes the first six characters of the
        ' new GUID.
        Dim sid = Common.NewGUID(32)
        ' The scheme is written straight through Queries2 rather than through a page, so the tests
        ' of the pages start from a known row; the assert stops the test here if that write fails.
        Assert.True(Queries2.Schemes.Save(sid, "Scheme " & sid.Substring(0, 6), 1, 0, "", 0, 30, 0, AutoprovConsts.Polls.None, 1, "", 0, "", 0, New Date(1899, 12, 31), 0, 0, 0, 0, 0, AutoprovConsts.fetchUrlSequence.PrimaryServer, 0, True))
        Return sid
    End Function

    ''' <summary>The event target of the link with the given text (a grid's "Add new record", "Save changes" …).</summary>
    Private Shared Function LinkTarget(html As String, linkText As String) As String
        ' The page encodes apostrophes as &#39;, so the pattern looks for
        ' __doPostBack(&#39;target&#39;,&#39;&#39;) and captures the target. The link text is
        ' escaped and must sit directly between ">" and "<", so the anchor's whole inner text has
        ' to equal linkText. For example,
        ' `href="javascript:__doPostBack(&#39;ctl00$g$ctl00$ctl02$InitInsert&#39;,&#39;&#39;)">Add
        ' new group<` gives "ctl00$g$ctl00$ctl02$InitInsert".
        Dim m = RegularExpressions.Regex.Match(html, "__doPostBack\(&#39;([^&]*)&#39;,&#39;&#39;\)""[^>]*>" & RegularExpressions.Regex.Escape(linkText) & "<")
        Assert.True(m.Success, "no link " & linkText)
        Return m.Groups(1).Value
    End Function

    ''' <summary>The names of the form fields whose name ends with $suffix, in page order.</summary>
    Private Shared Function FieldNames(html As String, suffix As String) As List(Of String)
        ' The pattern matches only names that end in "$" plus the suffix, so "TB_description"
        ' matches "ctl00$cph_01$rGrid$ctl00$ctl04$TB_description" but not a field whose name only
        ' contains those words. Index (0) is the first such field on the page and (1) the second;
        ' the batch tests depend on this order.
        Return RegularExpressions.Regex.Matches(html, "name=""([^""]*\$" & RegularExpressions.Regex.Escape(suffix) & ")""").Cast(Of RegularExpressions.Match)().Select(Function(m) m.Groups(1).Value).ToList()
    End Function

    ''' <summary>The name of the image button with the given title (or image file name) in the table row that holds rowText ("" = any row).</summary>
    Private Shared Function ImageButton(html As String, title As String, Optional rowText As String = "") As String
        ' With Singleline, "." also matches line breaks, so a row can span several lines of HTML.
        ' The lazy ".*?" ends each match at the first following </tr>.
        For Each row As RegularExpressions.Match In RegularExpressions.Regex.Matches(html, "<tr\b.*?</tr>", RegularExpressions.RegexOptions.Singleline)
            ' String.Contains("") is True, so the default empty rowText accepts every row, and the
            ' first matching button on the page wins.
            If Not row.Value.Contains(rowText) Then Continue For
            ' A button matches by title="…" or by a src path that ends in "/" plus the given name,
            ' so both "Insert" and "ico16_edit.png" work. The closing quote makes the name match
            ' whole. The pattern expects type="image" before name, as the pages write them.
            Dim m = RegularExpressions.Regex.Match(row.Value, "<input type=""image"" name=""([^""]*)""[^>]*(title=""|src=""[^""]*/)" & RegularExpressions.Regex.Escape(title) & """")
            If m.Success Then Return m.Groups(1).Value
        Next
        ' Failing here with the button and row text in the message shows which lookup broke,
        ' rather than passing a null name on to Click.
        Throw New Xunit.Sdk.XunitException("no button " & title & " in a row with " & rowText)
    End Function

    Private Shared Function NewGroup(sid As String, description As String) As String
        Dim gid = Common.NewGUID(32)
        ' The group is stored directly, like the scheme, so a page under test finds it already in
        ' place.
        Assert.True(Queries2.Groups.Save(gid, sid, 1, description, 0, AutoprovConsts.Polls.None, "", 0, True))
        Return gid
    End Function

    Private Shared Function Scalar(t As AutoprovConsts.dbTables, field As String, where As String) As String
        ' Reads a single field as a string from the test copy of the table. Callers compare this
        ' value with what the page should have written.
        Return CStr(SQL2.SELECT_SCALAR_FROM_TABLE(TestDb.Table(t), field, where, GetType(String)))
    End Function

    Private Shared Function Count(t As AutoprovConsts.dbTables, where As String) As Integer
        ' Most tests use counts to show that an action added or removed exactly the expected rows,
        ' and nothing more.
        Return SQL2.SELECT_COUNT_FROM_TABLE(TestDb.Table(t), where)
    End Function

    Private Shared Function GroupsPage(sid As String) As Browser
        ' Signs in and loads the groups page, so the browser's last page becomes the base for the
        ' test's next postback. The 200 check fails the test early if the page refuses the session
        ' or its rights.
        Dim b = SignedIn(HelpersObnorelPublic.Enums.AgentType.Admin, "33;34;35;36")
        Assert.Equal(200, b.Get("/editor/phone_params/groups.v2.aspx?sid=" & sid).Status)
        Return b
    End Function

    <Fact>
    Public Sub GroupCreatedInTheGridAndRenamed()
        Dim sid = NewScheme()
        Dim b = GroupsPage(sid)
        ' The first postback only opens the grid's empty insert row. Its field names are then read
        ' from this response, because they are generated per render.
        Dim r = b.PostBack(Nothing, LinkTarget(b.Last.Text, "Add new group"))
        ' Typing the description and clicking Insert in the same postback stores the group.
        r = b.PostBack(Click(ImageButton(r.Text, "Insert"), New Dictionary(Of String, String) From {{FieldNames(r.Text, "TB_description")(0), "Support"}}))
        Assert.Contains("Support", r.Text)
        ' Filtering by scheme and description finds the new row, because this scheme was created
        ' by this test.
        Dim gid = Scalar(AutoprovConsts.dbTables.Groups, "GUID", String.Format("SchemeGUID='{0}' AND description='Support'", sid))
        Assert.False(String.IsNullOrEmpty(gid))

        r = b.PostBack(Click(ImageButton(r.Text, "Edit group", "Support")))
        ' The params are posted with CRLF line breaks, as a browser sends a textarea.
        r = b.PostBack(Click(ImageButton(r.Text, "Update"), New Dictionary(Of String, String) From {{FieldNames(r.Text, "TB_description")(0), "Support desk"},
            {FieldNames(r.Text, "TB_params")(0), "\System\PhoneName=Front desk" & vbCrLf & "\System\AutoStart=1"}}))
        Assert.Contains("Support desk", r.Text)
        Assert.Equal("Support desk", Scalar(AutoprovConsts.dbTables.Groups, "description", String.Format("GUID='{0}'", gid)))
        ' Environment.NewLine is CRLF on Windows, so this checks that both param lines reach the
        ' database intact.
        Assert.Equal("\System\PhoneName=Front desk" & Environment.NewLine & "\System\AutoStart=1", Scalar(AutoprovConsts.dbTables.Groups, "params", String.Format("GUID='{0}'", gid)))
        ' A single group for the scheme shows that the update renamed the row rather than adding a
        ' second one.
        Assert.Equal(1, Count(AutoprovConsts.dbTables.Groups, String.Format("SchemeGUID='{0}'", sid)))
    End Sub

    ' Duplicate copies the group "(BIS)" with its accounts; delete removes a group with its accounts and credentials
    <Fact>
    Public Sub GroupDuplicatedWithItsAccountsThenDeleted()
        Dim sid = NewScheme()
        Dim gid = NewGroup(sid, "Field staff")
        Dim aid = Common.NewGUID(32)
        ' Gives the group one account with one credential, so the copy and the delete can be seen
        ' to carry over to both tables.
        Assert.True(Queries2.Accounts.Save(aid, sid, gid, 1, "Ann", AutoprovConsts.Polls.None, "ann", "pw", "", "", True, 0, True))
        Assert.True(Queries2.Accounts.SaveCredentials(Common.NewGUID(32), aid, 0, "Ann", "200", "", "secret"))
        Dim b = GroupsPage(sid)

        ' After the duplicate there are two groups, so the next button lookup must single out the
        ' original row.
        Dim r = b.PostBack(Click(ImageButton(b.Last.Text, "Duplicate group", "Field staff")))
        ' Two groups and two accounts in the scheme: the copy brought its own copy of the account.
        Assert.Equal(2, Count(AutoprovConsts.dbTables.Groups, String.Format("SchemeGUID='{0}'", sid)))
        Assert.Equal(2, Count(AutoprovConsts.dbTables.Accounts, String.Format("SchemeGUID='{0}'", sid)))

        ' Wrapping the name in ">" and "<" matches only a cell whose whole text is the name, so
        ' the copied group's row, whose description has more text, is skipped.
        r = b.PostBack(Click(ImageButton(r.Text, "Delete group", ">Field staff<")))
        Assert.Equal(0, Count(AutoprovConsts.dbTables.Groups, String.Format("GUID='{0}'", gid)))
        Assert.Equal(0, Count(AutoprovConsts.dbTables.Accounts, String.Format("GroupGUID='{0}'", gid)))
        ' Deleting the group also removes the credentials of its account, not only the account
        ' rows.
        Assert.Equal(0, Count(AutoprovConsts.dbTables.Credentials, String.Format("AccountGUID='{0}'", aid)))
        ' The copy is the one group left in the scheme.
        Assert.Equal(1, Count(AutoprovConsts.dbTables.Groups, String.Format("SchemeGUID='{0}'", sid)))
    End Sub

    ''' <summary>
    ''' Fields are separated by ";": active flag, description, pcInfo, internal user name and
    ''' password, cost unit, then one field per credential with "|" between its parts. The asserts
    ''' below read the credential as display name, user name, auth user name, and a last part that
    ''' the later import test stores as the password. For example, the second line's first
    ''' credential gives auth user name "2454a".
    ''' </summary>
    Private Const ImportedAccounts As String = "1;Peter Sample;;testuser;testpwd;;Sample|4382||3773" & vbLf &
                                               "0;Laura Example;1|PC-8378;laura;lpwd;CU7;Laura|2454|2454a|2455;Laura 2|2456||2457"

    Private Shared Function Import(b As Browser, gid As String, content As String) As HostResponse
        ' An image button click is posted as its name with ".x" and ".y" coordinates, which is how
        ' WebForms tells that btn_import was pressed. The hidden field names the group that
        ' receives the file.
        Return b.PostBackWithFile(New Dictionary(Of String, String) From {
            {"ctl00$cph_01$hid_AccountImportGroupGUID", gid}, {"ctl00$cph_01$btn_import.x", "5"}, {"ctl00$cph_01$btn_import.y", "5"}},
            "ctl00$cph_01$upl_import", "accounts.txt", Encoding.UTF8.GetBytes(content))
    End Function

    <Fact>
    Public Sub AccountsImportedFromATextFileAreExportedAsTheSameCsv()
        Dim sid = NewScheme()
        Dim gid = NewGroup(sid, "Imported")
        Dim b = GroupsPage(sid)
        ' The Windows line breaks test that the import splits CRLF files into the same two lines
        ' as LF files.
        Dim r = Import(b, gid, ImportedAccounts.Replace(vbLf, vbCrLf))   ' a file written on Windows
        Assert.Equal(200, r.Status)
        Assert.Equal(2, Count(AutoprovConsts.dbTables.Accounts, String.Format("GroupGUID='{0}'", gid)))
        Dim laura = Scalar(AutoprovConsts.dbTables.Accounts, "GUID", String.Format("GroupGUID='{0}' AND description='Laura Example'", gid))
        ' The second account's first credential (index 0) takes the third part of its "|" field as
        ' its auth user name.
        Assert.Equal("2454a", Scalar(AutoprovConsts.dbTables.Credentials, "AuthUsername", String.Format("AccountGUID='{0}' AND CredentialsIndex=0", laura)))
        ' The second credential of the same account is stored with index 1.
        Assert.Equal("Laura 2", Scalar(AutoprovConsts.dbTables.Credentials, "DisplayName", String.Format("AccountGUID='{0}' AND CredentialsIndex=1", laura)))

        r = b.PostBack(Click(ImageButton(r.Text, "Export accounts", "Imported")))
        Assert.Equal("text/plain", r.Header("Content-Type").Split(";"c)(0))
        Assert.Contains("accounts.csv", r.Header("Content-Disposition"))
        Dim lines = ImportedAccounts.Split(ControlChars.Lf)
        ' The export sorts by description, so the second line of the constant comes out first.
        ' Splitting on LF must give exactly these two parts, so the export has LF line breaks, no
        ' carriage returns and no trailing newline.
        Assert.Equal({lines(1), lines(0)}, r.Text.Split(ControlChars.Lf))   ' ordered by description
    End Sub

    ' A line whose "active" is not 1 or 0 is reported and skipped; an empty file imports nothing
    <Fact>
    Public Sub ImportReportsABadLineAndSkipsAnEmptyFile()
        Dim sid = NewScheme()
        Dim gid = NewGroup(sid, "Checked")
        Dim b = GroupsPage(sid)
        ' The first line has "yes" as its active flag, and the second line is valid.
        Dim r = Import(b, gid, "yes;Wrong;;u;p;;" & vbLf & "1;Right;;u2;p2;;")
        Assert.Contains("Error on line 0", r.Text)
        Assert.Contains("must be 1 or 0", r.Text)
        ' The bad line is skipped but the import goes on, so the valid line is still stored.
        Assert.Equal("Right", Scalar(AutoprovConsts.dbTables.Accounts, "description", String.Format("GroupGUID='{0}'", gid)))
        Assert.Equal(1, Count(AutoprovConsts.dbTables.Accounts, String.Format("GroupGUID='{0}'", gid)))

        ' An empty file must still return a page and leave the one stored account in place.
        r = Import(b, gid, "")
        Assert.Equal(200, r.Status)
        Assert.Equal(1, Count(AutoprovConsts.dbTables.Accounts, String.Format("GroupGUID='{0}'", gid)))

        ' the import dialog is shown to a user who may only see the groups, but his file is not imported
        Dim viewer = SignedIn(HelpersObnorelPublic.Enums.AgentType.Admin, "33")
        ' Loading the page first gives the viewer's browser a page to post the file back from.
        viewer.Get("/editor/phone_params/groups.v2.aspx?sid=" & sid)
        Import(viewer, gid, "1;Other;;u3;p3;;")
        Assert.Equal(1, Count(AutoprovConsts.dbTables.Accounts, String.Format("GroupGUID='{0}'", gid)))
    End Sub

    Private Shared Function NewAccount(sid As String, gid As String, description As String, username As String) As String
        Dim aid = Common.NewGUID(32)
        ' The internal user name "int_" plus the user name, pcInfo "1|PC1" and cost unit "CU1" are
        ' the values that the export assertion in LegacyImportReplacesTheGroupsAccounts expects.
        Assert.True(Queries2.Accounts.Save(aid, sid, gid, 1, description, AutoprovConsts.Polls.None, "int_" & username, "pw", "1|PC1", "CU1", True, 0, True))
        ' One credential at index 0, whose user name the batch and single-account tests then
        ' change.
        Assert.True(Queries2.Accounts.SaveCredentials(Common.NewGUID(32), aid, 0, description, username, "", "secret"))
        Return aid
    End Function

    ''' <summary>In a batch grid (accounts first, then the credentials of the expanded one): edits the first account and its first
    ''' credential, marks the second account for deletion and saves; then adds a new account and saves.</summary>
    Private Shared Sub BatchEdit(b As Browser, gridName As String)
        ' Posting "ExpandCollapse||0" as the event argument expands the first account row. The
        ' credential fields (TB_Username) appear only in the detail grid of an expanded row.
        Dim r = b.PostBack(Nothing, gridName, "ExpandCollapse||0")
        ' Index (0) of TB_description is the first account and index 0 of TB_Username is its first
        ' credential. DeleteCheckBox(1) marks the second account row, which the tests fill with
        ' the second account created.
        Dim f As New Dictionary(Of String, String) From {
            {FieldNames(r.Text, "TB_description")(0), "Ann Lee"},
            {FieldNames(r.Text, "TB_Username")(0), "201"},
            {FieldNames(r.Text, "DeleteCheckBox")(1), "on"}}
        ' All marked edits and the deletion go to the server together with one "Save changes"
        ' postback.
        r = b.PostBack(f, LinkTarget(r.Text, "Save changes"))
        Assert.Equal(200, r.Status)
        ' The new record row is opened and saved in a second round, because its field names exist
        ' only after this postback.
        r = b.PostBack(Nothing, LinkTarget(r.Text, "Add new record"))
        ' Only a description is given, so the grid must save an account with nothing else filled
        ' in.
        r = b.PostBack(New Dictionary(Of String, String) From {{FieldNames(r.Text, "TB_description")(0), "Carl"}}, LinkTarget(r.Text, "Save changes"))
        Assert.Equal(200, r.Status)
    End Sub

    Private Shared Sub AssertBatchEdited(sid As String, gid As String, ann As String, bob As String)
        ' The edits are checked in the database rather than in the page, so a grid that only
        ' redraws the values cannot pass.
        Assert.Equal("Ann Lee", Scalar(AutoprovConsts.dbTables.Accounts, "description", String.Format("GUID='{0}'", ann)))
        Assert.Equal("201", Scalar(AutoprovConsts.dbTables.Credentials, "Username", String.Format("AccountGUID='{0}' AND CredentialsIndex=0", ann)))
        ' The account marked for deletion is gone together with its credentials.
        Assert.Equal(0, Count(AutoprovConsts.dbTables.Accounts, String.Format("GUID='{0}'", bob)))
        Assert.Equal(0, Count(AutoprovConsts.dbTables.Credentials, String.Format("AccountGUID='{0}'", bob)))
        ' The account added in the grid lands in the scheme and group of the page.
        Assert.Equal(1, Count(AutoprovConsts.dbTables.Accounts, String.Format("SchemeGUID='{0}' AND GroupGUID='{1}' AND description='Carl'", sid, gid)))
    End Sub

    <Fact>
    Public Sub AccountsAndCredentialsBatchEdited()
        Dim sid = NewScheme()
        Dim gid = NewGroup(sid, "Batch")
        Dim ann = NewAccount(sid, gid, "Ann", "200"), bob = NewAccount(sid, gid, "Bob", "300")
        Dim b = SignedIn(HelpersObnorelPublic.Enums.AgentType.Admin, "31;32;33;34")
        ' The page must list the second account before BatchEdit marks it for deletion.
        Assert.Contains("Bob", b.Get("/editor/phone_params/accounts.v2.aspx?sid=" & sid & "&gid=" & gid).Text)
        BatchEdit(b, "ctl00$cph_01$rGrid")
        AssertBatchEdited(sid, gid, ann, bob)
        ' pcInfo is not in the grid. Its value is unchanged after the batch save, so fields the
        ' grid does not show are kept.
        Assert.Equal("1|PC1", Scalar(AutoprovConsts.dbTables.Accounts, "pcInfo", String.Format("GUID='{0}'", ann)))
    End Sub

    ' The development page edits its fixed scheme and group, without a session
    <Fact>
    Public Sub DevelopmentBatchGridEditsItsFixedGroup()
        ' These are the fixed scheme and group of the development page, shared by every run of the
        ' test.
        Const sid As String = "c721eadf1eba4460816db0b6e8db6867", gid As String = "5ec6627607c44c7b87907045872690b2"
        ' Because the GUIDs are fixed, accounts left by earlier runs are deleted first. Otherwise
        ' the row order that BatchEdit relies on, and the counts in AssertBatchEdited, would
        ' include them.
        SQL2.ExecuteCommand(String.Format("DELETE FROM {0} WHERE GroupGUID='{1}'", TestDb.Table(AutoprovConsts.dbTables.Accounts), gid))
        Assert.True(Queries2.Groups.Save(gid, sid, 1, "Dev group", 0, AutoprovConsts.Polls.None, "", 0, True))
        Dim ann = NewAccount(sid, gid, "Ann", "200"), bob = NewAccount(sid, gid, "Bob", "300")
        ' This browser has no sign-in, because the development page works without a session.
        Dim b = Harness.Browser()
        Assert.Contains("Bob", b.Get("/temp_dev/groups_accounts/groups_accounts.aspx").Text)
        ' This page's grid is named "rGrid" without the master page's "ctl00$cph_01$" prefix.
        BatchEdit(b, "rGrid")
        AssertBatchEdited(sid, gid, ann, bob)
    End Sub

    ''' <summary>Expands the row that holds rowText (posts its expand link unless it is expanded already).</summary>
    Private Shared Function Expand(b As Browser, gridName As String, rowText As String) As HostResponse
        For Each row As RegularExpressions.Match In RegularExpressions.Regex.Matches(b.Last.Text, "<tr\b.*?</tr>", RegularExpressions.RegexOptions.Singleline)
            ' Group 1 is the row's key, group 2 its index, and group 3 the CSS class suffix. A row
            ' drawn with "rgCollapse" is already open.
            Dim m = RegularExpressions.Regex.Match(row.Value, "ExpandCollapse\|([^|]*)\|(\d+)&#39;\)"" class=""rg(Expand|Collapse)""")
            ' A row is used only if it has an expand link and also contains rowText, so rows of a
            ' nested detail table, which have no such link, are passed over.
            If Not m.Success OrElse Not row.Value.Contains(rowText) Then Continue For
            ' Returning the last page, with no postback, keeps the row open: posting the link
            ' again would collapse it.
            If m.Groups(3).Value = "Collapse" Then Return b.Last
            ' Example: `ExpandCollapse|abc|2')" class="rgExpand"` posts the event argument
            ' "ExpandCollapse|abc|2" to the grid.
            Return b.PostBack(Nothing, gridName, "ExpandCollapse|" & m.Groups(1).Value & "|" & m.Groups(2).Value)
        Next
        Throw New Xunit.Sdk.XunitException("no expand link in a row with " & rowText)
    End Function

    ' Reassign an account to another group, duplicate one, delete one, delete the selected ones
    <Fact>
    Public Sub LegacyPageReassignsDuplicatesAndDeletesAccounts()
        Dim sid = NewScheme()
        Dim gid = NewGroup(sid, "Legacy"), other = NewGroup(sid, "Other")
        Dim ann = NewAccount(sid, gid, "Ann", "200"), bob = NewAccount(sid, gid, "Bob", "300"), cid = NewAccount(sid, gid, "Cid", "400")
        Dim b = SignedIn(HelpersObnorelPublic.Enums.AgentType.Admin, "31;32;33;34;35;36")
        Assert.Equal(200, b.Get("/editor/phone_params/accounts.aspx?sid=" & sid).Status)

        ' Reassigning works through hidden fields and a dropdown rather than grid rows: the
        ' account GUID and the target group are posted with the button click.
        b.PostBack(Click("ctl00$cph_01$btn_ReassignAccount", New Dictionary(Of String, String) From {{"ctl00$cph_01$hid_AccountGUID", ann}, {"ctl00$cph_01$dd_Groups", other}}))
        Assert.Equal(other, Scalar(AutoprovConsts.dbTables.Accounts, "GroupGUID", String.Format("GUID='{0}'", ann)))

        ' After the reassign, the group's row is expanded to reach the accounts that are still in
        ' it.
        Dim r = Expand(b, "ctl00$cph_01$rGrid", ">Legacy<")
        Assert.Contains(">Bob<", r.Text)
        ' The legacy grid's buttons are found by their image file name, because they carry no
        ' title to match.
        r = b.PostBack(Click(ImageButton(r.Text, "ico16_duplicate.png", ">Bob<")))
        ' LIKE 'Bob%' counts the original and its copy, since the copy's description may have more
        ' text after the name.
        Assert.Equal(2, Count(AutoprovConsts.dbTables.Accounts, String.Format("GroupGUID='{0}' AND description LIKE 'Bob%'", gid)))
        ' The copy also got a credential with the same user name.
        Assert.Equal(2, Count(AutoprovConsts.dbTables.Credentials, String.Format("Username='300' AND AccountGUID IN (SELECT GUID FROM {0} WHERE GroupGUID='{1}')", TestDb.Table(AutoprovConsts.dbTables.Accounts), gid)))

        ' Expand is called again before each action. It posts only when the postback left the row
        ' closed, and otherwise returns the current page.
        r = Expand(b, "ctl00$cph_01$rGrid", ">Legacy<")
        r = b.PostBack(Click(ImageButton(r.Text, "ico16_delete.png", ">Cid<")))
        Assert.Equal(0, Count(AutoprovConsts.dbTables.Accounts, String.Format("GUID='{0}'", cid)))
        Assert.Equal(0, Count(AutoprovConsts.dbTables.Credentials, String.Format("AccountGUID='{0}'", cid)))

        ' bulk delete: both "Bob" rows selected, then the delete button of the table's header
        r = Expand(b, "ctl00$cph_01$rGrid", ">Legacy<")
        ' ">Bob" without a closing "<" matches both the original and the copy, whatever text the
        ' copy's description adds.
        Dim selected = RegularExpressions.Regex.Matches(r.Text, "<tr\b.*?</tr>", RegularExpressions.RegexOptions.Singleline).Cast(Of RegularExpressions.Match)().
            Where(Function(m) m.Value.Contains(">Bob")).Select(Function(m) RegularExpressions.Regex.Match(m.Value, "name=""([^""]*SelectCheckBox)""").Groups(1).Value).ToList()
        Assert.Equal(2, selected.Count)
        ' Posting "on" for a checkbox field is how a browser sends it checked.
        Dim f = selected.ToDictionary(Function(n) n, Function(n) "on")
        ' The header delete button's name ends with the group GUID, so this finds the button of
        ' this group's table only.
        b.PostBack(Click(RegularExpressions.Regex.Match(r.Text, "name=""([^""]*btn_deleteAccounts_" & gid & ")""").Groups(1).Value, f))
        Assert.Equal(0, Count(AutoprovConsts.dbTables.Accounts, String.Format("GroupGUID='{0}'", gid)))
        ' The account moved to the other group survives the bulk delete of this group.
        Assert.Equal(1, Count(AutoprovConsts.dbTables.Accounts, String.Format("GroupGUID='{0}'", other)))
    End Sub

    ' On the legacy page, "remove existing" replaces the group's accounts with those of the file
    <Fact>
    Public Sub LegacyImportReplacesTheGroupsAccounts()
        Dim sid = NewScheme()
        Dim gid = NewGroup(sid, "Replaced")
        Dim old = NewAccount(sid, gid, "Old", "100")
        ' The lambda posts the same file for both users. The file holds one account with one
        ' credential whose last "|" part is the password "pw", and "remove existing" is checked.
        Dim import = Function(br As Browser) br.PostBackWithFile(New Dictionary(Of String, String) From {
            {"ctl00$cph_01$hid_AccountImportGroupGUID", gid}, {"ctl00$cph_01$cBox_removeExisting", "on"},
            {"ctl00$cph_01$btn_import.x", "5"}, {"ctl00$cph_01$btn_import.y", "5"}},
            "ctl00$cph_01$upl_import", "accounts.txt", Encoding.UTF8.GetBytes("1;New;;n;np;;New|500||pw" & vbCrLf))

        ' without the accounts' edit right the file changes nothing, and the export masks the passwords as the grid does
        Dim viewer = SignedIn(HelpersObnorelPublic.Enums.AgentType.Admin, "31;33")
        ' This page is kept because the export click below looks up its button in this HTML.
        Dim html = viewer.Get("/editor/phone_params/accounts.aspx?sid=" & sid).Text
        import(viewer)
        ' Without the right, the old account keeps its one credential.
        Assert.Equal(1, Count(AutoprovConsts.dbTables.Credentials, String.Format("AccountGUID='{0}'", old)))
        ' The export returns a single line, and passwords are masked as "*****" in both the
        ' internal password field and the credential field.
        Assert.Equal("1;Old;1|PC1;int_100;*****;CU1;Old|100||*****", viewer.PostBack(Click(ImageButton(html, "Export accounts", "Replaced"))).Text)

        Dim b = SignedIn(HelpersObnorelPublic.Enums.AgentType.Admin, "31;32;33;34")
        b.Get("/editor/phone_params/accounts.aspx?sid=" & sid)
        ' The browser with the edit right has loaded the page, so this import is accepted.
        Dim r = import(b)
        Assert.Equal(200, r.Status)
        ' With "remove existing", the old account's credentials are gone, not only the account
        ' row.
        Assert.Equal(0, Count(AutoprovConsts.dbTables.Credentials, String.Format("AccountGUID='{0}'", old)))
        Assert.Equal("New", Scalar(AutoprovConsts.dbTables.Accounts, "description", String.Format("GroupGUID='{0}'", gid)))
        Assert.Equal(1, Count(AutoprovConsts.dbTables.Accounts, String.Format("GroupGUID='{0}'", gid)))
        ' The file's password is stored in plain text in the credential row.
        Assert.Equal("pw", Scalar(AutoprovConsts.dbTables.Credentials, "Password", String.Format("AccountGUID IN (SELECT GUID FROM {0} WHERE GroupGUID='{1}')", TestDb.Table(AutoprovConsts.dbTables.Accounts), gid)))
    End Sub

    ' On the legacy page a quote stays inside its attribute or script string, and a group's param lines are saved whole
    <Fact>
    Public Sub LegacyPageQuotesItsTextsAndSavesParamLinesWhole()
        Dim sid = NewScheme()
        Dim gid = Common.NewGUID(32)
        ' A group description with an apostrophe and params with double quotes, to test escaping
        ' in both HTML attributes and script strings.
        Assert.True(Queries2.Groups.Save(gid, sid, 1, "O'Brien team", 0, AutoprovConsts.Polls.None, "\System\PhoneName=""Desk""", 0, True))
        NewAccount(sid, gid, "O'Neil", "100")
        Dim b = SignedIn(HelpersObnorelPublic.Enums.AgentType.Admin, "31;32;33;34;35;36")
        Dim r = b.Get("/editor/phone_params/accounts.aspx?sid=" & sid)
        ' The double quotes come out HTML-encoded as &quot; inside the title attribute.
        Assert.Contains("title=""\System\PhoneName=&quot;Desk&quot;""", r.Text)
        Assert.Contains("O\u0027Brien team", r.Text)
        ' The account's description is escaped the same way in the expanded row.
        Assert.Contains("O\u0027Neil", Expand(b, "ctl00$cph_01$rGrid", "Brien").Text)

        ' A fresh GET gives a page whose buttons belong to the current grid state before the edit.
        r = b.PostBack(Click(ImageButton(b.Get("/editor/phone_params/accounts.aspx?sid=" & sid).Text, "Edit group", "Brien")))
        b.PostBack(Click(ImageButton(r.Text, "Update"), New Dictionary(Of String, String) From {{FieldNames(r.Text, "TB_params")(0), "\System\PhoneName=Front desk" & vbCrLf & "\System\AutoStart=1"}}))
        Assert.Equal("\System\PhoneName=Front desk" & Environment.NewLine & "\System\AutoStart=1", Scalar(AutoprovConsts.dbTables.Groups, "params", String.Format("GUID='{0}'", gid)))
    End Sub

    ' The account's fields and one of its credentials edited on account.aspx
    <Fact>
    Public Sub OneAccountEditedWithItsCredentials()
        Dim sid = NewScheme()
        Dim gid = NewGroup(sid, "Single")
        Dim ann = NewAccount(sid, gid, "Ann", "200")
        Dim b = SignedIn(HelpersObnorelPublic.Enums.AgentType.Admin, "31;32")
        ' The account, its group and its scheme are all passed in the query string.
        Dim r = b.Get("/editor/phone_params/account.aspx?guid=" & ann & "&group=" & gid & "&scheme=" & sid)
        Assert.Contains("value=""Ann""", r.Text)
        ' The pcInfo type and poll index are posted as the numbers of their enum values, as the
        ' dropdowns send them.
        r = b.PostBack(Click("ctl00$cph_01$btn_Save", New Dictionary(Of String, String) From {
            {"ctl00$cph_01$tbox_description", "Ann Lee"}, {"ctl00$cph_01$dd_pcInfoType", CStr(CInt(AutoprovConsts.PcInfoTypes.User))}, {"ctl00$cph_01$tbox_pcInfo", "alee"},
            {"ctl00$cph_01$dd_pollIndex", CStr(CInt(AutoprovConsts.Polls.HOLD))}, {"ctl00$cph_01$tbox_costUnit", "CU9"}}))
        Dim where = String.Format("GUID='{0}'", ann)
        Assert.Equal("Ann Lee", Scalar(AutoprovConsts.dbTables.Accounts, "description", where))
        ' pcInfo is stored as the type number, a "|" and the text from the box.
        Assert.Equal("3|alee", Scalar(AutoprovConsts.dbTables.Accounts, "pcInfo", where))
        Assert.Equal(CStr(CInt(AutoprovConsts.Polls.HOLD)), Scalar(AutoprovConsts.dbTables.Accounts, "pollIndex", where))
        ' The internal password was not posted, and it keeps its earlier value.
        Assert.Equal("pw", Scalar(AutoprovConsts.dbTables.Accounts, "intPassword", where))

        ' The credential row is found by its label "Account&nbsp;0", which the page writes with a
        ' non-breaking space.
        r = b.PostBack(Click(ImageButton(r.Text, "ico16_edit.png", "Account&nbsp;0")))
        r = b.PostBack(Click(ImageButton(r.Text, "Update"), New Dictionary(Of String, String) From {
            {FieldNames(r.Text, "TB_DisplayName")(0), "Ann Lee"}, {FieldNames(r.Text, "TB_Username")(0), "201"}, {FieldNames(r.Text, "TB_Password")(0), ""}}))
        where = String.Format("AccountGUID='{0}' AND CredentialsIndex=0", ann)
        Assert.Equal("201", Scalar(AutoprovConsts.dbTables.Credentials, "Username", where))
        ' The empty password is stored as an empty string, rather than being kept unchanged.
        Assert.Equal("", Scalar(AutoprovConsts.dbTables.Credentials, "Password", where))
        ' The update changed the existing credential and did not add a second one.
        Assert.Equal(1, Count(AutoprovConsts.dbTables.Credentials, String.Format("AccountGUID='{0}'", ann)))
    End Sub

    ' A new account is stored on its first save, in the group and scheme of the query
    <Fact>
    Public Sub NewAccountIsStoredOnItsFirstSave()
        Dim sid = NewScheme()
        Dim gid = NewGroup(sid, "Fresh")
        Dim b = SignedIn(HelpersObnorelPublic.Enums.AgentType.Admin, "31;32")
        ' An empty guid parameter opens the page for a new account.
        b.Get("/editor/phone_params/account.aspx?guid=&group=" & gid & "&scheme=" & sid)
        Dim r = b.PostBack(Click("ctl00$cph_01$btn_Save", New Dictionary(Of String, String) From {{"ctl00$cph_01$tbox_description", "Dora"}, {"ctl00$cph_01$tbox_intUsername", "dora"}}))
        Dim aid = Scalar(AutoprovConsts.dbTables.Accounts, "GUID", String.Format("GroupGUID='{0}' AND SchemeGUID='{1}' AND description='Dora'", gid, sid))
        Assert.False(String.IsNullOrEmpty(aid))
        ' After the first save, the page's hidden GUID field holds the new account's GUID, so a
        ' second save updates this row rather than inserting another.
        Assert.Equal(aid, b.Field("ctl00$cph_01$hid_GUID"))
    End Sub

    Private Shared Function ContactsPage(sid As String) As Browser
        Dim b = SignedIn(HelpersObnorelPublic.Enums.AgentType.Admin, "25;26")
        Assert.Equal(200, b.Get("/editor/phone_params/contacts.aspx?sid=" & sid).Status)
        Return b
    End Function

    ' The six predefined groups are there; a group of one's own is created, renamed and deleted
    <Fact>
    Public Sub ContactGroupCreatedRenamedAndDeleted()
        Dim sid = NewScheme()
        Dim b = ContactsPage(sid)
        ' Each predefined group must appear as a whole table cell.
        For Each g In {"User", "Friends", "Family", "Business", "Private", "Leisure time"}
            Assert.Contains("<td>" & g & "</td>", b.Last.Text)
        Next
        Dim r = b.PostBack(Nothing, LinkTarget(b.Last.Text, "Add new group"))
        r = b.PostBack(Click(ImageButton(r.Text, "Insert"), New Dictionary(Of String, String) From {{FieldNames(r.Text, "TB_Designation")(0), "Colleagues"}}))
        Dim where = String.Format("SchemeGUID='{0}' AND Designation='Colleagues'", sid)
        Assert.Equal(1, Count(AutoprovConsts.dbTables.Contact_groups, where))
        Dim gid = Scalar(AutoprovConsts.dbTables.Contact_groups, "GUID", where)

        r = b.PostBack(Click(ImageButton(r.Text, "ico16_edit.png", ">Colleagues<")))
        r = b.PostBack(Click(ImageButton(r.Text, "Update"), New Dictionary(Of String, String) From {{FieldNames(r.Text, "TB_Designation")(0), "Team"}}))
        Assert.Equal("Team", Scalar(AutoprovConsts.dbTables.Contact_groups, "Designation", String.Format("GUID='{0}'", gid)))

        r = b.PostBack(Click(ImageButton(r.Text, "ico16_delete.png", ">Team<")))
        Assert.Equal(0, Count(AutoprovConsts.dbTables.Contact_groups, String.Format("GUID='{0}'", gid)))
        ' After the delete, six groups are left in the scheme: the predefined ones stay.
        Assert.Equal(6, Count(AutoprovConsts.dbTables.Contact_groups, String.Format("SchemeGUID='{0}'", sid)))
    End Sub

    ' A contact created through the contact form (contact.ascx) and deleted from the grid
    <Fact>
    Public Sub ContactCreatedInTheContactFormAndDeleted()
        Dim sid = NewScheme()
        Dim b = ContactsPage(sid)
        ' Reads the option value of the "Business" group from the group dropdown, so the test does
        ' not depend on how that GUID is generated.
        Dim business = RegularExpressions.Regex.Match(b.Last.Text, "<option value=""(\w+)"">Business</option>").Groups(1).Value
        Dim r = b.PostBack(Nothing, LinkTarget(b.Last.Text, "Add new contact"))
        ' The edit form's field names share one prefix. Removing "tBox_Firstname" from the first
        ' name field leaves that prefix for building the other names.
        Dim form = FieldNames(r.Text, "EditFormControl$tBox_Firstname")(0).Replace("tBox_Firstname", "")
        ' Choosing the Phone2 radio button is expected to store SDI as "1", as the assert below
        ' checks.
        b.PostBack(Click(form & "btn_save", New Dictionary(Of String, String) From {
            {form & "dd_GroupGUID", business}, {form & "tBox_Firstname", "Eva"}, {form & "tBox_Lastname", "Berg"}, {form & "tBox_Company", "ACME"},
            {form & "tBox_Position", ""}, {form & "tBox_Phone1", ""}, {form & "tBox_Phone2", "0301234"}, {form & "rad_SDI", "rad_sdiPhone2"},
            {form & "tBox_Phone3", ""}, {form & "tBox_Phone4", ""}, {form & "cBox_isPresenceRelevant", "on"}, {form & "tBox_Entity", "eva@acme"}}))
        Dim where = String.Format("SchemeGUID='{0}' AND Lastname='Berg'", sid)
        Assert.Equal(business, Scalar(AutoprovConsts.dbTables.Contacts, "GroupGUID", where))
        Assert.Equal("1", Scalar(AutoprovConsts.dbTables.Contacts, "SDI", where))
        Assert.Equal("1", Scalar(AutoprovConsts.dbTables.Contacts, "IsPresenceRelevant", where))
        Assert.Equal("eva@acme", Scalar(AutoprovConsts.dbTables.Contacts, "Entity", where))

        ' a name longer than the database takes is not stored, and the form stays open
        r = b.Get("/editor/phone_params/contacts.aspx?sid=" & sid)
        r = b.PostBack(Click(ImageButton(r.Text, "ico16_edit.png", ">Berg<")))
        form = FieldNames(r.Text, "EditFormControl$tBox_Firstname")(0).Replace("tBox_Firstname", "")
        ' The form is posted again with a 300-character first name.
        r = b.PostBack(Click(form & "btn_save", New Dictionary(Of String, String) From {{form & "dd_GroupGUID", business}, {form & "tBox_Firstname", New String("E"c, 300)}, {form & "rad_SDI", "rad_sdiPhone2"}}))
        ' The response still holds the edit form's fields, so the form stayed open after the
        ' refused save.
        Assert.Contains("EditFormControl$tBox_Firstname", r.Text)
        ' The stored first name is still the earlier one.
        Assert.Equal("Eva", Scalar(AutoprovConsts.dbTables.Contacts, "Firstname", where))

        r = b.Get("/editor/phone_params/contacts.aspx?sid=" & sid)
        b.PostBack(Click(ImageButton(r.Text, "ico16_delete.png", ">Berg<")))
        Assert.Equal(0, Count(AutoprovConsts.dbTables.Contacts, where))
    End Sub

    Private Shared Function NewContact(sid As String, groupExternGUID As String, firstname As String, lastname As String, phone As String) As String
        ' Maps an ExternGUID to the GUID of the matching contact group in this scheme.
        Dim gid = Queries2.Contacts.GetGroupGUID(sid, groupExternGUID)
        Dim cid = Common.NewGUID(32)
        Assert.True(Queries2.Contacts.SaveContact(cid, "", sid, gid, 0, 1, firstname, lastname, "ACME", "Sales", 0, "", "", "", "", phone, "", "", "", "x@acme", "0", "1", ""))
        Return cid
    End Function

    ' The contacts exported as XML and imported back into another scheme
    <Fact>
    Public Sub ContactsExportedAsXmlAndImportedBackFromIt()
        Dim sid = NewScheme()
        ' The result is not used; the call only runs before the contacts are written.
        Queries2.Contacts.GetGroups(sid)
        NewContact(sid, "{00000000-0000-0000-0001-000000000004}", "Eva", "Berg", "0301234")
        NewContact(sid, "{0A0B0C0D-0000-0000-0000-000000000001}", "Finn", "Holm", "0405678")
        Dim b = ContactsPage(sid)
        Dim r = b.PostBack(Click("ctl00$cph_01$btn_export"))
        Assert.Contains("contacts.xml", r.Header("Content-Disposition"))
        Dim xml = XDocument.Parse(r.Text)
        ' Single requires exactly one exported contact with this last name.
        Dim eva = xml.Descendants("ContactItem").Single(Function(c) c.@LastName = "Berg")
        ' Each contact sits inside a Group element whose Designation is the group's name.
        Assert.Equal("Business", eva.Parent.@Designation)
        Assert.Equal("0301234", eva.@Phone1)
        ' The presence flag is written in a BuddyInfo child element.
        Assert.Equal("1", eva.Element("BuddyInfo").@IsPresenceRelevant)

        Dim target = NewScheme()
        b = ContactsPage(target)
        ' The contacts page takes its file through "file_import", not the "upl_import" field of
        ' the accounts pages.
        r = b.PostBackWithFile(New Dictionary(Of String, String) From {{"ctl00$cph_01$btn_import.x", "5"}, {"ctl00$cph_01$btn_import.y", "5"}},
                               "ctl00$cph_01$file_import", "contacts.xml", Encoding.UTF8.GetBytes(r.Text))
        Assert.Equal(200, r.Status)
        Dim where = String.Format("SchemeGUID='{0}' AND Lastname='Berg'", target)
        Assert.Equal("0301234", Scalar(AutoprovConsts.dbTables.Contacts, "Phone1", where))
        Assert.Equal("1", Scalar(AutoprovConsts.dbTables.Contacts, "IsPresenceRelevant", where))
        ' The imported contact is placed in the target scheme's own group with the same name.
        Assert.Equal("Business", Scalar(AutoprovConsts.dbTables.Contact_groups, "Designation", String.Format("GUID='{0}'", Scalar(AutoprovConsts.dbTables.Contacts, "GroupGUID", where))))
        Assert.Equal("0405678", Scalar(AutoprovConsts.dbTables.Contacts, "Phone1", String.Format("SchemeGUID='{0}' AND Lastname='Holm'", target)))
        ' The target scheme ends up with seven groups: the six predefined ones and one more from
        ' the file.
        Assert.Equal(7, Count(AutoprovConsts.dbTables.Contact_groups, String.Format("SchemeGUID='{0}'", target)))

        ' a file without overwrite and without buddy info: its new contact joins the group that is already there
        Dim more = "<Contacts><Group ID=""{0A0B0C0D-0000-0000-0000-000000000001}"" Designation=""Work""><ContactItem ID=""{0A0B0C0D-0000-0000-0000-0000000000AA}"" FirstName=""Ida"" LastName=""Lund"" Phone1=""0555"" /></Group></Contacts>"
        b.PostBackWithFile(New Dictionary(Of String, String) From {{"ctl00$cph_01$btn_import.x", "5"}, {"ctl00$cph_01$btn_import.y", "5"}},
                           "ctl00$cph_01$file_import", "contacts.xml", Encoding.UTF8.GetBytes(more))
        ' The file's group ID matches the group the first import already created, so the new
        ' contact shares that GroupGUID.
        Assert.Equal(Scalar(AutoprovConsts.dbTables.Contacts, "GroupGUID", String.Format("SchemeGUID='{0}' AND Lastname='Holm'", target)),
                     Scalar(AutoprovConsts.dbTables.Contacts, "GroupGUID", String.Format("SchemeGUID='{0}' AND Lastname='Lund'", target)))
        ' No group was added for this file.
        Assert.Equal(7, Count(AutoprovConsts.dbTables.Contact_groups, String.Format("SchemeGUID='{0}'", target)))
    End Sub

    ' Contacts imported from CSV (a group unknown by its ExternGUID is created); a file of another type is refused
    <Fact>
    Public Sub ContactsImportedFromCsvAndOtherFilesRefused()
        Dim sid = NewScheme()
        Dim b = ContactsPage(sid)
        ' The first line, starting with "#", names the columns. In the third line the last name is
        ' quoted because it contains ";", and the import keeps it whole. Its ExternGUID has no
        ' braces and matches no group.
        Dim csv = "# ExternGUID;Firstname;Lastname;Company;Phone1;Phone2;Phone3;Phone4;Position;Street;Zip;City;Country;WebSite;Email;Remark;Entity;AccountSlot;IsPresenceRelevant;SDI;Persistent;ReadOnly" & vbLf &
                  "{00000000-0000-0000-0001-000000000002};Gus;Lind;;0111;;;;;Main St 1;10115;Berlin;DE;;gus@x;friend;gus@x;0;1;0;0;1" & vbLf &
                  "0A0B0C0D-0000-0000-0000-000000000009;Hana;""Ito; Jr."";ACME;0222;;;;CEO;;;;;;;;;-99;0;0;0;1"
        Dim r = b.PostBackWithFile(New Dictionary(Of String, String) From {{"ctl00$cph_01$btn_import.x", "5"}, {"ctl00$cph_01$btn_import.y", "5"}},
                                   "ctl00$cph_01$file_import", "contacts.csv", Encoding.UTF8.GetBytes(csv))
        Assert.Equal(200, r.Status)
        Dim gus = String.Format("SchemeGUID='{0}' AND Lastname='Lind'", sid)
        Assert.Equal("Berlin", Scalar(AutoprovConsts.dbTables.Contacts, "City", gus))
        ' The first contact's ExternGUID leads to the existing "Friends" group.
        Assert.Equal("Friends", Scalar(AutoprovConsts.dbTables.Contact_groups, "Designation", String.Format("GUID='{0}'", Scalar(AutoprovConsts.dbTables.Contacts, "GroupGUID", gus))))
        Dim hana = String.Format("SchemeGUID='{0}' AND Lastname='Ito; Jr.'", sid)
        ' For the unmatched ExternGUID, a group named "New group" is created.
        Assert.Equal("New group", Scalar(AutoprovConsts.dbTables.Contact_groups, "Designation", String.Format("GUID='{0}'", Scalar(AutoprovConsts.dbTables.Contacts, "GroupGUID", hana))))

        r = b.PostBackWithFile(New Dictionary(Of String, String) From {{"ctl00$cph_01$btn_import.x", "5"}, {"ctl00$cph_01$btn_import.y", "5"}},
                               "ctl00$cph_01$file_import", "contacts.txt", Encoding.UTF8.GetBytes(csv))
        ' The same content under a .txt name is refused by its extension, whatever it holds.
        Assert.Contains("select a .XML or .CSV file", r.Text)
        ' The refused file added nothing; the two contacts are those from the CSV.
        Assert.Equal(2, Count(AutoprovConsts.dbTables.Contacts, String.Format("SchemeGUID='{0}'", sid)))
    End Sub

    ' A brand file uploaded, refused a second time under the same name, downloaded and deleted
    <Fact>
    Public Sub BrandFileUploadedDownloadedAndDeleted()
        Dim sid = NewScheme()
        Dim b = SignedIn(HelpersObnorelPublic.Enums.AgentType.Admin, "81;82")
        b.Get("/editor/phone_params/brandFiles.aspx?sid=" & sid)
        ' 3000 bytes of the values 0 to 250 repeating, so a truncated, padded or shifted download
        ' no longer matches.
        Dim bytes = Enumerable.Range(0, 3000).Select(Function(i) CByte(i Mod 251)).ToArray()
        Dim upload = New Dictionary(Of String, String) From {{"ctl00$cph_01$btn_Upload.x", "5"}, {"ctl00$cph_01$btn_Upload.y", "5"}}
        ' The upload is named with a full Windows path, and the stored name keeps only "logo.png".
        Dim r = b.PostBackWithFile(upload, "ctl00$cph_01$upl_file", "C:\brand\logo.png", bytes)
        Assert.Contains(">logo.png<", r.Text)
        Assert.Equal(1, Count(AutoprovConsts.dbTables.Files, String.Format("SchemeGUID='{0}' AND FileName='logo.png' AND FileSize=3000", sid)))

        ' The second upload has the same name but other content.
        r = b.PostBackWithFile(upload, "ctl00$cph_01$upl_file", "logo.png", New Byte() {1, 2, 3})
        Assert.Contains("exists already", r.Text)
        Assert.Equal(1, Count(AutoprovConsts.dbTables.Files, String.Format("SchemeGUID='{0}'", sid)))

        r = b.PostBack(Click(ImageButton(r.Text, "ico16_download.png", ">logo.png<")))
        Assert.Contains("logo.png", r.Header("Content-Disposition"))
        ' The download returns the first file's bytes exactly, so the refused upload did not
        ' replace them.
        Assert.Equal(bytes, r.Body)

        r = b.Get("/editor/phone_params/brandFiles.aspx?sid=" & sid)
        b.PostBack(Click(ImageButton(r.Text, "ico16_delete.png", ">logo.png<")))
        Assert.Equal(0, Count(AutoprovConsts.dbTables.Files, String.Format("SchemeGUID='{0}'", sid)))
    End Sub

    ''' <summary>Writes a setup template of the licence's brand into the app-data Templates folder: a program file whose
    ''' version resource holds the product version (the template's version) and the file version (its build).</summary>
    Private Shared Function WriteTemplate(version As String, build As String) As Byte()
        ' Templates are real program files in the app-data Templates folder, named after the brand
        ' and the version.
        Dim folder = IO.Path.Combine(Harness.Shared.AppData, "Templates")
        IO.Directory.CreateDirectory(folder)
        Dim name = "Brand1_" & version
        ' AssemblyBuilderAccess.Save with a folder lets the dynamic assembly be written to disk
        ' there.
        Dim ab = AppDomain.CurrentDomain.DefineDynamicAssembly(New Reflection.AssemblyName(name), Reflection.Emit.AssemblyBuilderAccess.Save, folder)
        ' The file version attribute carries the build and the informational version carries the
        ' template version. DefineVersionInfoResource then builds the file's version resource from
        ' these attributes.
        ab.SetCustomAttribute(New Reflection.Emit.CustomAttributeBuilder(GetType(Reflection.AssemblyFileVersionAttribute).GetConstructor({GetType(String)}), {build}))
        ab.SetCustomAttribute(New Reflection.Emit.CustomAttributeBuilder(GetType(Reflection.AssemblyInformationalVersionAttribute).GetConstructor({GetType(String)}), {version}))
        ab.DefineVersionInfoResource()
        ' A module named as the .exe file is needed before Save can write it.
        ab.DefineDynamicModule(name, name & ".exe")
        ab.Save(name & ".exe")
        ' The bytes are returned so the test can compare them with the start of the built setup.
        Return IO.File.ReadAllBytes(IO.Path.Combine(folder, name & ".exe"))
    End Function

    Private Shared Sub RemoveTemplates()
        Dim folder = IO.Path.Combine(Harness.Shared.AppData, "Templates")
        If IO.Directory.Exists(folder) Then
            ' Only this brand's template files are removed, so each setup test starts with exactly
            ' the templates it writes.
            For Each f In IO.Directory.GetFiles(folder, "Brand1*.exe")
                IO.File.Delete(f)
            Next
        End If
    End Sub

    ' The setup of a scheme built from the brand's template: downloaded as a zip, and built as the scheme's setup
    <Fact>
    Public Sub SetupBuiltFromTheBrandTemplate()
        RemoveTemplates()
        Dim template = WriteTemplate("9.1.0", "9001")
        Dim sid = NewScheme()
        Dim b = SignedIn(HelpersObnorelPublic.Enums.AgentType.Admin, "81;82")
        Dim r = b.Get("/editor/phone_params/setup.aspx?sid=" & sid)
        ' The dropdown lists each template as "version/build".
        Assert.Contains("<option value=""9.1.0/9001"">", r.Text)

        r = b.PostBack(Click("ctl00$cph_01$btn_directSetupEXE", New Dictionary(Of String, String) From {{"ctl00$cph_01$dd_directSetupTemplates", "9.1.0/9001"}}))
        Assert.Contains("Brand1.zip", r.Header("Content-Disposition"))
        ' The zip must hold exactly one entry, the brand's setup.
        Using zip As New IO.Compression.ZipArchive(New IO.MemoryStream(r.Body))
            Dim entry = zip.Entries.Single()
            Assert.Equal("Brand1.exe", entry.Name)
            Dim setup As Byte()
            Using s = entry.Open(), ms As New IO.MemoryStream
                s.CopyTo(ms)
                setup = ms.ToArray()
            End Using
            ' The setup starts with the template's bytes unchanged.
            Assert.Equal(template, setup.Take(template.Length).ToArray())
            ' The last four bytes are the ASCII marker "APR!".
            Assert.Equal("APR!", Encoding.ASCII.GetString(setup, setup.Length - 4, 4))
            ' The four bytes before the marker hold the length of the UTF-8 text that follows the
            ' template. BitConverter reads them in the machine's byte order. For example, 120
            ' bytes of text give a setup of the template's length plus 128 bytes.
            Dim apr = Encoding.UTF8.GetString(setup, template.Length, BitConverter.ToInt32(setup, setup.Length - 8))
            Assert.Contains("\APR\SchemeGUID=" & sid, apr)
            ' The appended text must hold this template version value for the 9.1.0 template.
            Assert.Contains("\APR\TemplateVersion=9001000", apr)
        End Using

        r = b.Get("/editor/phone_params/setup.aspx?sid=" & sid)
        r = b.PostBack(Click("ctl00$cph_01$btn_buildIt"))
        Assert.Contains("EXE software pack generated successfully", r.Text)
        Assert.Contains("MSI packages are built by the vendor", r.Text)
        ' The build writes the setup into a folder named after the scheme, under Templates\Setups.
        Assert.True(IO.File.Exists(IO.Path.Combine(Harness.Shared.AppData, "Templates", "Setups", sid, "Brand1.exe")))   ' the software folder of web.config
        ' The page reports the version and build of the template the build used.
        Assert.Contains("Last generated setup version: <b>9.1.0</b> - build: <b>9001</b>", r.Text)
    End Sub

    ' With no template of the brand there is nothing to choose, and a build says so
    <Fact>
    Public Sub SetupWithoutATemplateSaysSo()
        RemoveTemplates()
        Dim sid = NewScheme()
        Dim b = SignedIn(HelpersObnorelPublic.Enums.AgentType.Admin, "81;82")
        Dim r = b.Get("/editor/phone_params/setup.aspx?sid=" & sid)
        ' Only the markup from the dropdown to its closing </select> is checked, so options of
        ' other lists on the page do not count.
        Assert.DoesNotContain("<option", RegularExpressions.Regex.Match(r.Text, "dd_directSetupTemplates"".*?</select>", RegularExpressions.RegexOptions.Singleline).Value)
        r = b.PostBack(Click("ctl00$cph_01$btn_buildIt"))
        Assert.Contains("No setup template of brand \u0027Brand1\u0027", r.Text)
        ' With no template, no setup folder is created for the scheme.
        Assert.False(IO.Directory.Exists(IO.Path.Combine(Harness.Shared.AppData, "Templates", "Setups", sid)))
    End Sub

    ' The shipped templates are listed; a new message template saved and read back; one without XML refused
    <Fact>
    Public Sub MessageTemplateSavedAndReadBack()
        Dim b = SignedIn(HelpersObnorelPublic.Enums.AgentType.Admin, "51;52")
        Dim r = b.Get("/editor/phone_params/messages.aspx")
        Assert.Contains("<b>Welcome</b>Your phone has been set up.", r.Text)
        ' A random LCID from 2000 to 8999 keeps this run's rows apart from rows left by earlier
        ' runs in the shared database.
        Dim lcid = (2000 + New Random().Next(7000)).ToString()

        r = b.PostBack(Nothing, LinkTarget(r.Text, "Add new message"))
        Dim f As New Dictionary(Of String, String) From {
            {FieldNames(r.Text, "CB_boolActive")(0), "on"}, {FieldNames(r.Text, "DDL_messageType")(0), "3"}, {FieldNames(r.Text, "TB_LCID")(0), lcid},
            {FieldNames(r.Text, "TB_messageXML")(0), ""}}
        r = b.PostBack(Click(ImageButton(r.Text, "Insert"), f))
        Assert.Contains("Please check your input", r.Text)
        ' Nothing with the random LCID was stored.
        Assert.Equal(0, Count(AutoprovConsts.dbTables.Messages, "LCID='" & lcid & "'"))

        ' an empty LCID is accepted
        f(FieldNames(r.Text, "TB_LCID")(0)) = ""
        ' The title holds the random LCID, so the row can be found below without relying on the
        ' LCID field.
        f(FieldNames(r.Text, "TB_messageXML")(0)) = "<Message><MsgTitle Value=""Achtung " & lcid & """ /><MsgBody Value=""Bitte Admin anrufen."" /></Message>"
        r = b.PostBack(Click(ImageButton(r.Text, "Insert"), f))
        ' The message is found by its random title; its LCID is stored as an empty string.
        Assert.Equal("3", Scalar(AutoprovConsts.dbTables.Messages, "messageType", "LCID='' AND messageXML LIKE '%Achtung " & lcid & "%'"))
        r = b.Get("/editor/phone_params/messages.aspx")
        ' The list shows the title in bold followed by the body, in the same form as the shipped
        ' templates checked at the start.
        Assert.Contains("<b>Achtung " & lcid & "</b>Bitte Admin anrufen.", r.Text)
    End Sub

    ' Gating: without a session the pages send to the error page; without their rights they show the refusal
    <Fact>
    Public Sub PagesNeedASessionAndTheirRights()
        Dim sid = NewScheme()
        Dim anonymous = Harness.Browser()
        ' Without a session the page answers with a redirect, so the target is read from the
        ' Location header.
        Assert.Contains("error.aspx?is_popup_window=true", anonymous.Get("/editor/phone_params/groups.v2.aspx?sid=" & sid).Location)
        Assert.Contains("error.aspx", anonymous.Get("/editor/phone_params/contacts.aspx?sid=" & sid).Location)

        Dim b = SignedIn(HelpersObnorelPublic.Enums.AgentType.Admin, "21;22")
        ' Each page shows the same refusal text to a signed-in user who lacks its rights.
        For Each page In {"groups.v2.aspx?sid=", "accounts.aspx?sid=", "contacts.aspx?sid=", "brandFiles.aspx?sid=", "setup.aspx?sid="}
            Dim r = b.Get("/editor/phone_params/" & page & sid)
            Assert.Contains("You are not allowed to see this page!", r.Text)
        Next

        ' brand files: shown with 81, but neither uploaded nor deleted without 82
        b = SignedIn(HelpersObnorelPublic.Enums.AgentType.Admin, "81")
        Dim html = b.Get("/editor/phone_params/brandFiles.aspx?sid=" & sid).Text
        ' Without the right to change files, the upload field is not drawn at all.
        Assert.DoesNotContain("upl_file", html)
        ' The upload is posted anyway, as if a user forged the form.
        b.PostBackWithFile(New Dictionary(Of String, String) From {{"ctl00$cph_01$btn_Upload.x", "5"}, {"ctl00$cph_01$btn_Upload.y", "5"}},
                           "ctl00$cph_01$upl_file", "logo.png", New Byte() {1, 2, 3})
        Assert.Equal(0, Count(AutoprovConsts.dbTables.Files, String.Format("SchemeGUID='{0}'", sid)))
    End Sub

    ' A group's active flag toggled from its button
    <Fact>
    Public Sub GroupActivatedAndDeactivated()
        Dim sid = NewScheme()
        Dim gid = NewGroup(sid, "Toggle")
        Dim b = GroupsPage(sid)
        ' The group is found by the button's title in its row.
        Dim r = b.PostBack(Click(ImageButton(b.Last.Text, "Deactivate group", "Toggle")))
        Assert.Equal("0", Scalar(AutoprovConsts.dbTables.Groups, "active", String.Format("GUID='{0}'", gid)))
        ' The response to the first click now shows "Activate group" in the same row, so the
        ' second click is looked up in that response.
        b.PostBack(Click(ImageButton(r.Text, "Activate group", "Toggle")))
        Assert.Equal("1", Scalar(AutoprovConsts.dbTables.Groups, "active", String.Format("GUID='{0}'", gid)))
    End Sub

End Class
