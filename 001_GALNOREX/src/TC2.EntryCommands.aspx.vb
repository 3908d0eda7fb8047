Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Web.HttpServerUtility
Imports GALNOREX.GALNOREX_TimeEntry
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports CrystalDecisions
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared
Imports System.Web
Imports System.Web.Security


Partial Public Class TimeEntryPage
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Holds the control whose click started a new entry; lnkNew_Click and cmdNew_Click set it
    ''' before fp_NewTE runs.
    ''' </summary>
    Private _RequestingControl As Object

    ''' <summary>
    ''' Captions of the three tax boxes. fp_NewTE shows or hides each one together with its box,
    ''' according to the ShowTax Session values.
    ''' </summary>
    Protected WithEvents lblTETax1 As System.Web.UI.WebControls.Label
    Protected WithEvents lblTETax2 As System.Web.UI.WebControls.Label
    Protected WithEvents lblTETax3 As System.Web.UI.WebControls.Label


    ''' <summary>
    ''' Resets the form for a new time entry: blank fields, zero taxes, cleared flags, Save and
    ''' Cancel All on, and Delete, Update, Print and New off. A grid whose VirtualItemCount is 0 is
    ''' refreshed first, either at page 0 with the saved sort order or at its current page in
    ''' ascending order.
    ''' </summary>
    Private Sub fp_NewTE()
        ImgCover.Visible = False
        If Me.gridTE.VirtualItemCount = 0 Then
            If Not Session("TCWV_TC2GridSortOrder") Is Nothing Then
                Me.fp_Refresh(0, CStr(Session("TCWV_TC2GridSortOrder")))
            Else
                Me.fp_Refresh(Me.gridTE.CurrentPageIndex, "ASC")
            End If
        End If
        ' Views 0 and 2 are handled alike throughout. In those views txtEmpProj2 holds the project
        ' (see fp_GetCurrentIDs), so its name box is cleared too; in view 1 it holds the employee.
        If Me.cmbViewBy.SelectedIndex = 0 Or Me.cmbViewBy.SelectedIndex = 2 Then
            Me.txtProjectName.Text = "" '##AJAXNEW
        End If
        Me.txtTEDescription.Text = "" '##AJAXNEW

        Me.txtEmpProj2.Text = String.Empty '##AJAXNEW

        Me.txtActivity.Text = String.Empty '##AJAXNEW

        Me.txtaHours.Text = "" '##AJAXNEW
        Me.txtTEHours.Text = "" '##AJAXNEW
        Me.txtTECostRate.Text = "" '##AJAXNEW
        Me.txtTEBillRate.Text = "" '##AJAXNEW
        ' Tax boxes start at "0", not empty, so a box that is hidden below still carries a number.
        Me.txtTETax1.Text = "0" '##AJAXNEW
        Me.txtTETax2.Text = "0" '##AJAXNEW
        Me.txtTETax3.Text = "0" '##AJAXNEW
        Me.chkOT.Checked = False '##AJAXNEW
        Me.chkXtra.Checked = False '##AJAXNEW
        Me.chkSubmit.Checked = False '##AJAXNEW
        Me.chkApproved.Checked = False '##AJAXNEW

        Me.txtTEMemo.Text = "" '##AJAXNEW
        Me.txtTEID.Text = "" '##AJAXNEW
        ' Save stays available for the new entry; buttons that act on an existing entry are turned
        ' off further down.
        Me.cmdSave.Enabled = True '##AJAXNEW
        Me.lnkSave.Enabled = True '##AJAXNEW
        Me.chkComp.Checked = False '##AJAXNEW
        'VSS 4.0.61
        Call setSecurity()


        ''VSS 3.0.34 12/9/2005  Customizing Tax Field
        If Session("ShowTax1FieldforTE") = True Then
            ' Each tax box and its label are shown only when the matching ShowTax1FieldforTE,
            ' ShowTax2FieldforTE or ShowTax3FieldforTE Session value is True.
            Me.txtTETax1.Text = "0"
            Me.txtTETax1.Visible = True
            Me.lblTETax1.Visible = True
        Else
            Me.txtTETax1.Visible = False
            Me.lblTETax1.Visible = False
        End If

        If Session("ShowTax2FieldforTE") = True Then
            Me.txtTETax2.Text = "0"
            Me.txtTETax2.Visible = True
            Me.lblTETax2.Visible = True
        Else
            Me.txtTETax2.Visible = False
            Me.lblTETax2.Visible = False
        End If

        If Session("ShowTax3FieldforTE") = True Then
            Me.txtTETax3.Text = "0"
            Me.txtTETax3.Visible = True
            Me.lblTETax3.Visible = True
        Else
            Me.txtTETax3.Visible = False
            Me.lblTETax3.Visible = False
        End If

        ' * VSS 3.0.21 9/23/2005 CUSTOMIZING CHECKBOX CHECKED/UNCHECKED
        Me.chkFlag1.Checked = False
        ' All three custom flags start unchecked, whatever the entry shown before.
        Me.chkFlag2.Checked = False
        Me.chkFlag3.Checked = False

        ' This test compares with the string "True", unlike the Boolean Session tests above. The
        ' custom text box is cleared only then.
        If Session("HasCustomField1") = "True" Then
            Me.txtTEOther1.Text = "" '##AJAXNEW
        End If
        ' With no entry loaded in the form, Delete, Update, Print and New are disabled, while
        ' Cancel All stays enabled.
        Me.cmdDelete.Enabled = False '##AJAXNEW
        Me.lnkDelete.Enabled = False
        Me.cmdUpdate.Enabled = False '##AJAXNEW
        Me.lnkUpdate.Enabled = False
        Me.cmdPrint.Enabled = False '##AJAXNEW
        Me.lnkPrint.Enabled = False
        Me.lnkNew.Enabled = False
        Me.cmdNew.Enabled = False

        Me.cmdCancelAll.Enabled = True '##AJAXNEW
        Me.lnkCancelAll.Enabled = True

    End Sub

    ''' <summary>
    ''' The link and the image button share fp_NewTE; only their event argument types differ.
    ''' </summary>
    Private Sub lnkNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkNew.Click
        _RequestingControl = sender
        Me.fp_NewTE()


    End Sub
    Private Sub cmdNew_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdNew.Click
        _RequestingControl = sender
        Me.fp_NewTE()


    End Sub

    '3.0.2500.1 03/14/07 Enhancement Request - Prevent duplicated records
    Private Sub lnkSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkSave.Click
        ' Save runs in four steps: required fields, hours present, the zero-hour rule from
        ' ALLOW_ZERO_HR_TE, then saveTimeEntry. Any failing check registers an alert script and
        ' leaves without saving. cmdSave_Click repeats the same steps, so a change belongs in
        ' both.
        If Me.txtActivity.Text.Trim.Equals(String.Empty) Or Me.txtEmpProj.Text.Trim.Equals(String.Empty) Or Me.txtEmpProj2.Text.Trim.Equals(String.Empty) Or Me.txtTEDescription.Text.Trim.Equals(String.Empty) Then
            Page.ClientScript.RegisterClientScriptBlock(GetType(TimeEntryPage), "Alert Message", "<script language=Javascript> alert('Please enter required fields.'); </script>")
            ' Save is re-enabled so the user can fill the fields and try again.
            Me.cmdSave.Enabled = True
            Me.lnkSave.Enabled = True
            Exit Sub
        End If

        ' When one hours box is hidden it takes the visible box's text, so the checks and the save
        ' see the same value. For example, with txtaHours hidden and txtTEHours "7.5", both read
        ' "7.5".
        If Me.txtaHours.Visible = False Then
            Me.txtaHours.Text = Me.txtTEHours.Text
        End If
        If Me.txtTEHours.Visible = False Then
            Me.txtTEHours.Text = Me.txtaHours.Text
        End If
        ' Blank hours are caught here, before the zero-hour rule is consulted.
        If Me.txtaHours.Text.Trim.Length <= 0 Or Me.txtTEHours.Text.Trim.Length <= 0 Then
            Page.ClientScript.RegisterClientScriptBlock(GetType(TC1_AJAX), "Alert Message", "<script language=Javascript> alert('Hours field cannot be empty.'); </script>")
            Exit Sub
        End If

        'VSS 3.0.25 24/08/2007
        Dim cnGlobal As System.Data.OleDb.OleDbConnection
        cnGlobal = CType(Session("cnGlobal"), OleDbConnection)
        ' The ALLOW_ZERO_HR_TE setting is read over the Session connection and converted to a
        ' Boolean. When it is True, zero hours are saved like any other value.
        Dim AllowZeroTE As Boolean = gf_GetSettings(cnGlobal, "ALLOW_ZERO_HR_TE", "1", False, "")

        If (AllowZeroTE = True) Then
            If saveTimeEntry() Then
                ' After a successful save, RBAddNewModeTE True opens a fresh form; otherwise
                ' ImgCover is shown and all action buttons are disabled. A save that returns False
                ' leaves the buttons as they were.
                If Session("RBAddNewModeTE") = True Then
                    Me.fp_NewTE()
                Else
                    Me.ImgCover.Visible = True
                    Me.cmdCancelAll.Enabled = False
                    Me.lnkCancelAll.Enabled = False
                    Me.cmdDelete.Enabled = False
                    Me.lnkDelete.Enabled = False
                    Me.lnkUpdate.Enabled = False
                    Me.cmdUpdate.Enabled = False
                    Me.cmdSave.Enabled = False
                    Me.lnkSave.Enabled = False
                End If
            End If

        Else
            ' Either box at zero blocks the save; for example, "0.00" in txtTEHours alerts even
            ' when txtaHours reads "2".
            If fp_IsZeroHours(Me.txtaHours.Text) Or fp_IsZeroHours(Me.txtTEHours.Text) Then
                Page.ClientScript.RegisterClientScriptBlock(GetType(TimeEntryPage), "Alert Message", "<script language=Javascript> alert('Zero Hour Time entry is not allowed.'); </script>")
                Exit Sub
            Else
                If saveTimeEntry() Then
                    If Session("RBAddNewModeTE") = True Then
                        Me.fp_NewTE()
                    Else
                        Me.ImgCover.Visible = True
                        Me.cmdCancelAll.Enabled = False
                        Me.lnkCancelAll.Enabled = False
                        Me.cmdDelete.Enabled = False
                        Me.lnkDelete.Enabled = False
                        Me.lnkUpdate.Enabled = False
                        Me.cmdUpdate.Enabled = False
                        Me.cmdSave.Enabled = False
                        Me.lnkSave.Enabled = False
                    End If
                End If
            End If
        End If
        ' Reached after any save attempt that passed the checks, whether or not it succeeded. The
        ' grid goes back to page 0 in ascending order. The Exit Sub paths above skip this refresh.
        Me.fp_Refresh(0, "ASC")
    End Sub

    ''' <summary>
    ''' Blank text counts as zero. Other text counts only when it parses as a number equal to 0, so
    ''' "0.0" is zero and "abc" is not.
    ''' </summary>
    Private Function fp_IsZeroHours(ByVal s As String) As Boolean
        Dim v As Double
        Return s.Trim = "" OrElse (Double.TryParse(s.Trim, v) AndAlso v = 0)
    End Function


    ''' <summary>
    ''' Image-button twin of lnkSave_Click, with the same checks, save and button states.
    ''' </summary>
    Private Sub cmdSave_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdSave.Click
        If Me.txtActivity.Text.Trim.Equals(String.Empty) Or Me.txtEmpProj.Text.Trim.Equals(String.Empty) Or Me.txtEmpProj2.Text.Trim.Equals(String.Empty) Or Me.txtTEDescription.Text.Trim.Equals(String.Empty) Then
            Page.ClientScript.RegisterClientScriptBlock(GetType(TimeEntryPage), "Alert Message", "<script language=Javascript> alert('Please enter required fields.'); </script>")
            Me.cmdSave.Enabled = True
            Me.lnkSave.Enabled = True
            Exit Sub
        End If
        If Me.txtaHours.Visible = False Then
            Me.txtaHours.Text = Me.txtTEHours.Text
        End If
        If Me.txtTEHours.Visible = False Then
            Me.txtTEHours.Text = Me.txtaHours.Text
        End If
        If Me.txtaHours.Text.Trim.Length <= 0 Or Me.txtTEHours.Text.Trim.Length <= 0 Then

            Page.ClientScript.RegisterClientScriptBlock(GetType(TC1_AJAX), "Alert Message", "<script language=Javascript> alert('Hours field cannot be empty.'); </script>")
            Exit Sub
        End If
        'VSS 3.0.25 24/08/2007
        Dim cnGlobal As System.Data.OleDb.OleDbConnection
        cnGlobal = CType(Session("cnGlobal"), OleDbConnection)
        Dim AllowZeroTE As Boolean = gf_GetSettings(cnGlobal, "ALLOW_ZERO_HR_TE", "1", False, "")

        If (AllowZeroTE = True) Then
            If saveTimeEntry() Then
                If Session("RBAddNewModeTE") = True Then
                    Me.fp_NewTE()
                Else
                    Me.ImgCover.Visible = True
                    Me.cmdCancelAll.Enabled = False
                    Me.lnkCancelAll.Enabled = False
                    Me.cmdDelete.Enabled = False
                    Me.lnkDelete.Enabled = False
                    Me.lnkUpdate.Enabled = False
                    Me.cmdUpdate.Enabled = False
                    Me.cmdSave.Enabled = False
                    Me.lnkSave.Enabled = False
                End If
            End If
        Else
            If fp_IsZeroHours(Me.txtaHours.Text) Or fp_IsZeroHours(Me.txtTEHours.Text) Then
                Page.ClientScript.RegisterClientScriptBlock(GetType(TimeEntryPage), "Alert Message", "<script language=Javascript> alert('Zero Hour Time entry is not allowed.'); </script>")
                Exit Sub
            Else
                If saveTimeEntry() Then
                    If Session("RBAddNewModeTE") = True Then
                        Me.fp_NewTE()
                    Else
                        Me.ImgCover.Visible = True
                        Me.cmdCancelAll.Enabled = False
                        Me.lnkCancelAll.Enabled = False
                        Me.cmdDelete.Enabled = False
                        Me.lnkDelete.Enabled = False
                        Me.lnkUpdate.Enabled = False
                        Me.cmdUpdate.Enabled = False
                        Me.cmdSave.Enabled = False
                        Me.lnkSave.Enabled = False
                    End If
                End If
            End If
        End If
        Me.fp_Refresh(0, "ASC")
    End Sub

    ''' <summary>
    ''' Goes to the filter page for whatever txtEmpProj2 stands for in the current view: projects in
    ''' views 0 and 2, employees in view 1. ReturnURL and the display settings are saved before the
    ''' redirect. Any other view index stays on the page.
    ''' </summary>
    Private Sub lnkEmpProj2Filters_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkEmpProj2Filters.Click
        Session("ReturnURL") = "TimeExpense\TC2.aspx"
        If Me.cmbViewBy.SelectedIndex = 0 Or Me.cmbViewBy.SelectedIndex = 2 Then
            Me.fp_SaveDisplaySettings()
            Response.Redirect("../filterpageprojectBI.aspx")
        ElseIf Me.cmbViewBy.SelectedIndex = 1 Then
            Me.fp_SaveDisplaySettings()
            Response.Redirect("../filterpageemployee.aspx")
        End If
    End Sub
    ''' <summary>
    ''' The reverse of the handler above: txtEmpProj is the employee in views 0 and 2 and the
    ''' project in view 1, so the two filter pages are swapped.
    ''' </summary>
    Private Sub LnkEmpProjFilters_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LnkEmpProjFilters.Click
        Session("ReturnURL") = "TimeExpense\TC2.aspx"
        If Me.cmbViewBy.SelectedIndex = 0 Or Me.cmbViewBy.SelectedIndex = 2 Then
            Me.fp_SaveDisplaySettings()
            Response.Redirect("../filterpageemployee.aspx")
        ElseIf Me.cmbViewBy.SelectedIndex = 1 Then
            Me.fp_SaveDisplaySettings()
            Response.Redirect("../filterpageprojectBI.aspx")
        End If
    End Sub
    ''' <summary>
    ''' The activity filter page is the same in every view.
    ''' </summary>
    Private Sub lnkActivityFilters_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkActivityFilters.Click
        Session("ReturnURL") = "TimeExpense\TC2.aspx"
        Me.fp_SaveDisplaySettings()
        Response.Redirect("../filterpageactivity.aspx")
    End Sub

    ''' <summary>
    ''' Rebuilds the five cached lookup tables, with filters on or off as chkFilters says. Under On
    ''' Error Resume Next a failing line is skipped, so a failed fetch leaves its Session table
    ''' Nothing while the others still run.
    ''' </summary>
    Private Sub chkFilters_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkFilters.CheckedChanged
        On Error Resume Next
        Dim FilterVar As Boolean
        FilterVar = Me.chkFilters.Checked
        ' Copies the form's IDs into the TCWV_Current keys first, so the employee and project
        ' handed to obj_GetDataTable below come from the form.
        fp_GetCurrentIDs()
        On Error Resume Next
        ' The tables are cleared first, so a fetch that fails doesn't leave the previous list in
        ' place.
        Session("TcWVEmpVenTableAJAX") = Nothing
        Session("TcWVEmployeeTableAJAX") = Nothing
        Session("TcWVVendorTableAJAX") = Nothing
        Session("TcWVProjectTableAJAX") = Nothing
        Session("TcWVActivityTableAJAX") = Nothing
        obj_GetDataTable.CurrentEmployeeID = CStr(Session("TCWV_CurrentEmployeeID"))
        obj_GetDataTable.CurrentProjectID = CStr(Session("TCWV_CurrentProjectID"))
        obj_GetDataTable.CurrentUserLoggedIn = Session("gs_UserID")
        obj_GetDataTable.EmpFilter = Session("gs_EmpFilter")
        obj_GetDataTable.FiltersONOFF = Me.chkFilters.Checked
        obj_GetDataTable.ProjectFieldNames = "ProjectID + ';.' + ProjectName"
        ' MaximumRecords defaults to 1000, and ProjectControl to False, when the Session value is
        ' missing.
        If Not Session("MaximumRecords") Is Nothing Then
            obj_GetDataTable.MaximumRecords = CInt(Session("MaximumRecords"))
        Else
            obj_GetDataTable.MaximumRecords = 1000 'set to default value
        End If
        'VSS 3.0.41
        If Not Session("UseProjectCtrl") Is Nothing Then
            obj_GetDataTable.ProjectControl = CBool(Session("UseProjectCtrl"))
        Else
            obj_GetDataTable.ProjectControl = False
        End If
        'VSS 4.0.66 - have all employee data be passed so that alerts can be send properly
        obj_GetDataTable.GetAllEmployeeData = CType(Session("giTERUDNUrTEs"), Boolean)
        obj_GetDataTable.EmployeeManagerSecurity = Session("gi_TEAllow_RUD_EmpMNGR")
        ' All five lists are read with Active status for the time card page.
        Session("TcWVEmpVenTableAJAX") = obj_GetDataTable.GetDataTable(GALNOREX.BQENUMS.DORVEDOR_TableName.EmpVen, GALNOREX.BQENUMS.DORVEDOR_Status.Active, GALNOREX.BQENUMS.DORVEDOR_CallingPage.TimeCardPage)
        Session("TcWVEmployeeTableAJAX") = obj_GetDataTable.GetDataTable(GALNOREX.BQENUMS.DORVEDOR_TableName.Employees, GALNOREX.BQENUMS.DORVEDOR_Status.Active, GALNOREX.BQENUMS.DORVEDOR_CallingPage.TimeCardPage)
        Session("TcWVVendorTableAJAX") = obj_GetDataTable.GetDataTable(GALNOREX.BQENUMS.DORVEDOR_TableName.Vendors, GALNOREX.BQENUMS.DORVEDOR_Status.Active, GALNOREX.BQENUMS.DORVEDOR_CallingPage.TimeCardPage)
        Session("TcWVProjectTableAJAX") = obj_GetDataTable.GetDataTable(GALNOREX.BQENUMS.DORVEDOR_TableName.Projects, GALNOREX.BQENUMS.DORVEDOR_Status.Active, GALNOREX.BQENUMS.DORVEDOR_CallingPage.TimeCardPage)
        Session("TcWVActivityTableAJAX") = obj_GetDataTable.GetDataTable(GALNOREX.BQENUMS.DORVEDOR_TableName.Activities, GALNOREX.BQENUMS.DORVEDOR_Status.Active, GALNOREX.BQENUMS.DORVEDOR_CallingPage.TimeCardPage)
        ' This second call copies the same form IDs again, so afterwards the TCWV_Last and
        ' TCWV_Current keys hold equal values.
        fp_GetCurrentIDs()

    End Sub

    ''' <summary>
    ''' Moves the current project, employee and activity IDs into the TCWV_Last keys, then reads new
    ''' current IDs from the form. Which box holds the project depends on the view: txtEmpProj2 in
    ''' views 0 and 2, txtEmpProj in view 1. Any other index keeps the old project and employee.
    ''' </summary>
    Private Sub fp_GetCurrentIDs()

        Session("TCWV_LastProjectID") = Session("TCWV_CurrentProjectID")

        Session("TCWV_LastEmployeeID") = Session("TCWV_CurrentEmployeeID")
        Session("TCWV_LastActivityID") = Session("TCWV_CurrentActivityID")

        If Me.cmbViewBy.SelectedIndex = 0 Or Me.cmbViewBy.SelectedIndex = 2 Then
            Session("TCWV_CurrentProjectID") = Me.txtEmpProj2.Text '##AJAXNEW
            Session("TCWV_CurrentEmployeeID") = Me.txtEmpProj.Text '##AJAXNEW
        ElseIf Me.cmbViewBy.SelectedIndex = 1 Then
            Session("TCWV_CurrentProjectID") = Me.txtEmpProj.Text '##AJAXNEW
            Session("TCWV_CurrentEmployeeID") = Me.txtEmpProj2.Text '##AJAXNEW
        End If
        Session("TCWV_CurrentActivityID") = Me.txtActivity.Text '##AJAXNEW

    End Sub


    ''' <summary>
    ''' Copies the picked date into the day, month and year dropdowns of the active view; ddMonth2,
    ''' ddDay2 and ddYear2 are used when rViewBy2 is checked.
    ''' </summary>
    Private Sub Calendar1_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Calendar1.SelectionChanged

        Dim d_date As Date = Me.Calendar1.SelectedDate
        ''VSS 4.0.61
        If Year(d_date) < 1980 Or (rViewBy2.Checked = True AndAlso Me.ddYear2.Items.FindByValue(CStr(Year(d_date))) Is Nothing) Or (rViewBy2.Checked = False AndAlso Me.ddYear.Items.FindByValue(CStr(Year(d_date))) Is Nothing) Then
            ' Dates before 1980, or with a year missing from the active year list, are ignored,
            ' because setting SelectedValue to a value that isn't in the list throws.
            Exit Sub
        End If
        If rViewBy2.Checked = True Then
            ' Month and Day return integers such as 3, which become "3"; the month and day items
            ' must use those unpadded values.
            Me.ddMonth2.SelectedValue = Month(d_date)
            Me.ddDay2.SelectedValue = Day(d_date)
            Me.ddYear2.SelectedValue = Year(d_date)
        Else
            Me.ddMonth.SelectedValue = Month(d_date)
            Me.ddDay.SelectedValue = Day(d_date)
            Me.ddYear.SelectedValue = Year(d_date)
        End If
    End Sub


    '3.0.2500.1 03/14/07 Enhancement Request - Prevent duplicated records
    Private Sub lnkDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkDelete.Click
        ' With txtTEID blank the click does nothing.
        If Me.txtTEID.Text.Trim.Equals(String.Empty) Then
            Exit Sub
        Else
            Me.fp_DeleteTE()
        End If
    End Sub

    Private Sub cmdDelete_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdDelete.Click
        If Me.txtTEID.Text.Trim.Equals(String.Empty) Then
            Exit Sub
        Else
            Me.fp_DeleteTE()
        End If
    End Sub

    ''' <summary>
    ''' Deletes the entry whose ID is in txtTEID through TimeEntry and clears the entry fields. It
    ''' then refreshes the grid on its current page, with the saved sort order or ascending, and
    ''' clears the grid selection.
    ''' </summary>
    Private Sub fp_DeleteTE()

        Dim objTimeEntry As GALNOREX_TimeEntry.TimeEntry

        ' A gs_DataProvider of "JET" selects the MSAccess database type; any other value,
        ' including a missing one, selects SQL. Both use the Session connection.
        If Session("gs_DataProvider") = "JET" Then
            objTimeEntry = New GALNOREX_TimeEntry.TimeEntry(CType(Session("cnGlobal"), System.Data.OleDb.OleDbConnection), GALNOREX.BQENUMS.DORVEDOR_DataBaseType.MSAccess)
        Else
            objTimeEntry = New GALNOREX_TimeEntry.TimeEntry(CType(Session("cnGlobal"), System.Data.OleDb.OleDbConnection), GALNOREX.BQENUMS.DORVEDOR_DataBaseType.SQL)
        End If

        objTimeEntry.DeleteTimeEntry(Me.txtTEID.Text)

        ' In views 0 and 2 the project name box is cleared too. In view 1 txtEmpProj2 is the
        ' employee and only it is cleared. txtEmpProj keeps its value in every view.
        If Me.cmbViewBy.SelectedIndex = 0 Or Me.cmbViewBy.SelectedIndex = 2 Then
            Me.txtProjectName.Text = String.Empty '##AJAXNEW
            Me.txtEmpProj2.Text = String.Empty '##AJAXNEW
        Else
            Me.txtEmpProj2.Text = String.Empty '##AJAXNEW
        End If

        Me.txtTEBillRate.Text = String.Empty '##AJAXNEW
        Me.txtTECostRate.Text = String.Empty '##AJAXNEW
        Me.txtTEDescription.Text = String.Empty '##AJAXNEW
        Me.txtTEMemo.Text = String.Empty '##AJAXNEW
        ' The tax boxes are emptied here, whereas fp_NewTE sets them to "0".
        Me.txtTETax1.Text = String.Empty '##AJAXNEW
        Me.txtTETax2.Text = String.Empty '##AJAXNEW
        Me.txtTETax3.Text = String.Empty '##AJAXNEW
        Me.txtActivity.Text = String.Empty '##AJAXNEW


        If Not Session("TCWV_TC2GridSortOrder") Is Nothing Then
            Me.fp_Refresh(Me.gridTE.CurrentPageIndex, CStr(Session("TCWV_TC2GridSortOrder")))
        Else
            Me.fp_Refresh(Me.gridTE.CurrentPageIndex, "ASC")
        End If

        ' Setting -1 leaves no grid row selected after the refresh.
        Me.gridTE.SelectedIndex = -1
    End Sub

End Class
