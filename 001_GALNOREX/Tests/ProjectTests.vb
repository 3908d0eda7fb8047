Imports System.Net
Imports System.Text.RegularExpressions

''' <summary>The Projects page (Project/Project.aspx) and its quick-client popup.</summary>
<Collection("site")>
Public Class ProjectTests
    Private ReadOnly site As SiteFixture

    Public Sub New(ByVal site As SiteFixture)
        Me.site = site
    End Sub

    <Fact>
    Public Sub ListPagesSortsAndTakesRowsPerPage()
        ' The page is opened as user P4SORT, so the sort this test sets is saved under that user's
        ' settings; total counts every project.
        Dim b As Browser = Open("P4SORT")
        Dim total As Integer = CInt(site.Query("SELECT COUNT(*) FROM Project"))
        Find(b, "P4-L")
        ' Find for P4-L lists the twelve P4-L projects, and the first page holds ten of them.
        Assert.Equal(10, Rows(b).Count)
        ' GridLink finds the pager's "2" link, and the second page holds the last two projects.
        Click(b, GridLink(b, "2"))
        Assert.Equal({"P4-L11:1", "P4-L12:1"}, Rows(b).ToArray())
        Click(b, GridLink(b, "Name"))
        ' Sorting keeps the page the grid is on (names sort as text: List project 1, 10, 11, 12, 2 ... 9).
        Assert.Equal({"P4-L08:1", "P4-L09:1"}, Rows(b).ToArray())
        ' The sort is kept in WebSettings as column and direction, under the user's ID.
        Assert.Equal("ProjectName ASC", site.Query("SELECT SettingValue FROM WebSettings WHERE EmployeeID = 'P4SORT' AND SettingName = 'PROJ_GRID_SORTFLD'"))
        ' ddRows is raised as the event target, as the list's own post-back would be.
        Post(b, New Dictionary(Of String, String) From {{"ddRows", "20"}, {"__EVENTTARGET", "ddRows"}})
        ' The expected count is the smaller of all projects and 20, so after the change the grid
        ' holds up to 20 rows drawn from every project, not only the twelve found.
        Assert.Equal(Math.Min(total, 20), Rows(b).Count)
    End Sub

    <Fact>
    Public Sub FindListsTheMatchingProjects()
        Dim b As Browser = Open()
        Find(b, "P4-L1")
        ' P4-L1 gives L10, L11 and L12 but not L01 to L09.
        Assert.Equal({"P4-L10:1", "P4-L11:1", "P4-L12:1"}, Rows(b).ToArray())
    End Sub

    <Fact>
    Public Sub OpenFillsTheFormAndComputesTheTotals()
        Dim b As Browser = Open()
        Find(b, "P4-OPEN")
        Click(b, GridLink(b, "Select"))
        ' IDs carry the phase after a colon, so phase 1 of P4-OPEN is P4-OPEN:1.
        Assert.Equal("P4-OPEN:1", Field(b, "IdTextBox"))
        Assert.Equal("Open me", Field(b, "txtName"))
        Assert.Equal("Fixed", Field(b, "cmbContractType"))
        Assert.Equal("P4 Net 30", Field(b, "ddProjectTerm"))
        Assert.Equal("P4 Land", Field(b, "ddProjectCurrency"))
        ' The date is split over three lists (month, day and year) with no leading zeros.
        Assert.Equal("3/4/2025", Field(b, "cmbStartMonth") & "/" & Field(b, "cmbStartDay") & "/" & Field(b, "cmbStartYear"))
        Assert.Equal("6/30/2060", Field(b, "cmbDDMonth") & "/" & Field(b, "cmbDDDay") & "/" & Field(b, "cmbDDYear"))
        ' Labor: 10 h at 20/50 (+10 % tax), extra 2 h at 30/60; expenses 3 x 10 billed 40 and 2 x 5; invoiced 1000, 400 paid.
        Assert.Equal("$260.00", Field(b, "lblTotLbrCostAmt"))
        Assert.Equal("$670.00", Field(b, "lblTotLbrBillAmt"))
        Assert.Equal("$40.00", Field(b, "lblTotExpCostAmt"))
        Assert.Equal("$300.00", Field(b, "lblTotalCost"))
        Assert.Equal("$710.00", Field(b, "lblTotAmtBillable"))
        Assert.Equal("$600.00", Field(b, "lblTotalAmtOwed"))
        Assert.Equal("7.10%", Field(b, "lblEarnedValuePercent"))
        Assert.Equal("12.00", Field(b, "LblTotalBHours"))
    End Sub

    <Fact>
    Public Sub NewClearsTheFormAndOffersTheNextCode()
        ' The last code is read before the page opens and is stored in braces, e.g. "{PROJ41}".
        ' The next code is PROJ plus one, here PROJ42.
        Dim last As String = site.Query("SELECT SettingValue FROM WebSettings WHERE EmployeeID = '' AND SettingName = 'MODULE_LAST_PROJECTID'")
        Dim b As Browser = Open("P4AUTO")
        Find(b, "P4-OPEN")
        Click(b, GridLink(b, "Select"))
        ' cmdNew is an image button, so its click is posted as its x and y fields.
        Post(b, New Dictionary(Of String, String) From {{"cmdNew.x", "1"}, {"cmdNew.y", "1"}})
        Assert.Equal("", Field(b, "txtName"))
        Assert.Equal("PROJ" & (CInt(last.Trim("{"c, "}"c).Substring(4)) + 1), Field(b, "txtCode"))
    End Sub

    <Fact>
    Public Sub SaveInsertsTheProjectItsGroupRowAndTheLastCode()
        Dim b As Browser = Open("P4AUTO")
        ' The code the page offers is kept to find the saved row, whose ID gets ":1" as its first
        ' phase.
        Dim code As String = Field(b, "txtCode")
        ' Contract type and status are not posted, so Post carries the lists' current choices,
        ' Hourly and Active, and the row must hold those.
        Post(b, New Dictionary(Of String, String) From {{"txtPhase", "1"}, {"txtName", "Saved project"}, {"txtClientAjax", "P4CLI"},
                                                        {"txtMangr", "P4MGR"}, {"ddProjectTerm", "P4 Net 30"}, {"cmdSave.x", "1"}, {"cmdSave.y", "1"}})
        ' The term is posted by its text but stored as its ID.
        Assert.Equal("Saved project|P4CLI|P4MGR|Hourly|Active|6f1c2d3e-0000-4000-8000-000000000041", site.Query("SELECT ProjectName || '|' || ClientID || '|' || EmployeeID || '|' || ProjectConType || '|' || ProjectStatus || '|' || TermID FROM Project WHERE ProjectID = '" & code & ":1'"))
        Assert.Equal("1", site.Query("SELECT COUNT(*) FROM ProjectGroupDetail WHERE PGID = 'ALL' AND ProjectID = '" & code & ":1'"))
        ' The saved code becomes the new last code, written in braces.
        Assert.Equal("{" & code & "}", site.Query("SELECT SettingValue FROM WebSettings WHERE EmployeeID = '' AND SettingName = 'MODULE_LAST_PROJECTID'"))
    End Sub

    <Fact>
    Public Sub UpdateWritesTheFormBack()
        Dim b As Browser = OpenProject("P4-UPD")
        ' Update is a link, so it is raised through __EVENTTARGET; the name, the status and the
        ' unchanged code are all written.
        Post(b, New Dictionary(Of String, String) From {{"txtName", "Renamed"}, {"cmbStatus", "InActive"}, {"__EVENTTARGET", "lnkUpdate"}})
        Assert.Equal("Renamed|InActive|P4-UPD", site.Query("SELECT ProjectName || '|' || ProjectStatus || '|' || ProjectCode FROM Project WHERE ProjectID = 'P4-UPD:1'"))
    End Sub

    <Fact>
    Public Sub UpdateOfAPhaseTakesItsPercentOfTheContractAmount()
        Dim b As Browser = OpenProject("P4-PHS")
        Post(b, New Dictionary(Of String, String) From {{"txtPhasePercent", "50"}, {"__EVENTTARGET", "lnkUpdate"}})
        ' Phase 2 at 50 percent stores 500, half of a contract of 1000; the cast makes the number
        ' print as 500.
        Assert.Equal("500", site.Query("SELECT ProjectConAmt::float FROM Project WHERE ProjectID = 'P4-PHS:2'"))
    End Sub

    <Fact>
    Public Sub ListsOfferTheirRowsTextAndStoreTheirID()
        ' List options show "ID || name" while their value is the ID alone, and the ID is what
        ' gets stored.
        Assert.Contains("<option value=""P4BUD"">P4BUD || P4 budget</option>", Open().Html)
        Dim b As Browser = OpenProject("P4-CON")
        Post(b, New Dictionary(Of String, String) From {{"cmbBudget", "P4BUD"}, {"__EVENTTARGET", "lnkUpdate"}})
        Assert.Equal("P4BUD", site.Query("SELECT BudgetID FROM Project WHERE ProjectID = 'P4-CON:1'"))
    End Sub

    <Fact>
    Public Sub OpenAndUpdateKeepTheProjectsContact()
        Dim b As Browser = OpenProject("P4-CON")
        ' Opening selects the project's stored contact, and an update that posts the form
        ' unchanged must write it back as it is.
        Assert.Equal("P4CON2", Field(b, "cmbContact2"))
        Post(b, New Dictionary(Of String, String) From {{"__EVENTTARGET", "lnkUpdate"}})
        Assert.Equal("P4CON2", site.Query("SELECT CliConID FROM Project WHERE ProjectID = 'P4-CON:1'"))
    End Sub

    <Fact>
    Public Sub UpdateWithANewClientMovesTransactionsAndPayments()
        Dim b As Browser = OpenProject("P4-MOVE")
        ' A post-back with another client in the box (e.g. RefreshOpener after the quick client)
        ' wires Update to chkclient, which sets HiddenField1 to "1" once the user agrees.
        Post(b, New Dictionary(Of String, String) From {{"txtClientAjax", "P4CLI2"}})
        Assert.Matches("name=""cmdUpdate""[^>]*onclick=""javascript:chkclient\(\);""", b.Html)
        Post(b, New Dictionary(Of String, String) From {{"HiddenField1", "1"}, {"cmdUpdate.x", "1"}, {"cmdUpdate.y", "1"}})
        ' After the agreed update, the project, its transactions and its payment all carry the new
        ' client.
        Assert.Equal("P4CLI2", site.Query("SELECT ClientID FROM Project WHERE ProjectID = 'P4-MOVE:1'"))
        Assert.Equal("P4CLI2", site.Query("SELECT ClientID FROM TransactionTable WHERE ProjectID = 'P4-MOVE:1'"))
        Assert.Equal("P4CLI2", site.Query("SELECT ClientID FROM Payment WHERE PayID = '6f1c2d3e-0000-4000-8000-000000000044'"))
    End Sub

    <Fact>
    Public Sub LeavingMarketingMarksTimeOfBillableActivitiesBillable()
        Dim b As Browser = OpenProject("P4-MKT")
        ' Only the contract type changes, to Hourly. The page reports the change, and time on
        ' billable activity P4BILL turns billable (-1) while P4FREE stays 0.
        Post(b, New Dictionary(Of String, String) From {{"cmbContractType", "Hourly"}, {"cmdUpdate.x", "1"}, {"cmdUpdate.y", "1"}})
        Assert.Contains("Change detected to a marketing / overhead type", b.Html)
        Assert.Equal("P4BILL -1,P4FREE 0", site.Query("SELECT string_agg(ActivityID || ' ' || TEBill, ',' ORDER BY ActivityID) FROM TimeEntry WHERE ProjectID = 'P4-MKT:1'"))
    End Sub

    <Fact>
    Public Sub DeleteRemovesTheProjectAndItsGroupRows()
        Dim b As Browser = OpenProject("P4-DEL")
        Post(b, New Dictionary(Of String, String) From {{"cmdDelete.x", "1"}, {"cmdDelete.y", "1"}})
        ' Both the project row and its group rows must be gone, giving "0 0".
        Assert.Equal("0 0", site.Query("SELECT (SELECT COUNT(*) FROM Project WHERE ProjectID = 'P4-DEL:1') || ' ' || (SELECT COUNT(*) FROM ProjectGroupDetail WHERE ProjectID = 'P4-DEL:1')"))
    End Sub

    <Theory>
    <InlineData("P4-BUSY", "P4-BUSY:1", "Cannot Delete, because possible time entries")>
    <InlineData("P4-MAIN:1", "P4-MAIN:1", "first delete the phases")>
    Public Sub DeleteIsRefusedWhileTimeOrPhasesExist(ByVal find As String, ByVal id As String, ByVal message As String)
        ' The first case finds the project by code and checks the ID with its phase; the second
        ' finds the main phase by its full ID. In both cases the row must survive.
        Dim b As Browser = OpenProject(find)
        Post(b, New Dictionary(Of String, String) From {{"__EVENTTARGET", "lnkDelete"}})
        Assert.Contains(message, b.Html)
        Assert.Equal("1", site.Query("SELECT COUNT(*) FROM Project WHERE ProjectID = '" & id & "'"))
    End Sub

    <Fact>
    Public Sub CancelClearsTheForm()
        Dim b As Browser = OpenProject("P4-OPEN")
        Post(b, New Dictionary(Of String, String) From {{"cmdCancel.x", "1"}, {"cmdCancel.y", "1"}})
        Assert.Equal("", Field(b, "txtName"))
        Assert.DoesNotContain("id=""IdTextBox""", b.Html)
        Assert.Contains("id=""lnkUpdate"" class=""aspNetDisabled""", b.Html)
    End Sub

    <Fact>
    Public Sub CloseGoesBackToTheMainMenu()
        Dim b As Browser = Open()
        Post(b, New Dictionary(Of String, String) From {{"__EVENTTARGET", "lnkClose"}})
        Assert.Contains("LogoutNavigator();", b.Html)
        Assert.Contains("<script src=""../suite.js"">", b.Html)
    End Sub

    <Theory>
    <InlineData("cmdPrint.x")>
    <InlineData("btnPrint.x")>
    Public Sub PrintOpensTheReportViewer(ByVal button As String)
        Dim b As Browser = OpenProject("P4-OPEN")
        ' Each print button is an image button, so its .y field name is built from the .x name.
        Post(b, New Dictionary(Of String, String) From {{button, "1"}, {button.Replace(".x", ".y"), "1"}})
        Assert.Matches("window.open\('[^']*Report_View\.aspx'", b.Html)
    End Sub

    <Fact>
    Public Sub QuickClientIsAddedToClientsAndTheAllGroup()
        Dim b As Browser = site.NewBrowser()
        b.Get("TestSession.aspx?go=Project/ProjectAddNewClient.aspx")
        ' Ok is pressed here as the link, through __EVENTTARGET; the duplicate test uses the image
        ' button cmdOk instead.
        Post(b, New Dictionary(Of String, String) From {{"txtCliID", "P4NEW"}, {"txtCliCom", "New Co"}, {"txtMangr", "P4MGR"}, {"__EVENTTARGET", "lnkOk"}})
        Assert.Contains("window.opener.RefreshOpener()", b.Html)
        ' The join requires a ClientGroupDetail row in group ALL alongside the client row.
        Assert.Equal("New Co|P4MGR|Active|ALL", site.Query("SELECT ClientCompany || '|' || c.EmployeeID || '|' || Status || '|' || CGID FROM Client c JOIN ClientGroupDetail g ON g.ClientID = c.ClientID WHERE c.ClientID = 'P4NEW'"))
    End Sub

    <Fact>
    Public Sub QuickClientRefusesADuplicateID()
        Dim b As Browser = site.NewBrowser()
        b.Get("TestSession.aspx?go=Project/ProjectAddNewClient.aspx")
        Post(b, New Dictionary(Of String, String) From {{"txtCliID", "P4CLI"}, {"txtCliCom", "Other"}, {"cmdOk.x", "1"}, {"cmdOk.y", "1"}})
        Assert.Contains("You have entered a duplicate Client ID. Client ID must be a unique value.", b.Html)
        Assert.DoesNotContain("RefreshOpener", b.Html)
        ' P4CLI keeps its company name and still has no group row.
        Assert.Equal("P4 Builders|0", site.Query("SELECT ClientCompany || '|' || (SELECT COUNT(*) FROM ClientGroupDetail WHERE ClientID = 'P4CLI') FROM Client WHERE ClientID = 'P4CLI'"))
    End Sub

    ' --- driving the page as a browser does: every field of the form goes back with each post.

    Private Function Open(Optional ByVal user As String = "ADMIN") As Browser
        ' Without a user, the session is opened as ADMIN.
        Dim b As Browser = site.NewBrowser()
        b.Get("TestSession.aspx?user=" & user & "&go=Project/Project.aspx")
        Return b
    End Function

    Private Function OpenProject(ByVal find As String) As Browser
        Dim b As Browser = Open()
        ' Me is needed because the parameter find hides the Find method.
        Me.Find(b, find)
        Click(b, GridLink(b, "Select"))
        Return b
    End Function

    Private Sub Find(ByVal b As Browser, ByVal text As String)
        Post(b, New Dictionary(Of String, String) From {{"txtFind", text}, {"cmdFind", "Find"}})
    End Sub

    Private Sub Click(ByVal b As Browser, ByVal target As String)
        Post(b, New Dictionary(Of String, String) From {{"__EVENTTARGET", target}})
    End Sub

    Private Sub Post(ByVal b As Browser, ByVal fields As Dictionary(Of String, String))
        ' The form is rebuilt from the current page on every post, so each field goes back with
        ' the value it shows. fields holds only the changes, and they win over the page.
        Dim form As Dictionary(Of String, String) = FormOf(b.Html)
        For Each kv In fields
            form(kv.Key) = kv.Value
        Next
        b.Post(form)
    End Sub

    ''' <summary>The values a browser posts: enabled text boxes, ticked boxes, the chosen options, text areas.</summary>
    Private Shared Function FormOf(ByVal html As String) As Dictionary(Of String, String)
        Dim form As New Dictionary(Of String, String)
        For Each m As Match In Regex.Matches(html, "<input ([^>]*)>")
            Dim a As String = m.Groups(1).Value
            Dim name As String = Attr(a, "name"), type As String = Attr(a, "type")
            ' Inputs without a name or marked disabled are skipped, as a browser posts neither.
            If name = "" OrElse a.Contains("disabled=") Then Continue For
            ' A text box posts its decoded value and a ticked checkbox posts "on"; unticked boxes,
            ' hidden inputs and image inputs are left out.
            If type = "text" OrElse (type = "checkbox" AndAlso a.Contains("checked=")) Then form(name) = If(type = "text", Attr(a, "value"), "on")
        Next
        ' The pattern needs name as the first attribute of the select tag, so a select written
        ' otherwise is not read.
        For Each m As Match In Regex.Matches(html, "<select name=""([^""]+)""[^>]*>(.*?)</select>", RegexOptions.Singleline)
            Dim chosen As Match = Regex.Match(m.Groups(2).Value, "<option selected=""selected"" value=""([^""]*)""")
            ' With no option marked selected, the first option is taken, as a browser does for a
            ' drop-down.
            If Not chosen.Success Then chosen = Regex.Match(m.Groups(2).Value, "<option[^>]* value=""([^""]*)""")
            If chosen.Success Then form(m.Groups(1).Value) = WebUtility.HtmlDecode(chosen.Groups(1).Value)
        Next
        ' The optional newline after the opening tag is dropped, as HTML parsing drops a newline
        ' right after <textarea>, and the text is decoded.
        For Each m As Match In Regex.Matches(html, "<textarea[^>]* name=""([^""]+)""[^>]*>\r?\n?(.*?)</textarea>", RegexOptions.Singleline)
            form(m.Groups(1).Value) = WebUtility.HtmlDecode(m.Groups(2).Value)
        Next
        Return form
    End Function

    Private Shared Function Attr(ByVal attributes As String, ByVal name As String) As String
        ' \b keeps a name from matching the end of a longer attribute, such as type inside
        ' datatype=, and a missing attribute gives "".
        Dim m As Match = Regex.Match(attributes, "\b" & name & "=""([^""]*)""")
        Return If(m.Success, WebUtility.HtmlDecode(m.Groups(1).Value), "")
    End Function

    ''' <summary>The value a field of the page shows (a text box's text or a list's chosen option).</summary>
    Private Shared Function Field(ByVal b As Browser, ByVal name As String) As String
        Dim form As Dictionary(Of String, String) = FormOf(b.Html)
        ' A field that is not posted (missing, disabled or unticked) gives Nothing, which the
        ' asserts tell apart from an empty "".
        Return If(form.ContainsKey(name), form(name), Nothing)
    End Function

    ''' <summary>The project IDs in the grid's rows.</summary>
    Private Shared Function Rows(ByVal b As Browser) As List(Of String)
        ' Each ID is the cell right after a row's Select link, decoded, in page order.
        Return Regex.Matches(b.Html, ">Select</a></td><td>([^<]*)</td>").Cast(Of Match)().Select(Function(m) WebUtility.HtmlDecode(m.Groups(1).Value)).ToList()
    End Function

    ''' <summary>The name of the grid's first link with this text (a page number, a column header, Select).</summary>
    Private Shared Function GridLink(ByVal b As Browser, ByVal text As String) As String
        ' The page writes the __doPostBack quotes as &#39;. Group 1 is the gridProject$ target of
        ' the first link whose text is text, or "" when there is none.
        Return Regex.Match(b.Html, "__doPostBack\(&#39;(gridProject\$[^&]+)&#39;,&#39;&#39;\)"">" & text & "</a>").Groups(1).Value
    End Function
End Class
