Imports System.Text.RegularExpressions

''' <summary>
''' The time cards: the week view TimeExpense/TC2.aspx, the simple time card
''' TimeExpense/SimpleTE.aspx and the submit page, with the overtime/comp-time split and the
''' date and hour refusals of a save. Test data: testdata-timecard.sql (one week per changing test).
''' </summary>
<Collection("site")>
Public Class TimeCardTests
    Private ReadOnly site As SiteFixture

    Public Sub New(ByVal site As SiteFixture)
        Me.site = site
    End Sub

    ''' <summary>Opens a time card page behind the licence check and shows the week of a date for an ID.</summary>
    Private Function ShowWeek(ByVal page As String, ByVal id As String, ByVal day As Date, Optional ByVal viewBy As String = "Employee") As Browser
        ' Each call starts a new browser and so a new session.
        Dim b As Browser = site.NewBrowser()
        b.Get("TestSession.aspx?go=TimeExpense/" & page)
        ' The page restores the user's last view, so the view is chosen first.
        b.Post(Fields("cmbViewBy", viewBy, "__EVENTTARGET", "cmbViewBy"))
        ' Numbers such as day.Month go into Fields as strings through implicit conversion.
        Dim f As Dictionary(Of String, String) = Fields("txtEmpProj", id, "ddMonth", day.Month, "ddDay", day.Day, "ddYear", day.Year)
        ' TC2 refreshes through a link postback. SimpleTE refreshes through an image button, whose
        ' click is posted as its .x and .y coordinates.
        If page = "TC2.aspx" Then f("__EVENTTARGET") = "lnkRefresh" Else f("cmdRefresh.x") = "1" : f("cmdRefresh.y") = "1"
        b.Post(f)
        Return b
    End Function

    ''' <summary>Saves a new entry on the week view (the employee box already holds the employee).</summary>
    Private Function SaveEntry(ByVal b As Browser, ByVal project As String, ByVal activity As String, ByVal day As Date, ByVal hours As String, ByVal ParamArray more As String()) As String
        ' Post only adds hidden inputs, so every visible box of the entry form is given here. The
        ' boxes ending in 2 are the entry form; the others choose the week.
        Dim f As Dictionary(Of String, String) = Fields("txtEmpProj2", project, "txtActivity", activity, "txtTEDescription", "Work", "txtaHours", hours,
                                                        "ddMonth2", day.Month, "ddDay2", day.Day, "ddYear2", day.Year, "__EVENTTARGET", "lnkSave")
        ' The extra pairs add or override fields; for example "chkOT", "on" ticks the overtime
        ' box.
        For i As Integer = 0 To more.Length - 1 Step 2
            f(more(i)) = more(i + 1)
        Next
        Return b.Post(f)
    End Function

    ''' <summary>Clicks the grid slot of a day (1 = the week's first day) in a row of the week view (rows named as ASP.NET does: the header is ctl01).</summary>
    Private Shared Function OpenSlot(ByVal b As Browser, ByVal row As Integer, ByVal slot As Integer) As String
        ' Row 1, slot 3 gives "gridTE$ctl02$ctl02": the header takes ctl01, and slots count from
        ' ctl00.
        Return b.Post(Fields("__EVENTTARGET", "gridTE$ctl" & (row + 1).ToString("00") & "$ctl" & (slot - 1).ToString("00")))
    End Function

    Private Shared Function InputValue(ByVal html As String, ByVal name As String) As String
        ' The tag is found by its name whatever the attribute order. A missing tag or value gives
        ' "".
        Dim tag As String = Regex.Match(html, "<input[^>]*name=""" & Regex.Escape(name) & """[^>]*>").Value
        Return Regex.Match(tag, "value=""([^""]*)""").Groups(1).Value
    End Function

    ''' <summary>The cells of the grid rows whose first cell is the ID, one string per row.</summary>
    Private Shared Function GridRows(ByVal html As String, ByVal id As String) As String()
        ' The lazy match with Singleline stops at the first </tr>, even across lines. The ID is
        ' used in the pattern as it stands, and removing the Open links leaves only the day cells.
        Return Regex.Matches(html, "<tr>\s*<td>" & id & "</td>(.*?)</tr>", RegexOptions.Singleline).Cast(Of Match)().Select(Function(m) Regex.Replace(m.Groups(1).Value, "<a [^>]*>Open</a>", "")).ToArray()
    End Function

    Private Function Entries(ByVal employee As String, ByVal day As String) As String
        ' Each entry reads "hours OT comp billrate costrate". ::float drops trailing zeros (8.00
        ' prints as 8). DESC puts 0 flags before -1, so regular rows come first, and a day with no
        ' entries gives "".
        Return site.Query("SELECT coalesce(string_agg(aHours::float || ' ' || TEOT || ' ' || TEComp || ' ' || TEBillRate::float || ' ' || TECostRate::float, ', ' ORDER BY TEOT DESC, TEComp DESC), '') FROM TimeEntry WHERE EmployeeID = '" & employee & "' AND TEDate = '" & day & "'")
    End Function

    ' ---- week view ----

    <Fact>
    Public Sub WeekViewShowsEmployeeAndProjectWeeks()
        Dim b As Browser = ShowWeek("TC2.aspx", "T5EMP", #6/10/2026#)
        ' Monday and Tuesday of project one on one row; Sunday and Saturday are hidden.
        Dim p1 As String() = GridRows(b.Html, "T5P1")
        Assert.Single(p1)
        ' The one row must hold two day cells with the activity and 8 hours.
        Assert.Equal(2, Regex.Matches(p1(0), "<td>T5DES</td><td>8</td>").Count)
        Assert.Single(GridRows(b.Html, "T5P2"))
        Assert.Contains("<td>(Mon-8)</td>", b.Html)
        ' Removing line feeds lets .* reach the total cell, which is 8 + 8 + 1.
        Assert.Matches("<td>Total</td>.*<td>17.00</td>", b.Html.Replace(vbLf, ""))

        ' In the project view the rows are keyed by employee instead.
        b = ShowWeek("TC2.aspx", "T5P1", #6/10/2026#, "Project")
        Assert.Single(GridRows(b.Html, "T5EMP"))
        Assert.Contains("<td>(Mon-8)</td>", b.Html)
    End Sub

    <Fact>
    Public Sub NextAndPreviousWeek()
        Dim b As Browser = ShowWeek("TC2.aspx", "T5EMP", #6/10/2026#)
        ' Only txtEmpProj is given, because the week box keeps its own state on the server.
        b.Post(Fields("txtEmpProj", "T5EMP", "__EVENTTARGET", "lnkNext"))
        Assert.Contains("No time entries for this week.", b.Html)
        Assert.Empty(GridRows(b.Html, "T5P1"))
        ' The previous week is reached through the image button's coordinate fields.
        b.Post(Fields("txtEmpProj", "T5EMP", "cmdPrevious.x", "1", "cmdPrevious.y", "1"))
        Assert.Single(GridRows(b.Html, "T5P1"))
        Assert.Contains("<td>(Mon-8)</td>", b.Html)
    End Sub

    <Fact>
    Public Sub OpenEntryFromGrid()
        Dim b As Browser = ShowWeek("TC2.aspx", "T5EMP", #6/10/2026#)
        ' Opening a slot fills the entry form with that entry's ID, project, activity, hours and
        ' day.
        OpenSlot(b, 1, 3)
        Assert.Equal("a5000000-0000-0000-0000-000000000002", InputValue(b.Html, "txtTEID"))
        Assert.Equal("T5P1", InputValue(b.Html, "txtEmpProj2"))
        Assert.Equal("T5DES", InputValue(b.Html, "txtActivity"))
        Assert.Equal("8", InputValue(b.Html, "txtaHours"))
        ' Only the ddDay2 select is searched, so the week chooser's ddDay cannot match.
        Assert.Contains("<option selected=""selected"" value=""9"">9</option>", Regex.Match(b.Html, "<select name=""ddDay2"".*?</select>", RegexOptions.Singleline).Value)
    End Sub

    <Fact>
    Public Sub NewEntryMarkedOvertimeIsSavedWithOvertimeRates()
        ' The page opens in new mode, so New is offered again after Cancel.
        Dim b As Browser = ShowWeek("TC2.aspx", "T5EMP", #7/15/2026#)
        b.Post(Fields("txtEmpProj", "T5EMP", "__EVENTTARGET", "lnkCancelAll"))
        b.Post(Fields("txtEmpProj", "T5EMP", "__EVENTTARGET", "lnkNew"))
        ' chkXtra is stored as -1 in TEXtraWork. The overtime rates 150 and 60 are used rather
        ' than the regular ones.
        SaveEntry(b, "T5P2", "T5MTG", #7/15/2026#, "4", "chkOT", "on", "chkXtra", "on")
        Assert.Contains("The time entry has been saved.", b.Html)
        Assert.Equal("4 -1 0 150 60", Entries("T5EMP", "2026-07-15"))
        Assert.Equal("-1", site.Query("SELECT TEXtraWork FROM TimeEntry WHERE EmployeeID = 'T5EMP' AND TEDate = '2026-07-15'"))
        Assert.Single(GridRows(b.Html, "T5P2"))
    End Sub

    <Fact>
    Public Sub UpdateEntry()
        Dim b As Browser = ShowWeek("TC2.aspx", "T5EMP", #8/4/2026#)
        OpenSlot(b, 1, 3)
        ' lnkUpdate needs the whole form again, because Post does not resend visible boxes.
        b.Post(Fields("txtEmpProj", "T5EMP", "txtEmpProj2", "T5P2", "txtActivity", "T5MTG", "txtTEDescription", "Longer meeting", "txtaHours", "6.5",
                      "ddMonth2", "8", "ddDay2", "4", "ddYear2", "2026", "__EVENTTARGET", "lnkUpdate"))
        Assert.Contains("The time entry has been updated.", b.Html)
        ' Both aHours and TEHours take the new 6.5.
        Assert.Equal("6.5 6.5 Longer meeting", site.Query("SELECT aHours::float || ' ' || TEHours::float || ' ' || TEDescription FROM TimeEntry WHERE TEID = 'a5000000-0000-0000-0000-000000000120'"))
    End Sub

    <Fact>
    Public Sub DeleteEntry()
        Dim b As Browser = ShowWeek("TC2.aspx", "T5EMP", #8/12/2026#)
        OpenSlot(b, 1, 4)
        b.Post(Fields("txtEmpProj", "T5EMP", "__EVENTTARGET", "lnkDelete"))
        ' After the delete the row is gone and the week shows no entries, so the entry was the
        ' week's only one.
        Assert.Equal("0", site.Query("SELECT COUNT(*) FROM TimeEntry WHERE TEID = 'a5000000-0000-0000-0000-000000000121'"))
        Assert.Contains("No time entries for this week.", b.Html)
    End Sub

    <Fact>
    Public Sub CancelClearsTheOpenedEntry()
        Dim b As Browser = ShowWeek("TC2.aspx", "T5EMP", #6/10/2026#)
        OpenSlot(b, 1, 2)
        Assert.Equal("T5DES", InputValue(b.Html, "txtActivity"))
        b.Post(Fields("txtEmpProj", "T5EMP", "__EVENTTARGET", "lnkCancelAll"))
        Assert.Equal("", InputValue(b.Html, "txtActivity"))
        Assert.Equal("", InputValue(b.Html, "txtEmpProj2"))
        ' Cancel only clears the form; the opened entry still holds 8 hours.
        Assert.Equal("8", site.Query("SELECT aHours::float FROM TimeEntry WHERE TEID = 'a5000000-0000-0000-0000-000000000001'"))
    End Sub

    <Fact>
    Public Sub SubmitAllOfAVendorWeek()
        Dim b As Browser = ShowWeek("TC2.aspx", "T5VEN", #6/10/2026#, "Vendor")
        ' Wednesday and Thursday of the vendor's project on one row.
        Assert.Single(GridRows(b.Html, "T5P2"))
        ' Submit leads to SubmitForm, which counts the week's entries, and confirming sets each
        ' entry's ApprovalStatus to 1.
        b.Post(Fields("txtEmpProj", "T5VEN", "__EVENTTARGET", "lnkSubmit"))
        Assert.EndsWith("TimeExpense/SubmitForm.aspx", b.Url)
        Assert.Contains("2 entries will be submitted.", b.Html)
        b.Post(Fields("cmdSubmit", "Submit"))
        Assert.EndsWith("TimeExpense/TC2.aspx", b.Url)
        Assert.Equal("1 1", site.Query("SELECT string_agg(ApprovalStatus::text, ' ') FROM TimeEntry WHERE EmployeeID = 'T5VEN'"))
    End Sub

    <Fact>
    Public Sub CloseGoesBackToTheMenu()
        Dim b As Browser = ShowWeek("TC2.aspx", "T5EMP", #6/10/2026#)
        b.Post(Fields("txtEmpProj", "T5EMP", "__EVENTTARGET", "lnkClose"))
        Assert.Contains("LogoutNavigator();", b.Html)
        ' Closing stores the view settings under the signed-in user, starting with the view code
        ' and the shown ID.
        Assert.StartsWith("0,T5EMP,", site.Query("SELECT SettingValue FROM WebSettings WHERE EmployeeID = 'ADMIN' AND SettingName = 'TCWV_DisplaySettings'"))
    End Sub

    ' ---- overtime and comp time (CalculateCompTimeOverTime through a save) ----

    <Fact>
    Public Sub HoursOverTheStandardDaySplitIntoOvertime()
        Dim b As Browser = ShowWeek("TC2.aspx", "T5EMP", #6/25/2026#)
        ' With an 8-hour standard day, 10 new hours split into 8 regular and 2 overtime.
        SaveEntry(b, "T5P1", "T5DES", #6/25/2026#, "10")
        Assert.Contains("8 regular hours and 2 overtime hours", b.Html)
        ' Regular hours at the fee schedule's rate for the employee and activity; overtime at the employee's overtime rates.
        Assert.Equal("8 0 0 120 40, 2 -1 0 150 60", Entries("T5EMP", "2026-06-25"))
    End Sub

    <Fact>
    Public Sub HoursOnADayAlreadyOverAreAllOvertime()
        Dim b As Browser = ShowWeek("TC2.aspx", "T5EMP", #6/29/2026#)
        SaveEntry(b, "T5P1", "T5DES", #6/29/2026#, "1")
        ' The day already holds 9 hours, so the single new hour is all overtime.
        Assert.Equal("9 0 0 0 0, 1 -1 0 150 60", Entries("T5EMP", "2026-06-29"))
    End Sub

    <Fact>
    Public Sub HoursOverTheStandardWeekAreOvertime()
        Dim b As Browser = ShowWeek("TC2.aspx", "T5EMP", #7/11/2026#)
        SaveEntry(b, "T5P1", "T5DES", #7/11/2026#, "3")
        ' The week's earlier hours already fill the standard week, so all 3 hours are overtime.
        Assert.Equal("3 -1 0 150 60", Entries("T5EMP", "2026-07-11"))
    End Sub

    <Fact>
    Public Sub HoursOverTheCompThresholdAreCompTime()
        Dim b As Browser = ShowWeek("TC2.aspx", "T5CMP", #6/12/2026#)
        ' 6 hours split into 4 regular and 2 comp. Comp-time rows keep the regular rates of 75 and
        ' 35.
        SaveEntry(b, "T5P2", "T5MTG", #6/12/2026#, "6")
        Assert.Contains("4 regular hours and 2 comp time hours", b.Html)
        Assert.Equal("4 0 0 75 35, 2 0 -1 75 35", Entries("T5CMP", "2026-06-12"))
    End Sub

    <Fact>
    Public Sub HoursInAPeriodAlreadyOverTheCompThresholdAreAllCompTime()
        Dim b As Browser = ShowWeek("TC2.aspx", "T5CMP", #6/19/2026#)
        SaveEntry(b, "T5P2", "T5MTG", #6/19/2026#, "2")
        ' The period is already over the threshold, so both hours are comp time.
        Assert.Equal("2 0 -1 75 35", Entries("T5CMP", "2026-06-19"))
    End Sub

    ''' <summary>A yearly comp-time period, under a culture whose calendar is not the Gregorian one (a culture the manager may set).</summary>
    <Fact>
    Public Sub YearlyCompTimePeriodIsTheYearOfTheEntry()
        ' The connection type is looked up in the site assembly by name, and the calls go through
        ' late binding on Object.
        Dim cn As Object = Activator.CreateInstance(GetType(GALNOREX.mdlGProc).Assembly.GetType("System.Data.OleDb.OleDbConnection"),
            "Provider=SQLOLEDB;Data Source=localhost;Initial Catalog=" & SiteFixture.Database & ";User ID=VelroVioSQL;Password=YOUR_DB_PASSWORD")
        cn.Open()
        Dim culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        ' th-TH's default calendar is the Thai Buddhist one, whose years run 543 ahead. Finally
        ' restores the thread's culture for later tests.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("th-TH")
        Try
            Dim emp As New DataTable
            ' Object columns keep the integers, the Boolean and the enum value exactly as they are
            ' added.
            For Each column As String In {"EmployeeID", "StandardDayHours", "StandardHours", "CompTimeHours", "AutoOTCheck", "CompTimeFreq"}
                emp.Columns.Add(column, GetType(Object))
            Next
            emp.Rows.Add("T5CMP", 0, 0, 40, False, GALNOREX.BQENUMS.DORVEDOR_CompTimeFrequency.Yearly)
            ' The standard day and week are 0 and the threshold is 40, so only the comp-time check
            ' can mark these 2 hours.
            Dim calc As New GALNOREX.GALNOREX_TimeEntry.CalculateCompTimeOverTime(cn, GALNOREX.BQENUMS.DORVEDOR_DataBaseType.SQL) With {.EmployeeDataTable = emp, .TimeEntryDate = #7/1/2026#, .aHours = 2}
            calc.CalculateOverTimeCompTime()
            ' T5CMP's 80 hours of June 2026 are over the year's 40, so the 2 hours are all comp time.
            Assert.True(calc.IsCompTimeEntry)
            Assert.Equal(2.0, calc.ExtraHours)
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = culture
            cn.Close()
        End Try
    End Sub

    <Fact>
    Public Sub CalendarPicksADateOfTheCurrentYears()
        Dim b As Browser = ShowWeek("TC2.aspx", "T5EMP", #6/10/2026#)
        ' The calendar shows the week's month; a day is picked by its number of days from 1/1/2000.
        b.Post(Fields("txtEmpProj", "T5EMP", "__EVENTTARGET", "Calendar1", "__EVENTARGUMENT", CStr((#6/24/2026# - #1/1/2000#).Days)))
        Assert.Contains("<option selected=""selected"" value=""24"">", Regex.Match(b.Html, "<select name=""ddDay"".*?</select>", RegexOptions.Singleline).Value)
    End Sub

    ' ---- refusals of a save ----

    <Fact>
    Public Sub DatesOutsideTheAllowedRangeAreRefused()
        Dim b As Browser = site.NewBrowser()
        ' T5LIM signs in with security on, so its own date limits are loaded by the login methods.
        b.Get("TestSession.aspx?user=T5LIM&security=on&go=TimeExpense/TC2.aspx")
        b.Post(Fields("txtEmpProj", "T5LIM", "__EVENTTARGET", "lnkRefresh"))
        ' 8 days back and 8 days ahead are refused while 7 ahead is saved, so the limit includes
        ' the 7th day. A count of 1 shows that only that last save was written.
        SaveEntry(b, "T5P1", "T5DES", Today.AddDays(-8), "1")
        Assert.Contains("that is more than 7 days old.", b.Html)
        SaveEntry(b, "T5P1", "T5DES", Today.AddDays(8), "1")
        Assert.Contains("that is more than 7 days in advance.", b.Html)
        SaveEntry(b, "T5P1", "T5DES", Today.AddDays(7), "1")
        Assert.Equal("1", site.Query("SELECT COUNT(*) FROM TimeEntry WHERE EmployeeID = 'T5LIM'"))
    End Sub

    <Fact>
    Public Sub OnABudgetsProjectOnlyTheBudgetsEmployeeGroupRecordsTime()
        ' T5P3 belongs to a budget whose employee group leaves out T5EMP, so nothing is written.
        Dim b As Browser = ShowWeek("TC2.aspx", "T5EMP", #11/11/2026#)
        SaveEntry(b, "T5P3", "T5DES", #11/11/2026#, "1")
        Assert.Contains("You are not allowed to record time against this", b.Html)
        Assert.Equal("", Entries("T5EMP", "2026-11-11"))
    End Sub

    <Fact>
    Public Sub NegativeHoursAreRefused()
        Dim b As Browser = ShowWeek("TC2.aspx", "T5EMP", #9/23/2026#)
        ' The refusal is checked only through the database: the day stays empty.
        SaveEntry(b, "T5P1", "T5DES", #9/23/2026#, "-2")
        Assert.Equal("", Entries("T5EMP", "2026-09-23"))
    End Sub

    ' ---- simple time card ----

    <Fact>
    Public Sub SimpleTimeCardShowsAWeek()
        Dim b As Browser = ShowWeek("SimpleTE.aspx", "T5EMP", #6/10/2026#)
        ' ctl02 is the first data row, and H1, H2 are the week's first days.
        Assert.Equal("T5P1", InputValue(b.Html, "gridTESimple$ctl02$txtProjectID"))
        Assert.Equal("8", InputValue(b.Html, "gridTESimple$ctl02$H1"))
        Assert.Equal("8", InputValue(b.Html, "gridTESimple$ctl02$H2"))
        Assert.Equal("T5P2", InputValue(b.Html, "gridTESimple$ctl03$txtProjectID"))
        Assert.Equal("1", InputValue(b.Html, "gridTESimple$ctl03$H1"))
        Assert.Contains("17.00", b.Html)
    End Sub

    <Fact>
    Public Sub SimpleTimeCardAddsARow()
        Dim b As Browser = ShowWeek("SimpleTE.aspx", "T5EMP", #6/10/2026#)
        ' Rows are counted by their project boxes.
        Dim rows As Integer = Regex.Matches(b.Html, "\$txtProjectID""").Count
        ' The hours typed in H3 are posted together with lnkNew, so they must come back in the new
        ' rendering.
        b.Post(Fields("txtEmpProj", "T5EMP", "gridTESimple$ctl02$H3", "2", "__EVENTTARGET", "lnkNew"))
        Assert.Equal(rows + 1, Regex.Matches(b.Html, "\$txtProjectID""").Count)
        ' Hours typed and not yet saved stay in their row.
        Assert.Equal("2", InputValue(b.Html, "gridTESimple$ctl02$H3"))
    End Sub

    <Fact>
    Public Sub SimpleTimeCardSavesInsertsUpdatesAndDeletes()
        Dim b As Browser = ShowWeek("SimpleTE.aspx", "T5EMP", #9/9/2026#)
        ' H1 and H2 are the first two days of the week, and the first save inserts one entry on
        ' each.
        b.Post(Fields("txtEmpProj", "T5EMP", "gridTESimple$ctl02$txtProjectID", "T5P1", "gridTESimple$ctl02$txtActivityID", "T5DES",
                      "gridTESimple$ctl02$H1", "3", "gridTESimple$ctl02$H2", "4", "__EVENTTARGET", "lnkSave"))
        Assert.Equal("3 0 0 120 40", Entries("T5EMP", "2026-09-07"))
        Assert.Equal("4 0 0 120 40", Entries("T5EMP", "2026-09-08"))
        ' The second save changes H1 to 5, which updates that entry, and empties H2, which deletes
        ' the entry on that day.
        b.Post(Fields("txtEmpProj", "T5EMP", "gridTESimple$ctl02$txtProjectID", "T5P1", "gridTESimple$ctl02$txtActivityID", "T5DES",
                      "gridTESimple$ctl02$txtTEDescription", "Design", "gridTESimple$ctl02$H1", "5", "gridTESimple$ctl02$H2", "", "__EVENTTARGET", "lnkSave"))
        Assert.Equal("5 0 0 120 40", Entries("T5EMP", "2026-09-07"))
        Assert.Equal("", Entries("T5EMP", "2026-09-08"))
        Assert.Equal("5", InputValue(b.Html, "gridTESimple$ctl02$H1"))
    End Sub

    <Fact>
    Public Sub SimpleTimeCardPicksTheEmployee()
        Dim b As Browser = site.NewBrowser()
        b.Get("TestSession.aspx?go=TimeExpense/SimpleTE.aspx")
        ' The employee box is its own postback target, as a change of its text posts back.
        b.Post(Fields("txtEmpProj", "T5CMP", "__EVENTTARGET", "txtEmpProj"))
        Assert.Equal("T5CMP", InputValue(b.Html, "txtEmpProj"))
        ' The simple card keeps its settings under TCST_DisplaySettings, while the week view uses
        ' TCWV_DisplaySettings.
        Assert.Matches("^0,T5CMP,", site.Query("SELECT SettingValue FROM WebSettings WHERE EmployeeID = 'ADMIN' AND SettingName = 'TCST_DisplaySettings'"))
    End Sub

    <Fact>
    Public Sub SimpleTimeCardSubmitsTheWeek()
        Dim b As Browser = ShowWeek("SimpleTE.aspx", "T5EMP", #10/5/2026#)
        b.Post(Fields("txtEmpProj", "T5EMP", "__EVENTTARGET", "lnkSubmit"))
        Assert.EndsWith("TimeExpense/SubmitForm.aspx", b.Url)
        Assert.Contains("1 entries will be submitted.", b.Html)
        b.Post(Fields("cmdSubmit", "Submit"))
        Assert.EndsWith("TimeExpense/SimpleTE.aspx", b.Url)
        ' After submitting, the page returns to SimpleTE, and the week's single entry has
        ' ApprovalStatus 1.
        Assert.Equal("1", site.Query("SELECT ApprovalStatus FROM TimeEntry WHERE TEID = 'a5000000-0000-0000-0000-000000000122'"))
    End Sub

    <Fact>
    Public Sub SimpleTimeCardCloses()
        Dim b As Browser = ShowWeek("SimpleTE.aspx", "T5EMP", #6/10/2026#)
        b.Post(Fields("txtEmpProj", "T5EMP", "__EVENTTARGET", "lnkClose"))
        Assert.Contains("LogoutNavigator();", b.Html)
    End Sub
End Class
