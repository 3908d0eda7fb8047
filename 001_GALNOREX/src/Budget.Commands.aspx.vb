' Supplies the command handlers of the budget page: it fills rate, hours, cost, markup and tax
' boxes when an activity, expense or employee code is typed, deletes budget lines or whole
' budgets, sorts the service and expense grids, switches between activity and expense entry, and
' opens estimate conversion and printing. For activities, the rate starts from the activity
' record; when a fee schedule is selected, a matching schedule row replaces it, and without a
' match the employee bill rate does. All methods share the page-level sSql, cmd, dreader and dt
' fields, so each one closes and releases them before another method reuses them.
' Session("BudgetMode") records whether an activity or expense is being added or edited, and it
' decides what delete and cancel act on. Database exceptions are caught and the handler simply
' exits, without a message.
Imports System.Data.OleDb
Imports System.Web.UI.WebControls
Imports CrystalDecisions.Web
Imports CrystalDecisions.Shared


Partial Public Class Budget
	Inherits System.Web.UI.Page

#Region "PrivateCode"
    ''' <summary>
    ''' Fills description, minimum hours and rate for the code in txtact, applying three sources in
    ''' order of rising priority: the Activity row, then a matching fee schedule row, then (only
    ''' when a schedule is selected but nothing matches) the employee bill rate with hours reset to
    ''' 0.
    ''' </summary>
    Private Sub fp_ActivityCode()
        'get details for typed activity and populate the text boxes
        Dim MyActRate As Integer
        ' A blank code leaves every box untouched; a typed code replaces any ddAGID choice.
        If txtact.Text.Trim <> "" Then
            ddAGID.SelectedValue = ""

            Try
                sSql = "Select * from Activity where ActivityID = ?"
                cmd = New OleDbCommand(sSql, Session("cnGlobal"))
                cmd.Parameters.AddWithValue("@ActivityID", txtact.Text.Trim)
                dreader = cmd.ExecuteReader()
                ' ActivityID should be unique, but if several rows came back the last one read
                ' would win.
                While dreader.Read()
                    txtDesc.Text = dreader.Item("ActivityDescription") & ""
                    txtHrs.Text = dreader.Item("AC_MinHours") & ""
                    'Standard Billing Rate on Project Estimate
                    MyActRate = dreader.Item("AC_BillRate") & ""
                End While

                dreader.Close()
                dreader = Nothing

                ' A zero activity rate counts as "no standard rate", so whatever rate is already
                ' in txtRate is kept.
                If Not IsDBNull(MyActRate) Then
                 If MyActRate <> 0 Then
                    'standard billing rate of activity is present
                    txtRate.Text = MyActRate
                 End If
                End If

                'Setting rate and hours from FSB with higher priority than that on activity and employee
                If ddSFS.SelectedValue <> "" Then
                    'Check if activity is present in FSB. If not use the FSB rate used

                    Dim MyFSActivityID As String
                    Dim MyFSRate As String
                    Dim MyFSEmp As String
                    Dim MyFSEmpGrID As String
                    Dim MyFSAGID As String
                    Dim MyFSMinHours As String
                    Dim count As Integer
                    Dim j As Int16
                    Dim MyrateExists As Boolean = False


                    ' The schedule ID is embedded as a quoted literal, with single quotes doubled
                    ' so the value cannot end the string early.
                    sSql = "Select ActivityID,FSBillRate,EmployeeID,EGID,AGID,FSMinHours from FeeScheduleDetail where FSID = '" & Replace(ddSFS.SelectedValue, "'", "''") & "'"
                    dt = gf_GetDataTable(Session("CnGlobal"), sSql, 1, 10, Session("MaximumRecords"), True)
                    count = dt.Rows.Count
                    If count > 0 Then
                        For j = 0 To count - 1
                            MyFSActivityID = dt.Rows(j)(0).ToString.Trim
                            MyFSRate = dt.Rows(j)(1).ToString
                            MyFSEmp = dt.Rows(j)(2).ToString.Trim
                            MyFSEmpGrID = dt.Rows(j)(3).ToString.Trim
                            MyFSAGID = dt.Rows(j)(4).ToString.Trim
                            MyFSMinHours = dt.Rows(j)(5).ToString

                            ' VB's And binds tighter than Or, so a row matches when its activity
                            ' equals the typed one and either its non-blank employee equals txtEmp
                            ' or its non-blank employee group equals ddEmpGroupId. Rows with blank
                            ' employee and group never match.
                            If MyFSEmp = txtEmp.Text.Trim And MyFSEmp <> "" And MyFSActivityID = txtact.Text.Trim Or ((MyFSEmpGrID = ddEmpGroupId.SelectedValue) And MyFSEmpGrID <> "" And MyFSActivityID = txtact.Text.Trim) Then
                                ' The loop keeps going after a match, so when several rows match,
                                ' the last one in the table sets the rate and hours.
                                MyrateExists = True
                                ' A schedule row with no minimum hours sets hours to 0 rather than
                                ' keeping the activity's minimum.
                                If MyFSMinHours = "" Then
                                    txtHrs.Text = 0
                                Else
                                    txtHrs.Text = MyFSMinHours
                                End If
                                txtRate.Text = MyFSRate
                            End If

                        Next
                    End If

                    'If not found in FSB:  Set BR and minhrs from employee when no such activity in FSB/(FS not selected)
                    If Not MyrateExists Then

                        ' Fallback when the schedule has no row for this activity and employee or
                        ' group: the employee's bill rate overrides the activity rate, and hours
                        ' are zeroed.
                        sSql = "Select * from Employee where EmployeeID = ?"
                        cmd = New OleDbCommand(sSql, Session("cnGlobal"))
                        cmd.Parameters.AddWithValue("@EmployeeID", txtEmp.Text.Trim)
                        dreader = cmd.ExecuteReader()
                        While dreader.Read()
                            txtRate.Text = dreader.Item("EmpBillRate") & ""
                        End While

                        txtHrs.Text = 0

                    End If
                End If
            Catch ex As Exception
                Exit Sub
            Finally
                ' Finally releases the shared reader and command even on the early Exit Sub,
                ' because txtEmp_TextChanged and other handlers reuse these same fields.
                If Not (dreader Is Nothing) Then
                    dreader.Close()
                    dreader = Nothing
                End If

                If Not (cmd Is Nothing) Then
                    cmd.Dispose()
                    cmd = Nothing
                End If
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Fills description, cost, markup and three tax rates for the code in txtExp from the Expense
    ''' row, lets a matching expense fee schedule row override them, then sets units to 1 and done
    ''' to 0 and works out an amount from the results.
    ''' </summary>
    Private Sub fp_ExpenseCode()

        'get details for typed exp and populate the text boxes

        If txtExp.Text.Trim <> "" Then
            ' Typing an expense code replaces any ddXGID choice.
            ddXGID.SelectedValue = ""

            Try

                sSql = "Select * from Expense where ExpID = ?"
                cmd = New OleDbCommand(sSql, Session("cnGlobal"))
                cmd.Parameters.AddWithValue("@ExpID", txtExp.Text.Trim)
                dreader = cmd.ExecuteReader()
                While dreader.Read()
                    txtDesc.Text = dreader.Item("ExpDescription") & ""
                    txtCost.Text = dreader.Item("ExpCost") & ""
                    txtMU.Text = dreader.Item("ExpMarkup") & ""
                    txtTax1.Text = dreader.Item("Tax1_Rate") & ""
                    txtTax2.Text = dreader.Item("Tax2_Rate") & ""
                    txtTax3.Text = dreader.Item("Tax3_Rate") & ""
                End While

                dreader.Close()
                dreader = Nothing

                ' Fee schedule overrides apply only when ddEFS has a selection; otherwise the
                ' Expense table values stand.
                If ddEFS.SelectedValue <> "" Then

                    Dim FSExpID As String
                    Dim FSCost As String
                    Dim FSAmount As String
                    Dim FSEmp As String
                    Dim FSMU As String
                    Dim FSEmpGrID As String
                    Dim FSExGrID As String
                    Dim FStax1 As String
                    Dim FStax2 As String
                    Dim FStax3 As String

                    Dim count As Integer
                    Dim j As Int16



                    ' The selected schedule ID is quoted with embedded single quotes doubled.
                    sSql = "Select ExpID,ExpCost,Amount,EmployeeID,FSExpMarkup,EGID,XGID,Tax1_Rate,Tax2_Rate,Tax3_Rate from FeeScheduleDetailExp where FSExpID = '" & Replace(ddEFS.SelectedValue, "'", "''") & "'"
                    dt = gf_GetDataTable(Session("CnGlobal"), sSql, 1, 10, Session("MaximumRecords"), True)
                    count = dt.Rows.Count
                    If count > 0 Then
                        For j = 0 To count - 1

                            FSExpID = dt.Rows(j)(0).ToString.Trim
                            FSCost = dt.Rows(j)(1).ToString
                            FSAmount = dt.Rows(j)(2).ToString
                            FSEmp = dt.Rows(j)(3).ToString.Trim
                            FSMU = dt.Rows(j)(4).ToString
                            FSEmpGrID = dt.Rows(j)(5).ToString.Trim
                            FSExGrID = dt.Rows(j)(6).ToString.Trim
                            FStax1 = dt.Rows(j)(7).ToString
                            FStax2 = dt.Rows(j)(8).ToString
                            FStax3 = dt.Rows(j)(9).ToString


                            ' Same matching rule as for activities: the expense must equal txtExp,
                            ' and either the non-blank employee or the non-blank employee group
                            ' must match. The last matching row wins. FSAmount and FSExGrID are
                            ' read but do not take part in the choice.
                            If FSEmp = txtEmp.Text.Trim And FSEmp <> "" And FSExpID = txtExp.Text.Trim Or ((FSEmpGrID = ddEmpGroupId.SelectedValue) And FSEmpGrID <> "" And FSExpID = txtExp.Text.Trim) Then
                                txtCost.Text = FSCost
                                txtMU.Text = FSMU
                                txtTax1.Text = FStax1
                                txtTax2.Text = FStax2
                                txtTax3.Text = FStax3
                            End If

                        Next
                    End If
                End If

                ' A new expense line always starts at one unit with nothing done, whatever the
                ' lookup returned.
                txtUnit.Text = 1
                txtDone.Text = 0

                If txtCost.Text = "" Then txtCost.Text = 0

                Dim DEmpMarkup As Double
                'MarkUp
                If txtMU.Text <> "" Then
                    ' Markup and tax boxes hold percentages, so each is divided by 100; a blank
                    ' box counts as 0%.
                    DEmpMarkup = CDbl(txtMU.Text) / 100
                Else
                    DEmpMarkup = 0
                End If

                'Tax1
                Dim DTax1 As Double
                If txtTax1.Text <> "" Then
                    DTax1 = CDbl(txtTax1.Text) / 100
                Else
                    DTax1 = 0
                End If

                'Tax2
                Dim DTax2 As Double
                If txtTax2.Text <> "" Then
                    DTax2 = CDbl(txtTax2.Text) / 100
                Else
                    DTax2 = 0
                End If

                'Tax3
                Dim DTax3 As Double
                If txtTax3.Text <> "" Then
                    DTax3 = CDbl(txtTax3.Text) / 100
                Else
                    DTax3 = 0
                End If

                Dim DAmount As Double

                ' The three tax rates are added together and applied once after markup, so they do
                ' not compound. Example: 1 unit, cost 100, markup 10, tax1 5, tax2 and tax3 blank
                ' gives 1 × 100 × 1.10 × 1.05 = 115.5.
                DAmount = Convert.ToDouble(txtUnit.Text) * Convert.ToDouble(txtCost.Text) * (1 + DEmpMarkup) * (1 + DTax1 + DTax2 + DTax3)


            Catch ex As Exception
                Exit Sub
            Finally
                If Not (cmd Is Nothing) Then
                    cmd.Dispose()
                    cmd = Nothing
                End If
                If Not (dreader Is Nothing) Then
                    dreader.Close()
                    dreader = Nothing
                End If
            End Try

        End If
    End Sub

#End Region

    ''' <summary>
    ''' Deletes the selected line, clears the mode, then reopens a blank new-entry form on whichever
    ''' grid is showing.
    ''' </summary>
    Private Sub cmdDelete_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdDelete.Click
        fp_DeleteActivityExpense()

        ' The mode is cleared only after the delete, because fp_DeleteActivityExpense reads it to
        ' choose which table to delete from.
        Session("BudgetMode") = ""

        If GridExpense.Visible = True Then
            fp_AddExpense()
        Else
            fp_AddActivity()
        End If
    End Sub

    ''' <summary>
    ''' Link version of cmdDelete_Click, with identical steps.
    ''' </summary>
    Private Sub lnkDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkDelete.Click
        fp_DeleteActivityExpense()

        Session("BudgetMode") = ""

        If GridExpense.Visible = True Then
            fp_AddExpense()
        Else
            fp_AddActivity()
        End If
    End Sub

    ''' <summary>
    ''' Deletes the selected budget expense or activity row. Session("BudgetMode") decides which
    ''' grid and table are used, and the first cell of the selected row holds the row's ID.
    ''' </summary>
    Private Sub fp_DeleteActivityExpense()
        Dim beID As String

        Try

            ' Only the edit modes allow a delete; the new modes and an empty mode fall through to
            ' the "select a row" alert.
            If Session("BudgetMode") = "Edit Expense" Then

                If GridExpense.SelectedItem.Cells(0).Text <> "" Then
                    beID = GridExpense.SelectedItem.Cells(0).Text
                    ' The ID is wrapped in braces inside the quoted literal, which is the GUID
                    ' text form the BEID comparison expects.
                    sSql = "Delete from BudgetExpense where BEID ='{" + Replace(beID.ToString, "'", "''") + "}'"
                    cmd = New OleDbCommand(sSql, Session("CnGlobal"))
                    cmd.ExecuteNonQuery()
                    ' Paging and selection are reset before the refill, since the deleted row may
                    ' have been the only one on the current page.
                    GridExpense.CurrentPageIndex = 0
                    GridExpense.SelectedIndex = -1
                    fp_FillExpenseGrid()
                    HideShowCombos()
                End If

            ElseIf Session("BudgetMode") = "Edit Activity" Then

                If gridService.SelectedItem.Cells(0).Text <> "" Then
                    beID = gridService.SelectedItem.Cells(0).Text
                    ' Same brace-wrapped GUID literal, matched against BAID for activity rows.
                    sSql = "Delete from BudgetActivity where BAID  ='{" + Replace(beID.ToString, "'", "''") + "}'"
                    cmd = New OleDbCommand(sSql, Session("CnGlobal"))
                    cmd.ExecuteNonQuery()
                    gridService.CurrentPageIndex = 0
                    gridService.SelectedIndex = -1
                    fp_FillServiceGrid()
                    HideShowCombos()
                End If
            Else
                Dim myScript As String = "<script language=Javascript> alert('Please Select a Row to Delete.'); </script>"
                Page.ClientScript.RegisterClientScriptBlock(GetType(Budget), "Alert Message", myScript)
            End If

        Catch ex As Exception
            Exit Sub
        Finally
            If Not cmd Is Nothing Then
                cmd.Dispose()
                cmd = Nothing
            End If
            beID = Nothing
        End Try
    End Sub

    Private Sub cmdDeleteBudget_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdDeleteBudget.Click
        fp_DeleteBudget()
    End Sub

    Private Sub lnkDeleteBudget_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkDeleteBudget.Click
        fp_DeleteBudget()
    End Sub
    ''' <summary>
    ''' Deletes the budget picked in ddBudgetId along with all its activity and expense lines, then
    ''' refreshes combos, both grids and the detail area.
    ''' </summary>
    Private Sub fp_DeleteBudget()
        ' The ID is captured before anything runs, because fp_FillCombos refills ddBudgetId
        ' partway through and its selection may no longer be the deleted budget.
        Dim budgetID As String = ddBudgetId.SelectedValue

        ' The three deletes run as separate commands with no enclosing transaction; an exception
        ' stops the sequence and leaves the earlier deletes done.
        Try
            'Delete budget
            sSql = "Delete from budget where BudgetID=?"
            cmd = New OleDbCommand(sSql, Session("cnGlobal"))
            cmd.Parameters.AddWithValue("@BudgetID", budgetID)
            cmd.ExecuteNonQuery()

            ' Refilling the combos straight after the header delete removes the deleted budget
            ' from the dropdown before the grids are rebuilt.
            fp_FillCombos()

            'Delete all budget activities
            sSql = "Delete from BudgetActivity where BudgetID=?"
            cmd = New OleDbCommand(sSql, Session("cnGlobal"))
            cmd.Parameters.AddWithValue("@BudgetID", budgetID)
            cmd.ExecuteNonQuery()

            gridService.CurrentPageIndex = 0
            gridService.SelectedIndex = -1
            fp_FillServiceGrid()

            'Delete all budget expense
            sSql = "Delete from BudgetExpense where BudgetID=?"
            cmd = New OleDbCommand(sSql, Session("cnGlobal"))
            cmd.Parameters.AddWithValue("@BudgetID", budgetID)
            cmd.ExecuteNonQuery()

            GridExpense.CurrentPageIndex = 0
            GridExpense.SelectedIndex = -1
            fp_FillExpenseGrid()

            ' Reloads the detail fields for whatever budget is selected after the combos were
            ' refilled.
            fp_SelectBudgetDetails()
        Catch ex As Exception
            Exit Sub
        Finally
            If Not cmd Is Nothing Then
                cmd.Dispose()
                cmd = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Opens the conversion page in a popup with the selected budget ID in its query string; with
    ''' no budget selected, shows an alert instead.
    ''' </summary>
    Private Sub cmdEstimate_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdEstimate.Click
        If ddBudgetId.SelectedValue <> "" Then
            ' Both branches register under the key "Alert Message", so only one script block with
            ' that key is written per request.
            Dim myScript As String = "<script language=Javascript>var Nwnd= window.open('../Budget/ConvertBudgettoEstimate.aspx?Budgetid=" & ddBudgetId.SelectedValue & "','CreateNewEstimateFromBudget','status=0,top=300,left=250,toolbar=0,height=170,scrollbars=0,resizable=0, width=358');Nwnd.focus(); </script>"
            Page.ClientScript.RegisterClientScriptBlock(GetType(Budget), "Alert Message", myScript)

        Else
            Dim myScript As String = "<script language=Javascript>alert('No budget to convert'); </script>"
            Page.ClientScript.RegisterClientScriptBlock(GetType(Budget), "Alert Message", myScript)
        End If
    End Sub

    ''' <summary>
    ''' Link version of cmdEstimate_Click, with identical steps.
    ''' </summary>
    Private Sub lnkCreateEst_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkCreateEst.Click
        If ddBudgetId.SelectedValue <> "" Then
            Dim myScript As String = "<script language=Javascript> var Nwnd=window.open('../Budget/ConvertBudgettoEstimate.aspx?Budgetid=" & ddBudgetId.SelectedValue & "','CreateNewEstimateFromBudget','status=0,top=300,left=250,toolbar=0,height=170,scrollbars=0,resizable=0, width=358');Nwnd.focus();</script>"
            Page.ClientScript.RegisterClientScriptBlock(GetType(Budget), "Alert Message", myScript)

        Else
            Dim myScript As String = "<script language=Javascript>alert('No budget to convert'); </script>"
            Page.ClientScript.RegisterClientScriptBlock(GetType(Budget), "Alert Message", myScript)
        End If
    End Sub

    ''' <summary>
    ''' Toggling vendor display rebuilds the employee list, reloads the budget details and combos,
    ''' then puts the form back into the new-entry mode it was in, since the reload clears the entry
    ''' fields.
    ''' </summary>
    Private Sub chkShowVendors_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkShowVendors.CheckedChanged
        fp_FillEmpCombo()
        fp_FillEmpCombo()
        fp_SelectBudgetDetails()
        HideShowCombos()
        If Session("BudgetMode") = "New Activity" Then
            fp_AddActivity()
        ElseIf Session("BudgetMode") = "New Expense" Then
            fp_AddExpense()
        End If
    End Sub

    Private Sub cmdPrint_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdPrint.Click
        ' Opens the "Budget Details" report through the shared report helper, passing this session
        ' and page.
        gp_OpenReport("Budget Details", Session, Page, True, False)
    End Sub

    Private Sub lnkPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkPrint.Click
        gp_OpenReport("Budget Details", Session, Page, True, False)
    End Sub

    ''' <summary>
    ''' Accepts a grid sort key only when it equals the SortExpression of a declared column. Grids
    ''' that auto-generate columns also accept a non-empty name made only of letters, digits and
    ''' underscores. Example: "Amount" passes, "Amount DESC" fails because of the space. An empty
    ''' key is always rejected. This matters because the key is pasted straight into an ORDER BY
    ''' clause.
    ''' </summary>
    Private Function fp_IsGridSortField(ByVal grid As DataGrid, ByVal sortField As String) As Boolean
        For Each col As DataGridColumn In grid.Columns
            If col.SortExpression <> "" AndAlso col.SortExpression = sortField Then Return True
        Next
        If grid.AutoGenerateColumns AndAlso sortField <> "" Then
            For Each c As Char In sortField
                If Not (Char.IsLetterOrDigit(c) OrElse c = "_"c) Then Return False
            Next
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Sorts the expense grid: clicking the same column again toggles between ASC and DESC, and
    ''' clicking a new column starts at ASC. The clause is saved in session and in the user's
    ''' settings.
    ''' </summary>
    Private Sub GridExpense_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles GridExpense.SortCommand

        Try
            Dim sSort As String

            ' Unrecognised sort keys are dropped silently, before any session state changes.
            If Not fp_IsGridSortField(GridExpense, e.SortExpression.ToString) Then Exit Sub

            'Toggle the sort direction
            If Session("BudgGridExp_LastSortField") = e.SortExpression.ToString Then
                'toggle
                If Session("BudgGridExp_LastSortOrder") = "ASC" Then
                    ' Example: the first click on Amount gives "Amount ASC", a second click gives
                    ' "Amount DESC", and then clicking Date gives "Date ASC".
                    sSort = e.SortExpression.ToString & " DESC"
                    Session("BudgGridExp_LastSortOrder") = "DESC"
                Else
                    sSort = e.SortExpression.ToString & " ASC"
                    Session("BudgGridExp_LastSortOrder") = "ASC"
                End If
            Else
                'new sort field
                sSort = e.SortExpression.ToString & " ASC"
                Session("BudgGridExp_LastSortOrder") = "ASC"
            End If

            ' The ORDER BY is kept in session so later grid refreshes can add it to the base query
            ' stored in ls_BudgExpSql.
            Session("fs_BudgExpOrderBy") = " ORDER BY " & sSort

            sSql = Session("ls_BudgExpSql") & Session("fs_BudgExpOrderBy") & ";"
            dt = gf_GetDataTable(Session("cnGlobal"), sSql, 0, 10, Session("MaximumRecords"), True)
            BindGrid(GridExpense, dt)
            ' The grid is rebound from fresh data, so the computed amount column has to be filled
            ' again.
            fp_FillAmtGridColumn("Expenses")
            ' The last sort field is recorded only after the query and bind succeed, while the
            ' sort order was already updated above; a failed query therefore leaves the two out of
            ' step.
            Session("BudgGridExp_LastSortField") = e.SortExpression.ToString
            GridExpense.SelectedIndex = -1


            'update the settings
            gf_WriteSettings(Session("cnGlobal"), "BUDGEXP_GRID_SORTFLD", sSort, True, Session("gs_UserID").ToUpper)

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Service grid version of GridExpense_SortCommand, using the BudgGridServ session keys, the
    ''' ls_BudgServSql base query and the BUDGSERV setting.
    ''' </summary>
    Private Sub gridService_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles gridService.SortCommand
        Try
            Dim sSort As String

            If Not fp_IsGridSortField(gridService, e.SortExpression.ToString) Then Exit Sub

            'Toggle the sort direction
            If Session("BudgGridServ_LastSortField") = e.SortExpression.ToString Then
                'toggle
                If Session("BudgGridServ_LastSortOrder") = "ASC" Then
                    sSort = e.SortExpression.ToString & " DESC"
                    Session("BudgGridServ_LastSortOrder") = "DESC"
                Else
                    sSort = e.SortExpression.ToString & " ASC"
                    Session("BudgGridServ_LastSortOrder") = "ASC"
                End If
            Else
                'new sort field
                sSort = e.SortExpression.ToString & " ASC"
                Session("BudgGridServ_LastSortOrder") = "ASC"
            End If

            Session("fs_BudgServOrderBy") = " ORDER BY " & sSort

            sSql = Session("ls_BudgServSql") & Session("fs_BudgServOrderBy") & ";"
            dt = gf_GetDataTable(Session("cnGlobal"), sSql, 0, 10, Session("MaximumRecords"), True)
            BindGrid(gridService, dt)

            fp_FillAmtGridColumn("Services")
            Session("BudgGridServ_LastSortField") = e.SortExpression.ToString
            gridService.SelectedIndex = -1

            'update the settings
            gf_WriteSettings(Session("cnGlobal"), "BUDGSERV_GRID_SORTFLD", sSort, True, Session("gs_UserID").ToUpper)

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Cancels the current edit, then reopens a blank new-entry form for whichever grid is showing.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdCancel.Click
        fp_CancelBud()

        If GridExpense.Visible = True Then
            fp_AddExpense()
        Else
            fp_AddActivity()
        End If
    End Sub

    ''' <summary>
    ''' Link version of cmdCancel_Click, with identical steps.
    ''' </summary>
    Private Sub lnkCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkCancel.Click
        fp_CancelBud()

        If GridExpense.Visible = True Then
            fp_AddExpense()
        Else
            fp_AddActivity()
        End If
    End Sub

    ''' <summary>
    ''' Returns the toolbar to its idle state. Save and cancel are turned off, new and estimate
    ''' follow the AllowAddNew_Budget permission, and the add links follow AllowUpdate_Budget. Grid
    ''' selections are cleared and the mode is reset.
    ''' </summary>
    Public Sub fp_CancelBud()
        cmdSave.Enabled = False
        lnkSave.Enabled = False
        cmdNew.Enabled = Session("AllowAddNew_Budget")
        lnkNew.Enabled = Session("AllowAddNew_Budget")
        cmdEstimate.Enabled = Session("AllowAddNew_Budget")
        lnkCreateEst.Enabled = Session("AllowAddNew_Budget")
        cmdCancel.Enabled = False
        lnkCancel.Enabled = False
        lnkAddNewAct.Enabled = Session("AllowUpdate_Budget")
        lnkAddNewExp.Enabled = Session("AllowUpdate_Budget")
        HideShowCombos()
        gridService.SelectedIndex = -1
        GridExpense.SelectedIndex = -1

        ' The mode is checked before it is cleared below, so the add control for the cancelled new
        ' entry is turned back on.
        If Session("BudgetMode") = "New Expense" Then
            lnkAddNewExp.Enabled = Session("AllowUpdate_Budget")
            imgaddExp.Enabled = Session("AllowUpdate_Budget")
        ElseIf Session("BudgetMode") = "New Activity" Then
            lnkAddNewAct.Enabled = Session("AllowUpdate_Budget")
            imgaddAct.Enabled = Session("AllowUpdate_Budget")
        End If

        Session("BudgetMode") = ""

    End Sub

    ''' <summary>
    ''' Turns both add links on or off according to the AllowUpdate_Budget permission.
    ''' </summary>
    Private Sub fp_EnableControls()
        lnkAddNewAct.Enabled = Session("AllowUpdate_Budget")
        lnkAddNewExp.Enabled = Session("AllowUpdate_Budget")
    End Sub

    ''' <summary>
    ''' Shows the service grid in place of the expense grid and reloads it, keeping any new-activity
    ''' or new-expense state that was in progress.
    ''' </summary>
    Private Sub pf_btnserviceClick()
        fp_EnableControls()
        GridExpense.Visible = False
        gridService.Visible = True
        fp_ShowHideControls()
        HideShowCombos()
        fp_FillServiceGrid()

        'Check if they selected New Activity or New Expense - put into same state
        If Session("BudgetMode") = "New Activity" Then
            fp_AddActivity()
        ElseIf Session("BudgetMode") = "New Expense" Then
            fp_AddExpense()
        End If
    End Sub
    ''' <summary>
    ''' Service tab: resets the toolbar, starts a new activity, and greys out its own add link since
    ''' a new activity is already open. The tab images mark the service tab as selected.
    ''' </summary>
    Protected Sub btnService_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        fp_CancelBud()
        fp_EnableControls()
        lnkAddNewAct.Enabled = False
        fp_AddActivity()
        pnlService.BackImageUrl = "../images_Navigator/Images2007/TabSelected.gif"
        pnlExpense.BackImageUrl = "../images_Navigator/Images2007/Tabs.gif"
    End Sub
    ''' <summary>
    ''' Expense tab version of btnService_Click.
    ''' </summary>
    Protected Sub btnExpense_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        fp_CancelBud()
        fp_EnableControls()
        lnkAddNewExp.Enabled = False
        fp_AddExpense()
        pnlService.BackImageUrl = "../images_Navigator/Images2007/Tabs.gif"
        pnlExpense.BackImageUrl = "../images_Navigator/Images2007/TabSelected.gif"
    End Sub
    ''' <summary>
    ''' Each add handler below cancels any current edit first, so a half-finished entry or selection
    ''' never carries into the new one.
    ''' </summary>
    Protected Sub lnkAddNewAct_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkAddNewAct.Click
        fp_CancelBud()
        fp_EnableControls()
        lnkAddNewAct.Enabled = False
        fp_AddActivity()
    End Sub
    Protected Sub lnkAddNewExp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkAddNewExp.Click
        fp_CancelBud()
        fp_EnableControls()
        lnkAddNewExp.Enabled = False
        fp_AddExpense()
    End Sub
    Protected Sub imgaddAct_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imgaddAct.Click
        fp_CancelBud()
        fp_EnableControls()
        lnkAddNewAct.Enabled = False
        fp_AddActivity()
    End Sub
    Protected Sub imgaddExp_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imgaddExp.Click
        fp_CancelBud()
        fp_EnableControls()
        lnkAddNewExp.Enabled = False
        fp_AddExpense()
    End Sub
    ''' <summary>
    ''' An employee change refills rates. In activity mode it loads the employee bill rate, then
    ''' reruns the activity lookup so an activity or fee schedule rate can override it. In expense
    ''' mode it reruns the expense lookup so the employee-specific schedule rows apply.
    ''' </summary>
    Protected Sub txtEmp_TextChanged(ByVal sender As Object, ByVal e As EventArgs)

        If txtEmp.Text = "" Then
            Exit Sub
        Else

            ' Picking a specific employee replaces any employee group choice, so group fee
            ' schedule rows match only by the employee's own ID from here on.
            ddEmpGroupId.SelectedValue = ""

            Try
                ' A visible service grid means activity entry; otherwise the expense grid is
                ' active.
                If gridService.Visible = True Then 'Project mode

                    sSql = "Select * from Employee where EmployeeID = ?"
                    cmd = New OleDbCommand(sSql, Session("cnGlobal"))
                    cmd.Parameters.AddWithValue("@EmployeeID", txtEmp.Text.Trim)
                    dreader = cmd.ExecuteReader()
                    While dreader.Read()
                        txtRate.Text = dreader.Item("EmpBillRate") & ""
                    End While
                    txtHrs.Text = 0

                    ' The command and reader are released before fp_ActivityCode runs, because it
                    ' reuses the same shared fields and the same connection.
                    cmd.Dispose()
                    cmd = Nothing

                    dreader.Close()
                    dreader = Nothing
                    'database/internal doesn't get a billrate but project does
                    fp_ActivityCode()

                Else 'Expense mode

                    fp_ExpenseCode()
                End If

            Catch ex As Exception
                Exit Sub
            Finally
                If Not (cmd Is Nothing) Then
                    cmd.Dispose()
                    cmd = Nothing
                End If
                If Not (dreader Is Nothing) Then
                    dreader.Close()
                    dreader = Nothing
                End If
            End Try
        End If

    End Sub
    ''' <summary>
    ''' Retyping the activity code reruns the full rate and hours lookup.
    ''' </summary>
    Protected Sub txtact_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
        fp_ActivityCode()
    End Sub
    ''' <summary>
    ''' Retyping the expense code reruns the full cost, markup and tax lookup.
    ''' </summary>
    Protected Sub txtExp_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
        fp_ExpenseCode()
    End Sub
End Class
