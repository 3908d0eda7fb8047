Imports System
Imports System.Data
Imports System.Data.OleDb
Imports Microsoft.VisualBasic
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.Mail
Imports System.Drawing
Imports CrystalDecisions
Imports CrystalDecisions.Web
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.CrystalReports
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared


Partial Class Project
    Inherits System.Web.UI.Page

#Region "Project Grid"

    ''' <summary>
    ''' Lists, sorts, pages, selects and deletes projects for the project page, keeping the grid's
    ''' query state in Session so that later postbacks can rebuild it. fp_PopulateProjectGrid counts
    ''' the visible projects, builds the base SELECT and saves it in Session("pfs_Select") and the
    ''' full paged query in Session("pfs_sSQL"). The paging and sort handlers reuse those values, so
    ''' the grid must be populated once before they run. Selecting a row loads that project into the
    ''' form and sets the command buttons from the session permission flags. Deleting checks
    ''' dependent tables first, and fp_CancelCP then resets the form and reloads the grid from the
    ''' first page.
    ''' </summary>
    Private Sub fp_PopulateProjectGrid(Optional ByVal PageNumber As Integer = 0)
        If PageNumber = 0 Then
            gridProject.CurrentPageIndex = 0
        Else
            gridProject.CurrentPageIndex = PageNumber
        End If

        ' The selected value of ddRows is converted implicitly to the page size, so its items must
        ' be whole numbers; the same value is passed as the rows-per-page argument further down.
        gridProject.PageSize = ddRows.SelectedValue

        Dim Cmd As OleDbCommand
        Dim sSQLCount As String
        Dim pfs_MaxRecords As Integer

        '--- Command SQL used to Refresh the Grid with the currently selected record marked
        Dim sSQL_S As String
        Dim pSSQLWord As String
        Try
            ' Users with the all-projects right count every project; everyone else counts only
            ' rows whose EmployeeID equals their user ID, with single quotes doubled because the
            ' ID is concatenated into the SQL text. The SELECT below applies the same filter, so
            ' the count matches the rows listed.
            If Session("AllowReadUpdateDeleteAll_Proj") = True Then
                sSQLCount = "SELECT COUNT(*) FROM Project;"
            Else
                sSQLCount = "SELECT COUNT(*) FROM Project where EmployeeID= '" & Replace(Session("gs_UserID") & "", "'", "''") & "';"
            End If
            Cmd = New OleDbCommand(sSQLCount, Session("cnGlobal"))

            ' The count query runs once to test for DBNull and again to read the number; a DBNull
            ' result is replaced by 1.
            If IsDBNull(Cmd.ExecuteScalar) = False Then
                pfs_MaxRecords = Cmd.ExecuteScalar
            Else
                pfs_MaxRecords = 1
            End If
            Cmd.Dispose()
            Cmd = Nothing
        Catch ex As Exception

        End Try
        ' If the count query throws, pfs_MaxRecords keeps its default of 0, so VirtualItemCount is
        ' 0 and the grid is hidden below.
        gridProject.VirtualItemCount = pfs_MaxRecords

        If pfs_MaxRecords > 0 Then  'Do we have values or not.
            gridProject.Visible = True
        Else
            gridProject.Visible = False
        End If


        If Session("AllowReadUpdateDeleteAll_Proj") = True Then
            sSQL_S = "SELECT Project.ProjectID,Project.ProjectName,Project.EmployeeID,Project.ClientID,Project.LastUpdated,Project.ProjectStatus FROM Project"
        Else
            sSQL_S = "SELECT Project.ProjectID,Project.ProjectName,Project.EmployeeID,Project.ClientID,Project.LastUpdated,Project.ProjectStatus FROM Project WHERE EmployeeID= '" & Replace(Session("gs_UserID") & "", "'", "''") & "'"
        End If
        ' The SELECT is kept without any ORDER BY so that the sort handler can append a where
        ' clause and a new order to it.
        Session("pfs_Select") = sSQL_S

        ' A sort saved by gridProject_SortCommand takes priority; without one, the newest
        ' LastUpdated comes first. For example, after ProjectName is clicked twice, pfs_OrderBy is
        ' " ORDER BY ProjectName DESC".
        If Session("pfs_OrderBy") <> "" Then
            pSSQLWord = Session("pfs_OrderBy")
        Else
            pSSQLWord = " ORDER BY Project.LastUpdated DESC"
        End If
        '--- Saving these just in case they need the "  Print ALL Record  " Functionality
        Session("pfs_sSQL") = sSQL_S + pSSQLWord + ";"

        ' The full SQL is passed together with the page number, the rows per page and the total
        ' count, which is the same count that set VirtualItemCount.
        ProjectTable = gf_GetDataTable(Session("cnGlobal"), Session("pfs_sSQL"), PageNumber, ddRows.SelectedValue, pfs_MaxRecords, True)

        '--- Binding the grid to the dataset
        BindGrid(gridProject, ProjectTable)

        '--- Sets the grid session variables
        fp_SwapSessionVariables(False)

    End Sub

#End Region

#Region "Project Grid Event Handlers"
    ''' <summary>
    ''' Only rows whose sixth cell reads exactly "InActive" get the tooltip and the changed
    ''' ForeColor. The comparison is case-sensitive, so a status of "Inactive" is left as it is.
    ''' </summary>
    Protected Sub gridProject_ItemDataBound(ByVal sender As Object, ByVal e As DataGridItemEventArgs) Handles gridProject.ItemDataBound
        Dim stts As String

        stts = e.Item.Cells(5).Text
        If stts = "InActive" Then
            e.Item.ToolTip = "InActive"
            e.Item.ForeColor = System.Drawing.Color.FromArgb(0, 128, 128, 128)
        End If
    End Sub
    ''' <summary>
    ''' Paging reruns the saved Session("pfs_sSQL"), so the current filter and sort carry over to
    ''' the new page. Session("MaximumRecords") is passed as the count instead of recounting.
    ''' </summary>
    Private Sub gridProject_PageIndexChanged(ByVal source As Object, _
         ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles gridProject.PageIndexChanged

        gridProject.CurrentPageIndex = e.NewPageIndex
        Session("pPageNumber") = e.NewPageIndex

        '--- Populating the datagrid
        ProjectTable = gf_GetDataTable(Session("cnGlobal"), Session("pfs_sSQL"), e.NewPageIndex, ddRows.SelectedValue, Session("MaximumRecords"), False)
        BindGrid(gridProject, ProjectTable)

        ' The selection is cleared because a row index on the new page points to a different
        ' project.
        gridProject.SelectedIndex = -1  'Sets the Selected Item back to "No Selection"

        '--- Sets the grid session variables
        fp_ProcessSessionVariables(True, False, "")

    End Sub
    ''' <summary>
    ''' The sort field is accepted only if it equals the non-empty SortExpression of one of the
    ''' grid's columns. This keeps the ORDER BY text, which is built by concatenation, limited to
    ''' the grid's own column names.
    ''' </summary>
    Private Function fp_IsGridSortExpression(ByVal sortField As String) As Boolean
        For Each col As DataGridColumn In gridProject.Columns
            If col.SortExpression <> "" AndAlso col.SortExpression = sortField Then
                Return True
            End If
        Next
        Return False
    End Function
    Private Sub gridProject_SortCommand(ByVal source As Object, ByVal e As DataGridSortCommandEventArgs) Handles gridProject.SortCommand
        Dim SSQL As String
        If Not fp_IsGridSortExpression(e.SortExpression.ToString) Then
            Exit Sub
        End If
        ' Clicking the same column again flips the direction, and a new column always starts
        ' ascending. For example, ProjectName gives "ProjectName ASC", a second click on it gives
        ' "ProjectName DESC", and ClientID then gives "ClientID ASC".
        If Session("pfs_LastSortField") = e.SortExpression.ToString Then
            If Session("pfs_LastSortOrder") = "ASC" Then
                SSQL = e.SortExpression.ToString & " DESC"
                Session("pfs_LastSortOrder") = "DESC"
            Else
                SSQL = e.SortExpression.ToString & " ASC"
                Session("pfs_LastSortOrder") = "ASC"
            End If
        Else
            SSQL = e.SortExpression.ToString & " ASC"
            Session("pfs_LastSortOrder") = "ASC"
        End If

        Session("ProjectSortField") = e.SortExpression.ToString
        Session("pfs_OrderBy") = " ORDER BY " + SSQL

        ' The query is rebuilt from the stored SELECT, the stored project where clause and the new
        ' order. The current page index is kept rather than reset to the first page.
        Session("pfs_sSQL") = Session("pfs_Select") + Session("fs_ProjectWhere") + Session("pfs_OrderBy") + ";"

        '--- Populating the datagrid
        ProjectTable = gf_GetDataTable(Session("cnGlobal"), Session("pfs_sSQL"), gridProject.CurrentPageIndex, ddRows.SelectedValue, Session("MaximumRecords"), False)
        BindGrid(gridProject, ProjectTable)

        ' The last sort field is recorded after the grid is bound, and the next click compares
        ' against it to decide whether to flip the direction.
        Session("pfs_LastSortField") = e.SortExpression.ToString
        gridProject.SelectedIndex = -1

        ' The chosen order, such as "ProjectName DESC", is written to the PROJ_GRID_SORTFLD
        ' setting under the upper-cased user ID.
        gf_WriteSettings(Session("cnGlobal"), "PROJ_GRID_SORTFLD", SSQL, True, Session("gs_UserID").ToUpper)
    End Sub
    Private Sub gridProject_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles gridProject.SelectedIndexChanged
        Dim pProjectID As String

        FsDropDown2.Items.Clear()
        ' fp_PopulateCombos rebinds the fee schedule, due fee schedule, expense fee schedule,
        ' budget and contact lists before the selected project's values are applied.
        fp_PopulateCombos()
        ' Each image button and its matching link button are set together from the same session
        ' permission flag, so the two controls always agree.
        cmdDelete.Enabled = Session("AllowDelete_Proj")
        lnkDelete.Enabled = Session("AllowDelete_Proj")
        cmdClone.Enabled = Session("AllowAddNew_Proj")
        lnkClone.Enabled = Session("AllowAddNew_Proj")
        cmdCancel.Enabled = True
        lnkCancel.Enabled = True
        cmdPrint.Enabled = True
        lnkPrint.Enabled = True
        cmdNew.Enabled = Session("AllowAddNew_Proj")
        lnkNew.Enabled = Session("AllowAddNew_Proj")
        If Session("AllowGroupToUse_Proj") = True Then
            Page.ClientScript.RegisterClientScriptBlock(GetType(Project), "Alert Message", "<script language=Javascript document.getElementById('cmdGroup').disabled = false > </script>")
        Else
            Page.ClientScript.RegisterClientScriptBlock(GetType(Project), "Alert Message", "<script language=Javascript document.getElementById('cmdGroup').disabled = true > </script>")
        End If
        cmdGroup.Enabled = Session("AllowGroupToUse_Proj")
        lnkGroup.Enabled = Session("AllowGroupToUse_Proj")

        '--- Refreshing the custom session variables from the currently selected Grid Row
        pProjectID = gridProject.SelectedItem.Cells(1).Text
        ' The ID comes from the second cell of the selected row and is handed to
        ' fp_ProcessSessionVariables before fp_SwapSessionVariables runs. Session("ProjectID") is
        ' then taken from IdTextBox rather than from the cell.
        fp_ProcessSessionVariables(True, True, pProjectID)

        fp_SwapSessionVariables(False)

        ' An existing project is edited through Update, not Save. The code and phase inputs are
        ' hidden, and the ID shows in IdTextBox instead.
        cmdSave.Enabled = False
        lnkSave.Enabled = False
        cmdUpdate.Enabled = Session("AllowUpdate_Proj")
        lnkUpdate.Enabled = Session("AllowUpdate_Proj")

        IdTextBox.Visible = True
        lblProject.Visible = True
        lblProjCode.Visible = False
        txtPhase.Visible = False
        lblProjPhase.Visible = False
        txtCode.Visible = False
        Session("ProjectID") = IdTextBox.Text
        txtTemp.Text = Session("pClientID")
        Try
            ' An error while computing totals is swallowed, so the controls that follow are still
            ' set up for the selected project.
            fp_RefreshProjectTotals()

        Catch exError As Exception
        End Try

        ' Only the exact value "Recurring" hides the settlement amount. The other recurring
        ' contract types below still show it.
        If cmbContractType.SelectedValue = "Recurring" Then
            txtProjectSettelementAmt.Visible = False
            lblProjSettelement.Visible = False
        Else
            txtProjectSettelementAmt.Visible = True
            lblProjSettelement.Visible = True
        End If
        ' A "Main" status disables both the phase checkbox and the phase box; any other status
        ' re-enables only the phase box.
        If Me.cmbStatus.Text = "Main" Then
            chkProjectIsPhase.Enabled = False
            Me.txtProjPhase.Enabled = False
        Else
            Me.txtProjPhase.Enabled = True
        End If
        ' Any of the three recurring contract types enables the recurring amount and the
        ' frequency; every other type disables both.
        If Me.cmbContractType.Text = "Recurring" Or Me.cmbContractType.Text = "Recurring With Cap" Or Me.cmbContractType.Text = "Recurring + Expense" Then
            Me.mskRecurring.Enabled = True
            Me.cmbFreq.Enabled = True
        Else
            Me.mskRecurring.Enabled = False
            Me.cmbFreq.Enabled = False
        End If

        '---- The Following will Populate the 'Client Contact' Combo
        Try
            ' The contact list is rebuilt for the client now held in Session("pClientID"). The ID
            ' has its single quotes doubled because it is concatenated into the WHERE clause.
            Dim sClientContactSQL As String = String.Empty
            If UCase(Session("gs_DataProvider")) = "SQL" Then
                sClientContactSQL = "SELECT CliConID, CliConID + ' || ' + coalesce(CliConLName,'') + ' || ' + coalesce(CliConFName,'') as myText "
            Else
                sClientContactSQL = "SELECT CliConID, CliConID & "" || ""  & CliConLName & "" || ""  &  CliConFName as myText "
            End If
            sClientContactSQL += " FROM ClientContact WHERE ClientID = '" & Replace(Session("pClientID") & "", "'", "''") & "' ORDER BY CliConID;"

            cmbContact2.DataSource = fp_GetDataTable(sClientContactSQL)
            cmbContact2.DataBind()
            cmbContact2.DataValueField = "CliConID"
            cmbContact2.DataTextField = "myText"
            cmbContact2.Items.Add("")
            ' The stored contact ID of the selected project is passed along with the freshly bound
            ' contact list.
            gf_HandleMissingComboItem(cmbContact2, Session("CliConID"))

        Catch ex As Exception

        End Try

    End Sub
#End Region

#Region "Project Command Bar Event Handlers"
    ''' <summary>
    ''' The lists are filled before fp_ClickNew prepares the blank record. New is then disabled so
    ''' that the same form cannot start a second new record.
    ''' </summary>
    Private Sub cmdNew_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdNew.Click
        fp_PopulateCombos()
        fp_ClickNew()
        cmdNew.Enabled = False  ' Disables the New button
        lnkNew.Enabled = False   ' Disables the New lnkbutton
        txtCode.Focus()
    End Sub
    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdClose.Click
        fp_NavigateToHome()
    End Sub
    Private Sub lnkClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkClose.Click
        fp_NavigateToHome()
    End Sub

    Private Sub fp_NavigateToHome()
        ' On Error Resume Next skips any failing statement, so the LogoutNavigator script is still
        ' registered even if clearing the session state throws.
        On Error Resume Next
        ProjectTable = Nothing
        '--- Killing the Session Variables
        fp_KillSessionVariables()
        MaintainScrollPositionOnPostBack = False
        Page.ClientScript.RegisterClientScriptBlock(GetType(Project), "Alert Message", "<script language=Javascript> LogoutNavigator(); </script>")
    End Sub

    ''' <summary>
    ''' These are the project form's Session keys. A key that the page sets but that is missing here
    ''' keeps its value after the user leaves the page; removing a key that is not present does
    ''' nothing.
    ''' </summary>
    Private Sub fp_KillSessionVariables()
        Session.Remove("ProjectMode")
        Session.Remove("ProjectID")
        Session.Remove("ProjectCode")
        Session.Remove("ProjectPhase") 'Phase No.
        Session.Remove("ProjectName")
        Session.Remove("ProjectStreet")
        Session.Remove("ProjectStreet2")
        Session.Remove("ProjectCity")
        Session.Remove("ProjectState")
        Session.Remove("ProjectZip")
        Session.Remove("ProjectCountry")
        Session.Remove("ProjectOther1")
        Session.Remove("ProjectOther2")
        Session.Remove("ProjectOther3")
        Session.Remove("ProjectOther4")
        Session.Remove("pClientID")
        Session.Remove("ProjectConType")
        Session.Remove("ProjectConAmt")
        Session.Remove("ProjectLabAmt")
        Session.Remove("ProjectExpAmt") 'Separate Proj Exp Amt Column From Labor Amt 4/29/2015
        Session.Remove("PMGR")
        Session.Remove("ProjectStatus")
        Session.Remove("ProjectPONum")
        Session.Remove("ProjectSettelementAmount")
        Session.Remove("ProjStartDateDay")
        Session.Remove("ProjStartDateMonth")
        Session.Remove("ProjStartDateYear")
        Session.Remove("DueDateDay")
        Session.Remove("DueDateMonth")
        Session.Remove("DueDateYear")
        Session.Remove("ProjectMemo")
        Session.Remove("CheckSameAsClient")
        Session.Remove("ProjectInvoiceType")
        Session.Remove("ProjectInvoiceFile")
        Session.Remove("ProjectJointInvType")
        Session.Remove("ProjectJointInvFile")
        Session.Remove("ProjectStatementType")
        Session.Remove("ProjectStatementFile")
        Session.Remove("ProjectMIType")
        Session.Remove("ProjectMIFile")
        Session.Remove("Proj_TermID")
        Session.Remove("Proj_CurrencyID")
        Session.Remove("TermName")
        Session.Remove("CurrencyCountry")
        Session.Remove("ProjectBillSchedRecurrAmt") '08-25-2011
        Session.Remove("ProjectBillSchedFreq") '08-25-2011
        Session.Remove("BudgetID") '09-01-2011
        Session.Remove("FSID") '09-01-2011
        Session.Remove("FSExpID") '09-01-2011
        Session.Remove("ProfileCode") '09-01-2011
        Session.Remove("CliConID")
        Session.Remove("ProjectConRetainer")
        Session.Remove("ProjectIsPhase")
        Session.Remove("ParentProjectID")
        Session.Remove("PhaseDescription")
        Session.Remove("PhasePercent")
        Session.Remove("SkipTEEval")
        Session.Remove("SkipELEval")
        Session.Remove("StopatLimit")
        Session.Remove("UseProjectMemoOnInvoices")
        Session.Remove("AlwaysShowinBR")
        Session.Remove("SkipTEEval")
        Session.Remove("ACRateSwitch")
        Session.Remove("Use_ACfromBudgetOnly")
        Session.Remove("Use_ECfromBudgetOnly")
        Session.Remove("Use_EmpfromBudgetOnly")
        Session.Remove("pEmail_Invoice")
        Session.Remove("pJoint_Invoice")
        Session.Remove("AutoApproveTE")
        Session.Remove("AutoApproveEL")
        Session.Remove("ProjectIRateDays")
        Session.Remove("ProjectIRate")
        Session.Remove("Proj_MainServiceTax")
        Session.Remove("Proj_MainExpenseTax")
        Session.Remove("ProjectOther5")
        Session.Remove("ProjectOther6")
        Session.Remove("ProjectOther7")
        Session.Remove("Proj_TaxExempted")
        Session.Remove("gs_Project_CusLabels_1")
        Session.Remove("gs_Project_CusLabels_2")
        Session.Remove("gs_Project_CusLabels_3")
        Session.Remove("gs_Project_CusLabels_4")
        Session.Remove("gs_Project_CusLabels_5")
        Session.Remove("gs_Project_CusLabels_6")
        Session.Remove("gs_Project_CusLabels_7")
        Session.Remove("gs_Project_CusLabels_8")
        Session.Remove("gs_Project_CusLabels_9")
        Session.Remove("gs_Project_CusLabels_10")
        Session.Remove("gs_Project_CusLabels_11")
        Session.Remove("gs_Project_CusLabels_12")
        Session.Remove("gs_Project_CusLabels_13")
        Session.Remove("gs_Project_CusLabels_14")
        Session.Remove("Show_Proj_History")
        Session.Remove("AccessToAccTab_Proj")
    End Sub


    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdCancel.Click
        ' fp_CancelCP resets the form and the grid, then fp_ClickNew prepares a blank record.
        ' Clone and Group are set again afterwards because fp_CancelCP disables them.
        fp_CancelCP()
        fp_ClickNew()
        cmdClone.Enabled = Session("AllowAddNew_Proj")
        lnkClone.Enabled = Session("AllowAddNew_Proj")
        If Session("AllowGroupToUse_Proj") = True Then
            Page.ClientScript.RegisterClientScriptBlock(GetType(Project), "Alert Message", "<script language=Javascript document.getElementById('cmdGroup').disabled = false> </script>")

        Else
            Page.ClientScript.RegisterClientScriptBlock(GetType(Project), "Alert Message", "<script language=Javascript document.getElementById('cmdGroup').disabled = true> </script>")
        End If
        cmdGroup.Enabled = Session("AllowGroupToUse_Proj")
        lnkGroup.Enabled = Session("AllowGroupToUse_Proj")
    End Sub
    ''' <summary>
    ''' The commands that act on one record (delete, clone, update, group) are disabled. New and
    ''' Save follow the add right, since nothing is selected after a cancel.
    ''' </summary>
    Public Sub fp_CancelCP()
        btnGeneral.Visible = True
        btnBilling.Visible = True
        btnAccount.Visible = True
        btnOptions.Visible = True
        cmdDelete.Enabled = False
        lnkDelete.Enabled = False
        cmdClone.Enabled = False
        lnkClone.Enabled = False
        cmdUpdate.Enabled = False
        lnkUpdate.Enabled = False
        cmdGroup.Enabled = False
        lnkGroup.Enabled = False
        cmdNew.Enabled = Session("AllowAddNew_Proj")
        lnkNew.Enabled = Session("AllowAddNew_Proj")
        cmdSave.Enabled = Session("AllowAddNew_Proj")
        lnkSave.Enabled = Session("AllowAddNew_Proj")

        gridProject.Enabled = True
        ' The grid is reloaded from the first page and the selection and mode are cleared, so no
        ' project remains loaded in the form.
        fp_PopulateProjectGrid(0)
        gridProject.SelectedIndex = -1
        fp_ProcessSessionVariables(True, False, "")
        fp_SwapSessionVariables(False)
        Session("ProjectMode") = ""
        txtCode.BackColor = Color.White
        txtPhase.BackColor = Color.White
        txtClientAjax.BackColor = Color.White
        txtMangr.BackColor = Color.White
        txtName.BackColor = Color.White
        ' Each totals label shows "Refresh" until the totals are computed again for a newly
        ' selected project.
        lblNetLaborCost.Text = "Refresh"
        lblExtraLaborCost.Text = "Refresh"
        lblTotLbrCostAmt.Text = "Refresh"
        lblNetLaborBillAmt.Text = "Refresh"
        lblExtraLaborAmt.Text = "Refresh"
        lblTotLbrBillAmt.Text = "Refresh"
        lblNonReimbExpCost.Text = "Refresh"
        lblReimbExpCost.Text = "Refresh"
        lblTotExpCostAmt.Text = "Refresh"
        lblTotalCost.Text = "Refresh"
        lblTotExpBillAmt.Text = "Refresh"
        lblTotAmtBillable.Text = "Refresh"
        lblTotAmtBilled.Text = "Refresh"
        LblTotalAHours.Text = "Refresh"
        LblTotalBHours.Text = "Refresh"
        lblTotAmtPaid.Text = "Refresh"
        lblRetainerPaid.Text = "Refresh"
        lblTotalAmtOwed.Text = "Refresh"
        lblCliRetainerAvl.Text = "Refresh"
        lblProjRetainerAvl.Text = "Refresh"
        lblRetUsed.Text = "Refresh"

        lblEarnedValue.Text = "Refresh"
        lblEarnedValuePercent.Text = "Refresh"
        lblServiceAmtBilledToDt.Text = "Refresh"
        lblExpenseAmtBilledToDt.Text = "Refresh"
        lblBillAmt.Text = "Refresh"
        lblGrossBilled.Text = "Refresh"
        PanelTextBox.Text = 1
    End Sub

    ''' <summary>
    ''' The project is deleted only when four checks all pass, in this order: no time entries, no
    ''' expense log rows, no transactions and no phases. The first check that fails shows an alert,
    ''' clears ProjectMode and leaves every row in place.
    ''' </summary>
    Private Sub fp_DeleteCP()
        Dim RetFlag As Short = 0
        Dim sSQL = "SELECT TimeEntry.ProjectID"
        sSQL = sSQL & " FROM TimeEntry"
        sSQL = sSQL & " WHERE TimeEntry.ProjectID = '" & Replace(Trim(Session("ProjectID")), "'", "''") & "';"
        Dim cm As New OleDbCommand(sSQL, Session("cnGlobal"))
        Try
            ' ExecuteScalar returns Nothing when no row matches, and VB treats Nothing <> "" as
            ' False, so the check passes. When a matching row exists, its non-empty ProjectID
            ' makes the comparison True, and the delete is blocked.
            If cm.ExecuteScalar <> "" Then
                Page.ClientScript.RegisterClientScriptBlock(GetType(Project), "Alert Message", "<script language=Javascript> alert('Status: Cannot Delete, because possible time entries, expense entries or Invoices are associated with this project. It is recommended to delete the associated data first.'); </script>")
                Session("ProjectMode") = ""
                Exit Sub 'The Delete Process has been Cancelled
            End If
            cm.Dispose()

            sSQL = "SELECT ExpenseLog.ProjectID"
            sSQL = sSQL & " FROM ExpenseLog"
            sSQL = sSQL & " WHERE ExpenseLog.ProjectID = '" & Replace(Trim(Session("ProjectID")), "'", "''") & "';"
            cm = New OleDbCommand(sSQL, Session("cnGlobal"))
            If cm.ExecuteScalar <> "" Then
                Page.ClientScript.RegisterClientScriptBlock(GetType(Project), "Alert Message", "<script language=Javascript> alert('Status: Cannot Delete, because possible Expense entries or entries or Invoices are associated with this " & Session("gs_Project_CusLabels_0") & ". It is recommended to use the Archive module or delete the associated data first.'); </script>")
                Session("ProjectMode") = ""
                Exit Sub 'The Delete Process has been Cancelled
            End If
            cm.Dispose()

            sSQL = "SELECT TransactionTable.ProjectID"
            sSQL = sSQL & " FROM TransactionTable"
            sSQL = sSQL & " WHERE TransactionTable.ProjectID = '" & Replace(Trim(Session("ProjectID")), "'", "''") & "';"
            cm = New OleDbCommand(sSQL, Session("cnGlobal"))
            If cm.ExecuteScalar <> "" Then
                Page.ClientScript.RegisterClientScriptBlock(GetType(Project), "Alert Message", "<script language=Javascript> alert('Status: Cannot Delete, because possible Expense entries or entries or Invoices are associated with this " & Session("gs_Project_CusLabels_0") & ".It is recommended to use the Archive module or delete the associated Transactions first.'); </script>")
                Session("ProjectMode") = ""
                Exit Sub 'The Delete Process has been Cancelled
            End If
            cm.Dispose()

            ' Only child rows flagged as phases (ProjectIsPhase = -1) that point to this project
            ' block the delete; a count of 0 lets it continue.
            sSQL = "SELECT Count(ProjectID) FROM Project WHERE ParentProjectID = '" & Replace(Trim(Session("ProjectID")), "'", "''") & "' AND ProjectIsPhase = -1;"
            cm = New OleDbCommand(sSQL, Session("cnGlobal"))
            If cm.ExecuteScalar > 0 Then
                Page.ClientScript.RegisterClientScriptBlock(GetType(Project), "Alert Message", "<script language=Javascript> alert('Status: Cannot Delete, because It is recommended to first delete the phases for this " & Session("gs_Project_CusLabels_0") & ".'); </script>")
                Session("ProjectMode") = ""
                Exit Sub 'The Delete Process has been Cancelled
            End If
            cm.Dispose()

            ' RetFlag is overwritten by the second call, so the grid refresh below depends on the
            ' return value of the ProjectGroupDetail delete.
            RetFlag = gf_DeleteRecord(Session("ProjectID"), "ProjectID", "Project", Session("gs_DataProvider"), Session("cnGlobal"))
            RetFlag = gf_DeleteRecord(Session("ProjectID"), "ProjectID", "ProjectGroupDetail", Session("gs_DataProvider"), Session("cnGlobal"))
            If RetFlag = 0 Then  ' Record has been successfully deleted
                fp_PopulateProjectGrid(0)
                gridProject.SelectedIndex = -1   'clear for Grid after delete
            End If

            ' fp_CancelCP runs whether or not the delete succeeded, and it reloads the grid from
            ' page 0 by itself.
            fp_CancelCP()
            Exit Sub
        Catch ex As Exception

        Finally
            cm = Nothing
            RetFlag = Nothing
            sSQL = Nothing
        End Try
    End Sub

    Private Sub cmdDelete_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdDelete.Click
        ' The image button copies the displayed ID into Session before deleting, while lnkDelete
        ' relies on the ProjectID that was stored when the row was selected.
        Session("ProjectID") = IdTextBox.Text
        fp_DeleteCP()
    End Sub
    Private Sub lnkDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkDelete.Click
        fp_DeleteCP()
    End Sub

#End Region

#Region " Rows Dropdown menus"
    Private Sub ddRows_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddRows.SelectedIndexChanged
        ' The grid returns to the first page because, with a new page size, the old page index can
        ' lie beyond the last page.
        gridProject.CurrentPageIndex = 0
        Call fp_PopulateProjectGrid(gridProject.CurrentPageIndex)
        Call fp_ProcessSessionVariables(True, False, "")
        Session("ProjectMode") = ""
    End Sub

#End Region
End Class
