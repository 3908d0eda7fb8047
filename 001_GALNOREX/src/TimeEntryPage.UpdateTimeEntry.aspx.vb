Option Strict Off
Option Explicit On

Partial Class TimeEntryPage
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Reads the date from the three dropdowns and checks it against the session's day limits. It
    ''' then rejects negative hours when they are not allowed, reloads the stored entry by TEID and
    ''' overlays the form's values on it. Finally it saves through UpdateTimeEntry and shows that
    ''' call's ReturnMessage in an alert. It returns False without touching the record when a date
    ''' or sign rule fails; otherwise it returns whatever UpdateTimeEntry reports.
    ''' </summary>
    Private Function updateTimeEntry() As Boolean
        Dim lsQualifiedTEDate As String
        ' The part order follows the current culture so that CDate parses the string correctly.
        ' Any short-date pattern other than exactly "M/d/yyyy" gets day first, so day 13 and month
        ' 2 become "13/2/" plus the year. Under "M/d/yyyy" the same values become "2/13/" plus the
        ' year.
        If System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern <> "M/d/yyyy" Then
            lsQualifiedTEDate = ddDay2.SelectedValue & "/" & ddMonth2.SelectedValue & "/" & ddYear2.SelectedValue
        Else
            lsQualifiedTEDate = ddMonth2.SelectedValue & "/" & ddDay2.SelectedValue & "/" & ddYear2.SelectedValue
        End If
        Dim li_DateDiff As Integer
        '  get Date differenece between recordable days either past and future settings.......
        li_DateDiff = DateDiff(DateInterval.Day, CDate(lsQualifiedTEDate), (Now.Date))

        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        '               EVALUATE SECURTIY SETTINGS FOR RECORDABLE DAYS
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        If Session("giTEAdjustDateBeyondSystemSettings") = False Then
            ' The limits are read only when the user is not allowed to go beyond the system date
            ' settings.
            Dim liEntryRestriction As Integer
            Dim liFutureRestriction As Integer
            Dim lsAlert1Message As String
            liEntryRestriction = Session("DATE_ENT_OLDER")
            liFutureRestriction = Session("DATE_ENT_GREATER")

            ' Case 0, today, always passes. Past days are compared with DATE_ENT_OLDER and future
            ' days, negated, with DATE_ENT_GREATER. Both limits are inclusive: with a limit of 7,
            ' an entry 7 days old passes, but 8 days old raises the alert and returns False.
            Select Case li_DateDiff
                Case 0
                Case Is > 0
                    If li_DateDiff <= liEntryRestriction Then
                    Else
                        ' The "\n" ends up inside the JavaScript string passed to alert(), so the
                        ' browser shows the message on two lines.
                        lsAlert1Message = "Your securtiy settings restrict you from recording a time entry \n"
                        lsAlert1Message = lsAlert1Message & "that is more than " & liEntryRestriction & " days old."
                        Me.Page.ClientScript.RegisterStartupScript(GetType(TC1_AJAX), "Alert1Message", "<script language=Javascript>alert('" & lsAlert1Message & "') </script>")
                        Return False
                    End If
                Case Is < 0
                    If (-li_DateDiff) <= liFutureRestriction Then
                    Else
                        lsAlert1Message = "Your securtiy settings restrict you from recording a time entry \n"
                        lsAlert1Message = lsAlert1Message & "that is more than " & liFutureRestriction & " days in advance."
                        Me.Page.ClientScript.RegisterStartupScript(GetType(TC1_AJAX), "Alert1Message", "<script language=Javascript>alert('" & lsAlert1Message & "') </script>")
                        Return False
                    End If

            End Select
        End If

        'Do Not Allow the use of Negative numbers if Security Settings does not allow
        If Session("AllowNegTE") = False And (CDbl(txtaHours.Text.Trim()) < 0 Or CDbl(txtTEHours.Text.Trim()) < 0) Then
            ' Rejected with no message when either hour box holds a negative value and the session
            ' does not allow negative entries.
            Return False
        End If

        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        '               UPDATE TIME ENTRY RECORD
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        If txtaHours.Text = "" Then txtaHours.Text = txtTEHours.Text
        ' When only one hour box is filled, both carry the same value from here on. When both are
        ' blank, both stay blank, the later aHours/TEHours assignments are skipped, and the stored
        ' hours remain.
        If txtTEHours.Text = "" Then txtTEHours.Text = txtaHours.Text

        Dim lsActivityIDHolder As String = txtActivity.Text
        ' The four leave-type activity IDs are refreshed from settings on every update, falling
        ' back to the GEN: codes.
        Session("gs_DefaultGENVAC") = GlobalProcedures.gf_GetSettings(Session("cnGlobal"), "MODULE_ACTIVITY_VAC", "GEN:VAC", False, "")
        Session("gs_DefaultGENSICK") = GlobalProcedures.gf_GetSettings(Session("cnGlobal"), "MODULE_ACTIVITY_SICK", "GEN:SICK", False, "")
        Session("gs_DefaultGENHOL") = GlobalProcedures.gf_GetSettings(Session("cnGlobal"), "MODULE_ACTIVITY_HOL", "GEN:HOL", False, "")
        Session("gs_DefaultGENCOMP") = GlobalProcedures.gf_GetSettings(Session("cnGlobal"), "MODULE_ACTIVITY_COMP", "GEN:COMP", False, "")

        ' The flag stays True only if it was already True, the activity is one of the four leave
        ' types and OT is checked. Any other case writes False back to the session, so a later
        ' call sees False until something else sets it again.
        If (lsActivityIDHolder = Session("gs_DefaultGENVAC") Or lsActivityIDHolder = Session("gs_DefaultGENSICK") Or lsActivityIDHolder = Session("gs_DefaultGENHOL") Or lsActivityIDHolder = Session("gs_DefaultGENCOMP")) And chkOT.Checked = True And Session("IGNORE_OTRatesFor_COMP_VAC_SICK_HOL") = True Then

            Session("IGNORE_OTRatesFor_COMP_VAC_SICK_HOL") = True

        Else
            Session("IGNORE_OTRatesFor_COMP_VAC_SICK_HOL") = False
        End If

        ' A provider of "JET" selects the Access database type; any other value selects SQL.
        Dim lcTimeEntry As GALNOREX_TimeEntry.TimeEntry
        If Session("gs_DataProvider").ToString.ToUpper = "JET" Then
            lcTimeEntry = New GALNOREX_TimeEntry.TimeEntry(Session("cnGlobal"), BQENUMS.DORVEDOR_DataBaseType.MSAccess)
        Else
            lcTimeEntry = New GALNOREX_TimeEntry.TimeEntry(Session("cnGlobal"), BQENUMS.DORVEDOR_DataBaseType.SQL)
        End If

        lcTimeEntry.TEID = txtTEID.Text
        ' The stored record is loaded first so that fields the form does not set keep their
        ' values. The original aHours is captured before the form overwrites it, because
        ' UpdateTimeEntry needs it.
        lcTimeEntry.GetTimeEntryDetails("")
        Dim ldOrigAhours As Double = lcTimeEntry.aHours
        ' When the activity is unchanged, tax comes from the form boxes. When it has changed, tax
        ' resets to the new activity's rates, with null rates becoming 0. This branch reads
        ' Rows(0), so the typed ActivityID must exist in the Activity table.
        If lcTimeEntry.ActivityID = txtActivity.Text Then
            If txtTETax1.Text <> "" Then lcTimeEntry.Tax1 = CType(txtTETax1.Text, Double)
            If txtTETax2.Text <> "" Then lcTimeEntry.Tax2 = CType(txtTETax2.Text, Double)
            If txtTETax3.Text <> "" Then lcTimeEntry.Tax3 = CType(txtTETax3.Text, Double)

            lcTimeEntry.ActivityTable = GlobalProcedures.gf_GetDataTable(Session("cnGlobal"), "Select * FROM Activity WHERE ActivityID='" & Replace(txtActivity.Text, "'", "''") & "'", 0, 10, 10, False)
        Else
            lcTimeEntry.ActivityTable = GlobalProcedures.gf_GetDataTable(Session("cnGlobal"), "Select * FROM Activity WHERE ActivityID='" & Replace(txtActivity.Text, "'", "''") & "'", 0, 10, 10, False)
            If Not IsDBNull(lcTimeEntry.ActivityTable.Rows(0)("Tax1_Rate")) Then
                lcTimeEntry.Tax1 = lcTimeEntry.ActivityTable.Rows(0)("Tax1_Rate")
            Else
                lcTimeEntry.Tax1 = 0
            End If
            If Not IsDBNull(lcTimeEntry.ActivityTable.Rows(0)("Tax2_Rate")) Then
                lcTimeEntry.Tax2 = lcTimeEntry.ActivityTable.Rows(0)("Tax2_Rate")
            Else
                lcTimeEntry.Tax2 = 0
            End If
            If Not IsDBNull(lcTimeEntry.ActivityTable.Rows(0)("Tax3_Rate")) Then
                lcTimeEntry.Tax3 = lcTimeEntry.ActivityTable.Rows(0)("Tax3_Rate")
            Else
                lcTimeEntry.Tax3 = 0
            End If
        End If

        ' With view index 0 or 2, txtEmpProj holds the employee and txtEmpProj2 the project; other
        ' views swap them. FillTimeEntryDetails uses the same mapping.
        If cmbViewBy.SelectedIndex = 0 Or cmbViewBy.SelectedIndex = 2 Then
            lcTimeEntry.EmployeeTable = GlobalProcedures.gf_GetDataTable(Session("cnGlobal"), "Select * FROM Employee WHERE EmployeeID='" & Replace(txtEmpProj.Text, "'", "''") & "'", 0, 10, 10, False)
            lcTimeEntry.ProjectTable = GlobalProcedures.gf_GetDataTable(Session("cnGlobal"), "Select * FROM Project WHERE ProjectID='" & Replace(txtEmpProj2.Text, "'", "''") & "'", 0, 10, 10, False)
        Else
            lcTimeEntry.EmployeeTable = GlobalProcedures.gf_GetDataTable(Session("cnGlobal"), "Select * FROM Employee WHERE EmployeeID='" & Replace(txtEmpProj2.Text, "'", "''") & "'", 0, 10, 10, False)
            lcTimeEntry.ProjectTable = GlobalProcedures.gf_GetDataTable(Session("cnGlobal"), "Select * FROM Project WHERE ProjectID='" & Replace(txtEmpProj.Text, "'", "''") & "'", 0, 10, 10, False)
        End If

        If Session("gi_TEAllowDescriptionEdit") = True Then
            lcTimeEntry.Description = txtTEDescription.Text
        End If
        lcTimeEntry.IsOverTime = chkOT.Checked
        lcTimeEntry.ExtraWork = chkXtra.Checked
        lcTimeEntry.Billable = chkBillable.Checked

        ' These run after the activity branch, so any non-blank tax box overrides the rates just
        ' copied from a changed activity.
        If txtTETax1.Text <> "" Then lcTimeEntry.Tax1 = CType(txtTETax1.Text, Double)
        If txtTETax2.Text <> "" Then lcTimeEntry.Tax2 = CType(txtTETax2.Text, Double)
        If txtTETax3.Text <> "" Then lcTimeEntry.Tax3 = CType(txtTETax3.Text, Double)

        ' "15" is used when the session has no increment.
        lcTimeEntry.SSTimeIncr = IIf(Session("SSTimeIncr") Is Nothing, "15", Session("SSTimeIncr"))
        If ddStartTime.Visible Then
            ' Only the time of day is used. It is joined to today's date so that CDate can parse
            ' it. When the time dropdowns are hidden, both times are cleared.
            lcTimeEntry.StartTime = CDate((Now.ToShortDateString() & " " & ddStartTime.SelectedItem.Text).ToString)
            lcTimeEntry.StopTime = CDate((Now.ToShortDateString() & " " & ddStopTime.SelectedItem.Text).ToString)
        Else
            lcTimeEntry.StartTime = Nothing
            lcTimeEntry.StopTime = Nothing
        End If
        If txtTEBillRate.Text <> "" Then lcTimeEntry.BillRate = CType(txtTEBillRate.Text, Double)
        If txtTECostRate.Text <> "" Then lcTimeEntry.CostRate = CType(txtTECostRate.Text, Double)
        lcTimeEntry.IGNORE_OTRatesFor_COMP_VAC_SICK_HOL = Session("IGNORE_OTRatesFor_COMP_VAC_SICK_HOL")
        If txtaHours.Text <> "" Then lcTimeEntry.aHours = CType(txtaHours.Text, Double)
        If txtTEHours.Text <> "" Then lcTimeEntry.TEHours = CType(txtTEHours.Text, Double)
        If chkFlag1.Checked = True Then
            lcTimeEntry.Flag1 = True
        Else
            lcTimeEntry.Flag1 = False
        End If
        If chkFlag2.Checked = True Then
            lcTimeEntry.Flag2 = True
        Else
            lcTimeEntry.Flag2 = False
        End If
        If chkFlag3.Checked = True Then
            lcTimeEntry.Flag3 = True
        Else
            lcTimeEntry.Flag3 = False
        End If

        ' A blank minimum increment is stored back to the session as "0.25" before conversion.
        If Session("MinTimeIncrement") = "" Then Session("MinTimeIncrement") = "0.25"
        lcTimeEntry.MinimumTimeIncrement = CDec(Session("MinTimeIncrement"))
        lcTimeEntry.IsApproved = chkApproved.Checked

        ' The current user is recorded as approver whether or not the approval box is checked.
        lcTimeEntry.ApprovedBy = UCase(Session("gs_UserID"))
        ' The same date string that passed the day-limit check is the one stored.
        lcTimeEntry.TEDate = CDate("#" & lsQualifiedTEDate & "#")
        lcTimeEntry.Memo = txtTEMemo.Text

        lcTimeEntry.ApprovalStatus = IIf(chkSubmit.Checked = True, BQENUMS.ApprovalEnum.Submitted, BQENUMS.ApprovalEnum.NotSubmitted)

        ' From Release 9.1.108 On
        If Session("HasCustomField1") = "True" Then
            lcTimeEntry.TEOther1 = txtTEOther1.Text
        End If

        ' The alert shows ReturnMessage whether the update succeeded or failed, and the Boolean
        ' result is passed back to the caller.
        Dim lbUpdated As Boolean = lcTimeEntry.UpdateTimeEntry(ldOrigAhours)
        Me.Page.ClientScript.RegisterClientScriptBlock(GetType(TimeEntryPage), "Alert Message", "<script language=Javascript>alert('" & lcTimeEntry.ReturnMessage & "') </script>")
        Return lbUpdated

    End Function

    ''' <summary>
    ''' Does the reverse of updateTimeEntry: it loads the entry named in txtTEID into the form and
    ''' then decides which buttons are usable. A blank TEID exits before anything changes. A failed
    ''' load exits after the edit controls have been shown and setSecurity has run.
    ''' </summary>
    Public Sub FillTimeEntryDetails()
        If txtTEID.Text = "" Then Exit Sub
        ImgCover.Visible = False
        txtActivity.Visible = True
        txtEmpProj2.Visible = True
        ddMonth2.Visible = True
        ddDay2.Visible = True
        ddYear2.Visible = True
        setSecurity()
        Dim lcTimeEntry As GALNOREX_TimeEntry.TimeEntry
        If Session("gs_DataProvider").ToString.ToUpper = "JET" Then
            lcTimeEntry = New GALNOREX_TimeEntry.TimeEntry(Session("cnGlobal"), BQENUMS.DORVEDOR_DataBaseType.MSAccess)
        Else
            lcTimeEntry = New GALNOREX_TimeEntry.TimeEntry(Session("cnGlobal"), BQENUMS.DORVEDOR_DataBaseType.SQL)
        End If

        lcTimeEntry.TEID = txtTEID.Text
        If lcTimeEntry.GetTimeEntryDetails("") = False Then
            Exit Sub
        End If

        ' The date parts are assigned as numbers converted to text, so the dropdown item values
        ' must be unpadded numbers.
        ddDay2.SelectedValue = lcTimeEntry.TEDate.Day
        ddMonth2.SelectedValue = lcTimeEntry.TEDate.Month
        ddYear2.SelectedValue = lcTimeEntry.TEDate.Year
        If cmbViewBy.SelectedIndex = 0 Or cmbViewBy.SelectedIndex = 2 Then
            txtEmpProj2.Text = lcTimeEntry.ProjectID
            txtEmpProj.Text = lcTimeEntry.EmployeeID
        Else
            txtEmpProj.Text = lcTimeEntry.ProjectID
            txtEmpProj2.Text = lcTimeEntry.EmployeeID
        End If
        txtProjectName.Text = lcTimeEntry.ProjectName
        txtActivity.Text = lcTimeEntry.ActivityID
        txtaHours.Text = lcTimeEntry.aHours
        txtTEHours.Text = lcTimeEntry.TEHours

        ' The ToString of a ListItem gives its Text, so the right item is selected only where text
        ' and value agree. A time with no matching item leaves the current selection unchanged.
        Dim liItemIndex As Object = Nothing
        If Not IsDBNull(lcTimeEntry.StartTime) Then
            liItemIndex = ddStartTime.Items.FindByValue(lcTimeEntry.StartTime.ToShortTimeString)
            If liItemIndex IsNot Nothing Then
                ddStartTime.SelectedValue = liItemIndex.ToString
            End If
        End If
        If Not IsDBNull(lcTimeEntry.StopTime) Then
            liItemIndex = ddStopTime.Items.FindByValue(lcTimeEntry.StopTime.ToShortTimeString)
            If liItemIndex IsNot Nothing Then
                ddStopTime.SelectedValue = liItemIndex.ToString
            End If
        End If

        txtTECostRate.Text = lcTimeEntry.CostRate
        txtTEBillRate.Text = lcTimeEntry.BillRate
        txtTETax1.Text = lcTimeEntry.Tax1
        txtTETax2.Text = lcTimeEntry.Tax2
        txtTETax3.Text = lcTimeEntry.Tax3
        txtTEMemo.Text = lcTimeEntry.Memo
        txtTEDescription.Text = lcTimeEntry.Description
        chkBillable.Checked = lcTimeEntry.Billable
        chkApproved.Checked = lcTimeEntry.IsApproved
        chkOT.Checked = lcTimeEntry.IsOverTime
        chkXtra.Checked = lcTimeEntry.ExtraWork
        chkComp.Checked = lcTimeEntry.IsCompTime
        chkSubmit.Checked = lcTimeEntry.ApprovalStatus

        ' From Release 9.1.108 On
        If Session("HasCustomField1") = "True" Then
            txtTEOther1.Text = lcTimeEntry.TEOther1
        End If

        chkFlag1.Checked = lcTimeEntry.Flag1
        chkFlag2.Checked = lcTimeEntry.Flag2
        chkFlag3.Checked = lcTimeEntry.Flag3

        ' All four buttons start enabled. Billed entries (BillStatus neither "N" nor blank) are
        ' locked unless billed editing is allowed, in which case the update and delete permissions
        ' decide; unbilled entries use those permissions directly.
        cmdUpdate.Enabled = True
        lnkUpdate.Enabled = True
        cmdDelete.Enabled = True
        lnkDelete.Enabled = True
        If lcTimeEntry.BillStatus <> "N" And lcTimeEntry.BillStatus <> "" Then
            chkBillStatus.Checked = True
            If Session("gi_TEAllowBilledEdit") = False Then
                cmdUpdate.Enabled = False
                lnkUpdate.Enabled = False
                cmdDelete.Enabled = False
                lnkDelete.Enabled = False
            Else
                ' From Release 9.1.109
                If Session("giTEAllowUpdate") = True Then
                    cmdUpdate.Enabled = True
                    lnkUpdate.Enabled = True
                Else
                    cmdUpdate.Enabled = False
                    lnkUpdate.Enabled = False

                End If
                If Session("giTEAllowDelete") = True Then
                    cmdDelete.Enabled = True
                    lnkDelete.Enabled = True
                Else
                    cmdDelete.Enabled = False
                    lnkDelete.Enabled = False
                End If
            End If
        Else
            chkBillStatus.Checked = False
            ' From Release 9.1.109
            If Session("giTEAllowUpdate") = True Then
                cmdUpdate.Enabled = True
                lnkUpdate.Enabled = True
            Else
                cmdUpdate.Enabled = False
                lnkUpdate.Enabled = False

            End If
            If Session("giTEAllowDelete") = True Then
                cmdDelete.Enabled = True
                lnkDelete.Enabled = True
            Else
                cmdDelete.Enabled = False
                lnkDelete.Enabled = False
            End If

        End If
        ' This approval block runs last and can override the billing result. For example, a billed
        ' entry with billed editing and update allowed still has all four buttons disabled when it
        ' is approved and posted editing is off.
        chkApproved.Checked = lcTimeEntry.IsApproved
        If chkApproved.Checked Then
            '' if allow editing has been set to false then disable updating and deleting if posted
            ' From Release 9.1.109
            If Session("gi_TEAllowPostedEdit") = True Then
                If Session("giTEAllowUpdate") = True Then
                    cmdUpdate.Enabled = True
                    lnkUpdate.Enabled = True
                Else
                    cmdUpdate.Enabled = False
                    lnkUpdate.Enabled = False
                End If
                If Session("giTEAllowDelete") = True Then
                    cmdDelete.Enabled = True
                    lnkDelete.Enabled = True
                Else
                    cmdDelete.Enabled = False
                    lnkDelete.Enabled = False
                End If
            Else
                lnkUpdate.Enabled = False
                cmdUpdate.Enabled = False
                cmdDelete.Enabled = False
                lnkDelete.Enabled = False
            End If
        End If
        ' While an existing entry is loaded, Save is disabled so that changes go through Update,
        ' and Cancel is enabled.
        cmdSave.Enabled = False
        lnkSave.Enabled = False
        cmdCancelAll.Enabled = True
        lnkCancelAll.Enabled = True


    End Sub

End Class
