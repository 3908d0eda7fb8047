Imports System.Net
Imports System.Text.RegularExpressions

''' <summary>The budget page behind the licence check.</summary>
<Collection("site")>
Public Class BudgetTests
    ''' <summary>
    ''' The fixture is shared by every class in the "site" collection. Each test opens its own
    ''' browser from it, so page state does not pass between tests.
    ''' </summary>
    Private ReadOnly site As SiteFixture

    Public Sub New(ByVal site As SiteFixture)
        Me.site = site
    End Sub

    ''' <summary>Opens the page on a budget.</summary>
    Private Function Open(ByVal budget As String) As Browser
        ' Every page is entered through TestSession.aspx, which is given the budget page as its go
        ' parameter.
        Dim b As Browser = site.NewBrowser()
        b.Get("TestSession.aspx?go=Budget/Budget.aspx")
        ' Sends the budget dropdown as its own event target, as an auto post-back on changing the
        ' choice would. The returned browser therefore holds the chosen budget's page.
        Send(b, "ddBudgetId", "ddBudgetId", budget)
        Return b
    End Function

    ''' <summary>Posts the form as a browser does: its boxes, ticks and choices, then the given fields (Nothing leaves one out).</summary>
    Friend Shared Function Send(ByVal b As Browser, ByVal target As String, ParamArray ByVal fields() As String) As String
        ' Values gathered from the page go in first, and the given fields go in last, so a given
        ' field overrides what the page shows. Fields come in name/value pairs; an odd count makes
        ' fields(i + 1) run past the end of the array.
        Dim form As New Dictionary(Of String, String)
        ' Only text boxes and checkboxes are gathered. The lookahead skips a tag that has
        ' "disabled" after its type, since a browser does not post a disabled box.
        For Each m As Match In Regex.Matches(b.Html, "<input [^>]*type=""(text|checkbox)""(?![^>]*disabled)[^>]*>")
            Dim name As String = Regex.Match(m.Value, " name=""([^""]*)""").Groups(1).Value
            If m.Groups(1).Value = "text" Then
                ' A text box with no value attribute gives an empty match, so it posts "".
                ' Entities such as &amp; are decoded back to the typed text.
                form(name) = WebUtility.HtmlDecode(Regex.Match(m.Value, " value=""([^""]*)""").Groups(1).Value)
            ElseIf m.Value.Contains("checked") Then
                ' A checkbox is posted as "on" only when it is ticked. An unticked one stays out
                ' of the form, which is how the server tells the two apart.
                form(name) = "on"
            End If
        Next
        ' Singleline lets .*? span the options' line breaks. The lazy match stops each select at
        ' its own closing tag.
        For Each m As Match In Regex.Matches(b.Html, "<select name=""([^""]+)""[^>]*>(.*?)</select>", RegexOptions.Singleline)
            ' Only an option written as selected="selected" before its value counts. A select with
            ' no marked option is left out of the form altogether.
            Dim sel As Match = Regex.Match(m.Groups(2).Value, "<option selected=""selected"" value=""([^""]*)""")
            If sel.Success Then form(m.Groups(1).Value) = WebUtility.HtmlDecode(sel.Groups(1).Value)
        Next
        ' The page reads __EVENTTARGET to learn which control raised the post-back. An empty
        ' target leaves a posted button, such as a grid's Select, to do that.
        form("__EVENTTARGET") = target
        For i As Integer = 0 To fields.Length - 1 Step 2
            If fields(i + 1) Is Nothing Then form.Remove(fields(i)) Else form(fields(i)) = fields(i + 1)
        Next
        Return b.Post(form)
    End Function

    Friend Shared Function Box(ByVal html As String, ByVal id As String) As String
        ' The closing quote after id keeps "txtEmp" from matching "txtEmpProj". The id goes into
        ' the pattern unescaped, so it must hold no regex characters. A missing box or value gives
        ' "".
        Dim tag As String = Regex.Match(html, "<input [^>]*name=""" & id & """[^>]*>").Value
        Return WebUtility.HtmlDecode(Regex.Match(tag, " value=""([^""]*)""").Groups(1).Value)
    End Function

    Private Shared Function SelectButton(ByVal html As String, ByVal grid As String) As String
        ' The \$ matches the literal dollar sign in the grid's control names. The first Select
        ' button on the page wins, and "" comes back when there is none.
        Return Regex.Match(html, "name=""(" & grid & "\$[^""]+)"" value=""Select""").Groups(1).Value
    End Function

    <Fact>
    Public Sub OpenBudgetShowsServiceAndExpenseLinesWithAmounts()
        Dim b As Browser = Open("B9-A")
        ' The service row reads 10 hours at 120, which gives 1200.00.
        Assert.Contains("<td>B9EMP</td><td>&nbsp;</td><td>B9DES</td><td>&nbsp;</td><td>Design</td><td>10</td><td>120</td><td>1200.00</td>", b.Html)
        Assert.Equal("ADMIN", Box(b.Html, "txtCreatedby"))
        Assert.DoesNotContain("B9-EST", b.Html)
        ' 100 units × 0.50 with 10% markup and 5% tax.
        Assert.Contains("<td>Mileage</td><td>100</td><td>0.5</td><td>10</td><td>5</td><td>0</td><td>0</td><td>0</td><td>57.75</td>", Send(b, "", "btnExpense", "Expenses"))
    End Sub

    <Fact>
    Public Sub EmployeeThenActivityFillsTheActivitysRateAndHours()
        Dim b As Browser = Open("B9-A")
        ' The employee alone fills the employee's own rate, 80.
        Send(b, "txtEmp", "txtEmp", "B9EMP")
        Assert.Equal("80", Box(b.Html, "txtRate"))
        ' The activity then replaces the rate and fills its description and hours.
        Send(b, "txtact", "txtact", "B9DES")
        Assert.Equal({"Design", "2", "100"}, {Box(b.Html, "txtDesc"), Box(b.Html, "txtHrs"), Box(b.Html, "txtRate")})
    End Sub

    <Fact>
    Public Sub FeeScheduleRowOfTheEmployeeSetsRateAndHoursElseTheEmployeeRate()
        Dim b As Browser = Open("B9-A")
        ' Schedule, employee and activity go in one post. The schedule's row for this employee and
        ' activity gives 120 and 3.
        Send(b, "ddSFS", "ddSFS", "B9SFS", "txtEmp", "B9EMP", "txtact", "B9DES")
        Assert.Equal({"120", "3"}, {Box(b.Html, "txtRate"), Box(b.Html, "txtHrs")})
        ' The activity is blanked with the new employee and entered again afterwards, so the
        ' lookup runs for B9EMP2. B9EMP2 has no schedule row, so the rate falls back to 60 and the
        ' hours to 0.
        Send(b, "txtEmp", "txtEmp", "B9EMP2", "txtact", "")
        Send(b, "txtact", "txtact", "B9DES")
        Assert.Equal({"60", "0"}, {Box(b.Html, "txtRate"), Box(b.Html, "txtHrs")})
    End Sub

    <Fact>
    Public Sub EmployeeGroupAndActivityGroupTakeTheGroupRowOfTheFeeSchedule()
        Dim b As Browser = Open("B9-A")
        ' No employee or activity is given, so the group row supplies the description, the rate 90
        ' and the hours 0.
        Send(b, "ddAGID", "ddSFS", "B9SFS", "ddEmpGroupId", "B9EG", "ddAGID", "B9AG")
        Assert.Equal({"Design work", "90", "0"}, {Box(b.Html, "txtDesc"), Box(b.Html, "txtRate"), Box(b.Html, "txtHrs")})
    End Sub

    <Fact>
    Public Sub ExpenseFeeScheduleRowsOfTheEmployeeAndOfTheGroupsSetCostMarkupAndTax()
        Dim b As Browser = Open("B9-A")
        ' Switches the entry form to expense lines. txtExp and txtCost exist only from then on.
        Send(b, "lnkAddNewExp")
        Send(b, "txtExp", "ddEFS", "B9EFS", "txtEmp", "B9EMP", "txtExp", "B9MIL")
        Assert.Equal({"Mileage", "0.6", "15", "8", "1"}, {Box(b.Html, "txtDesc"), Box(b.Html, "txtCost"), Box(b.Html, "txtMU"), Box(b.Html, "txtTax1"), Box(b.Html, "txtUnit")})
        ' Employee and expense are blanked, so only the group rows of the schedule can match.
        Send(b, "ddXGID", "txtEmp", "", "txtExp", "", "ddEmpGroupId", "B9EG", "ddXGID", "B9XG")
        Assert.Equal({"Travel", "1", "5", "0"}, {Box(b.Html, "txtDesc"), Box(b.Html, "txtCost"), Box(b.Html, "txtMU"), Box(b.Html, "txtTax1")})
    End Sub

    <Fact>
    Public Sub NewActivityAndExpenseLinesAreSaved()
        Dim b As Browser = Open("B9-NEW")
        Send(b, "txtact", "txtEmp", "B9EMP", "txtact", "B9DES")
        ' Saving 5 hours at 100 shows 500.00 in the grid.
        Assert.Contains("<td>5</td><td>100</td><td>500.00</td>", Send(b, "lnkSave", "txtHrs", "5"))
        ' The row is read back from the database, so this checks what was stored and not just what
        ' the grid shows.
        Assert.Equal("B9EMP|B9DES|Design|5|100", site.Query("SELECT EmployeeID || '|' || ActivityID || '|' || BADescription || '|' || BAHours || '|' || BARate FROM BudgetActivity WHERE BudgetID = 'B9-NEW'"))
        Send(b, "lnkAddNewExp")
        Send(b, "txtExp", "txtExp", "B9PRT")
        ' Printing costs 20 a unit, so 3 units show as 60.00.
        Assert.Contains("<td>60.00</td>", Send(b, "lnkSave", "txtUnit", "3"))
        Assert.Equal("B9PRT|Printing|3|20", site.Query("SELECT ExpID || '|' || BEDescription || '|' || BEUnits || '|' || BECost FROM BudgetExpense WHERE BudgetID = 'B9-NEW'"))
    End Sub

    <Fact>
    Public Sub SelectedLineIsUpdated()
        Dim b As Browser = Open("B9-UPD")
        ' Posts the first service row's Select button under its own name with the value "Select".
        Send(b, "", SelectButton(b.Html, "gridService"), "Select")
        Assert.Equal("4", Box(b.Html, "txtHrs"))
        Assert.Contains("<td>6</td><td>100</td><td>600.00</td>", Send(b, "lnkUpdate", "txtHrs", "6"))
        ' A count of 1 shows that the edit changed the row in place and added no second one.
        Assert.Equal("1|6", site.Query("SELECT COUNT(*) || '|' || MAX(BAHours) FROM BudgetActivity WHERE BudgetID = 'B9-UPD'"))
    End Sub

    <Fact>
    Public Sub SelectedLineIsDeleted()
        Dim b As Browser = Open("B9-LINE")
        Send(b, "", SelectButton(b.Html, "gridService"), "Select")
        Send(b, "lnkDelete")
        ' The counts 0|1 show that only the service line went and the expense line of the same
        ' budget stayed.
        Assert.Equal("0|1", site.Query("SELECT (SELECT COUNT(*) FROM BudgetActivity WHERE BudgetID = 'B9-LINE') || '|' || (SELECT COUNT(*) FROM BudgetExpense WHERE BudgetID = 'B9-LINE')"))
        Assert.DoesNotContain("9a000000-0000-0000-0000-000000000004", b.Html)
    End Sub

    <Fact>
    Public Sub BudgetIsDeletedWithItsLines()
        Dim b As Browser = Open("B9-DEL")
        Send(b, "lnkDeleteBudget")
        ' The three counts add to 0 only when the budget and both kinds of line are gone.
        Assert.Equal("0", site.Query("SELECT (SELECT COUNT(*) FROM Budget WHERE BudgetID = 'B9-DEL') + (SELECT COUNT(*) FROM BudgetActivity WHERE BudgetID = 'B9-DEL') + (SELECT COUNT(*) FROM BudgetExpense WHERE BudgetID = 'B9-DEL')"))
        ' The budget is no longer an option in the dropdown.
        Assert.DoesNotContain("value=""B9-DEL""", b.Html)
    End Sub

    <Fact>
    Public Sub CancelLeavesTheSelectedLineForANewOne()
        Dim b As Browser = Open("B9-A")
        Send(b, "", SelectButton(b.Html, "gridService"), "Select")
        Assert.Equal("B9EMP", Box(b.Html, "txtEmp"))
        Send(b, "lnkCancel")
        ' Cancel empties the employee box that Select had filled.
        Assert.Equal("", Box(b.Html, "txtEmp"))
        ' ASP.NET renders a disabled link with the aspNetDisabled class and no href. Update is off
        ' while Save is live again.
        Assert.Contains("<a id=""lnkUpdate"" class=""aspNetDisabled"">", b.Html)
        Assert.Contains("href=""javascript:__doPostBack(&#39;lnkSave&#39;", b.Html)
    End Sub

    <Fact>
    Public Sub PrintOpensTheBudgetDetailsReport()
        Dim b As Browser = Open("B9-A")
        ' Print answers with a script that opens the report viewer in a new window.
        Assert.Contains("window.open('/Reports/Report_View.aspx'", Send(b, "lnkPrint"))
    End Sub

    <Fact>
    Public Sub CloseGoesBackToTheMainMenu()
        Dim b As Browser = Open("B9-A")
        ' Close answers with a script call instead of a redirect.
        Assert.Contains("LogoutNavigator();", Send(b, "lnkClose"))
    End Sub
End Class
