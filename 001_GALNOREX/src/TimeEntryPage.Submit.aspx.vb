Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class TimeEntryPage : Inherits System.Web.UI.Page

    Private Sub fp_CompOTCheck(ByVal ls_TEDate As Date, ByVal pEmployeeID As String, ByVal pHours As Decimal, ByVal pActivityID As String)
        'GENERAL PROCEDURE:
        'This User Function tests whether there is OT and/or Comp for a single time entry record
        'The general process flow is as follows:
        '   1) Get employee specific flags (AutoOTCheck, and StandardHours PER DAY and PER WK).  
        '       If 0 (or none) then treat like regular employee.  
        '       If Not 0 (or none) then delta is set.
        '   2) Execute Query returning SUM(aHours) from totaling the time record's employee ID and TE Date
        '   3) Add Current Entry's Hours to SUM(aHours), recorded as fl_CurHours.
        '           If fl_CurHours > StandardDayHours THEN _isOvertime is set as TRUE = -1
        '   4) Do same for weekly totals where:
        '           If fl_CurHours > StandardHours THEN _isOvertime is set as TRUE = -1
        '           If fl_CurHours >= StandardHours THEN fi_isComp is set as TRUE = -1

        Dim ls_sql1 As String
        Dim lcmdUserInfo As New System.Data.OleDb.OleDbCommand
        Dim ls_AllowOT As String = "False"
        lcmdUserInfo.Connection = Session("cnGlobal")

        Dim fl_CurHours As Single
        Dim ls_EHrs As String
        Dim fl_EHrs As Single
        Dim fl_EDayHrs As Single
        Dim fl_SumHours As Single
        Dim ld_CurDate As Date
        Dim li_OffsetDays As Int16
        Dim ld_WkEndDate As Date

        'Double any quotes so the ID stays a string literal in the queries below
        pEmployeeID = Replace(pEmployeeID, "'", "''")

        ''''''''''''''''''''''''''''''''''
        'What Is the Employee's OT Status
        ''''''''''''''''''''''''''''''''''
        ls_sql1 = "SELECT AutoOTCheck FROM Employee WHERE EmployeeID = '" & pEmployeeID & "';"
        lcmdUserInfo.CommandText = ls_sql1
        If IsDBNull(lcmdUserInfo.ExecuteScalar) = False Then ls_AllowOT = lcmdUserInfo.ExecuteScalar
        ''''''''''''''''''''''''''''''''''''''''''''''''''
        'Check Weekly Delta
        'No need to check if NoOTDay is secluded.
        '''''''''''''''''''''
        ls_sql1 = "SELECT StandardHours FROM Employee WHERE EmployeeID = '" & pEmployeeID & "';"
        ls_EHrs = gf_ExecuteQueryScalar(ls_sql1, Session("cnGlobal"))
        If ls_EHrs = "" Then ls_EHrs = "0"
        fl_EHrs = CSng(ls_EHrs)


        If ls_AllowOT Then     'Allow OT only if this flag is on for employee

            ''''''''''''''''''''''''''''''''''''
            'Check Daily Delta 
            'No need to check if NoOTDay is secluded.
            '''''''''''''''''''''
            ls_sql1 = "SELECT StandardDayHours FROM Employee WHERE EmployeeID = '" & pEmployeeID & "';"
            ls_EHrs = gf_ExecuteQueryScalar(ls_sql1, Session("cnGlobal"))
            If ls_EHrs = "" Then ls_EHrs = "0"
            fl_EDayHrs = CSng(ls_EHrs)
            If fl_EDayHrs > 0 Then

                ld_CurDate = ls_TEDate


                If UCase(Session("gs_DataProvider")) = "SQL" Then
                    ls_sql1 = "SELECT SUM(TimeEntry.aHours)" & _
                        " FROM TimeEntry" & _
                        " WHERE EmployeeID = '" & pEmployeeID & "'" & _
                        " AND TimeEntry.TEDate = '" & ld_CurDate.ToString("s", System.Globalization.CultureInfo.InvariantCulture) & "';"
                Else
                    ls_sql1 = "SELECT SUM(TimeEntry.aHours)" & _
                        " FROM TimeEntry" & _
                        " WHERE EmployeeID = '" & pEmployeeID & "'" & _
                        " AND TimeEntry.TEDate = #" & ld_CurDate.ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#;"
                End If

                lcmdUserInfo.CommandText = ls_sql1
                If IsDBNull(lcmdUserInfo.ExecuteScalar) = False Then fl_CurHours = lcmdUserInfo.ExecuteScalar
                fl_SumHours = fl_CurHours
                fl_CurHours = fl_CurHours + pHours


                If fl_CurHours > fl_EDayHrs And pActivityID <> "GEN:COMP" Then
                    If (fl_CurHours - pHours) > fl_EDayHrs Then
                        _isOvertime = -1 'set to 'secluded DayOT'
                    End If
                End If


            End If


            ''''''''''''''''''''''''''''''''''''
            'Check Weekly Delta 
            '''''''''''''''''''''
            If fl_EHrs > 0 Then

                ld_CurDate = ls_TEDate

                If Weekday(ld_CurDate) <> CInt(Session("FirstDayOfWeek")) Then
                    li_OffsetDays = -1 * (Weekday(ld_CurDate) - CInt(Session("FirstDayOfWeek")))
                    ld_CurDate = DateAdd(DateInterval.Day, li_OffsetDays, ld_CurDate)
                    If li_OffsetDays > 0 Then ld_CurDate = DateAdd(DateInterval.Day, -7, ld_CurDate)
                End If
                ld_WkEndDate = DateAdd("d", 6, ld_CurDate)

                If UCase(Session("gs_DataProvider")) = "SQL" Then
                    ld_CurDate = FormatDateTime(ld_CurDate, DateFormat.GeneralDate)
                    ld_WkEndDate = FormatDateTime(ld_WkEndDate, DateFormat.GeneralDate)
                    ls_sql1 = "SELECT SUM(TimeEntry.aHours)" & _
                        " FROM TimeEntry" & _
                        " WHERE EmployeeID = '" & pEmployeeID & "'" & _
                        " AND TimeEntry.TEDate BETWEEN '" & ld_CurDate.ToString("s", System.Globalization.CultureInfo.InvariantCulture) & "' AND '" & ld_WkEndDate.ToString("s", System.Globalization.CultureInfo.InvariantCulture) & "';"
                Else
                    ld_CurDate = FormatDateTime(ld_CurDate, DateFormat.ShortDate)
                    ld_WkEndDate = FormatDateTime(ld_WkEndDate, DateFormat.ShortDate)
                    ls_sql1 = "SELECT SUM(TimeEntry.aHours)" & _
                        " FROM TimeEntry" & _
                        " WHERE EmployeeID = '" & pEmployeeID & "'" & _
                        " AND TimeEntry.TEDate BETWEEN #" & ld_CurDate.ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "# AND #" & ld_WkEndDate.ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#;"
                End If

                lcmdUserInfo.CommandText = ls_sql1
                fl_CurHours = 0
                If IsDBNull(lcmdUserInfo.ExecuteScalar) = False Then fl_CurHours = lcmdUserInfo.ExecuteScalar
                fl_SumHours = fl_CurHours
                fl_CurHours = fl_CurHours + pHours


                If fl_CurHours > fl_EHrs And pActivityID <> "GEN:COMP" Then
                    If (fl_CurHours - pHours) > fl_EHrs Then
                        'needs to take into account what is already tabulated since import is only on the row itself
                        If ls_AllowOT = False Then
                            _isOvertime = 0               'set to 'No OT'
                        Else
                            _isOvertime = -1 'set to 'secluded DayOT'

                        End If
                    End If
                End If


            End If


        End If

        ''''''''''''''''''''''''''''''''''''''''''''''''''
        'COMP CHECK: Check Weekly Delta
        '''''''''''''''''''''
        ld_CurDate = ls_TEDate
        If fl_EHrs > 0 Then

            If Weekday(ld_CurDate) <> CInt(Session("FirstDayOfWeek")) Then
                li_OffsetDays = -1 * (Weekday(ld_CurDate) - CInt(Session("FirstDayOfWeek")))
                ld_CurDate = DateAdd(DateInterval.Day, li_OffsetDays, ld_CurDate)
                If li_OffsetDays > 0 Then ld_CurDate = DateAdd(DateInterval.Day, -7, ld_CurDate)
            End If
            ld_WkEndDate = DateAdd("d", 6, ld_CurDate)

            If UCase(Session("gs_DataProvider")) = "SQL" Then
                ld_CurDate = FormatDateTime(ld_CurDate, DateFormat.GeneralDate)
                ld_WkEndDate = FormatDateTime(ld_WkEndDate, DateFormat.GeneralDate)
                ls_sql1 = "SELECT SUM(TimeEntry.aHours)" & _
                    " FROM TimeEntry" & _
                    " WHERE EmployeeID = '" & pEmployeeID & "'" & _
                    " AND TimeEntry.TEDate BETWEEN '" & ld_CurDate.ToString("s", System.Globalization.CultureInfo.InvariantCulture) & "' AND '" & ld_WkEndDate.ToString("s", System.Globalization.CultureInfo.InvariantCulture) & "';"
            Else
                ld_CurDate = FormatDateTime(ld_CurDate, DateFormat.ShortDate)
                ld_WkEndDate = FormatDateTime(ld_WkEndDate, DateFormat.ShortDate)
                ls_sql1 = "SELECT SUM(TimeEntry.aHours)" & _
                    " FROM TimeEntry" & _
                    " WHERE EmployeeID = '" & pEmployeeID & "'" & _
                    " AND TimeEntry.TEDate BETWEEN #" & ld_CurDate.ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "# AND #" & ld_WkEndDate.ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#;"
            End If

            lcmdUserInfo.CommandText = ls_sql1
            fl_CurHours = 0
            If IsDBNull(lcmdUserInfo.ExecuteScalar) = False Then fl_CurHours = lcmdUserInfo.ExecuteScalar
            fl_SumHours = fl_CurHours
            fl_CurHours = fl_CurHours + pHours

            If fl_CurHours >= fl_EHrs And pActivityID <> "GEN:COMP" Then
                If (fl_CurHours - pHours) >= fl_EHrs Then
                    'needs to take into account what is already tabulated since import is only on the row itself
                    fi_isComp = -1

                End If
            End If
        End If
        lcmdUserInfo.Dispose()
    End Sub

    Private Sub fp_SubmitAll()
        Me.MaintainScrollPositionOnPostBack = False

        Dim k As Int16

        'If list is empty, then take no further action
        If gridTE.Items.Count = 0 Then Exit Sub

        Session("SubmitTEIDs") = Nothing
        Session("SubmitFilterOn") = Nothing

        'Get a list of all submitted entries for this particular employee
        k = 0 'index counter
        Dim lstTEIDs(gridTE.Items.Count * 7 - 1) As String
        'Gather all the TEIDs displayed and add to the array above
        Dim X As Int16, Z As Int16
        Dim sSourceString As String
        For X = 0 To gridTE.Items.Count - 1
            'get the first cell
            Z = 2 'this is first cell with a TEID 
            Do
                sSourceString = gridTE.Items(X).Cells(Z).Text

                If sSourceString <> "&nbsp;" Then
                    lstTEIDs(k) = sSourceString
                    k = k + 1
                End If
                Z = Z + 4 '4 blank cells then the next TEID
            Loop While Z <= 26

        Next

        ReDim Preserve lstTEIDs(k - 1)

        If lstTEIDs.Length < 1 Then
            Page.ClientScript.RegisterClientScriptBlock(GetType(TimeEntryPage), "Alert Message", "<script language=Javascript> alert('None of the time records have been selected.'); </script>")
            Exit Sub
        End If

        'Pass this on to the SubmitForm
        Session.Add("SubmitTEIDs", lstTEIDs)

        'Added this so that this page knows to only submit IDs on page if filter is active.
        Session.Add("SubmitFilterOn", chkFilters.Checked)

        'New code for back button 
        Session("FROM_TCSV1") = False
        Session("FROM_EL1") = False
        Session("FROM_TCWV1") = False
        Session("FROM_TCSV3") = False
        Session("FROM_EL3") = False
        Session("FROM_TCWV3") = False
        Session("FROM_TCSV2") = False
        Session("FROM_EL2") = False
        Session("FROM_TCWV2") = True

        fp_SaveDisplaySettings()
        'Call the Submit Form
        Response.Redirect("SubmitForm.aspx")

    End Sub

    Private Sub lnkSubmit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkSubmit.Click
        fp_SubmitAll()
    End Sub

    Private Sub cmdSubmit_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdSubmit.Click
        fp_SubmitAll()
    End Sub

End Class
