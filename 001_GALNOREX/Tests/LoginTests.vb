''' <summary>The login page on the shipped, unconfigured site.</summary>
<Collection("site")>
Public Class LoginTests
    ''' <summary>
    ''' The fixture shared by every class in the "site" collection; xUnit hands the same instance to
    ''' each constructor and runs the collection's tests one after another.
    ''' </summary>
    Private ReadOnly site As SiteFixture

    Public Sub New(ByVal site As SiteFixture)
        Me.site = site
    End Sub

    <Fact>
    Public Sub FirstLoadShowsVersionAndDisclaimer()
        Dim html As String = site.NewBrowser().Get("wbFrmLogin.aspx")
        ' The version label must hold at least one digit or dot, so a page with an empty version
        ' fails this test.
        Assert.Matches("<span id=""lblVersion"">Version: [0-9.]+</span>", html)
        Assert.Contains("Test terms of use", html)
    End Sub

    <Fact>
    Public Sub EmptyUserIdGetsStatusMessage()
        Dim b As Browser = site.NewBrowser()
        b.Get("wbFrmLogin.aspx")
        ' Only a single space is sent as the ID, with no password and no disclaimer, so a
        ' whitespace-only ID must count as no ID at all.
        Assert.Contains("Status: Please enter a valid User ID.", b.Post(New Dictionary(Of String, String) From {{"txtID", " "}, {"cmdOK", "OK"}}))
    End Sub

    <Fact>
    Public Sub DisclaimerMustBeAccepted()
        Dim b As Browser = site.NewBrowser()
        b.Get("wbFrmLogin.aspx")
        ' A browser leaves an unticked checkbox out of the post, so leaving chkDisclaimer out is
        ' how the unticked state is sent.
        Assert.Contains("You have not agreed to the below mentioned terms and conditions.", b.Post(New Dictionary(Of String, String) From {{"txtID", "ADMIN"}, {"cmdOK", "OK"}}))
    End Sub

    <Fact>
    Public Sub LoginOnUnconfiguredSiteEndsInNotConfiguredPage()
        Dim b As Browser = site.NewBrowser()
        b.Get("wbFrmLogin.aspx")
        Dim html As String = b.Post(New Dictionary(Of String, String) From {{"txtID", "ADMIN"}, {"txtPW", "ADMIN"}, {"chkDisclaimer", "on"}, {"cmdOK", "OK"}})
        Assert.Contains("VelroVio Web Suite Manager is not properly Configured.", html)
        ' Query returns text, so the count is compared as "0": the failed login must not leave an
        ' ADMIN row in BQUsers.
        Assert.Equal("0", site.Query("SELECT COUNT(*) FROM BQUsers WHERE EmployeeID = 'ADMIN'"))
    End Sub

    ' The login's security step for a user with security on and no security rows.
    <Fact>
    Public Sub WithSecurityOnAUserWithoutSecurityRowsGetsIn()
        Dim b As Browser = site.NewBrowser()
        b.Get("TestSession.aspx?user=T5EMP&security=on")
        Assert.Equal(200, b.Status)
        Assert.Contains("txtID", b.Html)
    End Sub

    ' Mono does not implement Request.LogonUserIdentity, so the dump stops after its first heading.
    <Fact>
    Public Sub ShowTrueDumpsDiagnosticsInsteadOfTheForm()
        Dim html As String = site.NewBrowser().Get("wbFrmLogin.aspx?Show=TRUE")
        Assert.StartsWith("<DIV>Request LogonUserIdentity VARIABLE", html)
        Assert.DoesNotContain("txtID", html)
    End Sub
End Class
