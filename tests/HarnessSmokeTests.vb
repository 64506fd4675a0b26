Imports Xunit

' Proves the harness end to end: the site is laid out and hosted, and a real page answers through it.
Public Class HarnessSmokeTests
    <Fact>
    Public Sub ErrorPageWithoutMessageSendsToLogin()
        Dim r = Harness.Browser().Get("/editor/builder/error.aspx")
        Assert.Equal(200, r.Status)
        Assert.Contains("top.location.href='../../editor/builder/login.aspx'", r.Text)
    End Sub
End Class
