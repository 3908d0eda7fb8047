' Handles the refresh, update and close actions of a time-entry page, and builds the SQL that
' fills its entry grid. Refresh buttons, view-by changes, row-count changes and updates all lead
' to fp_Refresh. It gets a TEDate range from GetDateFilter, stores the SELECT, WHERE and ORDER BY
' pieces in session keys, loads a page of rows and passes them to fp_FillWeekView. Session state
' carries the query, the week start ("DateFrom") and the sort order between postbacks, so
' ddRows_SelectedIndexChanged depends on an earlier fp_Refresh having stored "TCWV_sSQL". Closing
' saves display settings, which fp_GetLastUserInfo later reads back by position.
Imports System.Web.UI
Imports System.Web.UI.WebControls


Partial Public Class TimeEntryPage
    Inherits System.Web.UI.Page


#Region "Private Subroutines/Functions"

    ''' <summary>
    ''' Builds the TEDate range clause for the grid query. The range starts at 1900 to 2099 and is
    ''' narrowed only in week mode. fromDate and toDate return the range through ByRef. With
    ''' RptPrint the clause is empty and those two carry the converted dates instead.
    ''' </summary>
    Private Function GetDateFilter(ByVal pPeriod As String, ByVal pDate As Date, Optional ByVal RptPrint As Boolean = False, Optional ByRef fromDate As String = "", Optional ByRef toDate As String = "") As String
        Dim sDate1 As String = "01/01/1900"
        Dim sDate2 As String = "01/01/2099"
        Dim aWeekFirstday As Short

        ' The period comes from the trimmed, upper-cased cmbPeriod text. Any period other than
        ' "WEEK" keeps the wide default range.
        Select Case UCase(Trim(cmbPeriod.SelectedItem.Text))
            Case "WEEK"


                sDate1 = pDate
                ' Moves pDate back to the week's first day, using Weekday numbering with Sunday =
                ' 1. Example: a Wednesday (4) with first day Monday (2) gives -(4-2) = -2, which
                ' lands on Monday. A Sunday (1) with first day Monday gives +1, the next Monday,
                ' so the -7 below steps back to the Monday before.
                If Weekday(CDate(sDate1), FirstDayOfWeek.Sunday) <> CInt(Session("FirstDayOfWeek")) Then
                    aWeekFirstday = -1 * (Weekday(CDate(sDate1), FirstDayOfWeek.Sunday) - CInt(Session("FirstDayOfWeek")))
                    sDate1 = DateAdd(DateInterval.Day, aWeekFirstday, CDate(sDate1))
                    If aWeekFirstday > 0 Then
                        sDate1 = DateAdd(DateInterval.Day, -7, CDate(sDate1))
                    End If
                End If
                ' The end is six days after the start, so BETWEEN covers seven days inclusive.
                sDate2 = DateAdd("d", 6, CDate(sDate1))
                ' Set only in week mode; fp_Refresh passes this value to fp_FillWeekView as the
                ' week start.
                Session("DateFrom") = sDate1

        End Select

        sDate1 = sDate1
        sDate2 = sDate2
        ' The ByRef outputs get the dates as they are before MakeUSDATE is applied.
        fromDate = sDate1
        toDate = sDate2

        ' Both ends pass through MakeUSDATE before being embedded in the clause or returned for
        ' printing.
        sDate1 = GlobalProcedures.MakeUSDATE(sDate1)
        sDate2 = GlobalProcedures.MakeUSDATE(sDate2)

        If Not RptPrint Then
            ' An SQL provider gets quoted date literals; any other provider gets #-delimited
            ' literals.
            If UCase(Session("gs_DataProvider")) = "SQL" Then
                GetDateFilter = "TEDate BETWEEN '" & sDate1 & "' AND '" & sDate2 & "'"
            Else
                GetDateFilter = "TEDate BETWEEN #" & sDate1 & "# AND #" & sDate2 & "#"
            End If
        ElseIf RptPrint Then
            ' Print mode replaces the earlier outputs with the converted dates and returns no
            ' clause.
            fromDate = sDate1
            toDate = sDate2
            GetDateFilter = ""
        Else
            GetDateFilter = String.Empty
        End If

    End Function

    ''' <summary>
    ''' Does nothing until an id is in txtEmpProj. It reuses the stored grid sort order, or ASC when
    ''' none is stored.
    ''' </summary>
    Private Sub cmdRefresh_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdRefresh.Click
        If txtEmpProj.Text = String.Empty Then
            Exit Sub
        End If

        If IsNothing(Session("TCWV_TC2GridSortOrder")) = False Then
            Call fp_Refresh(0, Session("TCWV_TC2GridSortOrder"))
        Else
            Call fp_Refresh()
        End If

    End Sub

    ''' <summary>
    ''' Link version of cmdRefresh_Click with the same logic.
    ''' </summary>
    Private Sub lnkRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkRefresh.Click
        If txtEmpProj.Text = String.Empty Then
            Exit Sub
        End If

        If IsNothing(Session("TCWV_TC2GridSortOrder")) = False Then
            Call fp_Refresh(0, Session("TCWV_TC2GridSortOrder"))
        Else
            Call fp_Refresh()
        End If
    End Sub

#Region "Event Functions"

    ''' <summary>
    ''' Clears the id and detail boxes, because an id entered under the old view does not fit the
    ''' new one. Index 0 is employees, 1 is projects, 2 is vendors. The current project id is reset
    ''' for indexes 0 and 1 but kept for vendors, and the last-ten link is hidden only for projects.
    ''' </summary>
    Private Sub cmbViewBy_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbViewBy.SelectedIndexChanged
        txtEmpProj.Text = String.Empty
        txtEmpProj2.Text = String.Empty
        txtActivity.Text = String.Empty
        txtTEDescription.Text = String.Empty
        txtProjectName.Text = String.Empty

        If cmbViewBy.SelectedIndex = 0 Then
            Session("TCWV_CurrentProjectID") = ""
            Session("ViewBy") = Session("gs_Employee_CusLabels_0")
            lnkLastTen.Visible = True
        ElseIf cmbViewBy.SelectedIndex = 1 Then
            Session("TCWV_CurrentProjectID") = ""
            Session("ViewBy") = Session("gs_Project_CusLabels_0")
            lnkLastTen.Visible = False
        ElseIf cmbViewBy.SelectedIndex = 2 Then
            Session("ViewBy") = Session("VNDRCustonLabel")
            lnkLastTen.Visible = True
        End If


        ' fp_Refresh clears this flag again when it rebuilds the grid.
        Session("TCWV_ReFillDDs") = True

        ' txtEmpProj is now empty, so fp_Refresh will hide the grid and show txtMsg.
        If IsNothing(Session("TCWV_TC2GridSortOrder")) = False Then
            Call fp_Refresh(0, Session("TCWV_TC2GridSortOrder"))
        Else
            Call fp_Refresh()
        End If

    End Sub

    ''' <summary>
    ''' Requires a selected entry in txtTEID and the three required boxes, and shows a browser alert
    ''' if any required box is blank.
    ''' </summary>
    Private Sub cmdUpdate_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdUpdate.Click

        If txtTEID.Text.Trim.Equals(String.Empty) Then
            Exit Sub
        End If

        If txtEmpProj.Text.Trim.Equals(String.Empty) Or txtEmpProj2.Text.Trim.Equals(String.Empty) Or txtActivity.Text.Trim.Equals(String.Empty) Then
            Page.ClientScript.RegisterClientScriptBlock(GetType(TimeEntryPage), "Alert Message", "<script language=Javascript> alert('Please enter required fields.'); </script>")
            Exit Sub
        End If

        ' Whichever hours box is hidden takes the visible one's text, so both checks below test
        ' the same value.
        If Not txtaHours.Visible Then
            txtaHours.Text = txtTEHours.Text
        End If

        If Not txtTEHours.Visible Then
            txtTEHours.Text = txtaHours.Text
        End If

        If txtaHours.Text.Trim.Length <= 0 Or txtTEHours.Text.Trim.Length <= 0 Then
            ' This alert is registered under the TC1_AJAX type key rather than TimeEntryPage.
            Page.ClientScript.RegisterClientScriptBlock(GetType(TC1_AJAX), "Alert Message", "<script language=Javascript> alert('Hours field cannot be empty.'); </script>")
            Exit Sub
        End If

        ' When zero-hour entries are not allowed, a blank or any text that reads as zero counts as
        ' zero. A rejected entry disables Save and returns without refreshing.
        If gf_GetSettings(CType(Session("cnGlobal"), OleDb.OleDbConnection), "ALLOW_ZERO_HR_TE", "1", False, "") Then
            ' A False from updateTimeEntry leaves Save untouched. After a successful update,
            ' add-new mode starts a new entry through fp_NewTE; otherwise Save is disabled.
            If updateTimeEntry() = False Then
            ElseIf Session("RBAddNewModeTE") = True Then
                fp_NewTE()
            Else
                cmdSave.Enabled = False
                lnkSave.Enabled = False
            End If

        Else
            If fp_IsZeroHours(txtaHours.Text) Or fp_IsZeroHours(txtTEHours.Text) Then
                cmdSave.Enabled = False
                lnkSave.Enabled = False
                Exit Sub
            Else
                If updateTimeEntry() = False Then
                ElseIf Session("RBAddNewModeTE") = True Then
                    fp_NewTE()
                Else
                    cmdSave.Enabled = False
                    lnkSave.Enabled = False
                End If
            End If
        End If

        ' Every path that gets here rebuilds the grid from page 0 in ascending order, including a
        ' failed update.
        Call fp_Refresh(0, "ASC")
    End Sub

    ''' <summary>
    ''' Link version of cmdUpdate_Click. Any change to one should be made in both.
    ''' </summary>
    Private Sub lnkUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkUpdate.Click


        If txtTEID.Text.Trim.Equals(String.Empty) Then
            Exit Sub
        End If

        If txtEmpProj.Text.Trim.Equals(String.Empty) Or txtEmpProj2.Text.Trim.Equals(String.Empty) Or txtActivity.Text.Trim.Equals(String.Empty) Then
            Page.ClientScript.RegisterClientScriptBlock(GetType(TimeEntryPage), "Alert Message", "<script language=Javascript> alert('Please enter required fields.'); </script>")
            Exit Sub
        End If


        If Not txtaHours.Visible Then
            txtaHours.Text = txtTEHours.Text
        End If

        If Not txtTEHours.Visible Then
            txtTEHours.Text = txtaHours.Text
        End If

        If txtaHours.Text.Trim.Length <= 0 Or txtTEHours.Text.Trim.Length <= 0 Then
            Page.ClientScript.RegisterClientScriptBlock(GetType(TC1_AJAX), "Alert Message", "<script language=Javascript> alert('Hours field cannot be empty.'); </script>")
            Exit Sub
        End If

        If gf_GetSettings(CType(Session("cnGlobal"), OleDb.OleDbConnection), "ALLOW_ZERO_HR_TE", "1", False, "") Then
            If updateTimeEntry() = False Then
            ElseIf Session("RBAddNewModeTE") = True Then
                fp_NewTE()
            Else
                cmdSave.Enabled = False
                lnkSave.Enabled = False
            End If

        Else
            If fp_IsZeroHours(txtaHours.Text) Or fp_IsZeroHours(txtTEHours.Text) Then
                cmdSave.Enabled = False
                lnkSave.Enabled = False
                Exit Sub
            Else
                If updateTimeEntry() = False Then
                ElseIf Session("RBAddNewModeTE") = True Then
                    fp_NewTE()
                Else
                    cmdSave.Enabled = False
                    lnkSave.Enabled = False
                End If
            End If
        End If

        Call fp_Refresh(0, "ASC")
    End Sub

#End Region

#Region "Grid Subroutines"

    ''' <summary>
    ''' Rebuilds the grid for the id in txtEmpProj and the chosen date. It also leaves the finished
    ''' SQL in Session("TCWV_sSQL") for ddRows_SelectedIndexChanged.
    ''' </summary>
    Private Sub fp_Refresh(Optional ByVal PageNumber As Integer = 0, Optional ByVal SortOrder As String = "ASC")
        Dim sItemID As String
        Dim sDate As String
        Dim sLastIDDate As String


        ' Page 0 resets to the first page; any other value is used directly as the page index.
        If PageNumber = 0 Then
            gridTE.CurrentPageIndex = 0
        Else
            gridTE.CurrentPageIndex = PageNumber
        End If

        gridTE.PageSize = ddRows.SelectedValue

        ' With no id there is nothing to query, so the grid is hidden and the message shown.
        If txtEmpProj.Text = String.Empty Then
            gridTE.Visible = False
            txtMsg.Visible = True
            Exit Sub
        End If

        sItemID = txtEmpProj.Text
        Session("ItemID") = sItemID

        'FORM DATE
        If System.Globalization.DateTimeFormatInfo.CurrentInfo.ShortDatePattern.StartsWith("d") Then
            ' Day and month are put in the same order as the current culture's short date pattern,
            ' so CDate below reads them correctly.
            sDate = ddDay.SelectedValue & "/" & ddMonth.SelectedValue & "/" & ddYear.SelectedValue
        Else
            sDate = ddMonth.SelectedValue & "/" & ddDay.SelectedValue & "/" & ddYear.SelectedValue
        End If

        ' Also sets Session("DateFrom") when the period is a week.
        sLastIDDate = GetDateFilter(sItemID, CDate(sDate))
        Calendar1.VisibleDate = CDate(sDate)

        Session("TCWV_Select") = "SELECT TEID, TEDate, ProjectID, EmployeeID, ActivityID, aHours FROM TimeEntry "
        If cmbViewBy.SelectedIndex = 0 Then        'Employees
            Session("ViewBy") = Session("gs_Employee_CusLabels_0")
            ' Single quotes in the id are doubled so it stays inside the string literal. The
            ' vendor view filters on EmployeeID as well.
            Session("TCWV_Where") = " WHERE EmployeeID = '" & Replace(sItemID, "'", "''") & "' AND " & sLastIDDate & " "
            ' Narrows to entries with ApprovalStatus 1 that are not yet posted.
            If chkSubmitted.Checked Then
                Session("TCWV_Where") = Session("TCWV_Where") & "AND (ApprovalStatus=1 and TEPosted=0) "
            End If

            ' Loads the current ids before they are compared with the last ids below.
            Call fp_GetCurrentIDs()

            ' The refill flag is cleared whenever it was set or either current id differs from the
            ' last one.
            If Session("TCWV_ReFillDDs") = True Or _
                        Session("TCWV_CurrentProjectID") <> Session("TCWV_LastProjectID") Or _
                        Session("TCWV_CurrentEmployeeID") <> Session("TCWV_LastEmployeeID") Then
                Session("TCWV_ReFillDDs") = False
            End If

        ElseIf cmbViewBy.SelectedIndex = 1 Then    'Projects
            Session("ViewBy") = Session("gs_Project_CusLabels_0")
            Session("TCWV_Where") = " WHERE ProjectID = '" & Replace(sItemID, "'", "''") & "' AND " & sLastIDDate & " "
            If chkSubmitted.Checked Then
                Session("TCWV_Where") = Session("TCWV_Where") & "AND (ApprovalStatus=1 and TEPosted=0) "
            End If

            Call fp_GetCurrentIDs()

            If Session("TCWV_ReFillDDs") = True Or _
                        Session("TCWV_CurrentProjectID") <> Session("TCWV_LastProjectID") Or _
                        Session("TCWV_CurrentEmployeeID") <> Session("TCWV_LastEmployeeID") Then
                Session("TCWV_ReFillDDs") = False
            End If
        ElseIf cmbViewBy.SelectedIndex = 2 Then        'Vendors
            Session("ViewBy") = Session("VNDRCustonLabel")
            Session("TCWV_Where") = " WHERE EmployeeID = '" & Replace(sItemID, "'", "''") & "' AND " & sLastIDDate & " "
            If chkSubmitted.Checked Then
                Session("TCWV_Where") = Session("TCWV_Where") & "AND (ApprovalStatus=1 and TEPosted=0) "
            End If

            Call fp_GetCurrentIDs()

            If Session("TCWV_ReFillDDs") = True Or _
                    Session("TCWV_CurrentProjectID") <> Session("TCWV_LastProjectID") Or _
                    Session("TCWV_CurrentEmployeeID") <> Session("TCWV_LastEmployeeID") Then
                Session("TCWV_ReFillDDs") = False
            End If
        End If

        ' The chosen direction applies only to ProjectID; EmployeeID and TEDate always sort
        ' ascending.
        Session("TCWV_OrderBy") = "ORDER BY  ProjectID " & SortOrder & ", EmployeeID, TEDate"
        ' gs_EmpFilter sits between the WHERE text and ORDER BY, so whatever it holds must
        ' continue the WHERE clause.
        Session("TCWV_sSQL") = Session("TCWV_Select") & Session("TCWV_Where") & Session("gs_EmpFilter") & Session("TCWV_OrderBy") & ";"

        ' Loads only the requested page, sized by ddRows and capped by Session("MaximumRecords").
        _timeEntryTable = gf_GetDataTable(CType(Session("cnGlobal"), OleDb.OleDbConnection), Session("TCWV_sSQL"), PageNumber, CType(ddRows.SelectedValue, Short), Session("MaximumRecords"), True)

        If _timeEntryTable.Rows.Count > 0 Then

        End If

        ' Receives the rows, the view index and the week start stored by GetDateFilter.
        fp_FillWeekView(_timeEntryTable, cmbViewBy.SelectedIndex, Session("DateFrom"))
        Call setSecurity()

        ' No row is selected after a rebuild, so update and delete stay disabled until one is
        ' picked.
        cmdUpdate.Enabled = False
        lnkUpdate.Enabled = False
        cmdDelete.Enabled = False
        lnkDelete.Enabled = False

    End Sub

    ''' <summary>
    ''' Reloads from the stored query, then fp_Refresh rebuilds and replaces _timeEntryTable with
    ''' the current sort, or ASC when none is stored.
    ''' </summary>
    Private Sub ddRows_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddRows.SelectedIndexChanged
        gridTE.CurrentPageIndex = 0

        gridTE.PageSize = ddRows.SelectedValue

        _timeEntryTable = gf_GetDataTable(CType(Session("cnGlobal"), OleDb.OleDbConnection), Session("TCWV_sSQL"), 0, ddRows.SelectedValue, Session("MaximumRecords"), False)
        fp_Refresh(0, If(Session("TCWV_TC2GridSortOrder"), "ASC"))

    End Sub

#End Region

#Region "General Subroutines"

    ''' <summary>
    ''' Saves eight comma-joined fields per upper-cased user id. fp_GetLastUserInfo reads them back
    ''' by index 0 to 7, so a comma inside txtEmpProj would shift every later field. Errors are
    ''' swallowed so closing can continue.
    ''' </summary>
    Private Sub fp_SaveDisplaySettings()
        Try
            Dim sUserID As String
            Dim sSettings As String

            sUserID = Session("gs_UserID").ToUpper
            sSettings = cmbViewBy.SelectedIndex
            sSettings = sSettings & "," & txtEmpProj.Text
            sSettings = sSettings & "," & cmbPeriod.SelectedIndex
            sSettings = sSettings & "," & ddMonth.SelectedIndex
            sSettings = sSettings & "," & ddDay.SelectedIndex
            sSettings = sSettings & "," & ddYear.SelectedIndex
            sSettings = sSettings & "," & ddRows.SelectedIndex
            ' CInt(True) gives -1, which CBool reads back as True.
            sSettings = sSettings & "," & CInt(chkFilters.Checked)


            gf_WriteSettings(CType(Session("cnGlobal"), OleDb.OleDbConnection), "TCWV_DisplaySettings", sSettings, True, sUserID)
        Catch ex As Exception

        End Try
    End Sub


    Private Sub fp_NavigateToHome()

        ' Errors are skipped so that cleanup and navigation still run to the end.
        On Error Resume Next

        _timeEntryTable = Nothing

        _employeeTable = Nothing
        dt_Proj = Nothing

        dt_Activity = Nothing


        dt_Vendor = Nothing

        ' The permission and default keys are removed only when none of the three other pages'
        ' loaded flags is set.
        If Session("IS_FRMTC1_LOADED") Is Nothing And _
            Session("IS_FRMST_LOADED") Is Nothing And _
            Session("IS_FRMTIMER_LOADED") Is Nothing Then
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

            Session.Remove("gs_DefaultGENVAC")
            Session.Remove("gs_DefaultGENSICK")
            Session.Remove("gs_DefaultGENHOL")
            Session.Remove("gs_DefaultGENCOMP")
            Session.Remove("HideTaxFieldforTE")
            Session.Remove("DATE_ENT_OLDER")
            Session.Remove("DATE_ENT_GREATER")
            Session.Remove("SHOW_START_STOP")
            Session.Remove("gi_allow_RUD_EmpMNGR")
            Session.Remove("gi_TEAllow_OT")

        End If

        Session.Remove("gs_TC2FocusID")


        ' Settings are saved before the page's loaded flag is removed and the browser is sent
        ' away.
        fp_SaveDisplaySettings()

        Me.MaintainScrollPositionOnPostBack = False
        Session.Remove("IS_FRMTC2_LOADED")
        ' Navigation happens on the client through the LogoutNavigator script function.
        Page.ClientScript.RegisterClientScriptBlock(GetType(TimeEntryPage), "Alert Message", "<script language=Javascript> LogoutNavigator(); </script>")
    End Sub

    ''' <summary>
    ''' Restores the layout saved by fp_SaveDisplaySettings. With fewer than four fields, including
    ''' the default "0" (UBound 0), it falls back to today's date.
    ''' </summary>
    Private Sub fp_GetLastUserInfo()
        Dim sWhere As String
        Dim sSettings As String
        Dim asSettings() As String

        sWhere = UCase(Session("gs_UserID"))
        sSettings = gf_GetSettings(CType(Session("cnGlobal"), OleDb.OleDbConnection), "TCWV_DisplaySettings", "0", True, sWhere)
        asSettings = Split(sSettings, ",")

        If UBound(asSettings) > 2 Then

            cmbViewBy.SelectedIndex = CInt(asSettings(0))
            ' The saved id is restored only when giTERUDNUrTEs is True.
            If Session("giTERUDNUrTEs") = False Then

            Else

                Try

                    txtEmpProj.Text = CStr(asSettings(1))

                Catch
                End Try
            End If
            ' Each field has its own Try, so a bad value leaves that control as it was while later
            ' fields still load.
            Try
                cmbPeriod.SelectedIndex = CInt(asSettings(2))
            Catch
            End Try
            Try
                ddMonth.SelectedIndex = CInt(asSettings(3))
            Catch
            End Try
            Try
                ddDay.SelectedIndex = CInt(asSettings(4))
            Catch
            End Try
            Try
                ddYear.SelectedIndex = CInt(asSettings(5))
            Catch
            End Try
            Try
                ddRows.SelectedIndex = CInt(asSettings(6))
            Catch

            End Try

            Try
                chkFilters.Checked = CBool(asSettings(7))
            Catch ex As Exception

            End Try
        Else

            Try
                ' Index = number - 1 assumes the month and day lists start at 1 in position 0.
                ddMonth.SelectedIndex = Date.Now.Month - 1
                ddDay.SelectedIndex = Date.Now.Day - 1
                ddYear.SelectedValue = Date.Now.Year
            Catch ex As Exception

            End Try
        End If


    End Sub


#End Region

#End Region

#Region "Control Subroutines"

    ''' <summary>
    ''' The image button and the link both close through fp_NavigateToHome.
    ''' </summary>
    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdClose.Click
        fp_NavigateToHome()
    End Sub

    Private Sub lnkClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkClose.Click
        fp_NavigateToHome()
    End Sub

#End Region

End Class
