Imports System.Text.RegularExpressions
Imports GALNOREX.BQENUMS

''' <summary>Project control behind the licence check.</summary>
<Collection("site")>
Public Class ProjectControlTests
    Private ReadOnly site As SiteFixture

    Public Sub New(ByVal site As SiteFixture)
        Me.site = site
    End Sub

    ''' <summary>
    ''' Send hands the target and the name, value pairs to BudgetTests.Send unchanged; the tests
    ''' search its result as the returned page.
    ''' </summary>
    Private Shared Function Send(ByVal b As Browser, ByVal target As String, ParamArray ByVal fields() As String) As String
        Return BudgetTests.Send(b, target, fields)
    End Function

    ''' <summary>Opens a page behind the licence check on a project.</summary>
    Private Function Open(ByVal page As String, ByVal project As String) As Browser
        Dim b As Browser = site.NewBrowser()
        ' The page under ProjectControl2 is opened through TestSession.aspx. The project is then
        ' posted as a post-back from txtProject, so the page loads that project.
        b.Get("TestSession.aspx?go=ProjectControl2/" & page)
        Send(b, "txtProject", "txtProject", project)
        Return b
    End Function

    Private Shared Function SelectLine(ByVal b As Browser, ByVal line As String) As String
        ' The Select button is found by the text of the cell right after it, here a row ID. The
        ' click is sent as the button's name with the value "Select" and no event target.
        Dim button As String = Regex.Match(b.Html, "name=""(gridEmpControlData[^""]+)"" value=""Select"" /></td><td>" & line).Groups(1).Value
        Return Send(b, "", button, "Select")
    End Function

    ''' <summary>The name of the assigned box in the row of an employee, activity or expense.</summary>
    Private Shared Function Tick(ByVal html As String, ByVal id As String) As String
        ' The row pattern is an ID cell, a cell of any text, then a cell opening with a space and
        ' the checkbox; group 1 is that checkbox's name.
        Return Regex.Match(html, "<td>" & id & "</td><td>[^<]*</td><td> <input [^>]*name=""([^""]+)""").Groups(1).Value
    End Function

    Private Shared Function Ticked(ByVal html As String, ByVal id As String) As Boolean
        ' A row that does not match gives an empty Value, so an item missing from the page reads
        ' as not ticked.
        Return Regex.Match(html, "<td>" & id & "</td><td>[^<]*</td><td> <input [^>]*>").Value.Contains("checked")
    End Function

    Private Function Controls(ByVal project As String) As String
        ' Rows come out as ControlType:ControlID, sorted by type and then by ID. The tests show 1
        ' for employees, 2 for activities and 3 for expenses, and a project with no rows gives "".
        Return site.Query("SELECT string_agg(ControlType || ':' || ControlID, ',' ORDER BY ControlType, ControlID) FROM ProjectControl WHERE ProjectID = '" & project & "'")
    End Function

    <Fact>
    Public Sub ControlRowsOfAProjectAreListed()
        Dim html As String = Open("ProjectControl2.aspx", "P11-A").Html
        ' Each row lists employee, project, activity or expense, and hours, with a disabled
        ' checkbox; only P11E2's expense row has it ticked.
        Assert.Matches("<td>P11E1</td><td>P11-A</td><td>P11ACT1</td><td>40</td><td><span class=""aspNetDisabled""><input id=""[^""]+"" type=""checkbox"" name=""[^""]+"" disabled=""disabled"" /></span>", html)
        Assert.Matches("<td>P11E2</td><td>P11-A</td><td>P11EXP1</td><td>12</td><td><span class=""aspNetDisabled""><input id=""[^""]+"" type=""checkbox"" name=""[^""]+"" disabled=""disabled"" checked=""checked"" />", html)
    End Sub

    <Fact>
    Public Sub ChangingTheProjectClearsTheFormAndListsItsRows()
        Dim b As Browser = Open("ProjectControl2.aspx", "P11-A")
        SelectLine(b, "11d00000-0000-0000-0000-000000000001")
        ' Selecting the row fills the edit box with its employee, and changing the project must
        ' empty it again.
        Assert.Equal("P11E1", BudgetTests.Box(b.Html, "txtEmployee"))
        Send(b, "txtProject", "txtProject", "P11-U")
        Assert.Equal("", BudgetTests.Box(b.Html, "txtEmployee"))
        Assert.Contains("<td>P11-U</td>", b.Html)
        Assert.DoesNotContain("<td>P11-A</td>", b.Html)
    End Sub

    <Fact>
    Public Sub RowIsAddedOnceWithEitherAnActivityOrAnExpense()
        Dim b As Browser = Open("ProjectControl2.aspx", "P11-N")
        Assert.Contains("The control row has been saved.", Send(b, "lnkSave", "txtEmployee", "P11E1", "txtActivity", "P11ACT2", "txtControlHours", "8"))
        Assert.Contains("<td>P11E1</td><td>P11-N</td><td>P11ACT2</td><td>8</td>", b.Html)
        ' The same employee and activity a second time is refused, even with other hours.
        Assert.Contains("already has a control row", Send(b, "lnkSave", "txtEmployee", "P11E1", "txtActivity", "P11ACT2", "txtControlHours", "9"))
        Assert.Contains("either an activity or an expense", Send(b, "lnkSave", "txtEmployee", "P11E2", "txtActivity", "P11ACT2", "txtExpense", "P11EXP1"))
        ' Only the first save reaches the table: one row, with 8 hours.
        Assert.Equal("P11E1|P11ACT2|8", site.Query("SELECT string_agg(EmployeeID || '|' || ActivityID || '|' || ControlHours, ',') FROM EmployeeProjectData WHERE ProjectID = 'P11-N'"))
    End Sub

    <Fact>
    Public Sub SelectedRowIsUpdated()
        Dim b As Browser = Open("ProjectControl2.aspx", "P11-U")
        SelectLine(b, "11d00000-0000-0000-0000-000000000003")
        Assert.Equal("10", BudgetTests.Box(b.Html, "txtControlHours"))
        ' Hours that are not a number are not written, and the page stays up.
        Send(b, "lnkUpdate", "txtControlHours", "ten")
        ' The status shows the page survived the bad input; the valid update that follows must
        ' still succeed.
        Assert.Equal(200, b.Status)
        Assert.Contains("The control row has been updated.", Send(b, "lnkUpdate", "txtControlHours", "25"))
        Assert.Equal("P11E1|P11ACT1|25", site.Query("SELECT EmployeeID || '|' || ActivityID || '|' || ControlHours FROM EmployeeProjectData WHERE ProjectID = 'P11-U'"))
    End Sub

    <Fact>
    Public Sub SelectedRowIsDeleted()
        Dim b As Browser = Open("ProjectControl2.aspx", "P11-X")
        SelectLine(b, "11d00000-0000-0000-0000-000000000004")
        Assert.Contains("The control row has been deleted.", Send(b, "lnkDelete"))
        Assert.Equal("0", site.Query("SELECT COUNT(*) FROM EmployeeProjectData WHERE ProjectID = 'P11-X'"))
    End Sub

    <Fact>
    Public Sub NewClearsTheSelectedRowForAnotherOne()
        Dim b As Browser = Open("ProjectControl2.aspx", "P11-A")
        SelectLine(b, "11d00000-0000-0000-0000-000000000002")
        Assert.Equal("P11EXP1", BudgetTests.Box(b.Html, "txtExpense"))
        ' New keeps the project box but empties the employee and expense boxes, and Update is
        ' disabled.
        Send(b, "lnkNew")
        Assert.Equal({"", "", "P11-A"}, {BudgetTests.Box(b.Html, "txtEmployee"), BudgetTests.Box(b.Html, "txtExpense"), BudgetTests.Box(b.Html, "txtProject")})
        Assert.Contains("<a id=""lnkUpdate"" class=""aspNetDisabled"">", b.Html)
    End Sub

    <Fact>
    Public Sub CloseGoesToTheProjectControlPage()
        Dim b As Browser = Open("ProjectControl2.aspx", "P11-A")
        Send(b, "lnkClose")
        ' b.Url is the path after the redirect, relative to the site, and the button shows that
        ' the assign page loaded.
        Assert.Equal("ProjectControl2/projectcontrol.aspx", b.Url)
        Assert.Contains("id=""btnAssignFromBudget""", b.Html)
    End Sub

    <Fact>
    Public Sub WithoutTheUpdateRightRowsCanBeAddedButNotUpdated()
        Dim b As Browser = site.NewBrowser()
        ' User P11SEC has security on, with rights that leave Save active and Update disabled, as
        ' the asserts show.
        b.Get("TestSession.aspx?user=P11SEC&security=on&go=ProjectControl2/ProjectControl2.aspx")
        Assert.Contains("<a id=""lnkUpdate"" class=""aspNetDisabled"">", b.Html)
        Assert.Contains("href=""javascript:__doPostBack(&#39;lnkSave&#39;", b.Html)
    End Sub

    <Fact>
    Public Sub AClickAfterTheRightIsTakenAwayChangesNoRows()
        Dim b As Browser = site.NewBrowser()
        b.Get("TestSession.aspx?user=P11OFF&security=on&go=ProjectControl2/ProjectControl2.aspx")
        Send(b, "txtProject", "txtProject", "P11-OFF")
        ' The right is changed in WebSecurity after the page has loaded. The save click must
        ' therefore be checked against the rights stored at that moment, not the ones read when
        ' the page opened.
        site.Query("UPDATE WebSecurity SET SecString = '|0|1|1|' WHERE EmployeeID = 'P11OFF' AND SecModule = 31")
        Assert.Contains("You don't have VelroVio Permissions", Send(b, "lnkSave", "txtEmployee", "P11E1", "txtActivity", "P11ACT2", "txtControlHours", "8"))
        Assert.Equal("0", site.Query("SELECT COUNT(*) FROM EmployeeProjectData WHERE ProjectID = 'P11-OFF'"))
    End Sub

    <Fact>
    Public Sub AssignedStateOfAProjectIsShown()
        Dim html As String = Open("projectcontrol.aspx", "P11-SRC").Html
        ' Flags in order E1, E2, ACT1, ACT2, EXP1, EXP2: item 1 of each kind is assigned to
        ' P11-SRC and item 2 is not.
        Assert.Equal({True, False, True, False, True, False}, {Ticked(html, "P11E1"), Ticked(html, "P11E2"), Ticked(html, "P11ACT1"), Ticked(html, "P11ACT2"), Ticked(html, "P11EXP1"), Ticked(html, "P11EXP2")})
    End Sub

    <Fact>
    Public Sub TickedItemsAreAssignedAndUntickedOnesRemoved()
        Dim b As Browser = Open("projectcontrol.aspx", "P11-B")
        ' P11E1's box is sent with Nothing instead of "on", the other three are ticked, and then
        ' Save is pressed. Afterwards P11E1 is neither a control row nor ticked.
        Send(b, "", Tick(b.Html, "P11E1"), Nothing, Tick(b.Html, "P11E2"), "on", Tick(b.Html, "P11ACT2"), "on", Tick(b.Html, "P11EXP2"), "on", "btnSave", "Save")
        Assert.Equal("1:P11E2,2:P11ACT2,3:P11EXP2", Controls("P11-B"))
        Assert.True(Ticked(b.Html, "P11E2") And Not Ticked(b.Html, "P11E1"))
        ' Saving again adds no second row for what is already assigned.
        Send(b, "", "btnSave", "Save")
        Assert.Equal("1:P11E2,2:P11ACT2,3:P11EXP2", Controls("P11-B"))
    End Sub

    <Fact>
    Public Sub BudgetAssignsItsEmployeesGroupMembersActivitiesAndExpenses()
        Dim b As Browser = Open("projectcontrol.aspx", "P11-BUDP")
        Assert.Contains("Assigned from budget P11-BUD.", Send(b, "", "btnAssignFromBudget", "Assign from budget"))
        ' Budget P11-BUD yields two employees, one activity and one expense: four control rows in
        ' all.
        Assert.Equal("1:P11E1,1:P11E2,2:P11ACT1,3:P11EXP1", Controls("P11-BUDP"))
        Assert.True(Ticked(b.Html, "P11E2"))
        Send(b, "txtProject", "txtProject", "P11-A")
        ' P11-A has no budget, so the message shows and no control rows are written.
        Assert.Contains("No budget is assigned to this project.", Send(b, "", "btnAssignFromBudget", "Assign from budget"))
        Assert.Equal("", Controls("P11-A"))
    End Sub

    <Fact>
    Public Sub ControlRowsAreClonedOntoTheProjectsOfAGroup()
        Dim b As Browser = site.NewBrowser()
        b.Get("TestSession.aspx?go=Project/ProjectClone.aspx")
        ' The reply includes RefreshOpener on success. Every project of group P11PG gets the three
        ' control rows of P11-SRC, and none is written with an empty project ID.
        Assert.Contains("RefreshOpener", Send(b, "", "txtProject", "P11-SRC", "ddProjectGroup", "P11PG", "btnClone", "Clone"))
        Assert.Equal("1:P11E1,2:P11ACT1,3:P11EXP1", Controls("P11-C"))
        Assert.Equal("1:P11E1,2:P11ACT1,3:P11EXP1", Controls("P11-D"))
        Assert.Equal("0", site.Query("SELECT COUNT(*) FROM ProjectControl WHERE ProjectID = ''"))
    End Sub

    ''' <summary>The time card's and expense log's lookup tables (AJAX GetDataTables) with project control on.</summary>
    <Fact>
    Public Sub WithProjectControlLookupsOfferOnlyTheProjectsItems()
        ' The OleDbConnection type is looked up in the assembly that holds mdlGProc and created
        ' with the connection string. cn is an Object, so Open and Close are late-bound calls.
        Dim cn As Object = Activator.CreateInstance(GetType(GALNOREX.mdlGProc).Assembly.GetType("System.Data.OleDb.OleDbConnection"),
            "Provider=SQLOLEDB;Data Source=localhost;Initial Catalog=" & SiteFixture.Database & ";User ID=VelroVioSQL;Password=YOUR_DB_PASSWORD")
        cn.Open()
        ' The lookups are built for project P11-TC, with all employees and project control on.
        ' ProjectControl is a settable property, flipped further down on the same object.
        Dim tables As New GALNOREX.AJAXEngine.GetDataTables(cn, DORVEDOR_DataBaseType.SQL) With {.CurrentProjectID = "P11-TC", .GetAllEmployeeData = True, .ProjectControl = True}
        ' ids joins the part of each row's ID before the first ';', so an ID "A;B" counts as A,
        ' and an ID without ';' counts whole.
        Dim ids = Function(t As DataTable) String.Join(",", t.Rows.Cast(Of DataRow).Select(Function(r) r("ID").ToString().Split(";"c)(0)))
        ' With control on, only the employee and activity controlled on P11-TC are offered.
        Assert.Equal("P11E2", ids(tables.GetDataTable(DORVEDOR_TableName.EmpVen, DORVEDOR_Status.Active)))
        Assert.Equal("P11ACT2", ids(tables.GetDataTable(DORVEDOR_TableName.Activities, DORVEDOR_Status.Active)))
        ' No expense is controlled on the project, so all are offered.
        Assert.Contains("P11EXP2", ids(tables.GetDataTable(DORVEDOR_TableName.Expenses, DORVEDOR_Status.Active)))
        tables.ProjectControl = False
        ' With control off, P11E1, which was left out above, is offered again.
        Assert.Contains("P11E1", ids(tables.GetDataTable(DORVEDOR_TableName.EmpVen, DORVEDOR_Status.Active)))
        cn.Close()
    End Sub
End Class
