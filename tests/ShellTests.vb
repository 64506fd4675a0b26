Imports Xunit

''' <summary>The editor frame and login (issue 3, J04–J12), through the real pages with a test-built Web2 licence.</summary>
Public Class ShellTests

    Public Sub New()
        Harness.Invoke(GetType(Site), "PlaceLicence", HelpersAutoprov.XLicense.Enums.ServerType.Web2, False, False, "")
        Harness.Invoke(GetType(Site), "UseTestDatabase")
    End Sub

    <Fact>
    Public Sub EditorFrameShowsOnlyTheMenuEntriesTheRightsAllow()
        Dim b = Harness.Browser()
        b.Invoke(GetType(Site), "SignIn", "a0000000000000000000000000000001", HelpersObnorelPublic.Enums.AgentType.Admin, "21;61", "")
        Dim r = b.Get("/editor/builder/editor.aspx")
        Assert.Equal(200, r.Status)
        Assert.Contains("editor/phone_params/schemes.aspx", r.Text)
        Assert.Contains("editor/logs/logs.aspx", r.Text)
        Assert.DoesNotContain("editor/system/agents.aspx", r.Text)
        Assert.DoesNotContain("editor/phone_params/messages.aspx", r.Text)
        Assert.DoesNotContain("editor/licensing/licenseKeys.aspx", r.Text)
        Assert.DoesNotContain("editor/builder/cmd.aspx", r.Text)
    End Sub

End Class
