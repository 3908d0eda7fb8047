Imports GALNOREX.GALNOREX_TimeEntry.TimeEntry
Imports System.Globalization
Imports System.Data.OleDb
Partial Public Class TimeEntryPage
    Inherits System.Web.UI.Page

    Protected WithEvents txtTEOther1 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents chkSubmit As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents txtActivity As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtaHours As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtTEHours As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtTETax1 As Global.System.Web.UI.WebControls.TextBox

    ''' <summary>
    ''' Builds a time entry from the form and session settings, checks it against the date, hours
    ''' and budget rules, and returns the result of InsertTimeEntry. Any rejection returns False
    ''' before anything is inserted. The date and budget rejections first register a browser alert;
    ''' the hours rejections return with no message.
    ''' </summary>
    Private Function saveTimeEntry() As Boolean

        Dim ShortDate As String

        ' The day, month and year lists are joined in the order the current culture expects: month
        ' first only when the short date pattern is exactly M/d/yyyy, day first otherwise.
        ' Example: day 5 and month 3 give "3/5/…" under M/d/yyyy and "5/3/…" under any other
        ' pattern.
        If CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern <> "M/d/yyyy" Then
            ShortDate = ddDay2.SelectedValue & "/" & ddMonth2.SelectedValue & "/" & ddYear2.SelectedValue
        Else
            ShortDate = ddMonth2.SelectedValue & "/" & ddDay2.SelectedValue & "/" & ddYear2.SelectedValue
        End If

        Dim DateDiffOfTimeEntry As Integer
        ' Counts whole days from the entry date to today, so a past entry gives a positive number
        ' and a future entry a negative one. Example: an entry three days ago gives 3, and
        ' tomorrow gives -1.
        DateDiffOfTimeEntry = DateDiff(DateInterval.Day, _
                                      CDate(ShortDate), _
                                      CDate(Now.ToShortDateString), _
                                      FirstDayOfWeek.Sunday, _
                                      FirstWeekOfYear.Jan1)

        '==================================================================
        '==================================================================
        'UPDATED TO USE CORRECT TYPES OF VALUES FOR INTEGER IN SITUATION
        '==================================================================
        '==================================================================
        If Session("giTEAdjustDateBeyondSystemSettings") = False Then

            Dim iDefault As Integer
            Dim iWarning As Integer

            ' DATE_ENT_OLDER limits how many days back an entry may be dated, and DATE_ENT_GREATER
            ' limits how many days ahead.
            iDefault = CInt(Session("DATE_ENT_OLDER"))
            iWarning = CInt(Session("DATE_ENT_GREATER"))

            Select Case DateDiffOfTimeEntry
                ' An entry dated today passes without checking either limit.
                Case 0
                Case Is > 0
                    ' The limit itself is allowed. Example: with DATE_ENT_OLDER at 7, an entry 7
                    ' days old passes and one 8 days old is rejected.
                    If DateDiffOfTimeEntry > iDefault Then
                        Dim Msg As String
                        Msg = "Your securtiy settings restrict you from recording a time entry \n"
                        Msg = Msg & "that is more than " & iDefault & " days old."

                        ' The \n in the message becomes a line break inside the JavaScript alert
                        ' string. Both date branches register under the same key, but only one can
                        ' run per call because each returns.
                        Page.ClientScript.RegisterStartupScript(GetType(TC1_AJAX), "Alert1Message", "<script language=Javascript>alert('" & Msg & "') </script>")
                        Return False
                    End If

                Case Is < 0
                    ' The difference is negated to get the days ahead. Example: with
                    ' DATE_ENT_GREATER at 2, an entry 3 days ahead gives -3, and 3 > 2 rejects it.
                    If (0 - DateDiffOfTimeEntry) > iWarning Then
                        Dim Msg As String
                        Msg = "Your securtiy settings restrict you from recording a time entry \n"
                        Msg = Msg & "that is more than " & iWarning & " days in advance."
                        Page.ClientScript.RegisterStartupScript(GetType(TC1_AJAX), "Alert1Message", "<script language=Javascript>alert('" & Msg & "') </script>")
                        Return False
                    End If

            End Select

        End If

        ' A blank hours box takes the value of the other box, so filling either one is enough.
        ' When both are blank, both stay blank.
        If txtaHours.Text = "" Then
            txtaHours.Text = txtTEHours.Text
        End If
        If txtTEHours.Text = "" Then
            txtTEHours.Text = txtaHours.Text
        End If


        ' When negative entries are not allowed, blank or negative hours end the save silently
        ' with False.
        If Session("AllowNegTE") = False Then
            If txtaHours.Text.Trim = "" Or txtTEHours.Text.Trim = "" Then
                Return False
            End If
            If CDbl(txtaHours.Text.Trim) < 0 Or CDbl(txtTEHours.Text.Trim) < 0 Then
                Return False
            End If
        End If

        Dim _ActivityID As String = txtActivity.Text

        ' The four default leave activity IDs are read again from settings on every save and
        ' stored in the session for the check below.
        Session("gs_DefaultGENVAC") = GlobalProcedures.gf_GetSettings(CType(Session("cnGlobal"), System.Data.OleDb.OleDbConnection), "MODULE_ACTIVITY_VAC", "GEN:VAC", False, "")
        Session("gs_DefaultGENSICK") = GlobalProcedures.gf_GetSettings(CType(Session("cnGlobal"), System.Data.OleDb.OleDbConnection), "MODULE_ACTIVITY_SICK", "GEN:SICK", False, "")
        Session("gs_DefaultGENHOL") = GlobalProcedures.gf_GetSettings(CType(Session("cnGlobal"), System.Data.OleDb.OleDbConnection), "MODULE_ACTIVITY_HOL", "GEN:HOL", False, "")
        Session("gs_DefaultGENCOMP") = GlobalProcedures.gf_GetSettings(CType(Session("cnGlobal"), System.Data.OleDb.OleDbConnection), "MODULE_ACTIVITY_COMP", "GEN:COMP", False, "")

        ' The overtime-rate exemption is set only when three things hold: the activity is one of
        ' the four defaults, overtime is checked, and the session flag is already True. In every
        ' other case only the page-level flag is cleared, and the session value is left as it was.
        If (_ActivityID = Session("gs_DefaultGENVAC") Or _ActivityID = Session("gs_DefaultGENSICK") Or _ActivityID = Session("gs_DefaultGENHOL") Or _ActivityID = Session("gs_DefaultGENCOMP")) And chkOT.Checked = True And Session("IGNORE_OTRatesFor_COMP_VAC_SICK_HOL") = True Then
            Session("IGNORE_OTRatesFor_COMP_VAC_SICK_HOL") = True
            IGNORE_OTRatesFor_COMP_VAC_SICK_HOL = True
        Else
            IGNORE_OTRatesFor_COMP_VAC_SICK_HOL = False
        End If

        Dim objTimeEntry As GALNOREX.GALNOREX_TimeEntry.TimeEntry

        ' A JET provider selects the Access database type, and any other provider selects SQL.
        ' Both use the same session connection.
        If Session("gs_DataProvider").ToString.ToUpper = "JET" Then
            objTimeEntry = New GALNOREX.GALNOREX_TimeEntry.TimeEntry(CType(Session("cnGlobal"), OleDb.OleDbConnection), QUADANIA.DORVEDOR_DataBaseType.MSAccess)
        Else
            'PROCEED WITH ADO.NET
            objTimeEntry = New GALNOREX.GALNOREX_TimeEntry.TimeEntry(CType(Session("cnGlobal"), OleDb.OleDbConnection), QUADANIA.DORVEDOR_DataBaseType.SQL)

        End If

        objTimeEntry.AllowOverTime = Session("gi_TEAllow_OT")

        ' Apostrophes in the typed ID are doubled so that the ID stays a single SQL string
        ' literal.
        objTimeEntry.ActivityTable = GlobalProcedures.gf_GetDataTable(CType(Session("cnGlobal"), OleDb.OleDbConnection), "Select * FROM Activity WHERE ActivityID='" & txtActivity.Text.Replace("'", "''") & "'", 0, 10, 10, False)

        ' View indexes 0 and 2 hold the employee or vendor ID in txtEmpProj and the project ID in
        ' txtEmpProj2. Index 1 swaps the two boxes.
        If cmbViewBy.SelectedIndex = 0 Or cmbViewBy.SelectedIndex = 2 Then
            objTimeEntry.EmployeeTable = GlobalProcedures.gf_GetDataTable(CType(Session("cnGlobal"), OleDb.OleDbConnection), "Select * FROM Employee WHERE EmployeeID='" & txtEmpProj.Text.Replace("'", "''") & "'", 0, 10, 10, False)
            objTimeEntry.ProjectTable = GlobalProcedures.gf_GetDataTable(CType(Session("cnGlobal"), OleDb.OleDbConnection), "Select * FROM Project WHERE ProjectID='" & txtEmpProj2.Text.Replace("'", "''") & "'", 0, 10, 10, False)
        Else
            objTimeEntry.EmployeeTable = GlobalProcedures.gf_GetDataTable(CType(Session("cnGlobal"), OleDb.OleDbConnection), "Select * FROM Employee WHERE EmployeeID='" & txtEmpProj2.Text.Replace("'", "''") & "'", 0, 10, 10, False)
            objTimeEntry.ProjectTable = GlobalProcedures.gf_GetDataTable(CType(Session("cnGlobal"), OleDb.OleDbConnection), "Select * FROM Project WHERE ProjectID='" & txtEmpProj.Text.Replace("'", "''") & "'", 0, 10, 10, False)
        End If


        objTimeEntry.IGNORE_OTRatesFor_COMP_VAC_SICK_HOL = IGNORE_OTRatesFor_COMP_VAC_SICK_HOL

        ' The budget restriction is only checked in views 0 and 2, and only when the project
        ' lookup returned a row.
        If (cmbViewBy.SelectedIndex = "0" Or cmbViewBy.SelectedIndex = "2") AndAlso objTimeEntry.ProjectTable.Rows.Count > 0 Then

            Dim BudgetID As String
            Dim UIE_EfB As Short

            ' Appending an empty string turns a null BudgetID into "", which the test below treats
            ' as no budget.
            BudgetID = objTimeEntry.ProjectTable.Rows(0).Item("BudgetID") & ""
            UIE_EfB = objTimeEntry.ProjectTable.Rows(0).Item("Use_EmpfromBudgetOnly") & ""

            ' Time is restricted to budget members only when the project flag is nonzero and a
            ' budget ID is present.
            If UIE_EfB = True And Not BudgetID = "" Then
                'IF THE CHECBOX IS CHECKED THEN CHECK TO SEE IPF THE EMPLOYEE ID 
                'CAN RECORDE TIME AGAINST THE BUDGET
                Dim sSQL As String
                ' OleDb parameters are matched by position, not by name, so BudgetID must be added
                ' before EmployeeID.
                sSQL = "SELECT EmployeeID FROM BudgetActivity WHERE "
                sSQL = sSQL & "BudgetID = ? AND "
                sSQL = sSQL & "EmployeeID = ?;"
                Dim cmd00 As New OleDbCommand(sSQL, CType(Session("cnGlobal"), OleDb.OleDbConnection))
                cmd00.Parameters.AddWithValue("@BudgetID", BudgetID)
                cmd00.Parameters.AddWithValue("@EmployeeID", objTimeEntry.EmployeeID & "")
                Dim dr01 As OleDbDataReader
                dr01 = cmd00.ExecuteReader()
                ' An employee listed directly in the budget passes. Otherwise the employee is
                ' looked up again through membership in an employee group that is attached to the
                ' budget.
                If Not dr01.Read Then
                    'NO EMPLOYEE FOUND IN BUDGET ACTIVITY
                    dr01.Close()
                    sSQL = "SELECT EmployeeGroupDetail.EmployeeID FROM BudgetActivity INNER JOIN EmployeeGroupDetail "
                    sSQL = sSQL & "ON BudgetActivity.EGID = EmployeeGroupDetail.EGID WHERE "
                    sSQL = sSQL & "((BudgetActivity.BudgetID = ?) AND (EmployeeGroupDetail.EmployeeID = ?));"
                    cmd00.CommandText = sSQL
                    ' The parameters are cleared before the second query so that exactly two
                    ' positional values are bound to it.
                    cmd00.Parameters.Clear()
                    cmd00.Parameters.AddWithValue("@BudgetID", BudgetID)
                    cmd00.Parameters.AddWithValue("@EmployeeID", objTimeEntry.EmployeeID & "")
                    dr01 = cmd00.ExecuteReader
                    If Not dr01.Read Then
                        If Not dr01.IsClosed Then dr01.Close()
                        dr01 = Nothing
                        cmd00 = Nothing
                        ' The message uses the custom labels from the session, so it names the
                        ' project, budget and employee by whatever those labels hold.
                        Page.ClientScript.RegisterClientScriptBlock(GetType(TimeEntryPage), "BudgetMessage", "<script language=Javascript>alert('" & _
                        "You are not allowed to record time against this " & Session("gs_Project_CusLabels_0") & ". " & _
                        "REASON: The " & Session("gs_Project_CusLabels_0") & " has a " & Session("Budget_CustomLabel") & " " & _
                        "associated to it. Also, the " & Session("gs_Project_CusLabels_0") & " settings have been restricted to " & _
                        "time entry to those " & Session("gs_Employee_CusLabels_0") & " who are listed in the " & _
                        "budget. Your " & _
                        Session("gs_Employee_CusLabels_0") & " id is not a part of that budget and therfore is restricted." & _
                        "') </script>")
                        Return False
                    Else
                        dr01.Close()
                    End If
                End If
                ' The reader is closed here on every path that reaches this point.
                If Not dr01.IsClosed Then dr01.Close()
                dr01 = Nothing
                cmd00 = Nothing
            End If
        End If

        'Description
        If Session("gi_TEAllowDescriptionEdit") = True Then
            ' Descriptions longer than 50 characters are cut to their first 50, and the box shows
            ' the cut text. The description is only copied when editing it is allowed.
            If txtTEDescription.Text <> String.Empty Then
                If txtTEDescription.Text.Length > 50 Then txtTEDescription.Text = txtTEDescription.Text.Substring(0, 50)
            End If
            objTimeEntry.Description = txtTEDescription.Text
        End If

        ' Both helper objects share the session connection that the time entry uses.
        objTimeEntry.GeneralTimeEntry = New GALNOREX.GALNOREX_TimeEntry.GeneralTimeEntry(CType(Session("cnGlobal"), System.Data.OleDb.OleDbConnection))
        objTimeEntry.GetCorrectRates = New GALNOREX.GALNOREX_TimeEntry.RatesForTimeEntry(CType(Session("cnGlobal"), System.Data.OleDb.OleDbConnection))

        objTimeEntry.IsOverTime = chkOT.Checked
        objTimeEntry.ExtraWork = chkXtra.Checked
        ' A disabled billable checkbox means the activity's own billable setting is used, read
        ' from the first activity row.
        If chkBillable.Enabled = False Then
            If Not objTimeEntry.ActivityTable Is Nothing Then objTimeEntry.Billable = objTimeEntry.ActivityTable.Rows(0).Item("ActivityBillable")
        Else
            objTimeEntry.Billable = chkBillable.Checked
        End If

        ' A blank tax box leaves that tax at whatever the time entry object holds by default.
        If txtTETax1.Text <> "" Then objTimeEntry.Tax1 = txtTETax1.Text
        If txtTETax2.Text <> "" Then objTimeEntry.Tax2 = txtTETax2.Text
        If txtTETax3.Text <> "" Then objTimeEntry.Tax3 = txtTETax3.Text
        ' A missing SSTimeIncr setting falls back to "15".
        objTimeEntry.SSTimeIncr = IIf(Session("SSTimeIncr") Is Nothing, "15", Session("SSTimeIncr"))


        ' The start and stop lists are made visible by Page_PreRender only when SHOW_START_STOP is
        ' True. When they are shown, today's date is combined with the chosen time text. When they
        ' are hidden, both times are set to midnight.
        If ddStartTime.Visible = True Then
            objTimeEntry.StartTime = String.Concat(Now.ToShortDateString, " ", ddStartTime.SelectedItem.Text).ToString
            objTimeEntry.StopTime = String.Concat(Now.ToShortDateString, " ", ddStopTime.SelectedItem.Text).ToString
        Else
            objTimeEntry.StartTime = #12:00:00 AM#
            objTimeEntry.StopTime = #12:00:00 AM#
        End If

        If txtTEBillRate.Text <> "" Then objTimeEntry.BillRate = CDbl(txtTEBillRate.Text)
        If txtTECostRate.Text <> "" Then objTimeEntry.CostRate = CDbl(txtTECostRate.Text)

        ' If a box is still blank here, the other box is used. This works only because the fill-in
        ' steps above have already run.
        If txtaHours.Text <> "" Then objTimeEntry.aHours = CDbl(txtaHours.Text) Else objTimeEntry.aHours = CDbl(txtTEHours.Text)
        If txtTEHours.Text <> "" Then objTimeEntry.TEHours = CDbl(txtTEHours.Text) Else objTimeEntry.TEHours = CDbl(txtaHours.Text)


        If chkFlag1.Checked = True Then objTimeEntry.Flag1 = True Else objTimeEntry.Flag1 = False
        If chkFlag2.Checked = True Then objTimeEntry.Flag2 = True Else objTimeEntry.Flag2 = False
        If chkFlag3.Checked = True Then objTimeEntry.Flag3 = True Else objTimeEntry.Flag3 = False
        ' A blank MinTimeIncrement is replaced with "0.25" and saved back to the session before it
        ' is converted through Decimal to Double.
        If Session("MinTimeIncrement") = "" Then Session("MinTimeIncrement") = "0.25"

        objTimeEntry.MinimumTimeIncrement = Convert.ToDouble(CDec(Session("MinTimeIncrement")))
        objTimeEntry.IsApproved = chkApproved.Checked
        ' ApprovedBy is always the upper-cased logged-in user, whether or not the approved box is
        ' checked.
        objTimeEntry.ApprovedBy = UCase(Session("gs_UserID"))
        ' The entry date comes from the same ShortDate string that the date limits checked.
        objTimeEntry.TEDate = CType("#" & ShortDate & "#", Date)
        objTimeEntry.Memo = txtTEMemo.Text
        ' The submit checkbox decides between the Submitted and NotSubmitted status.
        If chkSubmit.Checked Then objTimeEntry.ApprovalStatus = TimeEntryApprovalStatus.Submitted Else objTimeEntry.ApprovalStatus = TimeEntryApprovalStatus.NotSubmitted

        ' The custom field is copied only when the session setting holds the string "True".
        If Session("HasCustomField1") = "True" Then objTimeEntry.TEOther1 = txtTEOther1.Text


        ' The insert's own message is shown in an alert whether the insert succeeded or failed,
        ' and its result becomes the method's return value.
        Dim tmpReturnValue As Boolean = objTimeEntry.InsertTimeEntry
        Page.ClientScript.RegisterClientScriptBlock(GetType(TimeEntryPage), "Alert Message", "<script language=Javascript>alert('" & objTimeEntry.ReturnMessage & "') </script>")
        Return tmpReturnValue


    End Function

End Class
