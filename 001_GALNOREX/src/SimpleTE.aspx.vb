Imports System.Web
Imports System.Globalization
Imports System.web.ui
Imports System.web.UI.WebControls
Imports System.web.ui.HtmlControls
Imports System.Data.OleDb
Imports System.Configuration
Imports System.Web.SessionState

''' <summary>
''' One-week simple time card page. The user picks an employee or vendor and a date, and the grid
''' shows one row for each combination of project, activity and description, with seven day columns
''' of hours. Saving compares the grid text against the table that was last bound (dtNew) and turns
''' each changed cell into an insert, update or delete through the time entry object. Permissions,
''' settings and the lookup lists used by the browser-side pickers live in session state and are
''' loaded on the first request.
''' </summary>
Public Class TimeExpense_SimpleTE
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Columns 0 to 2 hold project, activity and description. Columns 3 to 9 hold the seven days,
    ''' starting at the configured first day of the week, and column 10 holds the row total.
    ''' fp_Refresh writes headers and footers by these fixed indexes, so reordering the columns in
    ''' markup shifts every day.
    ''' </summary>
    Protected WithEvents gridTESimple As Global.System.Web.UI.WebControls.GridView
    Protected WithEvents cmdDummy As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents cmdPrevious As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents cmdNext As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents lnkPreviousDay As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkNextDay As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkToday As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkNext As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkPrevious As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents LnkEmpProjFilters As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lstcmbEmp1 As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lblViewBy As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblEmpProj As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblPeriod As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblPeriodIncl As Global.System.Web.UI.WebControls.Label
    Protected WithEvents cmdRefresh As Global.System.Web.UI.WebControls.ImageButton
    ''' <summary>
    ''' Index 0 means employees and index 1 means vendors. The selected index is the first field of
    ''' the saved display settings string and is passed as ReqObj to the picker pages.
    ''' </summary>
    Protected WithEvents cmbViewBy As Global.System.Web.UI.WebControls.DropDownList
    ''' <summary>
    ''' Holds the employee or vendor ID whose week is shown and saved. An empty value makes
    ''' fp_Refresh hide the grid instead of querying.
    ''' </summary>
    Protected WithEvents txtEmpProj As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents cmbPeriod As Global.System.Web.UI.WebControls.DropDownList
    ''' <summary>
    ''' The month, day and year dropdowns together hold the selected date. Their values are joined
    ''' into a date string in day-first or month-first order, depending on the current culture's
    ''' short date pattern.
    ''' </summary>
    Protected WithEvents ddMonth As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddDay As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddYear As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents lnkRefresh As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents pnlSelection As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents txtMsg As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lnkClose As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents cmdClose As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents chkSubmitted As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents lnkSubmit As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents cmdSubmit As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents lnkHelp As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkPrint As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents cmdPrint As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents lnkNew As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents cmdNew As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents lnkSave As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents cmdSave As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents chkFilters As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents pnlTB As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents lstActivity As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lstProject As Global.System.Web.UI.WebControls.LinkButton
    ''' <summary>
    ''' Starts hidden through its style in fp_ControlAttributes. It is made visible while the user
    ''' changes months and hidden again once a date is picked.
    ''' </summary>
    Protected WithEvents Calendar1 As Global.System.Web.UI.WebControls.Calendar
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    ''' <summary>
    ''' Working table bound to the grid. For each day index n from 0 to 6 it keeps the hours Hn plus
    ''' that entry's ID, billing flag, bill status and posted flag, so fp_Save can tell which cells
    ''' already exist in the database. On the first request this table object is put into ViewState
    ''' under CurrentTable, and each postback restores it from there.
    ''' </summary>
    Dim dtNew As New Data.DataTable
    ''' <summary>
    ''' Built anew on every Page_Load for the connection's provider. Its filter properties are set
    ''' just before each GetDataTable call, and the returned lists are kept in session under the
    ''' TcST...AJAX keys.
    ''' </summary>
    Private obj_GetDataTable As GALNOREX.AJAXEngine.GetDataTables
    'the time entry primary key of all recorded time entries for a page load.
    Private fs_InsertedGUIDArray As String = ""
    ''' <summary>
    ''' Runs before every click handler, so the session and permission checks below end the response
    ''' before any handler can act. The first request initializes settings, security, lookup lists
    ''' and the sheet. A postback only restores the table and reacts to postbacks raised from the
    ''' grid's project boxes.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' A session whose stored ID differs from the current session ID is treated as expired.
        ' Response.End stops all later processing of the request.
        If Session("ID") <> Session.SessionID Then
            MaintainScrollPositionOnPostBack = False
            Response.Write("<center><font face=Arial><b>Session has been expired<br>Please login again.")
            Response.End()
        End If
        If Session("MainSecurity_TC") = False Then
            Response.Write("<center><font face=Arial><b>You don't have VelroVio Permissions to access this page.<br>Please contact your System Administrator.<br>Thank You!")
            Response.End()
        End If

        ' The Jet provider selects the Access database type for the lookup object; any other
        ' provider value selects SQL. saveTimeEntry, updateTimeEntry and fp_Delete repeat the same
        ' choice.
        If Session("gs_DataProvider").ToString.ToUpper = "JET" Then
            obj_GetDataTable = New GALNOREX.AJAXEngine.GetDataTables(Session("cnGlobal"), GALNOREX.BQENUMS.DORVEDOR_DataBaseType.MSAccess)
        Else
            obj_GetDataTable = New GALNOREX.AJAXEngine.GetDataTables(Session("cnGlobal"), GALNOREX.BQENUMS.DORVEDOR_DataBaseType.SQL)
        End If
        Session("IS_FRMST_LOADED") = True
        ' ViewBy is reset to the employee label on every request. cmbViewBy_SelectedIndexChanged
        ' runs later in the same request and can replace it with the vendor label.
        Session("ViewBy") = Session("gs_Employee_CusLabels_0")

        If Not Page.IsPostBack Then

            ' The autofill flag defaults to "1", which CBool reads as True. The row count defaults
            ' to "10" and is placed directly into the TOP clause of the autofill query in
            ' fp_Refresh.
            Session("AUTOFILL_SIMPLE_TC") = CBool(GALNOREX.mdlGProc.gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "AUTOFILL_SIMPLE_TC", "1", False, ""))
            Session("AUTOFILL_SIMPLE_ROWCOUNT") = GALNOREX.mdlGProc.gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "AUTOFILL_SIMPLE_ROWCOUNT", "10", False, "")
            ' The four cached lookup lists are cleared before they are rebuilt further down, so
            ' lists from an earlier visit are not kept.
            Session("TcSTEmployeeTableAJAX") = Nothing
            Session("TcSTEmpVenTableAJAX") = Nothing
            Session("TcSTProjectTableAJAX") = Nothing
            Session("TcSTActivityTableAJAX") = Nothing

            ' The columns must exist before the table is stored. The same object goes into
            ' ViewState, so the five blank rows added next, and any later refill, are part of what
            ' is saved.
            DefineDataTable()
            ViewState.Add("CurrentTable", dtNew)

            Dim i As Integer

            For i = 0 To 4
                Dim newDR As DataRow = dtNew.NewRow
                dtNew.Rows.Add(newDR)
            Next

            gridTESimple.DataSource = dtNew
            gridTESimple.DataBind()

            Session("ReturnURL") = "TimeExpense\SimpleTE.aspx"

            ' Items 0 and 1 take the custom employee and vendor labels from the session.
            cmbViewBy.Items(0).Text = Session("gs_Employee_CusLabels_0")
            cmbViewBy.Items(1).Text = Session("VNDRCustonLabel")

            'get time card user security
            fp_GetTimeCardUserSecurity(Session("gs_UserID"))
            ' fp_GetTimeCardUserSecurity, called just above, sets the permission flags the
            ' employee filter reads below. fp_GetOtherSettings sets MaximumRecords, UseProjectCtrl
            ' and FirstDayOfWeek, which the lookups and fp_Refresh use, so both calls must come
            ' first.
            fp_GetOtherSettings()
            fp_ControlAttributes()

            ' Users allowed to see everyone's entries, or allowed as managers, get no employee
            ' filter. Anyone else gets a clause that limits lookups to their own EmployeeID, with
            ' quotes doubled by fp_SqlText, so an ID of AB'C becomes AB''C inside the literal.
            If Session("giTERUDNUrTEs") = False Then
                If Session("gi_TEAllow_RUD_EmpMNGR") = True Then
                    Session("gs_EmpFilter") = ""
                Else
                    Session("gs_EmpFilter") = " AND (EmployeeID='" & fp_SqlText(CStr(Session("gs_UserID"))) & "') "
                End If
            Else
                Session("gs_EmpFilter") = ""
            End If

            Dim CurrentFilterState As Boolean
            CurrentFilterState = chkFilters.Checked

            ' Defaults to "0", which is False. saveTimeEntry applies this flag only when the
            ' activity is one of the four general leave codes.
            Session("IGNORE_OTRatesFor_COMP_VAC_SICK_HOL") = CBool(GALNOREX.mdlGProc.gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "MODULE_FRMTIMECARD_IGNORE_OT", "0", False, ""))

            Session("TCST_CurrentProjectID") = ""
            Session("TCST_CurrentEmployeeID") = ""
            Session("TCST_CurrentActivityID") = ""

            ' In employee view, the text box value becomes the lookup's current employee. At this
            ' point it may already hold the user's own ID, put there by the security step.
            If cmbViewBy.SelectedIndex = 0 Or cmbViewBy.SelectedIndex = 2 Then
                obj_GetDataTable.CurrentEmployeeID = txtEmpProj.Text
            End If

            obj_GetDataTable.CurrentProjectID = Session("TCST_CurrentProjectID")
            obj_GetDataTable.CurrentUserLoggedIn = Session("gs_UserID")
            obj_GetDataTable.EmpFilter = Session("gs_EmpFilter")
            obj_GetDataTable.FiltersONOFF = chkFilters.Checked
            obj_GetDataTable.ProjectFieldNames = "ProjectID + ';.' + ProjectName"
            ' The record cap falls back to 1000 when the session has no value;
            ' txtEmpProj_TextChanged and gridPostBack repeat the same fallback.
            If Session("MaximumRecords") IsNot Nothing Then
                obj_GetDataTable.MaximumRecords = CInt(Session("MaximumRecords"))
            Else
                obj_GetDataTable.MaximumRecords = 1000
            End If
            If Session("UseProjectCtrl") IsNot Nothing Then
                obj_GetDataTable.ProjectControl = CBool(Session("UseProjectCtrl"))
            Else
                obj_GetDataTable.ProjectControl = False
            End If
            obj_GetDataTable.GetAllEmployeeData = CBool(Session("giTERUDNUrTEs"))
            obj_GetDataTable.EmployeeManagerSecurity = CBool(Session("gi_TEAllow_RUD_EmpMNGR"))
            ' Each of the four lookup lists (active employees, vendors, projects, activities) is
            ' built with the same filter settings and cached in session for the pickers.
            Session("TcSTEmployeeTableAJAX") = obj_GetDataTable.GetDataTable(GALNOREX.BQENUMS.DORVEDOR_TableName.Employees, GALNOREX.BQENUMS.DORVEDOR_Status.Active, GALNOREX.BQENUMS.DORVEDOR_CallingPage.TimeCardPage)
            Session("TcSTEmpVenTableAJAX") = obj_GetDataTable.GetDataTable(GALNOREX.BQENUMS.DORVEDOR_TableName.Vendors, GALNOREX.BQENUMS.DORVEDOR_Status.Active, GALNOREX.BQENUMS.DORVEDOR_CallingPage.TimeCardPage)
            Session("TcSTProjectTableAJAX") = obj_GetDataTable.GetDataTable(GALNOREX.BQENUMS.DORVEDOR_TableName.Projects, GALNOREX.BQENUMS.DORVEDOR_Status.Active, GALNOREX.BQENUMS.DORVEDOR_CallingPage.TimeCardPage)
            Session("TcSTActivityTableAJAX") = obj_GetDataTable.GetDataTable(GALNOREX.BQENUMS.DORVEDOR_TableName.Activities, GALNOREX.BQENUMS.DORVEDOR_Status.Active, GALNOREX.BQENUMS.DORVEDOR_CallingPage.TimeCardPage)

            ' Restores the last view, employee, date and filter choice from the saved settings. It
            ' runs after the security step so that it can skip the employee text for users
            ' restricted to their own entries.
            fp_GetLastUserInfo()

            ' Resets the markers for a fresh sheet: no last project, employee or activity, and no
            ' previous row or entry column.
            Session("TCST_ReFillDDs") = True
            Session("TCST_LastProjectID") = ""
            Session("TCST_LastEmployeeID") = ""
            Session("TCST_LastActivityID") = ""
            Session("PreviousTEIDCol") = 0
            Session("PreviousRow") = 0

            ' From here to the end of this first-request branch, runtime errors are skipped, so a
            ' failure in the initial refresh still lets the page render.
            On Error Resume Next
            If txtEmpProj.Text <> "" Then
                fp_Refresh()
            End If
        Else
            ' Every handler that reads dtNew, such as save, new row and submit, depends on this
            ' restore, because field values do not survive between requests.
            dtNew = ViewState("CurrentTable")


            ' Controls inside the grid post back with IDs that begin with the grid's generated
            ' prefix. The event argument is passed to gridPostBack as the project ID, and the
            ' event source is used to move focus. Appending an empty string turns a missing form
            ' value into "" before StartsWith runs.
            If (Request(postEventSourceID) & "").StartsWith("gridTESimple_ctl") Then
                gridPostBack(Request(postEventArgumentID), Request(postEventSourceID))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reloads the week from the database and rebinds the grid, which replaces any unsaved hours
    ''' typed into it.
    ''' </summary>
    Protected Sub cmdRefresh_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdRefresh.Click
        fp_Refresh()
    End Sub

    ''' <summary>
    ''' Builds the TEDate range clause. Only the WEEK period computes a range: the date is moved
    ''' back to the configured first day of the week, and the end is six days later. Any other
    ''' period keeps the wide default range. fromDate and toDate receive the local-form dates on the
    ''' grid path and the converted dates on the report path.
    ''' </summary>
    Private Function GetDateFilter(ByVal pPeriod As String, ByVal pDate As Date, Optional ByVal RptPrint As Boolean = False, Optional ByRef fromDate As String = "", Optional ByRef toDate As String = "") As String

        ' Builds the filter for the main SQL statement
        ' This function is used by report prints and grid refreshes

        ' The filter begins as blank dates so that
        ' grid refreshes are done as a single call
        Dim dTmp As String = "01/01/1900"
        Dim dTmp2 As String = "01/01/2099"

        Select Case UCase(Trim(cmbPeriod.SelectedItem.Text))
            Case "WEEK"
                ' If the value entered is not the "configured" first day
                ' of the week, set it to the first day back.
                dTmp = pDate
                Dim dDiff As Short

                ' Weekday numbers Sunday as 1. With FirstDayOfWeek 2 (Monday) and a Thursday
                ' (Weekday 5), dDiff = -(5 - 2) = -3, so the date moves back three days to Monday.
                If Weekday(dTmp) <> CInt(Session("FirstDayOfWeek")) Then
                    dDiff = -1 * (Weekday(dTmp) - CInt(Session("FirstDayOfWeek")))
                    dTmp = DateAdd(DateInterval.Day, dDiff, CDate(dTmp))
                    ' A positive dDiff means the step above moved forward. With first day 2 and a
                    ' Sunday (Weekday 1), dDiff = 1 gives the next Monday, and subtracting seven
                    ' gives the Monday that starts the week containing that Sunday.
                    If dDiff > 0 Then dTmp = DateAdd(DateInterval.Day, -7, CDate(dTmp))
                End If

                dTmp2 = DateAdd("d", 6, CDate(dTmp))
                ' DateFrom keeps the week start in its local form, before the conversion below.
                Session("DateFrom") = dTmp
        End Select

        dTmp = dTmp
        dTmp2 = dTmp2
        fromDate = dTmp
        toDate = dTmp2
        ' Both ends are converted with MakeUSDATE before they are placed in the clause, so the
        ' clause does not depend on the server's culture.
        dTmp = GALNOREX.mdlGProc.MakeUSDATE(dTmp)
        dTmp2 = GALNOREX.mdlGProc.MakeUSDATE(dTmp2)
        If RptPrint = False Then
            ' The SQL provider gets quoted date literals. Other providers (Jet) get #-delimited
            ' literals, which Access requires for dates.
            If UCase(Session("gs_DataProvider")) = "SQL" Then
                Return "TEDate BETWEEN '" & dTmp & "' AND '" & dTmp2 & "'"
            Else
                Return "TEDate BETWEEN #" & dTmp & "# AND #" & dTmp2 & "#"
            End If
        ElseIf RptPrint = True Then
            fromDate = dTmp
            toDate = dTmp2
            Return ""
        Else
            Return String.Empty
        End If
    End Function
    ''' <summary>
    ''' Columns added by name alone are typed as String. Hours, IDs and flags are therefore stored
    ''' as text, and fp_Save compares the stored hours with the grid text as strings: a stored 8
    ''' becomes "8", and a typed "8.0" counts as a change.
    ''' </summary>
    Private Sub DefineDataTable()
        dtNew.Columns.Add("ProjectID")
        dtNew.Columns.Add("ActivityID")
        dtNew.Columns.Add("TEDescription")
        dtNew.Columns.Add("RowTotal")
        ' Each day index from 0 to 6 gets the same five columns. The numeric suffix is the day's
        ' offset from the first day of the week and matches the grid's H0 to H6 text boxes.
        dtNew.Columns.Add("H0")
        dtNew.Columns.Add("TEID0")
        dtNew.Columns.Add("TEBill0")
        dtNew.Columns.Add("TEBillStatus0")
        dtNew.Columns.Add("TEPosted0")

        dtNew.Columns.Add("H1")
        dtNew.Columns.Add("TEID1")
        dtNew.Columns.Add("TEBill1")
        dtNew.Columns.Add("TEBillStatus1")
        dtNew.Columns.Add("TEPosted1")

        dtNew.Columns.Add("H2")
        dtNew.Columns.Add("TEID2")
        dtNew.Columns.Add("TEBill2")
        dtNew.Columns.Add("TEBillStatus2")
        dtNew.Columns.Add("TEPosted2")

        dtNew.Columns.Add("H3")
        dtNew.Columns.Add("TEID3")
        dtNew.Columns.Add("TEBill3")
        dtNew.Columns.Add("TEBillStatus3")
        dtNew.Columns.Add("TEPosted3")

        dtNew.Columns.Add("H4")
        dtNew.Columns.Add("TEID4")
        dtNew.Columns.Add("TEBill4")
        dtNew.Columns.Add("TEBillStatus4")
        dtNew.Columns.Add("TEPosted4")

        dtNew.Columns.Add("H5")
        dtNew.Columns.Add("TEID5")
        dtNew.Columns.Add("TEBill5")
        dtNew.Columns.Add("TEBillStatus5")
        dtNew.Columns.Add("TEPosted5")

        dtNew.Columns.Add("H6")
        dtNew.Columns.Add("TEID6")
        dtNew.Columns.Add("TEBill6")
        dtNew.Columns.Add("TEBillStatus6")
        dtNew.Columns.Add("TEPosted6")

    End Sub
    Protected Sub cmdPrevious_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdPrevious.Click
        fp_PreviousWeek()
    End Sub
    ''' <summary>
    ''' Steps back one week and reloads. It does nothing when the dropdowns are at the first month,
    ''' first day and earliest year they offer. The target date's day, month and year must exist as
    ''' dropdown values, because assigning a SelectedValue that is not in the list throws.
    ''' </summary>
    Private Sub fp_PreviousWeek()
        If ddMonth.SelectedValue = "1" And ddDay.SelectedValue = "1" And ddYear.SelectedValue = "1980" Then Exit Sub
        Dim sDate As String
        ' Short date patterns that begin with d, such as dd/MM/yyyy, get a day-first string, so
        ' DateValue parses the dropdown values the way the culture expects.
        If DateTimeFormatInfo.CurrentInfo.ShortDatePattern.StartsWith("d") Then 'Changed for Web config file grouping
            sDate = ddDay.SelectedValue & "/" & ddMonth.SelectedValue & "/" & ddYear.SelectedValue
        Else
            sDate = ddMonth.SelectedValue & "/" & ddDay.SelectedValue & "/" & ddYear.SelectedValue
        End If
        Dim weekDate As Date = DateAdd(DateInterval.Day, -7, DateValue(sDate))
        ddDay.SelectedValue = DateAndTime.Day(weekDate)
        ddMonth.SelectedValue = DateAndTime.Month(weekDate)
        ddYear.SelectedValue = DateAndTime.Year(weekDate)
        fp_Refresh()
    End Sub
    ''' <summary>
    ''' Rebuilds the sheet for the selected employee and week. It sets the seven day headers,
    ''' queries that week's entries, and folds them into rows of dtNew keyed by project, activity
    ''' and description. It then fills the day and total footers, pads or autofills rows up to five,
    ''' and binds. fp_Save, the week navigation and the refresh button all end here, and RowCreated
    ''' uses fs_InsertedGUIDArray during this bind.
    ''' </summary>
    Private Sub fp_Refresh()

        If txtEmpProj.Text = String.Empty Then
            gridTESimple.Visible = False
            txtMsg.Visible = True
        Else

            Dim sEmpProj As String = txtEmpProj.Text
            Dim sDate As String
            Dim fromDate As String = ""
            If DateTimeFormatInfo.CurrentInfo.ShortDatePattern.StartsWith("d") Then 'Changed for Web config file grouping
                sDate = ddDay.SelectedValue & "/" & ddMonth.SelectedValue & "/" & ddYear.SelectedValue
            Else
                sDate = ddMonth.SelectedValue & "/" & ddDay.SelectedValue & "/" & ddYear.SelectedValue
            End If
            Dim Txt As String = ""
            ' fromDate comes back as the week start in local form and drives the headers. Txt
            ' receives the week end and is not needed here.
            Dim dateFilter As String = GetDateFilter(sEmpProj, sDate, False, fromDate, Txt)
            Try
                If fromDate <> "" Then
                    Dim sTEDate As Date = fromDate
                    Dim dflag As Short = 0
                    ' Writes the seven day headers. A Monday the 7th shows the culture's short day
                    ' name, a line break and 7. Weekend days are coloured Firebrick, and other
                    ' days are reset to Empty so a colour from a previous week does not stay. Any
                    ' error leaves the headers as they were.
                    Do
                        Dim dayDate As Date = DateAdd(DateInterval.Day, dflag, sTEDate)
                        gridTESimple.Columns(dflag + 3).HeaderText = (Format(dayDate, "ddd") & "<BR>" & DateAdd(DateInterval.Day, dflag, CDate(sTEDate)).Day)
                        If dayDate.DayOfWeek = DayOfWeek.Saturday Or dayDate.DayOfWeek = DayOfWeek.Sunday Then
                            gridTESimple.Columns(dflag + 3).HeaderStyle.ForeColor = Drawing.Color.Firebrick
                        Else
                            gridTESimple.Columns(dflag + 3).HeaderStyle.ForeColor = Drawing.Color.Empty
                        End If
                        dflag = dflag + 1
                    Loop Until dflag > 6
                End If
            Catch ex As Exception
            End Try

            Dim SQLStr As String
            ' The query sorts by the concatenated project, activity and description key and then
            ' by date. Records for the same combination therefore arrive together in date order,
            ' which the folding loop below relies on.
            SQLStr = "SELECT ProjectID + ActivityID + TEDescription AS GrpFld, TimeEntry.TEDate, "
            SQLStr = SQLStr + "TimeEntry.ProjectID, TimeEntry.ActivityID, TimeEntry.TEDescription, "
            SQLStr = SQLStr + "TimeEntry.TEID, TimeEntry.aHours, TimeEntry.TEBill, TimeEntry.TEBillStatus, TimeEntry.TEPosted "
            SQLStr = SQLStr + "FROM TimeEntry "
            SQLStr = SQLStr + "WHERE " & dateFilter & " "
            SQLStr = SQLStr & "AND (EmployeeID = '" & fp_SqlText(txtEmpProj.Text) & "') "
            SQLStr = SQLStr & "ORDER BY ProjectID + ActivityID + TEDescription,TimeEntry.TEDate;"
            ' The same WHERE clause and employee ID are kept in session under TCST_Where and
            ' ItemID.
            Session("TCST_Where") = "WHERE " & dateFilter & " AND (EmployeeID = '" & fp_SqlText(txtEmpProj.Text) & "') "
            Session("ItemID") = txtEmpProj.Text

            Dim T As New DataTable
            T.BeginLoadData()
            T = GALNOREX.mdlGProc.gf_GetDataTable(CType(Session("cnGlobal"), OleDbConnection), SQLStr, 0, 1000, CInt(Session("MaximumRecords")), True)
            T.EndLoadData()
            ' The previous date starts very early, so the first record always has a later date.
            ' The previous key starts empty, so a record with a non-empty key always opens a new
            ' row.
            Dim TEDatePrevious As String = "01/01/1920"
            Dim TEDatePreviousID As String = ""
            Dim TEDateCurrentID As String = ""
            Dim GrpFld As String = ""
            Dim dailyTotalHoursArray(6) As Double
            Dim dr As DataRow = Nothing
            Dim totalHours As Double
            ' The table is cleared in place rather than replaced. This keeps its columns and keeps
            ' the object that ViewState holds under CurrentTable.
            If Not dtNew Is Nothing Then
                If dtNew.Rows.Count > 0 Then dtNew.Clear()
            End If
            If Not T Is Nothing Then
                Dim i As Integer

                For i = 0 To T.Rows.Count - 1
                    TEDateCurrentID = T.Rows(i).Item("TEDate") & ""
                    GrpFld = T.Rows(i).Item("GrpFld") & ""

                    ' The current grid row continues only when the key matches and the date is
                    ' strictly later. Two entries for the same combination on the same Tuesday,
                    ' such as 3 and 2 hours, end up in two separate rows, each with its own TEID.
                    If GrpFld = TEDatePreviousID And CDate(TEDateCurrentID) > CDate(TEDatePrevious) Then
                        ' RowTotal is stored as text, so CDec turns it back into a number before
                        ' the hours are added.
                        dr("RowTotal") = CDec(dr("RowTotal")) + T.Rows(i).Item("aHours")

                        Dim sDOW As String
                        ' DayOfWeek counts Sunday as 0, while FirstDayOfWeek uses the 1-based
                        ' Weekday numbering, hence the +1. With first day 2, a Monday gives 1 - 2
                        ' + 1 = 0 (column H0), and a Sunday gives 0 - 2 + 1 = -1, which the next
                        ' line turns into 6.
                        sDOW = CStr(CDate(T.Rows(i).Item("TEDate")).DayOfWeek - CInt(Session("FirstDayOfWeek")) + 1)
                        If CDbl(sDOW) < 0 Then sDOW = CDbl(sDOW) + 7

                        dr("H" & sDOW) = T.Rows(i).Item("aHours")
                        dr("TEID" & sDOW) = T.Rows(i).Item("TEID")
                        dr("TEBill" & sDOW) = T.Rows(i).Item("TEBill")
                        dr("TEBillStatus" & sDOW) = T.Rows(i).Item("TEBillStatus")
                        dr("TEPosted" & sDOW) = T.Rows(i).Item("TEPosted")

                        TEDatePrevious = T.Rows(i).Item("TEDate") & ""
                        TEDatePreviousID = T.Rows(i).Item("GrpFld") & ""

                        dailyTotalHoursArray(sDOW) = dailyTotalHoursArray(sDOW) + T.Rows(i).Item("aHours")
                        ' The last record must be added here, because no later record exists to
                        ' trigger the add in the Else branch.
                        If i = T.Rows.Count - 1 Then
                            dtNew.Rows.Add(dr)
                        End If
                    Else
                        ' When a new combination starts, the finished row is added before a fresh
                        ' one is created.
                        If Not dr Is Nothing Then
                            dtNew.Rows.Add(dr)
                        End If
                        dr = dtNew.NewRow
                        TEDatePrevious = T.Rows(i).Item("TEDate") & ""

                        TEDatePreviousID = T.Rows(i).Item("GrpFld") & ""
                        dr("ProjectID") = T.Rows(i).Item("ProjectID") & ""
                        dr("ActivityID") = T.Rows(i).Item("ActivityID") & ""
                        dr("TEDescription") = T.Rows(i).Item("TEDescription") & ""

                        ' The row total starts with the first record's hours, and later records of
                        ' the same row add to it.
                        dr("RowTotal") = T.Rows(i).Item("aHours") & ""

                        'get the ID that will go on the tab index
                        Dim sDOW As String
                        sDOW = CStr(CDate(T.Rows(i).Item("TEDate")).DayOfWeek - CInt(Session("FirstDayOfWeek")) + 1)
                        If CDbl(sDOW) < 0 Then sDOW = CDbl(sDOW) + 7

                        dr("H" & sDOW) = T.Rows(i).Item("aHours")
                        dr("TEID" & sDOW) = T.Rows(i).Item("TEID")
                        dr("TEBill" & sDOW) = T.Rows(i).Item("TEBill")
                        dr("TEBillStatus" & sDOW) = T.Rows(i).Item("TEBillStatus")
                        dr("TEPosted" & sDOW) = T.Rows(i).Item("TEPosted")
                        dailyTotalHoursArray(sDOW) = dailyTotalHoursArray(sDOW) + T.Rows(i).Item("aHours")
                        If i = T.Rows.Count - 1 Then
                            dtNew.Rows.Add(dr)
                        End If
                    End If

                Next
                ' Day footers use ###0.##, so 7.5 prints as 7.5 and 0 prints as 0. The same loop
                ' sums the week.
                For i = 0 To 6
                    gridTESimple.Columns(i + 3).FooterText = Format(dailyTotalHoursArray(i), "###0.##")
                    totalHours = totalHours + dailyTotalHoursArray(i)
                Next i
                ' Column 10 shows the week total with two decimals, so 37.5 prints as 37.50.
                gridTESimple.Columns(10).FooterText = Format(totalHours, "###0.00")
                Dim TNR As Integer
                If T Is Nothing Then
                    TNR = 0
                Else
                    TNR = dtNew.Rows.Count
                End If
                ' Sheets with fewer than five rows are filled out. An empty week with autofill on
                ' gets the employee's most recently used combinations. Otherwise blank rows are
                ' added until there are five.
                If TNR < 5 Then
                    If TNR = 0 Then
                        If Session("AUTOFILL_SIMPLE_TC") = True Then

                            ' Autofill looks at all of the employee's entries regardless of date,
                            ' groups them by combination, and takes the newest N by latest entry
                            ' date, where N is the stored row count (default 10). The hours are
                            ' left empty.
                            SQLStr = " SELECT TOP " & Session("AUTOFILL_SIMPLE_ROWCOUNT") & " (ProjectID + ActivityID + TEDescription) AS GrpFld, Max(ProjectID) as MaxofProjectID, "
                            SQLStr = SQLStr & " Max(ActivityID)  as MaxofActivityID , Max(TEDescription) as MaxofTEDescription , MAX(TEDate) AS MaxOfTEDate"
                            SQLStr = SQLStr & " FROM TimeEntry"
                            SQLStr = SQLStr & " WHERE EmployeeID = '" & fp_SqlText(txtEmpProj.Text.Trim) & "' "

                            SQLStr = SQLStr & " GROUP BY ProjectID + ActivityID + TEDescription "
                            SQLStr = SQLStr & " ORDER BY MAX(TEDate) DESC;"
                            Session("ItemID") = txtEmpProj.Text
                            T.BeginLoadData()

                            T = GALNOREX.mdlGProc.gf_GetDataTable(CType(Session("cnGlobal"), OleDbConnection), SQLStr, 0, 1000, CInt(Session("MaximumRecords")), True)

                            T.EndLoadData()
                            If Not T Is Nothing Then
                                If T.Rows.Count > 0 Then
                                    For i = 0 To T.Rows.Count - 1
                                        dr = dtNew.NewRow
                                        dr("ProjectID") = T.Rows(i).Item("MaxofProjectID") & ""
                                        dr("ActivityID") = T.Rows(i).Item("MaxofActivityID") & ""
                                        dr("TEDescription") = T.Rows(i).Item("MaxofTEDescription") & ""
                                        dtNew.Rows.Add(dr)
                                    Next
                                End If
                            End If
                        Else
                            ' With no rows and autofill off, i runs from 1 to 5, adding five blank
                            ' rows.
                            For i = TNR + 1 To 5
                                Dim newDR As DataRow = dtNew.NewRow
                                dtNew.Rows.Add(newDR)
                            Next
                        End If
                    Else
                        ' With two rows already present, i runs from 3 to 5, adding three blank
                        ' rows for a total of five.
                        For i = TNR + 1 To 5
                            Dim newDR As DataRow = dtNew.NewRow
                            dtNew.Rows.Add(newDR)
                        Next
                    End If
                End If
                gridTESimple.DataSource = dtNew
                gridTESimple.DataBind()
            End If


            ' Dropping the field references after the bind leaves the table stored in ViewState in
            ' place for the next postback. The inserted-ID list is cleared only after the bind has
            ' used it to mark new entries.
            T = Nothing
            dtNew = Nothing
            fp_SaveDisplaySettings()

            fs_InsertedGUIDArray = ""
        End If
    End Sub
    ''' <summary>
    ''' Writes the grid back to the database. Each row of dtNew is matched with the grid row at the
    ''' same index. Each of the seven day cells is compared with its stored value, and the cell
    ''' becomes a delete, insert or update according to whether it is blank and whether it already
    ''' has an entry ID. The sheet is then reloaded.
    ''' </summary>
    Private Sub fp_Save()
        Dim TEDate As Date
        ' Only the exact pattern M/d/yyyy builds a month-first string; every other short date
        ' pattern builds a day-first one.
        If CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern <> "M/d/yyyy" Then
            TEDate = CDate(ddDay.SelectedValue & "/" & ddMonth.SelectedValue & "/" & ddYear.SelectedValue)
        Else
            TEDate = CDate(ddMonth.SelectedValue & "/" & ddDay.SelectedValue & "/" & ddYear.SelectedValue)
        End If
        '=== get the date for the first day of the week ======================
        If Weekday(TEDate) <> CInt(Session("FirstDayOfWeek")) Then
            Dim dayDiff As Short
            Dim weekStart As Date
            ' Same first-day arithmetic as GetDateFilter, so day offset c from 0 to 6 lines up
            ' with the H0 to H6 columns filled by fp_Refresh.
            dayDiff = -1 * (Weekday(TEDate) - CInt(Session("FirstDayOfWeek")))
            weekStart = DateAdd(DateInterval.Day, dayDiff, TEDate)
            If dayDiff > 0 Then weekStart = DateAdd(DateInterval.Day, -7, weekStart)
            TEDate = weekStart
        End If

        ' The list is cleared before saving, so only entries inserted by this save get the blue
        ' border after the refresh.
        fs_InsertedGUIDArray = ""
        Dim r As Integer
        ' Grid rows and dtNew rows correspond by index, because the grid was last bound from this
        ' table and the table was restored from ViewState.
        For r = 0 To dtNew.Rows.Count - 1
            Dim ProjectID As String
            Dim ActivityID As String
            Dim TEDescription As String

            ProjectID = DirectCast(gridTESimple.Rows(r).FindControl("txtProjectID"), TextBox).Text
            ActivityID = DirectCast(gridTESimple.Rows(r).FindControl("txtActivityID"), TextBox).Text
            TEDescription = DirectCast(gridTESimple.Rows(r).FindControl("txtTEDescription"), TextBox).Text
            ' A blank description with both IDs present is replaced by the activity's own
            ' description, so the row can pass the all-three check below.
            If ProjectID <> "" And ActivityID <> "" And TEDescription = "" Then
                TEDescription = GALNOREX.mdlGProc.gf_ExecuteQueryScalar("SELECT ActivityDescription FROM Activity WHERE ActivityID = '" & fp_SqlText(ActivityID) & "';", Session("cnGlobal"))
            End If
            ' These values are the ones last loaded. If the user changes project, activity or
            ' description, every filled cell in the row goes through the checks below, even when
            ' its hours are unchanged.
            Dim gPID As String = dtNew.Rows(r).Item("ProjectID") & ""
            Dim gAID As String = dtNew.Rows(r).Item("ActivityID") & ""
            Dim gDesc As String = dtNew.Rows(r).Item("TEDescription") & ""

            Dim c As Integer
            For c = 0 To 6
                Dim cHR As String = ""
                Dim gHR As String = ""
                Dim teID As String = ""
                Dim rtnMess As String = ""
                cHR = DirectCast(gridTESimple.Rows(r).FindControl("H" & CStr(c)), TextBox).Text.Trim
                gHR = dtNew.Rows(r).Item("H" & CStr(c)) & ""
                teID = dtNew.Rows(r).Item("TEID" & CStr(c)) & ""
                Dim dayDiff As Short
                Dim newDate As Date
                dayDiff = c
                ' The cell's date is the week start plus c days; with a Monday week start, c = 3
                ' gives that week's Thursday.
                newDate = DateAdd(DateInterval.Day, dayDiff, TEDate)

                ' Only rows with project, activity and description all set are considered, and
                ' only cells whose hours or row identity changed. A blank cell with an ID is
                ' deleted. A filled cell without an ID is inserted. A filled cell with an ID is
                ' updated. A blank cell without an ID is left alone.
                If (ProjectID <> "" And ActivityID <> "" And TEDescription <> "") AndAlso (cHR <> gHR Or ProjectID <> gPID Or ActivityID <> gAID Or TEDescription <> gDesc) Then
                    If cHR = "" And teID <> "" Then
                        If Session("giTEAllowDelete") = True Then
                            fp_Delete(teID)
                        Else
                            ' Refusals are written to window.status. Every message uses the same
                            ' type and key, "Alert Message", and ClientScript registers only the
                            ' first block for a given type and key, so only the first message of a
                            ' save reaches the browser.
                            Page.ClientScript.RegisterClientScriptBlock(GetType(TimeExpense_SimpleTE), "Alert Message", "<script language=Javascript>window.status='Your security settings do not allow to delete time entries.' </script>")
                        End If
                    End If
                    If cHR <> "" And teID = "" Then
                        If Session("giTEAllowAddNew") = True Then
                            ' A failed insert's message is placed inside a single-quoted script
                            ' string.
                            If saveTimeEntry(CStr(newDate), cHR, ActivityID, txtEmpProj.Text, ProjectID, TEDescription, rtnMess) = True Then
                            Else
                                If rtnMess <> "" Then
                                    'window.status
                                    Page.ClientScript.RegisterClientScriptBlock(GetType(TimeExpense_SimpleTE), "Alert Message", "<script language=Javascript>window.status='" & rtnMess & "' </script>")
                                End If
                            End If
                        Else
                            Page.ClientScript.RegisterClientScriptBlock(GetType(TimeExpense_SimpleTE), "Alert Message", "<script language=Javascript>window.status='Your security settings do not allow to add new time entries.' </script>")
                        End If
                    End If
                    If cHR <> "" And teID <> "" Then
                        If Session("giTEAllowUpdate") = True Then
                            If updateTimeEntry(CStr(newDate), cHR, ActivityID, txtEmpProj.Text, ProjectID, TEDescription, teID, rtnMess) = True Then
                            Else
                                If rtnMess <> "" Then
                                    'window.status
                                    Page.ClientScript.RegisterClientScriptBlock(GetType(TimeExpense_SimpleTE), "Alert Message", "<script language=Javascript>window.status='" & rtnMess & "' </script>")
                                End If
                            End If
                        Else
                            Page.ClientScript.RegisterClientScriptBlock(GetType(TimeExpense_SimpleTE), "Alert Message", "<script language=Javascript>window.status='Your security settings do not allow to update existing time entries.' </script>")
                        End If
                    End If
                End If
            Next
        Next
        ' Reloading after the save picks up the new entry IDs and stored values, and RowCreated
        ' marks the newly inserted entries.
        fp_Refresh()
    End Sub
    Protected Sub cmdSave_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdSave.Click
        fp_Save()
    End Sub
    Protected Sub cmdNext_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdNext.Click
        fp_NextWeek()
    End Sub
    ''' <summary>
    ''' Steps forward one week and reloads. It does nothing when the dropdowns are at the last
    ''' month, last day and latest year they offer. The target year must exist in ddYear for the
    ''' SelectedValue assignment to work.
    ''' </summary>
    Private Sub fp_NextWeek()
        If ddMonth.SelectedValue = "12" And ddDay.SelectedValue = "31" And ddYear.SelectedValue = "2010" Then Exit Sub
        Dim sDate As String
        If DateTimeFormatInfo.CurrentInfo.ShortDatePattern.StartsWith("d") Then 'Changed for Web config file grouping
            sDate = ddDay.SelectedValue & "/" & ddMonth.SelectedValue & "/" & ddYear.SelectedValue
        Else
            sDate = ddMonth.SelectedValue & "/" & ddDay.SelectedValue & "/" & ddYear.SelectedValue
        End If
        Dim weekDate As Date = DateAdd(DateInterval.Day, 7, DateValue(sDate))
        ddDay.SelectedValue = DateAndTime.Day(weekDate)
        ddMonth.SelectedValue = DateAndTime.Month(weekDate)
        ddYear.SelectedValue = DateAndTime.Year(weekDate)
        fp_Refresh()
    End Sub
    ''' <summary>
    ''' Loads time card permissions into session flags. Every flag first defaults to True. For users
    ''' other than SUPERVISOR, flags are then cleared from a security string when global security is
    ''' on. The request ends if time card use is denied. A second security string can switch off
    ''' project control.
    ''' </summary>
    Private Sub fp_GetTimeCardUserSecurity(ByVal UID As String)
        Dim secArray(20) As Byte
        'Set the general permissions that a user has................................
        Session("giAllowToUseTC") = True
        Session("giTEAllowUpdate") = True
        Session("giTEAllowDelete") = True
        Session("giTEAllowAddNew") = True
        Session("giTERUDNUrTEs") = True
        Session("giAllowToApproveTEs") = True
        Session("giAllowBN_NB") = True
        Session("giTEAllowPrint") = True
        Session("giTEAdjustDateBeyondSystemSettings") = True
        Session("gi_TEAllowBilledEdit") = True
        Session("giTEAllowMemo") = True
        Session("gi_TEShowBill_CostRates") = True
        Session("gi_TEAllowPostedEdit") = True
        Session("gi_TEAllowDescriptionEdit") = True
        Session("gi_TEAllow_RUD_EmpMNGR") = True
        Session("gi_TEAllow_OT") = True
        Session("giTEAccesTopEval") = True

        ' The SUPERVISOR account keeps every flag True and jumps to the end, skipping both
        ' security reads and the access check.
        If Session("gs_UserID").ToUpper = "SUPERVISOR" Then
            GoTo tmpSkip
        End If
        'Get the allow to use Time and Expense Mod
        Dim t As String = GALNOREX.mdlGProc.gf_GetSecuritySettings(8, UID, Session("cnGlobal"), True)
        'Check If Security is on -----------------------------------------------------
        If Left(t, 1) = "|" Then
            ' A string wrapped in pipes loses its first and last characters, so |1,0,1| becomes
            ' 1,0,1.
            t = Mid(t, 2, t.Length - 2)
        End If

        Dim i As Short
        Dim iP As Short

        ' Every second character is read as one flag, so 1,0,1 gives flags 1, 0 and 1 at indexes
        ' 0, 1 and 2. Storing "1" or "0" into a Byte converts it to the number 1 or 0. The array
        ' holds up to 21 flags (indexes 0 to 20).
        For iP = 0 To CShort(Len(Trim(t)) - 1) Step 2
            secArray(i) = "1"

            secArray(i) = t.Substring(iP, 1)
            i = i + 1
        Next
        ' The flags are applied only when security is switched on globally; otherwise every
        ' default stays True. Indexes 5, 8 and 11 are not tested here.
        If Session("gb_SecurityOn") = True Then
            If secArray(0) = 0 Then Session("giAllowToUseTC") = False

            If secArray(1) = 0 Then Session("giTEAllowUpdate") = False

            If secArray(2) = 0 Then Session("giTEAllowDelete") = False

            If secArray(3) = 0 Then Session("giTEAllowAddNew") = False

            ' Without the right to see others' entries, the employee box is fixed to the user's
            ' own ID and disabled, and the employee picker and filter links are hidden.
            If secArray(4) = 0 Then
                Session("giTERUDNUrTEs") = False

                txtEmpProj.Text = Session("gs_UserID")
                txtEmpProj.Enabled = False
                txtEmpProj.BackColor = Drawing.Color.AliceBlue
                lstcmbEmp1.Visible = False
                LnkEmpProjFilters.Visible = False
            End If

            If secArray(6) = 0 Then Session("giAllowToApproveTEs") = False

            If secArray(7) = 0 Then Session("giAllowBN_NB") = False

            If secArray(9) = 0 Then Session("giTEAccesTopEval") = False

            If secArray(10) = 0 Then Session("giTEAllowPrint") = False

            If secArray(12) = 0 Then Session("giTEAdjustDateBeyondSystemSettings") = False

            If secArray(13) = 0 Then Session("gi_TEAllowBilledEdit") = False

            If secArray(14) = 0 Then Session("giTEAllowMemo") = False

            If secArray(15) = 0 Then Session("gi_TEShowBill_CostRates") = False

            If secArray(16) = 0 Then Session("gi_TEAllowPostedEdit") = False

            If secArray(17) = 0 Then Session("gi_TEAllowDescriptionEdit") = False

            If secArray(18) = 0 Then Session("gi_TEAllow_RUD_EmpMNGR") = False

            If secArray(19) = 0 Then Session("gi_TEAllow_OT") = False
        End If

        ' Denied time card use ends the response here, even though the page has already passed the
        ' module check in Page_Load.
        If Session("giAllowToUseTC") = False Then
            Response.Write("<center><font face=Arial><b>You don't have VelroVio Permissions to access this page.<br>Please contact your System Administrator.<br>Thank You!")
            Response.End()
        End If

        Dim projSecArray(4) As Byte
        Dim strSecurity As String
        strSecurity = GALNOREX.mdlGProc.gf_GetSecuritySettings(31, UID, Session("cnGlobal"), True)
        If Left(strSecurity, 1) = "|" Then strSecurity = Mid(strSecurity, 2, strSecurity.Length - 2)

        Dim secAC As Short = 0

        ' Same every-second-character reading as above. If either of the first two project flags
        ' is 0, gi_AllowProjectControl becomes False; this method never sets it to True.
        For iP = 0 To CShort(Len(Trim(strSecurity)) - 1) Step 2
            projSecArray(secAC) = "1"

            projSecArray(secAC) = strSecurity.Substring(iP, 1)
            secAC = secAC + 1
        Next

        If projSecArray(0) = 0 Then
            Session("gi_AllowProjectControl") = False
        End If

        If projSecArray(1) = 0 Then
            Session("gi_AllowProjectControl") = False
        End If
tmpSkip:
    End Sub
    Sub fp_GetOtherSettings()

        ' *************************IMPORTANT VARIABLES ************************

        ' gi_TEAllow_RUD_EmpMNGR THIS SETTING OVERLAPS WITH Session("giTERUDNUrTEs") 
        ' IF gi_TEAllow_RUD_EmpMNGR = 1 THEN THE SESSION VARIABLE ON WHICH THE 
        ' FILTER IS APPLIED Session("giTERUDNUrTEs") WILL NOT WORK 
        ' gi_TEAllow_RUD_EmpMNGR restricts the records with respect to his Manager only. 
        ' Similarly setting for Session("giTERUDNUrTEs") also overlaps with this setting which 
        ' helps restricting time and expense transactions to the user making 
        ' the transaction and the administrator account only. 
        ' ********************************************************************

        On Error Resume Next


        ' On Error Resume Next above means a failing setting read is skipped and the rest still
        ' load. The user ID is upper-cased before it is used as a per-user settings key.
        Dim sUserID As String = UCase(Session("gs_UserID"))

        Dim userSettings As String = String.Empty

        Session("TCWV_EmployeeListSortField") = GALNOREX.mdlGProc.gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "TCWV_EMP_SORTFLD", "EmployeeID", True, sUserID)
        userSettings = GALNOREX.mdlGProc.gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "TCWV_GRD_SORTFLD", "ASC", True, sUserID)
        Session("TCWV_GridSortOrder") = userSettings

        Session("TCWV_ProjectListSortField") = GALNOREX.mdlGProc.gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "TCWV_PROJ_SORTFLD", "ProjectID", True, sUserID)
        Session("TCWV_ActivityListSortField") = GALNOREX.mdlGProc.gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "TCWV_ACTIVITY_SORTFLD", "ActivityID", True, sUserID)

        Session("ShowVendors") = CBool(GALNOREX.mdlGProc.gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "TCWV_SHOW_VENDORS", "True", True, sUserID))

        Session("RBAddNewModeTE") = CBool(GALNOREX.mdlGProc.gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "RETURN_NEW_MODE_TE", "True", True, sUserID))

        Session("ShowAHrs") = CBool(GALNOREX.mdlGProc.gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "SHOW_A_HRS", "True", False, ""))
        Session("ShowBHrs") = CBool(GALNOREX.mdlGProc.gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "SHOW_B_HRS", "False", False, ""))
        Session("DoNotShowTotalsSys") = CBool(GALNOREX.mdlGProc.gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "SHOW_TOTALS_SYS", "False", False, ""))
        Session("DoNotShowTotalsUser") = CBool(GALNOREX.mdlGProc.gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "SHOW_TOTALS_USER", "0", True, Session("gs_UserID").ToUpper))

        ' The current session value is passed as the default, so a missing MAX_RECORDS setting
        ' keeps the earlier cap.
        Session("MaximumRecords") = GALNOREX.mdlGProc.gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "MAX_RECORDS", Session("MaximumRecords"), False, "")

        ' The ProjectControl application setting gates the database setting. When the gate fails,
        ' project control is off no matter what USE_PROJECT_CONTROL holds.
        If CDbl(System.Configuration.ConfigurationManager.AppSettings("ProjectControl")) = True Then
            Session("UseProjectCtrl") = True
            Session("UseProjectCtrl") = CBool(GALNOREX.mdlGProc.gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "USE_PROJECT_CONTROL", Session("UseProjectCtrl"), False, ""))
        Else
            Session("UseProjectCtrl") = False
        End If

        ' FirstDay is used as a Weekday number (Sunday = 1) by GetDateFilter and fp_Save, and as
        ' an offset by fp_Refresh. Changing it moves which day lands in column H0.
        Session("FirstDayOfWeek") = System.Configuration.ConfigurationManager.AppSettings("FirstDay")
        ' An empty increment later falls back to 0.25 in saveTimeEntry and updateTimeEntry.
        Session("MinTimeIncrement") = System.Configuration.ConfigurationManager.AppSettings("TimeIncr")

        ' Both date windows default to 365 days. The save functions compare them with the distance
        ' between the entry date and today.
        Session("DATE_ENT_OLDER") = GALNOREX.mdlGProc.gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "DATE_ENT_OLDER", "365", False, "")
        Session("DATE_ENT_GREATER") = GALNOREX.mdlGProc.gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "DATE_ENT_GREATER", "365", False, "")
        Session("ShowWeekEnds") = CBool(GALNOREX.mdlGProc.gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "SHOW_WEEKENDS", "0", True, Session("gs_UserID").ToUpper))
        Session("SHOW_START_STOP") = CBool(GALNOREX.mdlGProc.gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "SHOW_START_STOP", "0", True, sUserID))


        Session("AllowNegTE") = CBool(GALNOREX.mdlGProc.gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "ALLOW_NEG_TE", "0", False, ""))

        ' The saved string is restored only when it has more than three comma-separated parts. The
        ' default "0" has one part, so the view index and filter checkbox keep their markup
        ' values.
        Dim SearchCriterias As String = GALNOREX.mdlGProc.gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "TCST_DisplaySettings", "0", True, sUserID)
        Dim SearchCriteriaList() As String = Split(SearchCriterias, ",")
        If UBound(SearchCriteriaList) > 2 Then
            cmbViewBy.SelectedIndex = CInt(SearchCriteriaList(0))
            chkFilters.Checked = CBool(SearchCriteriaList(5))
        End If

    End Sub
    ''' <summary>
    ''' Attaches browser-side behaviour on the first request: typed lookup and hiding of the match
    ''' list on the employee box, image swaps on hover for the toolbar buttons, date validation on
    ''' the three dropdowns, and the date, help and print links.
    ''' </summary>
    Private Sub fp_ControlAttributes()

        Calendar1.Style.Add("visibility", "hidden")

        ' The key-up handler receives cmbViewBy's ID, and browser autocomplete is turned off on
        ' this box.
        txtEmpProj.Attributes.Add("onkeyup", "javascript:GetItems(this,'cmbViewBy',event)")

        txtEmpProj.Attributes.Add("autocomplete", "off")
        txtEmpProj.Attributes.Add("onblur", "javascript:hideListbox('lstMatch','txtEmpProj')")

        cmdClose.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../ImagesButton2007/closeglow.gif')")
        cmdClose.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../ImagesButton2007/close.gif')")
        cmdNew.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../ImagesButton2007/newglow.gif')")
        cmdNew.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../ImagesButton2007/new.gif')")
        cmdSave.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../ImagesButton2007/saveglow.gif')")
        cmdSave.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../ImagesButton2007/save.gif')")
        cmdPrint.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../ImagesButton2007/printglow.gif')")
        cmdPrint.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../ImagesButton2007/print.gif')")
        cmdSubmit.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../ImagesButton2007/submitglow.gif')")
        cmdSubmit.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../ImagesButton2007/submit.gif')")
        cmdRefresh.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../ImagesButton2007/refreshglow.gif')")
        cmdRefresh.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../ImagesButton2007/refresh.gif')")
        cmdNext.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/nextglow.gif')")
        cmdNext.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/next.gif')")
        cmdPrevious.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/previousglow.gif')")
        cmdPrevious.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/previous.gif')")

        ' Each dropdown change calls validateDates2 with all three dropdown IDs.
        ddDay.Attributes.Add("onchange", "javascript:validateDates2('ddDay','ddMonth','ddYear')")
        ddMonth.Attributes.Add("onchange", "javascript:validateDates2('ddDay','ddMonth','ddYear')")
        ddYear.Attributes.Add("onchange", "javascript:validateDates2('ddDay','ddMonth','ddYear')")

        ' These links run ChangeDate2 in the browser with the three dropdown IDs and a direction
        ' keyword; they do not post back by themselves.
        lnkToday.Attributes.Add("href", "javascript:ChangeDate2('ddDay','ddMonth','ddYear','today')")
        lnkNextDay.Attributes.Add("href", "javascript:ChangeDate2('ddDay','ddMonth','ddYear','next')")
        lnkPreviousDay.Attributes.Add("href", "javascript:ChangeDate2('ddDay','ddMonth','ddYear','previous')")

        lnkHelp.Attributes.Add("href", "javascript:DisplayHelp('/time_and_expense/simple_time_card.htm','false')")
        ' Printing runs PrintTEReport in the browser with the page name and a report code; the
        ' server is not involved.
        lnkPrint.Attributes.Add("href", "javascript:PrintTEReport('SimpleTE','TC1')")
        cmdPrint.Attributes.Add("onclick", "javascript:PrintTEReport('SimpleTE','TC1')")
    End Sub

    ''' <summary>
    ''' Prepares each data row's text boxes. It adds browser handlers to the project, activity,
    ''' description and hour boxes, and sets the description's read-only state. For each day cell of
    ''' a bound row, it colours the cell and makes it read-only according to the row's stored flags
    ''' and the user's permissions.
    ''' </summary>
    Protected Sub gridTESimple_RowCreated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles gridTESimple.RowCreated
        Dim TEBillStatusDisable As Boolean = False

        ' Only data rows contain txtProjectID, so header and footer rows are skipped.
        If Not e.Row.FindControl("txtProjectID") Is Nothing Then
            DirectCast(e.Row.FindControl("txtProjectID"), TextBox).Attributes.Add("onkeyup", "javascript:GetItems(this,'cmbViewBy',event)")
            DirectCast(e.Row.FindControl("txtProjectID"), TextBox).Attributes.Add("autocomplete", "off")
            DirectCast(e.Row.FindControl("txtProjectID"), TextBox).Attributes.Add("onblur", "javascript:hideListbox('lstMatch','',this)")
            DirectCast(e.Row.FindControl("txtProjectID"), TextBox).Attributes.Add("onfocus", "javascript:SimpleTEOnFocus(this)")
            DirectCast(e.Row.FindControl("txtActivityID"), TextBox).Attributes.Add("onkeyup", "javascript:GetItems(this,'cmbViewBy',event)")
            DirectCast(e.Row.FindControl("txtActivityID"), TextBox).Attributes.Add("autocomplete", "off")
            DirectCast(e.Row.FindControl("txtActivityID"), TextBox).Attributes.Add("onblur", "javascript:hideListbox('lstMatch','',this)")
            DirectCast(e.Row.FindControl("txtActivityID"), TextBox).Attributes.Add("onfocus", "javascript:SimpleTEOnFocus(this)")

            '=== If the Time Antry Description is disallowed ======================
            '=== Make it read only and do not auto fill it with ==================
            '=== activity description in case its blank =================================
            If Session("gi_TEAllowDescriptionEdit") = False Then
                DirectCast(e.Row.FindControl("txtTEDescription"), TextBox).ReadOnly = True
            Else
                DirectCast(e.Row.FindControl("txtTEDescription"), TextBox).ReadOnly = False
                DirectCast(e.Row.FindControl("txtTEDescription"), TextBox).Attributes.Add("onfocus", "javascript:SimpleTEOnFocus(this)")
                DirectCast(e.Row.FindControl("txtTEDescription"), TextBox).Attributes.Add("onblur", "javascript:BQOnBlur(this)")

            End If

            Dim x As Integer
            For x = 0 To 6
                DirectCast(e.Row.FindControl("H" & CStr(x)), TextBox).Attributes.Add("onfocus", "javascript:SimpleTEOnFocus(this)")
                DirectCast(e.Row.FindControl("H" & CStr(x)), TextBox).Attributes.Add("onblur", "javascript:SimpleTEOnBlur(this)")

                ' DataItem is set only while the grid is being bound. When rows are rebuilt on a
                ' postback it is Nothing, so the colour and lock rules run only during a bind: the
                ' first load, a refresh or a new row.
                If Not e.Row.DataItem Is Nothing Then
                    Dim drv As DataRowView = DirectCast(e.Row.DataItem, DataRowView)
                    ' A filled cell is locked when the user lacks either the delete right or the
                    ' update right.
                    If (Session("giTEAllowDelete") = False Or Session("giTEAllowUpdate") = False) AndAlso drv.Row.Item("H" & CStr(x)) & "" <> "" Then
                        TEBillStatusDisable = True
                    End If
                    'if the entry is posted and gi_TEAllowPostedEdit is set to false
                    'disable the entry
                    If Not IsDBNull(drv.Row.Item("TEPosted" & CStr(x))) Then
                        Dim sPosted As String = drv.Row.Item("TEPosted" & CStr(x)) & ""
                        ' A posted flag stored as "-1" (True written as text) locks the cell
                        ' unless posted entries may be edited.
                        If (Session("gi_TEAllowPostedEdit") = False And sPosted = "-1") Then TEBillStatusDisable = True
                    End If
                    'if the entry is billed 
                    'disable the entry
                    If Not IsDBNull(drv.Row.Item("TEBillStatus" & CStr(x))) Then
                        Dim sBillStatus As String = drv.Row.Item("TEBillStatus" & CStr(x)) & ""
                        ' Bill status B or P locks the cell unless billed entries may be edited;
                        ' either status also shows the hours in blue.
                        If (Session("gi_TEAllowBilledEdit") = False And (sBillStatus = "B" Or sBillStatus = "P")) Then TEBillStatusDisable = True
                        If sBillStatus = "B" Or sBillStatus = "P" Then
                            DirectCast(e.Row.FindControl("H" & CStr(x)), TextBox).ForeColor = Drawing.Color.Blue
                        End If
                    End If
                    'if the entry is adjustment 
                    'disable the entry
                    If Not IsDBNull(drv.Row.Item("TEBill" & CStr(x))) Then
                        ' A billing flag of "0" shows the hours in red.
                        If drv.Row.Item("TEBill" & CStr(x)) = "0" Then
                            DirectCast(e.Row.FindControl("H" & CStr(x)), TextBox).ForeColor = Drawing.Color.Red
                        End If
                    End If
                    'If the entry is saved to the Datebase then change the color 
                    'of the border of the textbox to Blue. So user can see that this  
                    'Entry has been saved to the database.
                    If Not IsDBNull(drv.Row.Item("TEID" & CStr(x))) Then
                        ' The entry ID is looked up in the comma-joined list filled by
                        ' saveTimeEntry during the current save, so only entries inserted by this
                        ' save get the blue border and tooltip.
                        If fs_InsertedGUIDArray.Contains(drv.Row.Item("TEID" & CStr(x)) & "") Then
                            DirectCast(e.Row.FindControl("H" & CStr(x)), TextBox).BorderColor = Drawing.Color.Blue
                            DirectCast(e.Row.FindControl("H" & CStr(x)), TextBox).ToolTip = "This Time Entry was Saved Successfully!"
                        End If
                    End If
                End If
                If TEBillStatusDisable Then
                    DirectCast(e.Row.FindControl("H" & CStr(x)), TextBox).ReadOnly = True

                End If
                ' The lock flag is reset for each day cell, so one locked day does not lock the
                ' next.
                TEBillStatusDisable = False
            Next
        End If
    End Sub

    Protected Sub cmdNew_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdNew.Click
        fp_AddNewRow()
    End Sub
    ''' <summary>
    ''' Appends one blank row without losing unsaved typing. Rebinding writes every text box from
    ''' dtNew, so the typed text of each existing row is captured first and put back afterwards.
    ''' Example: two rows with edited hours are read into the array, a third blank row is bound, and
    ''' the two rows get their typed values again.
    ''' </summary>
    Private Sub fp_AddNewRow()

        Dim fldNames() As String = {"txtProjectID", "txtActivityID", "txtTEDescription", "H0", "H1", "H2", "H3", "H4", "H5", "H6"}
        Dim keptRows As Integer = gridTESimple.Rows.Count
        ' VB array bounds are upper indexes, so the array has one spare row and one spare column
        ' beyond what the loops use.
        Dim typed(keptRows, fldNames.Length) As String
        For r As Integer = 0 To keptRows - 1
            For f As Integer = 0 To fldNames.Length - 1
                typed(r, f) = DirectCast(gridTESimple.Rows(r).FindControl(fldNames(f)), TextBox).Text
            Next
        Next
        ' The new row is added to the table restored from ViewState, so it also stays in the sheet
        ' on later postbacks.
        Dim newDR As DataRow = dtNew.NewRow
        dtNew.Rows.Add(newDR)
        gridTESimple.DataSource = dtNew
        gridTESimple.DataBind()
        For r As Integer = 0 To keptRows - 1
            For f As Integer = 0 To fldNames.Length - 1
                DirectCast(gridTESimple.Rows(r).FindControl(fldNames(f)), TextBox).Text = typed(r, f)
            Next
        Next
    End Sub
    ''' <summary>
    ''' Returns the first matching rule message for a date and hour pair, or an empty string.
    ''' dayDiff counts days from now to the entry date, so future dates are positive. The
    ''' date-window checks run only for users who may adjust dates beyond system settings. Each
    ''' check sits in its own Try, so a non-numeric setting skips that check instead of failing.
    ''' </summary>
    Private Function fp_ValidatebeforeSave(ByVal pdate As String, ByVal paHours As String, ByVal pTEHours As String) As String

        Dim dayDiff As Integer = CInt(DateDiff(DateInterval.Day, Now, CDate(pdate)))
        Try
            If Session("giTEAdjustDateBeyondSystemSettings") Then
                Try
                    If Session("DATE_ENT_OLDER") <> 0 Then
                        If dayDiff > CInt(Session("DATE_ENT_OLDER")) Then
                            Return "You are not allowed to record more than " & Session("DATE_ENT_GREATER") & " days past."
                        End If
                    End If
                Catch ex As Exception
                End Try
                Try
                    If Session("DATE_ENT_GREATER") <> 0 Then
                        If dayDiff > CInt(Session("DATE_ENT_GREATER")) Then
                            Return "You are not allowed to record more than " & Session("DATE_ENT_GREATER") & " days ahead."
                        End If
                    End If
                Catch ex As Exception
                End Try

            End If
            Try
                If Session("AllowNegTE") = False And (CDbl(paHours) < 0 Or CDbl(pTEHours) < 0) Then

                    Return "You are not allowed to record a negative time."
                End If
            Catch ex As Exception
            End Try
        Catch ex As Exception
            Return ""
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Inserts one time entry and returns whether it was added, with a reason in rtnMessage. It
    ''' checks zero hours, the date window and negative hours, then builds the time entry object
    ''' from the activity, employee and project rows. When the project restricts time entry to
    ''' budget members, it also checks that the employee is listed in the budget. Finally it inserts
    ''' and appends the new entry IDs to fs_InsertedGUIDArray.
    ''' </summary>
    Private Function saveTimeEntry(ByVal pDate As String, ByVal pHours As String, ByVal pActivity As String, ByVal pEmployee As String, ByVal pProject As String, ByVal pTEDescription As String, ByRef rtnMessage As String) As Boolean
        Dim TEDate As String = pDate
        ' When zero-hour entries are not allowed, a zero value sets the message and exits, so the
        ' function returns its default False.
        If CBool(GALNOREX.mdlGProc.gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "ALLOW_ZERO_HR_TE", "1", False, "")) = False And CDbl(pHours) = 0 Then
            rtnMessage = " Zero hour Time Entry is not allowed."
            Exit Function
        End If

        ' dayDiff counts days from the entry date to today, so past dates are positive. An entry
        ' 10 days old passes with the 365-day default, one 400 days old is refused, and an entry 3
        ' days ahead gives -3, which is compared as 3 with the forward limit.
        Dim dayDiff As Integer = CInt(DateDiff(DateInterval.Day, CDate(TEDate), CDate(Now.ToShortDateString)))
        If Session("giTEAdjustDateBeyondSystemSettings") = False Then
            Dim dateOlderThan As Integer = CInt(Session("DATE_ENT_OLDER"))
            Dim dateGreaterThan As Integer = CInt(Session("DATE_ENT_GREATER"))
            Select Case dayDiff
                Case 0
                    'No Problem. Security check Past

                Case Is > 0
                    If dayDiff <= dateOlderThan Then
                        'No Problem. Security check Past
                    Else
                        rtnMessage = "Your securtiy settings restrict you from recording a time entry \n"
                        rtnMessage = rtnMessage & "that is more than " & dateOlderThan & " days old."
                        Return False
                    End If
                Case Is < 0
                    If (dayDiff * -1) <= dateGreaterThan Then 'Multiplied by -1 to make it +ve.
                        'No Problem. Security check Past
                    Else
                        rtnMessage = "Your securtiy settings restrict you from recording a time entry \n"
                        rtnMessage = rtnMessage & "that is more than " & dateGreaterThan & " days in advance."
                        Return False
                    End If
            End Select
        End If
        ' Negative hours, when they are not allowed, return False without setting a message, so
        ' the caller shows nothing.
        If Session("AllowNegTE") = False And (CDbl(pHours) < 0 Or CDbl(pHours) < 0) Then

            Return False
        End If
        ' rtnMessage is passed by reference. fp_Save passes a fresh empty string for each cell, so
        ' this only trips when a check above has set it.
        If rtnMessage <> "" Then
            Return False
        End If
        Dim Activity As String = pActivity
        Dim obj As GALNOREX.GALNOREX_TimeEntry.TimeEntry
        ' The four general leave activity codes are re-read from settings on each save; they
        ' default to GEN:VAC, GEN:SICK, GEN:HOL and GEN:COMP.
        Session("gs_DefaultGENVAC") = GALNOREX.mdlGProc.gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "MODULE_ACTIVITY_VAC", "GEN:VAC", False, "")
        Session("gs_DefaultGENSICK") = GALNOREX.mdlGProc.gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "MODULE_ACTIVITY_SICK", "GEN:SICK", False, "")
        Session("gs_DefaultGENHOL") = GALNOREX.mdlGProc.gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "MODULE_ACTIVITY_HOL", "GEN:HOL", False, "")
        Session("gs_DefaultGENCOMP") = GALNOREX.mdlGProc.gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "MODULE_ACTIVITY_COMP", "GEN:COMP", False, "")

        If Session("gs_DataProvider").ToString.ToUpper = "JET" Then
            obj = New GALNOREX.GALNOREX_TimeEntry.TimeEntry(Session("cnGlobal"), GALNOREX.BQENUMS.DORVEDOR_DataBaseType.MSAccess)
        Else
            obj = New GALNOREX.GALNOREX_TimeEntry.TimeEntry(Session("cnGlobal"), GALNOREX.BQENUMS.DORVEDOR_DataBaseType.SQL)
        End If
        obj.AllowOverTime = Session("gi_TEAllow_OT")
        obj.ActivityTable = GALNOREX.mdlGProc.gf_GetDataTable(CType(Session("cnGlobal"), OleDbConnection), "Select * FROM Activity WHERE ActivityID='" & fp_SqlText(pActivity) & "'", 0, 10, 10, False)
        If cmbViewBy.SelectedIndex = 0 Or cmbViewBy.SelectedIndex = 1 Then
            obj.EmployeeTable = GALNOREX.mdlGProc.gf_GetDataTable(CType(Session("cnGlobal"), OleDbConnection), "Select * FROM Employee WHERE EmployeeID='" & fp_SqlText(pEmployee) & "'", 0, 10, 10, False)
            obj.ProjectTable = GALNOREX.mdlGProc.gf_GetDataTable(CType(Session("cnGlobal"), OleDbConnection), "Select * FROM Project WHERE ProjectID='" & fp_SqlText(pProject) & "'", 0, 10, 10, False)
        Else
            obj.EmployeeTable = GALNOREX.mdlGProc.gf_GetDataTable(CType(Session("cnGlobal"), OleDbConnection), "Select * FROM Employee WHERE EmployeeID='" & fp_SqlText(pEmployee) & "'", 0, 10, 10, False)
            obj.ProjectTable = GALNOREX.mdlGProc.gf_GetDataTable(CType(Session("cnGlobal"), OleDbConnection), "Select * FROM Project WHERE ProjectID='" & fp_SqlText(pProject) & "'", 0, 10, 10, False)
        End If

        ' The overtime-rate exemption applies only when the session flag is on and the activity is
        ' one of the four general leave codes.
        obj.IGNORE_OTRatesFor_COMP_VAC_SICK_HOL = CBool(Session("IGNORE_OTRatesFor_COMP_VAC_SICK_HOL")) AndAlso (Activity = Session("gs_DefaultGENVAC") Or Activity = Session("gs_DefaultGENSICK") Or Activity = Session("gs_DefaultGENHOL") Or Activity = Session("gs_DefaultGENCOMP"))

        'check if the EmployeeID is authorized to log time against the selected budgetid
        'Selected BudgetID
        Dim _BudgetID As String
        Dim _use_EmpfromBudgetOnly As Short
        ' An unknown project ID stops the insert with a message that uses the custom project
        ' label.
        If Me.cmbViewBy.SelectedIndex = 0 Or Me.cmbViewBy.SelectedIndex = 1 Then
            If obj.ProjectTable Is Nothing OrElse obj.ProjectTable.Rows.Count = 0 Then
                rtnMessage = "The " & Session("gs_Project_CusLabels_0") & " id was not found."
                Return False
            End If
            _BudgetID = CStr(obj.ProjectTable.Rows(0).Item("BudgetID") & "")
            _use_EmpfromBudgetOnly = CShort(obj.ProjectTable.Rows(0).Item("Use_EmpfromBudgetOnly") & "")
            ' -1 is True stored as a number. The restriction applies only when the project also
            ' has a budget ID.
            If _use_EmpfromBudgetOnly = -1 And _BudgetID <> "" Then
                Dim _SQL As String
                Dim _cmd As OleDb.OleDbCommand
                Dim _dr As OleDb.OleDbDataReader
                ' The employee is first looked for directly in the budget's activity rows. If not
                ' found there, the employee is looked for through employee groups linked to the
                ' budget, and only a miss in both queries refuses the entry.
                _SQL = "SELECT EmployeeID FROM BudgetActivity WHERE "
                _SQL &= "BudgetID = '" & fp_SqlText(_BudgetID) & "' AND "
                _SQL &= "EmployeeID = '" & fp_SqlText(obj.EmployeeID) & "';"

                _cmd = New OleDb.OleDbCommand(_SQL, Session("cnGlobal"))
                _dr = _cmd.ExecuteReader
                If Not _dr.Read Then
                    'the user is not in the table
                    _dr.Close()
                    _SQL = "SELECT EmployeeGroupDetail.EmployeeID FROM BudgetActivity INNER JOIN EmployeeGroupDetail "
                    _SQL &= "ON BudgetActivity.EGID = EmployeeGroupDetail.EGID WHERE "
                    ' This query uses the budget ID as a literal and the employee ID as a
                    ' positional ? parameter. OleDb binds parameters by position, so the single
                    ' parameter added next fills the only placeholder.
                    _SQL &= "((BudgetActivity.BudgetID = '" & fp_SqlText(_BudgetID) & "') AND (EmployeeGroupDetail.EmployeeID = ?));"
                    _cmd.CommandText = _SQL
                    _cmd.Parameters.AddWithValue("@EmployeeID", obj.EmployeeID & "")
                    _dr = _cmd.ExecuteReader
                    If Not _dr.Read Then
                        'the user is not in the budget
                        If Not _dr.IsClosed Then _dr.Close()
                        _dr = Nothing
                        _cmd = Nothing
                        rtnMessage = "You are not allowed to record time against this " & Session("gs_Project_CusLabels_0") _
                                          & ". REASON: The " & Session("gs_Project_CusLabels_0") & " has a " _
                                          & Session("Budget_CustomLabel") & " associated to it. Also, the " _
                                          & Session("gs_Project_CusLabels_0") & " settings have been restricted to time entry to those " _
                                          & Session("gs_Employee_CusLabels_0") & " who are listed in the budget. Your " _
                                          & Session("gs_Employee_CusLabels_0") & " id is not a part of that budget and therfore is restricted."
                        Return False
                    Else
                        _dr.Close()
                    End If
                End If
                If Not _dr.IsClosed Then _dr.Close()
                _dr = Nothing
                _cmd = Nothing
            End If
        End If

        If Session("gi_TEAllowDescriptionEdit") = True Then
            ' Descriptions longer than 50 characters are cut to their first 50 when description
            ' edits are allowed; otherwise the object's description is not set here.
            If pTEDescription <> String.Empty AndAlso pTEDescription.Length > 50 Then
                pTEDescription = pTEDescription.Substring(0, 50)
            End If
            obj.Description = pTEDescription
        End If

        obj.GeneralTimeEntry = New GALNOREX.GALNOREX_TimeEntry.GeneralTimeEntry(Session("cnGlobal"))
        obj.GetCorrectRates = New GALNOREX.GALNOREX_TimeEntry.RatesForTimeEntry(Session("cnGlobal"))
        obj.IsOverTime = False
        obj.ExtraWork = 0
        ' Billable comes from the first activity row, so an activity ID that matches no row fails
        ' here.
        obj.Billable = CInt(obj.ActivityTable.Rows(0).Item("ActivityBillable"))
        obj.Tax1 = 0
        obj.Tax2 = 0
        obj.Tax3 = 0

        ' Start and stop are both 8:00 AM today; the entry's hours come from aHours and TEHours
        ' instead.
        obj.StartTime = CDate(Now.ToShortDateString & " " & "8:00 AM")
        obj.StopTime = CDate(Now.ToShortDateString & " " & "8:00 AM")

        If pHours <> "" Then
            obj.aHours = CDbl(pHours)
            obj.TEHours = CDbl(pHours)
        End If
        ' An empty increment falls back to 0.25 and is stored back into the session.
        If Session("MinTimeIncrement") = "" Then Session("MinTimeIncrement") = "0.25"
        obj.MinimumTimeIncrement = CDec(Session("MinTimeIncrement"))
        obj.IsApproved = False
        obj.TEDate = CDate("#" & pDate & "#")
        obj.ApprovalStatus = 0

        ' The object's return message is copied even on success. Its inserted IDs are appended
        ' with a comma separator, so several saves in one request build a single list.
        Dim userAdded As Boolean = obj.InsertTimeEntry
        rtnMessage = obj.ReturnMessage
        If fs_InsertedGUIDArray = "" Then
            fs_InsertedGUIDArray = obj.InsertedGUIDArray
        Else
            fs_InsertedGUIDArray = fs_InsertedGUIDArray & "," & obj.InsertedGUIDArray
        End If
        Return userAdded
    End Function
    Protected Sub lnkSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkSave.Click
        fp_Save()
    End Sub
    ''' <summary>
    ''' Runs after the click handlers. For restricted non-supervisor users it forces the employee
    ''' box to their own ID. It can reload the lookup lists for the employee, then builds the picker
    ''' links with the current permissions, employee and filter state for the view selected at that
    ''' moment.
    ''' </summary>
    Protected Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreRender

        If Session("gs_UserID") <> "" And Session("gs_UserID").ToString.ToUpper <> "SUPERVISOR" Then
            If Session("giTERUDNUrTEs") = False Then

                If Session("gi_TEAllow_RUD_EmpMNGR") = True Then
                    ' Users allowed as managers keep the employee box editable even without the
                    ' right to see everyone's entries.
                    GoTo SkipResettingTxtBox
                End If
                txtEmpProj.Text = Session("gs_UserID")
                txtEmpProj.ReadOnly = True
            End If
SkipResettingTxtBox:
            'Added the condition also as we pass whether the project control is to be used is passed as request.querystring("useProjCtrl"), but this does the 
            'same thing. so we dont need it.

            If Session("UseProjectCtrl") IsNot Nothing AndAlso Session("UseProjectCtrl") = "True" Then
                ' With project control on, the project and activity lists are rebuilt for the
                ' current employee before rendering, reusing the text-changed handler with empty
                ' arguments.
                txtEmpProj_TextChanged(txtEmpProj, Nothing)
            End If
        End If

        Dim CurrentEmployeeID As String = String.Empty
        Dim CurrentProjectID As String = String.Empty
        ' The employee ID is URL-encoded and single quotes become %27, so A B'C becomes A+B%27C.
        ' The employee and project links then also turn each % into %25.
        CurrentEmployeeID = fp_UrlText(txtEmpProj.Text)
        CurrentProjectID = ""

        If cmbViewBy.SelectedIndex = 0 Then
            lblEmpProj.Text = Session("gs_Employee_CusLabels_0")
            ' The ' + currentProjectCell + ' piece ends the script string, so the browser adds the
            ' current value of that variable to the URL when the link is clicked.
            lstcmbEmp1.Attributes.Add("href", "javascript:OpenCustomizedPage('frmList.aspx?frm=st&txtBx=1&ReqObj=0&EmpMNGR=" & Session("gi_TEAllow_RUD_EmpMNGR") & "&TERUDNUrTEs=" & Session("giTERUDNUrTEs") & "&cEID=" & CurrentEmployeeID.Replace("%", "%25") & "&CRul=True" & "&cPID=" & CurrentProjectID & "&PC=" & Session("UseProjectCtrl") & "&reqtextbxName=txtEmpProj&flts=" & chkFilters.Checked & "','List_Form','status=1,top=20,left=70,toolbar=0,width=590,height=610,scrollbars=1,resizable=0')")
            lstProject.Attributes.Add("href", "javascript:OpenCustomizedPage('frmList.aspx?frm=st&txtBx=2&ReqObj=0&EmpMNGR=" & Session("gi_TEAllow_RUD_EmpMNGR") & "&TERUDNUrTEs=" & Session("giTERUDNUrTEs") & "&cEID=" & CurrentEmployeeID.Replace("%", "%25") & "&CRul=True" & "&cPID=" & CurrentProjectID & "&PC=" & Session("UseProjectCtrl") & "&reqtextbxName=' + currentProjectCell + '&flts=" & chkFilters.Checked & "','List_Form','status=1,top=20,left=70,toolbar=0,width=580,height=600,scrollbars=1,resizable=0')")
        ElseIf cmbViewBy.SelectedIndex = 1 Then
            lblEmpProj.Text = Session("VNDRCustonLabel")
            lstcmbEmp1.Attributes.Add("href", "javascript:OpenCustomizedPage('frmList.aspx?frm=st&txtBx=1&ReqObj=2&EmpMNGR=" & Session("gi_TEAllow_RUD_EmpMNGR") & "&TERUDNUrTEs=" & Session("giTERUDNUrTEs") & "&cEID=" & CurrentEmployeeID.Replace("%", "%25") & "&CRul=True" & "&cPID=" & CurrentProjectID & "&PC=" & Session("UseProjectCtrl") & "&reqtextbxName=txtEmpProj&flts=" & chkFilters.Checked & "' ,'List_Form','status=1,top=20,left=70,toolbar=0,width=590,height=610,scrollbars=1,resizable=0')")
            lstProject.Attributes.Add("href", "javascript:OpenCustomizedPage('frmList.aspx?frm=st&txtBx=2&ReqObj=2&EmpMNGR=" & Session("gi_TEAllow_RUD_EmpMNGR") & "&TERUDNUrTEs=" & Session("giTERUDNUrTEs") & "&cEID=" & CurrentEmployeeID.Replace("%", "%25") & "&CRul=True" & "&cPID=" & CurrentProjectID & "&PC=" & Session("UseProjectCtrl") & "&reqtextbxName=' + currentProjectCell + '&flts=" & chkFilters.Checked & "','List_Form','status=1,top=20,left=70,toolbar=0,width=580,height=600,scrollbars=1,resizable=0')")
        End If
        ' The activity picker opens with window.open, takes focus and returns false so the link
        ' itself does not navigate. ReqObj comes from the view index, and cPID is taken from the
        ' browser variable currentProjectValue when the link is clicked.
        lstActivity.Attributes.Add("onclick", "javascript:var Nwnd= window.open('../TimeExpense/frmList.aspx?frm=st&txtBx=3&ReqObj=" & CStr(cmbViewBy.SelectedIndex) & "&EmpMNGR=" & Session("gi_TEAllow_RUD_EmpMNGR") & "&TERUDNUrTEs=" & Session("giTERUDNUrTEs") & "&cEID=" & CurrentEmployeeID & "&CRul=True" & "&cPID=' + currentProjectValue + '&PC=" & Session("UseProjectCtrl") & "&reqtextbxName=' + currentActivityCell + '&flts=" & chkFilters.Checked & "','List_Form','status=1,top=20,left=70,toolbar=0,width=720,height=580,scrollbars=1,resizable=0');Nwnd.focus();return false;")
    End Sub

    ''' <summary>
    ''' Updates one existing entry by its ID and returns whether the update succeeded. It applies
    ''' the same zero-hour, date-window and negative checks as saveTimeEntry, then loads the stored
    ''' entry. If the activity changed, the tax rates and billable flag come from the new activity.
    ''' The new hours, description and date are applied, and the stored hours are passed to
    ''' UpdateTimeEntry.
    ''' </summary>
    Private Function updateTimeEntry(ByVal pDate As String, ByVal pHours As String, ByVal pActivity As String, ByVal pEmployee As String, ByVal pProject As String, ByVal pTEDescription As String, ByVal pTEID As String, ByRef rtnMessage As String) As Boolean
        Dim TEDate As String = pDate

        If CBool(GALNOREX.mdlGProc.gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "ALLOW_ZERO_HR_TE", "1", False, "")) = False And CDbl(pHours) = 0 Then
            rtnMessage = " Zero hour Time Entry is not allowed."
            Exit Function
        End If

        Dim dayDiff As Integer = CInt(DateDiff(DateInterval.Day, CDate(TEDate), CDate(Now.ToShortDateString)))
        If Session("giTEAdjustDateBeyondSystemSettings") = False Then
            Dim dateOlderThan As Integer = CInt(Session("DATE_ENT_OLDER"))
            Dim dateGreaterThan As Integer = CInt(Session("DATE_ENT_GREATER"))
            Select Case dayDiff
                Case 0
                    'No Problem. Security check Past

                Case Is > 0
                    If dayDiff <= dateOlderThan Then
                        'No Problem. Security check Past
                    Else
                        rtnMessage = "Your securtiy settings restrict you from recording a time entry \n"
                        rtnMessage = rtnMessage & "that is more than " & dateOlderThan & " days old."
                        Return False
                    End If
                Case Is < 0
                    If (dayDiff * -1) <= dateGreaterThan Then 'Multiplied by -1 to make it +ve.
                        'No Problem. Security check Past
                    Else
                        rtnMessage = "Your securtiy settings restrict you from recording a time entry \n"
                        rtnMessage = rtnMessage & "that is more than " & dateGreaterThan & " days in advance."
                        Return False
                    End If
            End Select
        End If
        If Session("AllowNegTE") = False And (CDbl(pHours) < 0 Or CDbl(pHours) < 0) Then
            Return False
        End If
        If rtnMessage <> "" Then
            Return False
        End If
        Dim Activity As String = pActivity

        Dim obj As GALNOREX.GALNOREX_TimeEntry.TimeEntry
        Session("gs_DefaultGENVAC") = GALNOREX.mdlGProc.gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "MODULE_ACTIVITY_VAC", "GEN:VAC", False, "")
        Session("gs_DefaultGENSICK") = GALNOREX.mdlGProc.gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "MODULE_ACTIVITY_SICK", "GEN:SICK", False, "")
        Session("gs_DefaultGENHOL") = GALNOREX.mdlGProc.gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "MODULE_ACTIVITY_HOL", "GEN:HOL", False, "")
        Session("gs_DefaultGENCOMP") = GALNOREX.mdlGProc.gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "MODULE_ACTIVITY_COMP", "GEN:COMP", False, "")
        If Session("gs_DataProvider").ToString.ToUpper = "JET" Then
            obj = New GALNOREX.GALNOREX_TimeEntry.TimeEntry(Session("cnGlobal"), GALNOREX.BQENUMS.DORVEDOR_DataBaseType.MSAccess)
        Else
            obj = New GALNOREX.GALNOREX_TimeEntry.TimeEntry(Session("cnGlobal"), GALNOREX.BQENUMS.DORVEDOR_DataBaseType.SQL)
        End If
        ' The stored entry is loaded first, so OldHours below holds the hours in the database
        ' before the grid value replaces them.
        obj.TEID = pTEID
        obj.GetTimeEntryDetails("")
        obj.ActivityTable = GALNOREX.mdlGProc.gf_GetDataTable(CType(Session("cnGlobal"), OleDbConnection), "Select * FROM Activity WHERE ActivityID='" & fp_SqlText(pActivity) & "'", 0, 10, 10, False)
        If cmbViewBy.SelectedIndex = 0 Or cmbViewBy.SelectedIndex = 1 Then
            obj.EmployeeTable = GALNOREX.mdlGProc.gf_GetDataTable(CType(Session("cnGlobal"), OleDbConnection), "Select * FROM Employee WHERE EmployeeID='" & fp_SqlText(pEmployee) & "'", 0, 10, 10, False)
            obj.ProjectTable = GALNOREX.mdlGProc.gf_GetDataTable(CType(Session("cnGlobal"), OleDbConnection), "Select * FROM Project WHERE ProjectID='" & fp_SqlText(pProject) & "'", 0, 10, 10, False)
        Else
            obj.EmployeeTable = GALNOREX.mdlGProc.gf_GetDataTable(CType(Session("cnGlobal"), OleDbConnection), "Select * FROM Employee WHERE EmployeeID='" & fp_SqlText(pEmployee) & "'", 0, 10, 10, False)
            obj.ProjectTable = GALNOREX.mdlGProc.gf_GetDataTable(CType(Session("cnGlobal"), OleDbConnection), "Select * FROM Project WHERE ProjectID='" & fp_SqlText(pProject) & "'", 0, 10, 10, False)
        End If


        Dim OldHours As Double
        OldHours = obj.aHours

        ' When the activity is unchanged, the stored taxes and billable flag are kept. When it
        ' changed, they come from the new activity's first row, with a missing tax rate becoming
        ' 0.
        If obj.ActivityID = pActivity Then
        ElseIf obj.ActivityTable IsNot Nothing Then
            ' *** get the info for the activity ***   
            If Not IsDBNull(obj.ActivityTable.Rows(0).Item("Tax1_Rate")) Then
                obj.Tax1 = obj.ActivityTable.Rows(0).Item("Tax1_Rate")
            Else
                obj.Tax1 = 0
            End If

            If Not IsDBNull(obj.ActivityTable.Rows(0).Item("Tax2_Rate")) Then
                obj.Tax2 = obj.ActivityTable.Rows(0).Item("Tax2_Rate")
            Else
                obj.Tax2 = 0
            End If

            If Not IsDBNull(obj.ActivityTable.Rows(0).Item("Tax3_Rate")) Then
                obj.Tax3 = obj.ActivityTable.Rows(0).Item("Tax3_Rate")
            Else
                obj.Tax3 = 0
            End If

            obj.Billable = CInt(obj.ActivityTable.Rows(0).Item("ActivityBillable"))
        End If


        ' Without description-edit rights, the description is reset to the activity's own
        ' description.
        If Session("gi_TEAllowDescriptionEdit") = True Then
            obj.Description = pTEDescription
        Else
            obj.Description = obj.ActivityTable.Rows(0).Item("ActivityDescription")
        End If

        obj.IGNORE_OTRatesFor_COMP_VAC_SICK_HOL = Session("IGNORE_OTRatesFor_COMP_VAC_SICK_HOL")

        If pHours <> "" Then obj.aHours = CDbl(pHours) : obj.TEHours = CDbl(pHours)
        If Session("MinTimeIncrement") = "" Then Session("MinTimeIncrement") = "0.25"
        obj.MinimumTimeIncrement = CDec(Session("MinTimeIncrement"))
        ' Approved entries cannot be changed without posted-edit rights. Exit Function returns
        ' False with no message.
        If obj.IsApproved Then
            If Session("gi_TEAllowPostedEdit") = False Then
                Exit Function
            End If
        End If
        obj.TEDate = CDate("#" & TEDate & "#")

        ' UpdateTimeEntry receives the hours stored before this edit.
        Dim IsUpdated As Boolean = obj.UpdateTimeEntry(OldHours)
        Return IsUpdated
    End Function

    ''' <summary>
    ''' Deletes the entry with the given ID through a time entry object for the session's provider.
    ''' The result is not checked, and the following fp_Refresh shows whether the entry is gone.
    ''' </summary>
    Private Sub fp_Delete(ByVal pTEID As String)
        Dim delObj As GALNOREX.GALNOREX_TimeEntry.TimeEntry

        If Session("gs_DataProvider").ToString.ToUpper = "JET" Then
            delObj = New GALNOREX.GALNOREX_TimeEntry.TimeEntry(Session("cnGlobal"), GALNOREX.BQENUMS.DORVEDOR_DataBaseType.MSAccess)
        Else
            delObj = New GALNOREX.GALNOREX_TimeEntry.TimeEntry(Session("cnGlobal"), GALNOREX.BQENUMS.DORVEDOR_DataBaseType.SQL)
        End If

        delObj.DeleteTimeEntry(pTEID)
    End Sub
    Private Function fp_SqlText(ByVal pValue As String) As String
        'doubles the quotes so the value can be placed inside a SQL string literal
        If pValue Is Nothing Then Return ""
        ' Example: A'B becomes A''B, and Nothing becomes an empty string.
        Return pValue.Replace("'", "''")
    End Function
    Private Function fp_UrlText(ByVal pValue As String) As String
        'encodes the value so it can be placed in a query string inside a script string
        If pValue Is Nothing Then Return ""
        Return HttpUtility.UrlEncode(pValue).Replace("'", "%27")
    End Function
    ''' <summary>
    ''' Collects every non-empty entry ID on the sheet and hands them to SubmitForm.aspx through
    ''' session keys. If the sheet has no saved entries, it shows an alert instead of redirecting.
    ''' </summary>
    Private Sub fp_SubmitAll()
        MaintainScrollPositionOnPostBack = False

        Session("SubmitTEIDs") = Nothing
        Session("SubmitFilterOn") = Nothing

        'Step 1: Get the selected list
        Dim arrayList(dtNew.Rows.Count - 1) As String
        Dim lastCount As Integer
        For i As Integer = 0 To dtNew.Rows.Count - 1
            Dim dr As DataRow
            dr = dtNew.Rows(i)
            For j As Integer = 0 To 6
                'J is the day of week or the H value that is saved in the table key = TEID0..TEID6
                'Pick the TEID off the datatable if the TEID is not null or blank add to array
                If Not IsDBNull(dr("TEID" & CStr(j))) Then
                    If dr("TEID" & CStr(j)) <> "" Then
                        If lastCount > dtNew.Rows.Count - 1 Then
                            ' The array starts with one slot per row and grows one slot at a time
                            ' once it is full. Two rows with all seven days saved give 14 IDs,
                            ' which is more than the 2 starting slots.
                            ReDim Preserve arrayList(lastCount)
                        End If
                        arrayList(lastCount) = dr("TEID" & CStr(j)) & ""
                        lastCount = lastCount + 1
                    End If
                End If
            Next
        Next
        ' Trims the array to the IDs actually found. With none, the upper bound becomes -1 and the
        ' length 0, which triggers the alert.
        ReDim Preserve arrayList(lastCount - 1)
        If arrayList.Length < 1 Then
            Page.ClientScript.RegisterClientScriptBlock(GetType(TimeExpense_SimpleTE), "Alert Message", "<script language=Javascript> alert('There are no saved time entries on this sheet.'); </script>")
        Else
            ' SubmitTEIDs, SubmitFilterOn and SIMPLETE are the session keys SubmitForm.aspx
            ' receives from this page.
            Session.Add("SubmitTEIDs", arrayList)
            Session.Add("SubmitFilterOn", chkFilters.Checked)
            Session.Add("SIMPLETE", True)
            fp_SaveDisplaySettings()

            MaintainScrollPositionOnPostBack = False
            Response.Redirect("SubmitForm.aspx")
            MaintainScrollPositionOnPostBack = True
        End If
    End Sub
    ''' <summary>
    ''' Saves the view as comma-separated fields: view index, employee text, month index, day index,
    ''' year index, and the filter flag as a number. For example 0,E1,2,14,5,-1, where -1 is True. A
    ''' comma inside the employee ID would shift the later fields. Errors are ignored.
    ''' </summary>
    Private Sub fp_SaveDisplaySettings()
        Try
            Dim uid As String = Session("gs_UserID").ToUpper
            Dim sReturn As String = cmbViewBy.SelectedIndex
            sReturn = sReturn & "," & txtEmpProj.Text
            sReturn = sReturn & "," & ddMonth.SelectedIndex
            sReturn = sReturn & "," & ddDay.SelectedIndex
            sReturn = sReturn & "," & ddYear.SelectedIndex
            sReturn = sReturn & "," & CInt(chkFilters.Checked)

            GALNOREX.mdlGProc.gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "TCST_DisplaySettings", sReturn, True, uid)
        Catch ex As Exception
        End Try
    End Sub
    Protected Sub cmdSubmit_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdSubmit.Click
        fp_SubmitAll()
    End Sub
    Protected Sub lnkSubmit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkSubmit.Click
        fp_SubmitAll()
    End Sub
    ''' <summary>
    ''' Restores the saved view, employee, date indexes and filter flag, read back in the same field
    ''' order fp_SaveDisplaySettings writes. Without saved settings the dropdowns are set to today.
    ''' On Error Resume Next means a bad field skips only that assignment.
    ''' </summary>
    Private Sub fp_GetLastUserInfo()

        On Error Resume Next
        Dim uid As String = UCase(Session("gs_UserID"))
        Dim searchCriterias As String = GALNOREX.mdlGProc.gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "TCST_DisplaySettings", "0", True, uid)
        Dim slectedSearchCriteria() As String = Split(searchCriterias, ",")
        If UBound(slectedSearchCriteria) > 2 Then
            cmbViewBy.Items(0).Text = Session("gs_Employee_CusLabels_0")
            cmbViewBy.Items(1).Text = Session("VNDRCustonLabel")
            cmbViewBy.SelectedIndex = CInt(slectedSearchCriteria(0))
            If cmbViewBy.SelectedIndex = 0 Then
                lblEmpProj.Text = Session("gs_Employee_CusLabels_0")
            Else
                lblEmpProj.Text = Session("VNDRCustonLabel")
            End If
            ' Restricted users keep the own ID set by the security step; only users who may see
            ' others get the saved employee back.
            If Session("giTERUDNUrTEs") = False Then

            Else
                txtEmpProj.Text = slectedSearchCriteria(1)

            End If

            ddMonth.SelectedIndex = CInt(slectedSearchCriteria(2))
            ddDay.SelectedIndex = CInt(slectedSearchCriteria(3))
            ddYear.SelectedIndex = CInt(slectedSearchCriteria(4))
            chkFilters.Checked = CBool(slectedSearchCriteria(5))
        Else
            ' Today's month and day are chosen by index, which assumes the lists start at 1 in
            ' index 0; the year is chosen by value.
            ddMonth.SelectedIndex = System.DateTime.Now.Month - 1
            ddDay.SelectedIndex = System.DateTime.Now.Day - 1
            ddYear.SelectedValue = System.DateTime.Now.Year
        End If
    End Sub
    ''' <summary>
    ''' Copies a picked calendar date into the three dropdowns and hides the calendar. Dates before
    ''' the dropdowns' earliest year, or in a year ddYear lacks, are ignored and leave the calendar
    ''' as it is.
    ''' </summary>
    Protected Sub Calendar1_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Calendar1.SelectionChanged

        Dim SelectedDate As Date
        SelectedDate = Calendar1.SelectedDate

        If DateAndTime.Year(SelectedDate) < 1980 Or ddYear.Items.FindByValue(CStr(DateAndTime.Year(SelectedDate))) Is Nothing Then
            Exit Sub
        End If

        ddMonth.SelectedValue = DateAndTime.Month(SelectedDate)
        ddDay.SelectedValue = DateAndTime.Day(SelectedDate)
        ddYear.SelectedValue = DateAndTime.Year(SelectedDate)
        Calendar1.Style("visibility") = "hidden"
    End Sub

    Protected Sub Calendar1_VisibleMonthChanged(ByVal sender As Object, ByVal e As MonthChangedEventArgs) Handles Calendar1.VisibleMonthChanged
        ' Paging through months posts back, so the calendar is kept visible until a date is
        ' picked.
        Calendar1.Style("visibility") = "visible"
    End Sub
    ''' <summary>
    ''' Rebuilds the project and activity lookup lists for the employee now in the box and saves the
    ''' display settings. It runs as the text box's change handler and also from Page_PreRender when
    ''' project control is on.
    ''' </summary>
    Protected Sub txtEmpProj_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtEmpProj.TextChanged

        Session("ItemID") = txtEmpProj.Text
        ' When no focus target is set, focus goes to the project box of the grid's first data row.
        If Session("gs_STFocusID") = "" Then Session("gs_STFocusID") = "gridTESimple_ctl02_txtProjectID"

        obj_GetDataTable.CurrentEmployeeID = txtEmpProj.Text
        obj_GetDataTable.CurrentUserLoggedIn = Session("gs_UserID")
        obj_GetDataTable.EmpFilter = Session("gs_EmpFilter")
        obj_GetDataTable.FiltersONOFF = chkFilters.Checked
        obj_GetDataTable.ProjectFieldNames = "ProjectID + ';.' + ProjectName"
        If Session("MaximumRecords") IsNot Nothing Then
            obj_GetDataTable.MaximumRecords = CInt(Session("MaximumRecords"))
        Else
            obj_GetDataTable.MaximumRecords = 1000
        End If
        If Session("UseProjectCtrl") IsNot Nothing Then
            obj_GetDataTable.ProjectControl = CBool(Session("UseProjectCtrl"))
        Else
            obj_GetDataTable.ProjectControl = False
        End If
        obj_GetDataTable.GetAllEmployeeData = CBool(Session("giTERUDNUrTEs"))
        obj_GetDataTable.EmployeeManagerSecurity = CBool(Session("gi_TEAllow_RUD_EmpMNGR"))
        Session("TcSTProjectTableAJAX") = obj_GetDataTable.GetDataTable(GALNOREX.BQENUMS.DORVEDOR_TableName.Projects, GALNOREX.BQENUMS.DORVEDOR_Status.Active, GALNOREX.BQENUMS.DORVEDOR_CallingPage.TimeCardPage)
        Session("TcSTActivityTableAJAX") = obj_GetDataTable.GetDataTable(GALNOREX.BQENUMS.DORVEDOR_TableName.Activities, GALNOREX.BQENUMS.DORVEDOR_Status.Active, GALNOREX.BQENUMS.DORVEDOR_CallingPage.TimeCardPage)
        fp_SaveDisplaySettings()

    End Sub
    ''' <summary>
    ''' Handles a postback raised from a grid row's project box. It moves focus to that row's
    ''' activity box and rebuilds all four lookup lists with the row's project as the current
    ''' project.
    ''' </summary>
    Private Sub gridPostBack(ByVal pProjectID As String, ByVal pSenderID As String)

        ' Replacing the control-name part of the sender's client ID keeps the row prefix, so
        ' gridTESimple_ctl03_txtProjectID becomes gridTESimple_ctl03_txtActivityID.
        Session("gs_STFocusID") = pSenderID.Replace("txtProjectID", "txtActivityID")

        obj_GetDataTable.CurrentEmployeeID = txtEmpProj.Text
        obj_GetDataTable.CurrentProjectID = pProjectID
        obj_GetDataTable.CurrentUserLoggedIn = Session("gs_UserID")
        obj_GetDataTable.EmpFilter = Session("gs_EmpFilter")
        obj_GetDataTable.FiltersONOFF = chkFilters.Checked
        obj_GetDataTable.ProjectFieldNames = "ProjectID + ';.' + ProjectName"
        If Session("MaximumRecords") IsNot Nothing Then
            obj_GetDataTable.MaximumRecords = CInt(Session("MaximumRecords"))
        Else
            obj_GetDataTable.MaximumRecords = 1000
        End If
        If Session("UseProjectCtrl") IsNot Nothing Then
            obj_GetDataTable.ProjectControl = CBool(Session("UseProjectCtrl"))
        Else
            obj_GetDataTable.ProjectControl = False
        End If
        obj_GetDataTable.GetAllEmployeeData = CBool(Session("giTERUDNUrTEs"))
        obj_GetDataTable.EmployeeManagerSecurity = CBool(Session("gi_TEAllow_RUD_EmpMNGR"))
        Session("TcSTEmployeeTableAJAX") = obj_GetDataTable.GetDataTable(GALNOREX.BQENUMS.DORVEDOR_TableName.Employees, GALNOREX.BQENUMS.DORVEDOR_Status.Active, GALNOREX.BQENUMS.DORVEDOR_CallingPage.TimeCardPage)
        Session("TcSTVendorTableAJAX") = obj_GetDataTable.GetDataTable(GALNOREX.BQENUMS.DORVEDOR_TableName.Vendors, GALNOREX.BQENUMS.DORVEDOR_Status.Active, GALNOREX.BQENUMS.DORVEDOR_CallingPage.TimeCardPage)
        Session("TcSTProjectTableAJAX") = obj_GetDataTable.GetDataTable(GALNOREX.BQENUMS.DORVEDOR_TableName.Projects, GALNOREX.BQENUMS.DORVEDOR_Status.Active, GALNOREX.BQENUMS.DORVEDOR_CallingPage.TimeCardPage)
        Session("TcSTActivityTableAJAX") = obj_GetDataTable.GetDataTable(GALNOREX.BQENUMS.DORVEDOR_TableName.Activities, GALNOREX.BQENUMS.DORVEDOR_Status.Active, GALNOREX.BQENUMS.DORVEDOR_CallingPage.TimeCardPage)

    End Sub
    Protected Sub cmdClose_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdClose.Click
        fp_NavigateToHome()
    End Sub
    Protected Sub lnkClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkClose.Click
        fp_NavigateToHome()
    End Sub
    ''' <summary>
    ''' Leaves the page. It saves the display settings, clears this page's focus and loaded flag,
    ''' and runs LogoutNavigator in the browser. The shared permission keys are removed only when
    ''' none of the three other time card pages' loaded flags are present in the session.
    ''' </summary>
    Private Sub fp_NavigateToHome()

        If Session("IS_FRMTC2_LOADED") Is Nothing And Session("IS_FRMTC1_LOADED") Is Nothing And Session("IS_FRMTIMER_LOADED") Is Nothing Then
            Session.Remove("giTEAllowUpdate")
            Session.Remove("giTEAllowDelete")
            Session.Remove("giTERUDNUrTEs")
            Session.Remove("giTEAccesTopEval")
            Session.Remove("giAllowPostTEs")
            Session.Remove("giAllowBN_NB")
            Session.Remove("giTEAllowPrint")
            Session.Remove("giTEAllowMemo")
            Session.Remove("giTEAllowAddNew")
            Session.Remove("gi_TEAllowPostedEdit")
            Session.Remove("gi_TEAllowBilledEdit")
            Session.Remove("gi_TEShowBill_CostRates")
            Session.Remove("gi_TEAllowDescriptionEdit")
            Session.Remove("IGNORE_OTRatesFor_COMP_VAC_SICK_HOL")
            Session.Remove("HideTaxFieldforTE")
            Session.Remove("gs_DefaultGENVAC")
            Session.Remove("gs_DefaultGENSICK")
            Session.Remove("gs_DefaultGENHOL")
            Session.Remove("gs_DefaultGENCOMP")
            Session.Remove("DATE_ENT_OLDER")
            Session.Remove("DATE_ENT_GREATER")
            Session.Remove("SHOW_START_STOP")
            Session.Remove("gi_allow_RUD_EmpMNGR")
            Session.Remove("gi_TEAllow_OT")
        End If
        Session.Remove("gs_STFocusID")
        fp_SaveDisplaySettings()
        MaintainScrollPositionOnPostBack = False

        ' IS_FRMST_LOADED is the flag Page_Load sets on every request.
        Session.Remove("IS_FRMST_LOADED")
        Page.ClientScript.RegisterClientScriptBlock(GetType(TimeExpense_SimpleTE), "Alert Message", "<script language=Javascript> LogoutNavigator(); </script>")
    End Sub

    ''' <summary>
    ''' Updates the ViewBy label for this request; Page_Load has already reset it to the employee
    ''' label.
    ''' </summary>
    Protected Sub cmbViewBy_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbViewBy.SelectedIndexChanged
        If cmbViewBy.SelectedIndex = 0 Then
            Session("ViewBy") = Session("gs_Employee_CusLabels_0")
        Else
            Session("ViewBy") = Session("VNDRCustonLabel")
        End If
    End Sub

    Protected Sub lnkNext_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkNext.Click
        fp_NextWeek()
    End Sub

    Protected Sub lnkPrevious_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkPrevious.Click
        fp_PreviousWeek()
    End Sub

    Protected Sub lnkNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkNew.Click
        fp_AddNewRow()
    End Sub

    ''' <summary>
    ''' Redirect with endResponse True stops the rest of this request, so no later handler or
    ''' PreRender code runs.
    ''' </summary>
    Protected Sub LnkEmpProjFilters_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LnkEmpProjFilters.Click
        Response.Redirect("../FilterPageEmployee.aspx", True)
    End Sub

    Protected Sub Page_PreRenderComplete(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreRenderComplete

    End Sub

End Class
