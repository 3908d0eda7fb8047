Imports System.Text.RegularExpressions

''' <summary>The lookup list, preferences and log off, begun behind the licence check.</summary>
<Collection("site")>
Public Class CoreTests
    ''' <summary>
    ''' The fixture is shared across the "site" collection. Each test starts its own browser from
    ''' it.
    ''' </summary>
    Private ReadOnly site As SiteFixture

    Public Sub New(ByVal site As SiteFixture)
        Me.site = site
    End Sub

    Private Function Begin(ByVal page As String, Optional ByVal query As String = "") As Browser
        Dim b As Browser = site.NewBrowser()
        ' A non-empty query must end in "&", as "user=ADMIN&" does, because it is joined straight
        ' to "go=". The page is escaped so that its own "?" and "&" stay inside go:
        ' "a.aspx?x=1&y=2" travels as "a.aspx%3Fx%3D1%26y%3D2".
        b.Get("TestSession.aspx?" & query & "go=" & Uri.EscapeDataString(page))
        Return b
    End Function

    Private Shared Function ListedIDs(ByVal html As String) As String()
        ' The listed IDs are the texts of the updateWin links. In the page, &#39; stands for the
        ' quotes around the picked value. They come back in page order.
        Return Regex.Matches(html, "updateWin\(&#39;[^&]*&#39;[^>]*>([^<]*)</a>").Cast(Of Match)().Select(Function(m) m.Groups(1).Value).ToArray()
    End Function

    <Fact>
    Public Sub MainMenuLinksReachEveryPage()
        Dim b As Browser = Begin("wbFrmMain.aspx")
        ' Only links written as a bare href are counted.
        Dim links As String() = Regex.Matches(b.Html, "<a href=""([^""]+)"">").Cast(Of Match)().Select(Function(m) m.Groups(1).Value).ToArray()
        Assert.Equal(11, links.Length)
        For Each link As String In links
            b.Get(link)
            ' The message names the link that failed and the status it got.
            Assert.True(b.Status = 200, link & " answered " & b.Status)
        Next
    End Sub

    <Theory>
    <InlineData("txtBx=1&ReqObj=0", "EMP01")>
    <InlineData("txtBx=1&ReqObj=1", "P-100")>
    <InlineData("txtBx=1&ReqObj=2", "VEN01")>
    <InlineData("txtBx=3", "DESIGN")>
    <InlineData("txtBx=4", "MILES")>
    <InlineData("txtBx=5", "CLI01")>
    <InlineData("txtBx=6", "ENG")>
    <InlineData("txtBx=7", "FIELD")>
    <InlineData("txtBx=8", "TRAVEL")>
    <InlineData("txtBx=9", "CIVIL")>
    <InlineData("txtBx=10", "ALL")>
    Public Sub ListShowsEachKindAndPicksIntoTheOpenersBox(ByVal query As String, ByVal expected As String)
        ' flts and reqtextbxName are fixed, so each row of data varies only the kind of list
        ' shown.
        Dim html As String = Begin("TimeExpense/frmList.aspx?" & query & "&reqtextbxName=txtBox&flts=True").Html
        Assert.Contains(expected, ListedIDs(html))
        ' The picked ID leads the first argument of the link, and the opener's box name comes
        ' fourth. Clicking a row therefore fills txtBox in the page that opened the list.
        Assert.Matches("href=""Javascript:updateWin\(&#39;" & expected & "[^&]*&#39;,&#39;[^&]*&#39;,&#39;[^&]*&#39;, &#39;txtBox&#39;,this\);""", html)
    End Sub

    <Fact>
    Public Sub ListPagesAndSorts()
        Dim b As Browser = Begin("TimeExpense/frmList.aspx?txtBx=1&ReqObj=0&reqtextbxName=txtEmp&flts=True")
        Dim firstPage As String() = ListedIDs(b.Html)
        ' A full first page holds 10 IDs.
        Assert.Equal(10, firstPage.Length)
        b.ClickLink(">")
        Assert.NotEmpty(ListedIDs(b.Html))
        ' The ">" pager link moves on, and no ID shows on both pages.
        Assert.Empty(ListedIDs(b.Html).Intersect(firstPage))
        ' A fresh browser starts from the default order, so the two clicks below give ascending
        ' and then descending.
        b = Begin("TimeExpense/frmList.aspx?txtBx=1&ReqObj=0&reqtextbxName=txtEmp&flts=True")
        b.ClickLink("ID")
        Dim ascending As String() = ListedIDs(b.Html)
        b.ClickLink("ID")
        Dim descending As String() = ListedIDs(b.Html)
        ' False makes the comparison case-sensitive, in the en-US order.
        Dim order As StringComparer = StringComparer.Create(New Globalization.CultureInfo("en-US"), False)
        Assert.Equal(descending.OrderByDescending(Function(id) id, order), descending)
        ' This needs at least two different IDs in the list.
        Assert.NotEqual(ascending.First(), descending.First())
    End Sub

    <Fact>
    Public Sub ClientProjectsListQuotesTheClientID()
        ' The apostrophe in the client ID is escaped so it travels in the query string. The list
        ' must still find exactly that client's one project.
        Dim html As String = Begin("TimeExpense/frmList.aspx?txtBx=1&ReqObj=1&reqtextbxName=txtProjectID&flts=False&CLPS=True&ClntID=" & Uri.EscapeDataString("O'NEIL")).Html
        Assert.Equal({"P-200"}, ListedIDs(html))
    End Sub

    <Fact>
    Public Sub PreferencesAreSavedPerUser()
        Dim b As Browser = Begin("user_preferences.aspx", "user=ADMIN&")
        Assert.DoesNotMatch("id=""ichkShowWeekends""[^>]*checked", b.Html)
        ' Only the two ticked boxes and the target are posted. Every other preference box arrives
        ' unticked.
        b.Post(New Dictionary(Of String, String) From {{"ichkShowWeekends", "on"}, {"chkStartStopTime", "on"}, {"__EVENTTARGET", "lnkSave"}, {"__EVENTARGUMENT", ""}})
        Assert.Contains("window.close()", b.Html)
        ' A new session for the same user, so the ticks must come back from storage.
        Dim again As String = Begin("user_preferences.aspx", "user=ADMIN&").Html
        Assert.Matches("id=""ichkShowWeekends""[^>]*checked", again)
        Assert.Matches("id=""chkStartStopTime""[^>]*checked", again)
        ' A box left out of the post stays unticked.
        Assert.DoesNotMatch("id=""ichkRBAddNewModeTE""[^>]*checked", again)
        ' Another user's preferences are unaffected.
        Assert.DoesNotMatch("id=""ichkShowWeekends""[^>]*checked", Begin("user_preferences.aspx", "user=EMP01&").Html)
    End Sub

    <Fact>
    Public Sub EndingASessionRemovesItsOnlineUserRow()
        Dim b As Browser = Begin("user_preferences.aspx", "user=EMP05&")
        ' The login keeps the client's host name (Request.UserHostName: localhost here) in Misc2.
        site.Query("INSERT INTO BQUsers (UserID, EmployeeID, LoginTime, Misc1, Misc2) VALUES ('u-emp05', 'EMP05', now(), 'WS07E', 'localhost')")
        ' end=1 ends the session. The test checks that doing so deletes the matching online-user
        ' row.
        b.Get("TestSession.aspx?end=1")
        Assert.Equal("0", site.Query("SELECT COUNT(*) FROM BQUsers WHERE UserID = 'u-emp05'"))
    End Sub

    <Fact>
    Public Sub PreferencesRefuseAUserWhoseSecurityDeniesThem()
        ' security=on makes the session check the user's rights. This user is refused the page.
        Assert.Contains("You don't have VelroVio permissions to access this page", Begin("user_preferences.aspx", "user=JDOE&security=on&").Html)
    End Sub
End Class
