' Code-behind for an expense-log entry page that lists ExpenseLog rows in a paged, sortable grid
' and loads a selected row into edit fields. On first load it checks the session, builds the
' employee filter and base query in session state, configures obj_GetDataTable and caches its
' lookup tables in the session, then calls fp_Refresh(0) to fill the grid. Selecting a row calls
' GetExpenseEntryDetails, which reads the full entry by its GUID key and sets the edit buttons
' from the user's permissions and the entry's billed and posted flags. Sorting rewrites
' Session("EL_sSQL") and paging reuses it, so both events share that one query string.
Imports System.Data.OleDb
Partial Public Class ExpenseLogPage2
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    '  Re-Doing to use ExpenseLog table instead of Expense%%%  changed name of 
    '  session("GV_sSQL") to session("EL_sSQL") as Gobal used elsewhere.

    'EL1.aspx.vb:  Expense Log Entry Entry Form

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        ' A request whose stored Session("ID") differs from the current session ID gets an expiry
        ' message, and Response.End stops the page there, so nothing below runs.
        If Session("ID") <> Session.SessionID Then
            Me.MaintainScrollPositionOnPostBack = False
            Response.Write("<center><font face=Arial><b>Session has been expired<br>Please login again.")
            Response.End()
        End If
        lblProjectName.Text = Session("gs_Project_CusLabels_0") & " Name :"
        lblExpenseID.Text = Session("EC_CustomLabel") & ":"
        lnkTE.Text = "Record " & Session("TECustomLabel").ToString

        ' The provider string is compared in upper case, so "Jet" or "jet" also selects the
        ' MSAccess engine, and any other value selects SQL.
        If Session("gs_DataProvider").ToString.ToUpper = "JET" Then
            obj_GetDataTable = New AJAXEngine.GetDataTables(Session("cnGlobal"), QUADANIA.DORVEDOR_DataBaseType.MSAccess)
        Else
            obj_GetDataTable = New AJAXEngine.GetDataTables(Session("cnGlobal"), QUADANIA.DORVEDOR_DataBaseType.SQL)
        End If

        If Not Page.IsPostBack Then
            lblCompany.Text = Session("CoName")

            ' Stored in the session so that another page can return to this one after an add.
            Session("ReturnURL") = "TimeExpense/EL1.aspx" 'set for the "add" function
            cmbViewBy.Items.Item(0).Text = Session("gs_Employee_CusLabels_0")
            cmbViewBy.Items.Item(1).Text = Session("gs_Project_CusLabels_0")
            cmbViewBy.Items.Item(2).Text = Session("VNDRCustonLabel")

            fp_GetExpenseLogUserSecurity(Session("gs_UserID"))
            ' The entry filter is empty when the user may read all employee data or has
            ' employee-manager rights. Otherwise it limits rows to the user's own EmployeeID with
            ' single quotes doubled, so a user ID of O'Neil becomes EmployeeID='O''Neil'.
            If Session("giELReadAllEmpData") = False Then
                If Session("gi_ELAllow_RUD_EmpMNGR") = True Then
                    Session("gs_EmpFilter") = ""
                Else
                    Session("gs_EmpFilter") = " AND (EmployeeID='" & Replace(Session("gs_UserID") & "", "'", "''") & "') "
                End If
            Else
                Session("gs_EmpFilter") = ""
            End If
            fp_GetOtherSettings()
            fp_ControlAttributes()
            Dim mb_Filter As Boolean = chkFilters.Checked

            Session("EL_Select") = "SELECT ELID, ELDate, ProjectID, EmployeeID, ExpID, ELUnits, ELCost, " & _
                    "ELDescription, ELChgAmt, ELBillable, ELPosted, ELBilled, ELMemoFlag FROM ExpenseLog "

            ' The starting WHERE clause matches only rows with an empty EmployeeID.
            Session("EL_Where") = "WHERE EmployeeID = '' "

            If mb_Filter = True Then

                Session("EL_sSQL") = Session("EL_Select") & Session("EL_Where") & Session("EL_EmpFilter") & Session("EL_OrderByEL") & ";"
            Else
                Session("EL_sSQL") = Session("EL_Select") & Session("EL_Where") & Session("EL_OrderByEL") & ";"
            End If


            If Session("Use_EmpfromBudgetOnly") = True Then
            End If

            ' Clears the current and last project, employee and expense IDs for a fresh page
            ' visit.
            Session("EL_CurrentProjectID") = ""
            Session("EL_CurrentEmployeeID") = ""
            Session("EL_CurrentExpenseID") = ""
            '---if ViewBy is Employee then user can choose employee from dropdown
            '---otherwise user can choose projects from dropdown
            If cmbViewBy.SelectedIndex = 0 Then

                lblEmpProj.Text = Session("gs_Employee_CusLabels_0") & ":"
                lblEmpProj2.Text = Session("gs_Project_CusLabels_0") & ":"
                Session("ViewBy") = Session("gs_Employee_CusLabels_0")
                lnkLastTen.Visible = True
            ElseIf cmbViewBy.SelectedIndex = 2 Then
                lblEmpProj.Text = Session("VNDRCustonLabel") & ":"
                lblEmpProj2.Text = Session("gs_Project_CusLabels_0") & ":"
                Session("ViewBy") = Session("gs_Employee_CusLabels_0")
                lnkLastTen.Visible = True

            Else
                lblEmpProj.Text = Session("gs_Project_CusLabels_0") & ":"
                lblEmpProj2.Text = Session("gs_Employee_CusLabels_0") & "/" & Session("VNDRCustonLabel") & ":"
                Session("ViewBy") = Session("gs_Project_CusLabels_0")
                lnkLastTen.Visible = False
            End If

            fp_GetLastUserInfo()

            Session("EL_ReFillDDs") = True
            Session("EL_LastProjectID") = ""
            Session("EL_LastEmployeeID") = ""
            Session("EL_LastExpenseID") = ""

            ' From here to the end of this procedure, runtime errors are skipped and the next
            ' statement runs. For example, a date value missing from a dropdown leaves that
            ' dropdown unchanged instead of stopping the load.
            On Error Resume Next
            ' Presets the entry date dropdowns to today's month, day and year.
            ddMonth2.SelectedValue = DatePart(DateInterval.Month, Now)
            ddDay2.SelectedValue = DatePart(DateInterval.Day, Now)
            ddYear2.SelectedValue = DatePart(DateInterval.Year, Now)


            '----set first day of the week----
            If (Session("FirstDayOfWeek") <> "0") Then
                ' The stored setting is one-based, so 1 maps to FirstDayOfWeek.Sunday (0) and 2
                ' maps to Monday (1). A stored "0" skips this step and leaves the calendar's own
                ' setting.
                Calendar1.FirstDayOfWeek = Session("FirstDayOfWeek") - 1
            End If

            fp_SetSecurity()
            ' The action buttons start disabled. GetExpenseEntryDetails enables Update and Delete
            ' again once a row is loaded and the permissions allow it.
            cmdDelete.Enabled = False
            lnkDelete.Enabled = False
            cmdSubmit.Enabled = False
            lnkSubmit.Enabled = False
            cmdPrint.Enabled = False
            lnkPrint.Enabled = False
            cmdCancelAll.Enabled = False
            lnkCancelAll.Enabled = False
            cmdUpdate.Enabled = False
            lnkUpdate.Enabled = False
            cmdSave.Enabled = False
            lnkSave.Enabled = False

            ' The flag is reset at once, so the submitted-entries view is applied on this one load
            ' only.
            If Session("ShowSubmitted") = True Then
                Session("ShowSubmitted") = False
                If Session("ShowSubmittedEmpID") <> "" Then
                    If Session("ShowSubmittedEmpID").ToString.Length > 0 Then
                        cmbViewBy.SelectedIndex = 0
                        ' Keeps only the text before the first semicolon, so "E100;Smith" gives
                        ' "E100".
                        txtEmpProj.Text = Session("ShowSubmittedEmpID").ToString.Split(";")(0)
                    End If
                    Session("ShowSubmittedEmpID") = ""

                    cmbPeriod.SelectedValue = "All"
                    chkSubmitted.Checked = True
                End If
            End If

            ' With view index 0 or 2, txtEmpProj holds the employee or vendor and txtEmpProj2
            ' holds the project. With index 1 the two boxes are swapped, so the IDs are assigned
            ' the other way round.
            If cmbViewBy.SelectedIndex = 0 Or cmbViewBy.SelectedIndex = 2 Then
                obj_GetDataTable.CurrentEmployeeID = txtEmpProj.Text
                obj_GetDataTable.CurrentProjectID = txtEmpProj2.Text
            Else
                obj_GetDataTable.CurrentEmployeeID = txtEmpProj2.Text
                obj_GetDataTable.CurrentProjectID = txtEmpProj.Text
            End If
            ' Every property must be set before the GetDataTable calls below, because each call
            ' reads these settings. MaximumRecords falls back to 1000 and ProjectControl falls
            ' back to False when their session values are missing.
            obj_GetDataTable.CurrentUserLoggedIn = Session("gs_UserID")
            obj_GetDataTable.EmpFilter = Session("gs_EmpFilter")
            obj_GetDataTable.FiltersONOFF = chkFilters.Checked
            obj_GetDataTable.ProjectFieldNames = "ProjectID + ';.' + ProjectName"
            If Not Session("MaximumRecords") Is Nothing Then
                obj_GetDataTable.MaximumRecords = Session("MaximumRecords")
            Else
                obj_GetDataTable.MaximumRecords = 1000
            End If
            If Not Session("UseProjectCtrl") Is Nothing Then
                obj_GetDataTable.ProjectControl = Session("UseProjectCtrl")
            Else
                obj_GetDataTable.ProjectControl = False
            End If
            obj_GetDataTable.GetAllEmployeeData = Session("giELReadAllEmpData")
            obj_GetDataTable.EmployeeManagerSecurity = Session("gi_ELAllow_RUD_EmpMNGR")

            ' Each active lookup table is kept in the session so that later requests can read it
            ' without another database call.
            Session("ExpEmpVenTableAJAX") = obj_GetDataTable.GetDataTable(QUADANIA.DORVEDOR_TableName.EmpVen, QUADANIA.DORVEDOR_Status.Active, QUADANIA.DORVEDOR_CallingPage.ExpenseLogPage)
            Session("ExpEmployeeTableAJAX") = obj_GetDataTable.GetDataTable(QUADANIA.DORVEDOR_TableName.Employees, QUADANIA.DORVEDOR_Status.Active, QUADANIA.DORVEDOR_CallingPage.ExpenseLogPage)
            Session("ExpVendorTableAJAX") = obj_GetDataTable.GetDataTable(QUADANIA.DORVEDOR_TableName.Vendors, QUADANIA.DORVEDOR_Status.Active, QUADANIA.DORVEDOR_CallingPage.ExpenseLogPage)
            Session("ExpProjectTableAJAX") = obj_GetDataTable.GetDataTable(QUADANIA.DORVEDOR_TableName.Projects, QUADANIA.DORVEDOR_Status.Active, QUADANIA.DORVEDOR_CallingPage.ExpenseLogPage)
            Session("ExpenseTableAJAX") = obj_GetDataTable.GetDataTable(QUADANIA.DORVEDOR_TableName.Expenses, QUADANIA.DORVEDOR_Status.Active, QUADANIA.DORVEDOR_CallingPage.ExpenseLogPage)

            'called here after page loads to show the most current EL Grid
            fp_Refresh(0)

            ' When adding is allowed, the page opens ready for a new entry after the grid is
            ' filled.
            If cmdNew.Enabled Then
                cmdNew_Click(cmdNew, Nothing)
            End If
        Else
            ' On postback the box is set from the raw value the browser posted for txtProjectName.
            txtProjectName.Text = Request.Form("txtProjectName")
        End If

    End Sub

    Private Sub gridEL_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles gridEL.SelectedIndexChanged
        GetExpenseEntryDetails()
    End Sub

    Private Sub GetExpenseEntryDetails()
        ShowHideEditPanel(True)

        ' With no employee or project chosen, the grid is hidden and the message box is shown in
        ' its place.
        If txtEmpProj.Text = String.Empty Then
            gridEL.Visible = False
            txtMsg.Visible = True
        Else
            Dim gv_Key As String

            ' When the grid has rows but none is selected, the first row is selected so its key
            ' can be read.
            If gridEL.Items.Count > 0 Then
                If gridEL.SelectedItem Is Nothing Then
                    gridEL.SelectedIndex = 0
                End If
            End If
            gridEL.PageSize = ddRows.SelectedValue

            ' The third cell of the selected row holds the entry's ELID. The method stops quietly
            ' if that cell is empty or is not a valid GUID.
            gv_Key = gridEL.SelectedItem.Cells(2).Text

            If gv_Key = String.Empty Then
                Exit Sub
            End If

            Dim lg_Key As Guid
            If Not Guid.TryParse(gv_Key, lg_Key) Then
                Exit Sub
            End If

            Dim ds As New DataTable
            Dim eldate As Date
            Dim gs_SQL As String = ""
            Dim gs_Memo As String = String.Empty
            Dim gs_EmployeeID As String = String.Empty

            ' Both queries fetch the same row and differ only in GUID syntax: Jet needs {guid
            ' {...}} and the other provider takes a quoted '{...}' string. The inner join returns
            ' no row for an entry whose ProjectID has no Project record.
            If UCase(Session("gs_DataProvider")) = "JET" Then
                gs_SQL = "SELECT Project.ProjectName, * FROM ExpenseLog INNER JOIN Project ON ExpenseLog.ProjectID = Project.ProjectID WHERE ExpenseLog.ELID={guid {" & gv_Key & "}};"
                ds = GlobalProcedures.gf_GetDataTable(Session("cnGlobal"), gs_SQL, 0, 10, Session("MaximumRecords"), False)
            Else
                ' added " Project.ProjectName," and the inner join for names
                gs_SQL = "SELECT Project.ProjectName, * FROM ExpenseLog INNER JOIN Project ON ExpenseLog.ProjectID = Project.ProjectID WHERE ExpenseLog.ELID='{" & gv_Key & "}';"
                ds = GlobalProcedures.gf_GetDataTable(Session("cnGlobal"), gs_SQL, 0, 10, Session("MaximumRecords"), False)
            End If

            '--- populate text boxes ----

            txtELID.Text = gv_Key

            ' Column positions count ProjectName as 0, followed by the ExpenseLog columns in table
            ' order. Reordering the ExpenseLog columns would shift every numbered index used here.
            eldate = ds.Rows(0).Item(12)
            ddMonth2.SelectedValue = eldate.Month

            ddDay2.SelectedValue = eldate.Day

            ddYear2.SelectedValue = eldate.Year

            gs_EmployeeID = ds.Rows(0).Item(3)

            If cmbViewBy.SelectedIndex = 0 Or cmbViewBy.SelectedIndex = 2 Then
                txtEmpProj2.Text = CStr(ds.Rows(0).Item(3))
                txtProjectName.Text = CStr(ds.Rows(0).Item(0))
                txtEmpProj.Text = CStr(ds.Rows(0).Item(2))
            Else
                txtEmpProj2.Text = CStr(ds.Rows(0).Item(2))
                txtEmpProj.Text = CStr(ds.Rows(0).Item(3))
                txtProjectName.Text = CStr(ds.Rows(0).Item(0))

            End If

            ' The Previous* session values keep the loaded employee, expense, units, cost and
            ' markup so that later code can compare them with edited values.
            Session("PreviousEmpID") = ds.Rows(0).Item(2)

            txtExpense.Text = ds.Rows(0).Item(4)
            Session("PreviousEID") = ds.Rows(0).Item(4)
            txtELDescription.Text = ds.Rows(0).Item(5)
            txtUnits.Text = ds.Rows(0).Item("ELUnits")

            Session("PreviousELUnits") = ds.Rows(0).Item("ELUnits")

            txtCost.Text = ds.Rows(0).Item(6)
            Session("PreviousELCost") = ds.Rows(0).Item("ELCost")

            txtMU.Text = ds.Rows(0).Item("ELMarkup")
            Session("PreviousMarkUP") = ds.Rows(0).Item("ELMarkup")

            txtchgAmt.Text = ds.Rows(0).Item("ELChgAmt")
            txtELTax1.Text = ds.Rows(0).Item("ELTax1")
            txtELTax2.Text = ds.Rows(0).Item("ELTax2")
            txtELTax3.Text = ds.Rows(0).Item("ELTax3")

            '---get memo field
            gs_Memo = ds.Rows(0).Item("ELMemo") & ""
            If gs_Memo <> "" Then
                gs_Memo = CRTF2Text(gs_Memo)
            End If

            txtELMemo.Text = gs_Memo

            If Not IsDBNull(ds.Rows(0).Item("ELBillable")) Then
                chkBillable.Checked = ds.Rows(0).Item("ELBillable")
            End If

            If Not IsDBNull(ds.Rows(0).Item("ELPosted")) Then
                chkApproved.Checked = ds.Rows(0).Item("ELPosted")
            End If

            If Not IsDBNull(ds.Rows(0).Item("Reimbursable")) Then
                chkReimb.Checked = ds.Rows(0).Item("Reimbursable")
            End If

            If Not IsDBNull(ds.Rows(0).Item("ELPaid")) Then
                chkPaid.Checked = ds.Rows(0).Item("ELPaid")
            End If

            ' A paid entry locks the Reimbursable checkbox; an unpaid entry unlocks it.
            If chkPaid.Checked Then
                chkReimb.Enabled = False
            Else
                chkReimb.Enabled = True
            End If

            If Not IsDBNull(ds.Rows(0).Item("ApprovalStatus")) Then
                chkSubmit.Checked = ds.Rows(0).Item("ApprovalStatus")
            Else
                chkSubmit.Checked = False
            End If

            ' This runs before the rules below, so their Update and Delete settings are the ones
            ' that take effect.
            fp_SetSecurity()

            ' ELBilled of DBNull or "N" applies the normal update and delete rights. Any other
            ' non-empty value lets gi_ELAllowBilledEdit decide. An empty string leaves the buttons
            ' as they were set before.
            If Not IsDBNull(ds.Rows(0).Item("ELBilled")) Then
                If ds.Rows(0).Item("ELBilled") <> "N" Then
                    If ds.Rows(0).Item("ELBilled") <> "" Then
                        If Session("gi_ELAllowBilledEdit") = False Then
                            cmdUpdate.Enabled = False
                            lnkUpdate.Enabled = False
                            cmdDelete.Enabled = False
                            lnkDelete.Enabled = False
                        Else
                            cmdUpdate.Enabled = True
                            lnkUpdate.Enabled = True
                            cmdDelete.Enabled = True
                            lnkDelete.Enabled = True
                        End If
                    End If
                Else

                    If Session("giELAllowUpdate") = True Then
                        cmdUpdate.Enabled = True
                        lnkUpdate.Enabled = True
                    End If

                    If Session("giELAllowDelete") = True Then
                        cmdDelete.Enabled = True
                        lnkDelete.Enabled = True
                    End If

                End If
            Else

                If Session("giELAllowUpdate") = True Then
                    cmdUpdate.Enabled = True
                    lnkUpdate.Enabled = True
                End If

                If Session("giELAllowDelete") = True Then
                    cmdDelete.Enabled = True
                    lnkDelete.Enabled = True
                End If

            End If

            ' This check runs last, so a posted entry without gi_ELAllowPostedEdit stays locked
            ' even when the billed rules enabled editing.
            If chkApproved.Checked = True Then
                If Session("gi_ELAllowPostedEdit") = False Then
                    cmdUpdate.Enabled = False
                    lnkUpdate.Enabled = False

                    cmdDelete.Enabled = False
                    lnkDelete.Enabled = False
                End If
            End If

            ' Each tax box and its label are shown or hidden together, following that tax's
            ' session setting.
            If Session("ShowTax1FieldforEE") = False Then
                txtELTax1.Visible = False
                lblELTax1.Visible = False
            Else
                txtELTax1.Visible = True
                lblELTax1.Visible = True
            End If

            If Session("ShowTax2FieldforEE") = False Then
                txtELTax2.Visible = False
                lblELTax2.Visible = False
            Else
                txtELTax2.Visible = True
                lblELTax2.Visible = True
            End If

            If Session("ShowTax3FieldforEE") = False Then
                txtELTax3.Visible = False
                lblELTax3.Visible = False
            Else
                txtELTax3.Visible = True
                lblELTax3.Visible = True
            End If


            If Not IsDBNull(ds.Rows(0).Item("ELBillable")) Then chkBillable.Checked = ds.Rows(0).Item("ELBillable") & ""

            ds.Dispose()
            ' Save stays disabled while an existing entry is shown, which leaves Update as the way
            ' to change it.
            cmdSave.Enabled = False
            lnkSave.Enabled = False


        End If

    End Sub

    Private Sub gridEL_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles gridEL.SortCommand
        Dim ls_SortFld As String
        Dim ls_SortOrder As String

        ' Clicking the same column again flips the order, and a new column starts ascending. For
        ' example, ELDate gives "ELDate ASC", a second click gives "ELDate DESC", and a third
        ' gives "ELDate ASC" again.
        If Session("EL_LastSortField") = e.SortExpression.ToString Then
            If Session("EL_LastSortOrder") = "ASC" Then
                ls_SortFld = e.SortExpression.ToString & " DESC"
                Session("EL_LastSortOrder") = "DESC"
            Else
                ls_SortFld = e.SortExpression.ToString & " ASC"
                Session("EL_LastSortOrder") = "ASC"
            End If
        Else
            ls_SortFld = e.SortExpression.ToString & " ASC"
            Session("EL_LastSortOrder") = "ASC"
        End If

        Session("EL_OrderByEL") = "ORDER BY " & ls_SortFld
        ' The query is rebuilt from its stored parts, so the select, where and employee filter
        ' stay the same and only the ORDER BY changes. The grid is then reloaded at its current
        ' page and page size.
        Session("EL_sSQL") = Session("EL_Select") & Session("EL_Where") & Session("gs_EmpFilter") & Session("EL_OrderByEL") & ";"
        _dataTable = GlobalProcedures.gf_GetDataTable(Session("cnGlobal"), Session("EL_sSQL"), gridEL.CurrentPageIndex, ddRows.SelectedValue, Session("MaximumRecords"), False)
        GlobalProcedures.BindGrid(gridEL, _dataTable)
        fp_ColorCoding()
        ' The field is recorded only after the reload, because the comparison above needs the
        ' previous field.
        Session("EL_LastSortField") = e.SortExpression.ToString
        ' The selection is cleared because the rows have moved, so a selected index would point at
        ' a different entry.
        gridEL.SelectedIndex = -1
        ' The sort clause is saved as a user setting under ELGRID_SORTFLD, keyed by the
        ' upper-cased user ID.
        GlobalProcedures.gf_WriteSettings(Session("cnGlobal"), "ELGRID_SORTFLD", ls_SortFld, True, Session("gs_UserID").ToUpper)
    End Sub

    Private Sub gridEL_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles gridEL.PageIndexChanged
        gridEL.CurrentPageIndex = e.NewPageIndex
        ' Reusing Session("EL_sSQL") keeps the current filter and sort while fetching only the
        ' rows of the new page at the chosen page size.
        _dataTable = GlobalProcedures.gf_GetDataTable(Session("cnGlobal"), Session("EL_sSQL"), e.NewPageIndex, ddRows.SelectedValue, Session("MaximumRecords"), False)
        GlobalProcedures.BindGrid(gridEL, _dataTable)
        fp_ColorCoding()
        ' The selection is cleared so that no row on the new page appears selected.
        gridEL.SelectedIndex = -1
    End Sub
End Class
