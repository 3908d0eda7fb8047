Imports System.Text.RegularExpressions

''' <summary>
''' The expense log: TimeExpense/EL1.aspx lists, opens, saves, updates, deletes and
''' submits expenses, with the date, control-unit and contract refusals of a save.
''' Test data: testdata-expenselog.sql (one month per changing test); each test is its own user,
''' so that the display and sort settings a test leaves behind reach no other.
''' </summary>
<Collection("site")>
Public Class ExpenseLogTests
    ''' <summary>
    ''' The fixture is shared across the "site" collection. Each helper starts a fresh browser from
    ''' it.
    ''' </summary>
    Private ReadOnly site As SiteFixture

    Public Sub New(ByVal site As SiteFixture)
        Me.site = site
    End Sub

    ''' <summary>Opens the expense log behind the licence check as a user and lists E6EMP's expenses of a period.</summary>
    Private Function List(ByVal user As String, ByVal period As String, ByVal day As Date) As Browser
        Dim b As Browser = site.NewBrowser()
        ' The user in the query string picks whose stored display and sort settings the page
        ' loads.
        b.Get("TestSession.aspx?user=" & user & "&go=TimeExpense/EL1.aspx")
        ' Posts the filter in one go with the refresh link as target. The date parts go in as
        ' numbers taken from day.
        b.Post(Fields("txtEmpProj", "E6EMP", "cmbPeriod", period, "ddMonth", day.Month, "ddDay", day.Day, "ddYear", day.Year, "__EVENTTARGET", "lnkRefresh"))
        Return b
    End Function

    ''' <summary>Opens the expense log as a user (it opens on a new expense) and saves an expense of E6EMP (billable ticked, as it opens).</summary>
    Private Function Save(ByVal user As String, ByVal project As String, ByVal expense As String, ByVal units As String, ByVal day As Date, Optional ByVal markup As String = "", Optional ByVal security As String = "") As Browser
        Dim b As Browser = site.NewBrowser()
        ' security is joined straight after the user, so it must begin with "&", as "&security=on"
        ' does.
        b.Get("TestSession.aspx?user=" & user & security & "&go=TimeExpense/EL1.aspx")
        ' txtCost goes in blank so the page must find the cost itself. Markup blank means none
        ' entered. The entry date uses the ddMonth2, ddDay2 and ddYear2 lists, not the list's own
        ' date.
        b.Post(Fields("txtEmpProj", "E6EMP", "txtEmpProj2", project, "txtExpense", expense, "txtELDescription", "New " & expense, "txtUnits", units,
                      "txtCost", "", "txtMU", markup, "chkBillable", "on", "ddMonth2", day.Month, "ddDay2", day.Day, "ddYear2", day.Year, "__EVENTTARGET", "lnkSave"))
        Return b
    End Function

    ''' <summary>Clicks Open on the grid row of an expense.</summary>
    Private Shared Function OpenRow(ByVal b As Browser, ByVal elid As String) As String
        ' Finds the Open link on the row whose ID ends in elid. The link's control name ends in
        ' ctl00, and a missing row leaves an empty target.
        Dim m As Match = Regex.Match(b.Html, "__doPostBack\(&#39;(gridEL\$ctl\d+\$ctl00)&#39;,&#39;&#39;\)""[^>]*>Open</a></td><td>[^<]*<input[^>]*/></td><td>a6[0-9a-f-]*" & elid & "<")
        ' Only the employee filter is posted with the target, so the list stays on the same
        ' employee.
        Return b.Post(Fields("txtEmpProj", "E6EMP", "__EVENTTARGET", m.Groups(1).Value))
    End Function

    Private Shared Function InputValue(ByVal html As String, ByVal name As String) As String
        ' A textarea's text follows its tag, while an input keeps its text in a value attribute.
        ' The name is escaped, so dots or dollars in it match literally.
        Dim tag As String = Regex.Match(html, "<(input|textarea)[^>]*name=""" & Regex.Escape(name) & """[^>]*>([^<]*)").Value
        ' The textarea text is trimmed.
        If tag.StartsWith("<textarea") Then Return tag.Substring(tag.IndexOf(">") + 1).Trim()
        ' The value is not HTML-decoded. A missing box or attribute gives "".
        Return Regex.Match(tag, "value=""([^""]*)""").Groups(1).Value
    End Function

    Private Shared Function Checked(ByVal html As String, ByVal name As String) As Boolean
        ' ASP.NET writes a ticked box as checked="checked".
        Return Regex.Match(html, "<input[^>]*name=""" & Regex.Escape(name) & """[^>]*>").Value.Contains("checked=""checked""")
    End Function

    ''' <summary>The IDs of the grid's rows, in order.</summary>
    Private Shared Function Rows(ByVal html As String) As String()
        ' Each ID is 36 characters long, so Substring(33) keeps its last three. For example,
        ' a6000000-0000-0000-0000-000000000101 becomes "101".
        Return Regex.Matches(html, "chkSelected"" /></td><td>(a6[0-9a-f-]+)</td>").Cast(Of Match)().Select(Function(m) m.Groups(1).Value.Substring(33)).ToArray()
    End Function

    Private Function Expense(ByVal where As String) As String
        ' Casting to float drops trailing zeros, so a stored 100.00 reads "100". Fields are spaced
        ' and rows joined by ", ". coalesce turns no row into "", and where is appended as
        ' written.
        Return site.Query("SELECT coalesce(string_agg(ExpID || ' ' || ELUnits::float || ' ' || ELCost::float || ' ' || ELMarkup::float || ' ' || ELTax1::float || ' ' || ELChgAmt::float || ' ' || ELBillable || ' ' || Reimbursable || ' ' || ELPaid, ', '), '') FROM ExpenseLog WHERE EmployeeID = 'E6EMP' AND " & where)
    End Function

    <Fact>
    Public Sub ListAMonthPageByPage()
        Dim b As Browser = List("E6LIST", "Month", #6/15/2026#)
        ' June 2026 fills the first page with ten rows, in order.
        Assert.Equal({"001", "002", "003", "004", "005", "006", "007", "008", "009", "010"}, Rows(b.Html))
        ' The non-billable meal is shown in red.
        Assert.Matches("<tr style=""color:Red;"">\s*<td>[^\n]*000000000002</td><td>6/2/2026</td><td>E6P2</td><td>E6MEA</td><td>1</td><td>20</td><td>Meal 2</td><td>20</td><td>No</td>", b.Html)
        ' The pager link "2" shows the one row left.
        b.ClickLink("2")
        Assert.Equal({"011"}, Rows(b.Html))
        ' By project: the rows show the employee in place of the project.
        b.Post(Fields("cmbViewBy", "Project", "__EVENTTARGET", "cmbViewBy"))
        ' The view change is posted first, then a project replaces the employee in the filter.
        b.Post(Fields("txtEmpProj", "E6P2", "__EVENTTARGET", "lnkRefresh"))
        Assert.Equal(10, Rows(b.Html).Length)
        Assert.Contains("<td>6/1/2026</td><td>E6EMP</td><td>E6MEA</td>", b.Html)
    End Sub

    <Fact>
    Public Sub SortByAColumnIsKeptForTheNextVisit()
        Dim b As Browser = List("E6SORT", "Month", #6/15/2026#)
        ' Clicking the Expense header sorts by expense, which puts 004 first.
        b.ClickLink("Expense")
        Assert.Equal("004", Rows(b.Html)(0))
        ' A new browser for the same user still lists 004 first, so the sort was stored with the
        ' user's settings.
        b = List("E6SORT", "Month", #6/15/2026#)
        Assert.Equal("004", Rows(b.Html)(0))
    End Sub

    <Fact>
    Public Sub OpenAnExpense()
        Dim b As Browser = List("E6OPEN", "Month", #7/1/2026#)
        OpenRow(b, "101")
        Assert.Equal("a6000000-0000-0000-0000-000000000101", InputValue(b.Html, "txtELID"))
        Assert.Equal("E6P2", InputValue(b.Html, "txtEmpProj2"))
        Assert.Equal("Expense Project Two", InputValue(b.Html, "txtProjectName"))
        ' The charge of 231 matches 2 × 100 = 200, × 1.10 = 220, × 1.05 = 231.
        Assert.Equal("E6HOT|Hotel night|2|100|10|231|Two nights", String.Join("|", {"txtExpense", "txtELDescription", "txtUnits", "txtCost", "txtMU", "txtchgAmt", "txtELMemo"}.Select(Function(n) InputValue(b.Html, n))))
        ' The entry date's day list has 14 selected.
        Assert.Contains("<option selected=""selected"" value=""14"">14</option>", Regex.Match(b.Html, "<select name=""ddDay2"".*?</select>", RegexOptions.Singleline).Value)
        Assert.True(Checked(b.Html, "chkReimb"))
        Assert.False(Checked(b.Html, "chkPaid"))
        ' An opened expense offers Update in place of Save.
        Assert.Contains("__doPostBack(&#39;lnkUpdate&#39;", b.Html)
    End Sub

    <Fact>
    Public Sub SaveANewExpenseAtTheExpenseRates()
        Dim b As Browser = Save("E6SAVE", "E6P2", "E6HOT", "2", #11/4/2026#, "10")
        ' The expense's cost (100) and tax 1 (5%) with the markup entered: 2 x 100 x 1.10 x 1.05.
        Assert.Equal("E6HOT 2 100 10 5 231 -1 0 0", Expense("ELDate = '2026-11-04'"))
        ' Save posts no memo fields, yet a flag of -1 and a memo are stored with the new row.
        Assert.Equal("-1 Receipt kept", site.Query("SELECT ELMemoFlag || ' ' || ELMemo FROM ExpenseLog WHERE EmployeeID = 'E6EMP' AND ELDate = '2026-11-04'"))
        ' The grid shows the charge with three decimals.
        Assert.Contains("<td>11/4/2026</td><td>E6P2</td><td>E6HOT</td><td>2</td><td>100</td><td>New E6HOT</td><td>231.000</td><td>Yes</td>", b.Html)
    End Sub

    <Fact>
    Public Sub SaveTakesTheFeeScheduleRatesAndMarksTheExpenseReimbursable()
        ' 100 units at 0.6 with a 10% markup gives 100 × 0.6 = 60, × 1.10 = 66. In the stored
        ' fields, the second -1 is the Reimbursable flag.
        Dim b As Browser = Save("E6FEES", "E6P1", "E6MIL", "100", #11/5/2026#)
        ' The fee schedule's cost (0.6) and markup (10%) for E6EMP, not the expense's (0.5, none).
        Assert.Equal("E6MIL 100 0.6 10 0 66 -1 -1 0", Expense("ELDate = '2026-11-05'"))
        ' The returned form shows reimbursable ticked and paid unticked, in line with the stored
        ' flags.
        Assert.True(Checked(b.Html, "chkReimb"))
        Assert.False(Checked(b.Html, "chkPaid"))
    End Sub

    <Fact>
    Public Sub UpdateAnExpense()
        Dim b As Browser = List("E6UPD", "Month", #8/1/2026#)
        OpenRow(b, "102")
        ' The full form is posted with txtELID, which names the row to update. Cost 20 and markup
        ' 0 are given, so the page keeps them.
        b.Post(Fields("txtEmpProj", "E6EMP", "txtEmpProj2", "E6P2", "txtExpense", "E6MEA", "txtELDescription", "Team lunch", "txtUnits", "3", "txtCost", "20", "txtMU", "0",
                      "txtELID", "a6000000-0000-0000-0000-000000000102", "chkBillable", "on", "ddMonth2", "8", "ddDay2", "19", "ddYear2", "2026", "__EVENTTARGET", "lnkUpdate"))
        ' 3 units × 20 with no markup or tax gives 60.
        Assert.Equal("E6MEA 3 20 0 0 60 -1 0 0", Expense("ELID = 'a6000000-0000-0000-0000-000000000102'"))
        ' The date moved to 19 August along with the description.
        Assert.Equal("Team lunch 2026-08-19", site.Query("SELECT ELDescription || ' ' || ELDate::date FROM ExpenseLog WHERE ELID = 'a6000000-0000-0000-0000-000000000102'"))
        Assert.Contains("<td>Team lunch</td><td>60</td>", b.Html)
    End Sub

    <Fact>
    Public Sub DeleteAnExpense()
        Dim b As Browser = List("E6DEL", "Month", #9/1/2026#)
        OpenRow(b, "103")
        ' Only the ID and the target are needed to delete the row.
        b.Post(Fields("txtEmpProj", "E6EMP", "txtELID", "a6000000-0000-0000-0000-000000000103", "__EVENTTARGET", "lnkDelete"))
        Assert.Equal("0", site.Query("SELECT COUNT(*) FROM ExpenseLog WHERE ELID = 'a6000000-0000-0000-0000-000000000103'"))
        ' September held only this expense, so the list is now empty.
        Assert.Empty(Rows(b.Html))
    End Sub

    <Fact>
    Public Sub CancelThenNewGivesABlankExpense()
        Dim b As Browser = List("E6CAN", "Month", #7/1/2026#)
        OpenRow(b, "101")
        ' Cancel clears the opened expense. Update goes and New appears.
        b.Post(Fields("txtEmpProj", "E6EMP", "txtELID", "a6000000-0000-0000-0000-000000000101", "__EVENTTARGET", "lnkCancelAll"))
        Assert.DoesNotContain("__doPostBack(&#39;lnkUpdate&#39;", b.Html)
        Assert.Contains("__doPostBack(&#39;lnkNew&#39;", b.Html)
        ' New still carries the old ID and an expense code, yet it must give a blank entry.
        b.Post(Fields("txtEmpProj", "E6EMP", "txtExpense", "E6HOT", "txtELID", "a6000000-0000-0000-0000-000000000101", "__EVENTTARGET", "lnkNew"))
        ' The ID, expense and cost come back empty, and the units default to 1.
        Assert.Equal("||1|", String.Join("|", {"txtELID", "txtExpense", "txtUnits", "txtCost"}.Select(Function(n) InputValue(b.Html, n))))
        Assert.Contains("__doPostBack(&#39;lnkSave&#39;", b.Html)
        ' The opened row keeps its stored values, so neither Cancel nor New wrote to it.
        Assert.Equal("E6HOT 2 100 10 5 231 -1 -1 0", Expense("ELID = 'a6000000-0000-0000-0000-000000000101'"))
    End Sub

    <Fact>
    Public Sub SubmitTheTickedExpenses()
        Dim b As Browser = List("E6SUB", "Month", #10/1/2026#)
        ' These are the names of the grid's row checkboxes. October holds exactly two rows.
        Dim boxes As String() = Regex.Matches(b.Html, "name=""(gridEL\$ctl\d+\$chkSelected)""").Cast(Of Match)().Select(Function(m) m.Groups(1).Value).ToArray()
        Assert.Equal(2, boxes.Length)
        b.Post(Fields("txtEmpProj", "E6EMP", boxes(0), "on", boxes(1), "on", "__EVENTTARGET", "lnkSubmit"))
        ' Submitting the ticked rows goes to a confirmation page that counts them.
        Assert.EndsWith("TimeExpense/SubmitForm.aspx", b.Url)
        Assert.Contains("2 entries will be submitted.", b.Html)
        ' The confirmation's own Submit button finishes the step and returns to the log.
        b.Post(Fields("cmdSubmit", "Submit"))
        Assert.EndsWith("TimeExpense/EL1.aspx", b.Url)
        ' Both expenses now have an approval status of 1.
        Assert.Equal("1 1", site.Query("SELECT string_agg(ApprovalStatus::text, ' ') FROM ExpenseLog WHERE ELID IN ('a6000000-0000-0000-0000-000000000104', 'a6000000-0000-0000-0000-000000000105')"))
        ' Back on the log: the employee's submitted expenses of all dates.
        Assert.True(Checked(b.Html, "chkSubmitted"))
        ' Sorted before comparing, because the returned list's order is not fixed here.
        Assert.Equal({"104", "105"}, Rows(b.Html).OrderBy(Function(r) r).ToArray())
    End Sub

    <Fact>
    Public Sub CloseGoesBackToTheMenu()
        Dim b As Browser = List("E6CLOSE", "Month", #6/15/2026#)
        b.Post(Fields("txtEmpProj", "E6EMP", "__EVENTTARGET", "lnkClose"))
        Assert.Contains("LogoutNavigator();", b.Html)
        ' Close stores the user's display settings. The stored value begins with the listed
        ' employee.
        Assert.StartsWith("0,E6EMP,3,5,14,", site.Query("SELECT SettingValue FROM WebSettings WHERE EmployeeID = 'E6CLOSE' AND SettingName = 'EL_DisplaySettings'"))
    End Sub

    ' ---- the refusals of a save ----

    <Fact>
    Public Sub OldDatesAreRefusedButToUsersAllowedToAdjustDates()
        Dim b As Browser = Save("E6OLD", "E6P2", "E6MEA", "1", #1/12/2025#)
        ' An entry date more than 365 days back is refused, and nothing is stored.
        Assert.Contains("that is more than 365 days old.", b.Html)
        Assert.Equal("", Expense("ELDate = '2025-01-12'"))
        ' E6ADJ's expense-log security grants right 13, recording beyond the allowed dates.
        Save("E6ADJ", "E6P2", "E6MEA", "1", #1/12/2025#, , "&security=on")
        ' With the right in place the same entry is stored: 1 × 20, no markup or tax, gives 20.
        Assert.Equal("E6MEA 1 20 0 0 20 -1 0 0", Expense("ELDate = '2025-01-12'"))
    End Sub

    <Fact>
    Public Sub UnitsBeyondTheControlUnitsAreRefused()
        ' The project E6CTL carries control units. Two more units would make 6 used against 5
        ' assigned.
        Dim b As Browser = Save("E6CTL", "E6CTL", "E6MEA", "2", #11/6/2026#)
        ' The page registers its refusal under the key of this first alert, so only this one shows.
        Assert.Contains("alert('Assigned Units = 5,   Used = 6,   Left = -1')", b.Html)
        ' The refusal stores nothing.
        Assert.Equal("", Expense("ELDate = '2026-11-06'"))
        ' The refused entry stays on the form, with Save on, to be corrected.
        Assert.Equal("2", InputValue(b.Html, "txtUnits"))
        ' Save stays on, so the entry can be corrected and sent again.
        Assert.Contains("__doPostBack(&#39;lnkSave&#39;", b.Html)
    End Sub

    <Fact>
    Public Sub BillableExpensesBeyondTheContractAmountAreRefused()
        ' One billable meal would exceed the project's contract amount of 100, so it is refused.
        Dim b As Browser = Save("E6LOCK", "E6LOCK", "E6MEA", "1", #11/9/2026#)
        Assert.Contains("The contract amount of 100 for this project has been reached", b.Html)
        ' The refusal stores nothing.
        Assert.Equal("", Expense("ELDate = '2026-11-09'"))
    End Sub
End Class
