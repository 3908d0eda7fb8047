Imports System.Data.OleDb
Imports System.Web.UI.WebControls

Partial Public Class Budget
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Which grid is visible decides the kind of line the form edits: GridExpense means expense
    ''' lines and gridService means activity lines. fp_AddLine keeps exactly one of the two visible,
    ''' and several handlers branch on this flag.
    ''' </summary>
    Protected WithEvents GridExpense As Global.System.Web.UI.WebControls.DataGrid
    ''' <summary>
    ''' Every grid query and every save is keyed on this list's selected value. It is filled without
    ''' a blank item, so its first budget is selected by default whenever the list is not empty.
    ''' </summary>
    Protected WithEvents ddBudgetId As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents pnlService As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents pnlExpense As Global.System.Web.UI.WebControls.Panel

    ''' <summary>
    ''' No Handles clause: the page's automatic event wiring binds it by name, as Page_Init and
    ''' Page_PreRender. The budget list, groups and fee schedules are filled on the first load only.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' If the stored ID differs from the current session's ID, the request ends here.
        ' Response.End stops the page, so no later step or click handler runs.
        If Session("ID") <> Session.SessionID Then
            MaintainScrollPositionOnPostBack = False
            Response.Write("<center><font face=Arial><b>Session has been expired<br>Please login again.")
            Response.End()
        End If
        If Session("MainSecurity_BUDGET") = False Then
            MaintainScrollPositionOnPostBack = False
            Response.Write("<center><font face=Arial><b>You don't have VelroVio permissions to access this page<br>Please contact your System Administrator.<br>Thank You!")
            Response.End()
        End If
        ' This runs on every request, postbacks included, so the Allow flags are set again before
        ' any click handler reads them.
        fp_GetBudgetSecurity(Session("gs_UserID").ToString)

        If Not Page.IsPostBack Then
            Dim sUserID As String = UCase(Session("gs_UserID"))
            Session("BudgetMode") = ""
            ' The sort clause is kept in Session with "EmployeeID ASC" as its default. Both grid
            ' fills append it to their stored SELECT.
            Session("fs_BudgServOrderBy") = " ORDER BY " & gf_GetSettings(Session("cnGlobal"), "BUDGSERV_GRID_SORTFLD", "EmployeeID ASC", True, sUserID)
            Session("fs_BudgExpOrderBy") = " ORDER BY " & gf_GetSettings(Session("cnGlobal"), "BUDGEXP_GRID_SORTFLD", "EmployeeID ASC", True, sUserID)
            ' The combos are filled before fp_SelectBudgetDetails because it reads
            ' ddBudgetId.SelectedValue. fp_AddActivity runs last, so a first visit opens on the
            ' service line form.
            fp_FillCombos()
            fp_FillEmpCombo()
            fp_SelectBudgetDetails()
            fp_AddActivity()
        End If
    End Sub

    ''' <summary>
    ''' The budget flags of security module 5 (the budget's place in the main security string):
    ''' 0 use, 1 update, 3 add new, as the projects page reads its module. All allowed when
    ''' security is off.
    ''' </summary>
    Private Sub fp_GetBudgetSecurity(ByVal UID As String)
        ' Both flags start True and are only narrowed when security is on.
        Session("AllowUpdate_Budget") = True
        Session("AllowAddNew_Budget") = True
        If Session("gb_SecurityOn") = True Then
            ' Trimming the outer pipes makes arr(0) the first flag. For example, "|1|0|1|1|" gives
            ' {"1","0","1","1"}: access is kept, update is turned off and add new stays allowed.
            Dim arr() As String = gf_GetSecuritySettings(5, UID, Session("cnGlobal"), True).Trim("|"c).Split("|"c)
            If arr(0) = "0" Then
                MaintainScrollPositionOnPostBack = False
                Response.Write("<center><font face=Arial><b>You don't have VelroVio permissions to access this page<br>Please contact your System Administrator.<br>Thank You!")
                Response.End()
            End If
            ' The length checks keep a short flag string from throwing. With "1" alone, both flags
            ' stay True.
            If arr.Length > 1 AndAlso arr(1) = "0" Then Session("AllowUpdate_Budget") = False
            If arr.Length > 3 AndAlso arr(3) = "0" Then Session("AllowAddNew_Budget") = False
        End If
    End Sub

    Private Sub fp_BindCombo(ByVal pCombo As DropDownList, ByVal pSQL As String, ByVal pBlankItem As Boolean)
        ' The old selection must be read before Clear, which empties the list and its selection.
        Dim oldValue As String = pCombo.SelectedValue
        pCombo.Items.Clear()
        ' This blank item is what lets fp_AddLine and the fee schedule handlers set SelectedValue
        ' to an empty string.
        If pBlankItem Then pCombo.Items.Add(New ListItem("", ""))
        dt = gf_GetDataTable(Session("cnGlobal"), pSQL, 0, 10, Session("MaximumRecords"), True)
        If Not dt Is Nothing Then
            For Each row As DataRow In dt.Rows
                ' The item text is "ID - description" and the value is the ID alone. Appending ""
                ' turns a DBNull ID into an empty value.
                pCombo.Items.Add(New ListItem(row(0) & " - " & row(1), row(0) & ""))
            Next
        End If
        ' The earlier choice is restored only if it still exists. On a first load the old value is
        ' "", which ddBudgetId has no item for, so its first budget stays selected.
        If Not pCombo.Items.FindByValue(oldValue) Is Nothing Then pCombo.SelectedValue = oldValue
    End Sub

    Private Sub fp_FillCombos()
        ' Only non-estimate budgets whose status is Active or NULL are listed.
        fp_BindCombo(ddBudgetId, "SELECT BudgetID, BudgetGroupDesc FROM Budget WHERE IsEstimate = 0 AND (status IS NULL OR status = 'Active') ORDER BY BudgetID", False)
        fp_BindCombo(ddAGID, "SELECT AGID, AGDesc FROM ActivityGroup ORDER BY AGID", True)
        fp_BindCombo(ddXGID, "SELECT XGID, XGName FROM ExpenseGroup ORDER BY XGID", True)
        fp_BindCombo(ddSFS, "SELECT FSID, FSName FROM FeeSchedule WHERE (status IS NULL OR status = 'Active') ORDER BY FSID", True)
        fp_BindCombo(ddEFS, "SELECT FSExpID, FSName FROM FeeScheduleExp WHERE (status IS NULL OR status = 'Active') ORDER BY FSExpID", True)
    End Sub

    Private Sub fp_FillEmpCombo()
        fp_BindCombo(ddEmpGroupId, "SELECT EGID, EGName FROM EmployeeGroup ORDER BY EGID", True)
    End Sub

    ''' <summary>Shows the selected budget: its creator and both grids.</summary>
    Private Sub fp_SelectBudgetDetails()
        ' The box is cleared first, so a budget with no matching row shows an empty creator.
        txtCreatedby.Text = ""
        cmd = New OleDbCommand("SELECT CreatedBy FROM Budget WHERE BudgetID = ?", Session("cnGlobal"))
        cmd.Parameters.AddWithValue("@BudgetID", ddBudgetId.SelectedValue)
        dreader = cmd.ExecuteReader()
        If dreader.Read() Then txtCreatedby.Text = dreader("CreatedBy") & ""
        dreader.Close() : dreader = Nothing
        cmd.Dispose() : cmd = Nothing
        ' The selections are reset before the refill, so an old index does not point at a row of a
        ' different budget.
        gridService.SelectedIndex = -1
        GridExpense.SelectedIndex = -1
        fp_FillServiceGrid()
        fp_FillExpenseGrid()
    End Sub

    ''' <summary>
    ''' The sort handlers append their ORDER BY to ls_BudgServSql and run it again as text, so the
    ''' budget ID goes into it as a cleaned literal.
    ''' </summary>
    Private Sub fp_FillServiceGrid()
        Session("ls_BudgServSql") = "SELECT BAID, EmployeeID, EGID, ActivityID, AGID, BADescription, BAHours, BARate FROM BudgetActivity WHERE BudgetID = '" & gf_CleanString(ddBudgetId.SelectedValue) & "'"
        ' The stored base query plus the Session sort clause makes the statement. The base stays
        ' in Session without ORDER BY so a sort can append its own.
        sSql = Session("ls_BudgServSql") & Session("fs_BudgServOrderBy") & ";"
        dt = gf_GetDataTable(Session("cnGlobal"), sSql, 0, 10, Session("MaximumRecords"), True)
        BindGrid(gridService, dt)
        ' This runs after binding because it writes into the cells that binding created.
        fp_FillAmtGridColumn("Services")
    End Sub

    Private Sub fp_FillExpenseGrid()
        Session("ls_BudgExpSql") = "SELECT BEID, EmployeeID, EGID, ExpID, XGID, BEDescription, BEUnits, BECost, BEMarkup, BETax1, BETax2, BETax3, BEDone FROM BudgetExpense WHERE BudgetID = '" & gf_CleanString(ddBudgetId.SelectedValue) & "'"
        sSql = Session("ls_BudgExpSql") & Session("fs_BudgExpOrderBy") & ";"
        dt = gf_GetDataTable(Session("cnGlobal"), sSql, 0, 10, Session("MaximumRecords"), True)
        BindGrid(GridExpense, dt)
        fp_FillAmtGridColumn("Expenses")
    End Sub

    ''' <summary>
    ''' The amount column: hours × rate for a service line; units × cost with the markup, then the
    ''' three taxes added together (whole percentages), for an expense line.
    ''' </summary>
    Private Sub fp_FillAmtGridColumn(ByVal pGrid As String)
        If pGrid = "Services" Then
            For Each item As DataGridItem In gridService.Items
                ' The positions are fixed: cells 6 and 7 are read as hours and rate, their places
                ' in the SELECT, and the result goes to cell 8. Val turns an empty cell into 0.
                ' For example, 7.5 hours at 120 gives "900.00".
                item.Cells(8).Text = Format(Val(item.Cells(6).Text) * Val(item.Cells(7).Text), "0.00")
            Next
        Else
            For Each item As DataGridItem In GridExpense.Items
                ' Markup is applied to units × cost, then the three taxes are summed and applied
                ' once, not compounded. For example, 2 units at 50 with 10 markup and taxes 5, 3
                ' and 0 give 100 × 1.10 × 1.08 = "118.80".
                item.Cells(13).Text = Format(Val(item.Cells(6).Text) * Val(item.Cells(7).Text) * (1 + Val(item.Cells(8).Text) / 100) _
                    * (1 + (Val(item.Cells(9).Text) + Val(item.Cells(10).Text) + Val(item.Cells(11).Text)) / 100), "0.00")
            Next
        End If
    End Sub

    ''' <summary>The activity boxes for the service tab, the expense boxes for the expense tab.</summary>
    Private Sub fp_ShowHideControls()
        ' A single flag drives every box, so the activity and expense inputs are never shown
        ' together.
        Dim service As Boolean = gridService.Visible
        txtHrs.Visible = service : lblHrs.Visible = service
        txtRate.Visible = service : lblRate.Visible = service
        txtUnit.Visible = Not service : lblUnit.Visible = Not service
        txtCost.Visible = Not service : lblCost.Visible = Not service
        txtMU.Visible = Not service : lblMU.Visible = Not service
        txtTax1.Visible = Not service : lblTax1.Visible = Not service
        txtTax2.Visible = Not service : lblTax2.Visible = Not service
        txtTax3.Visible = Not service : lblTax3.Visible = Not service
        txtDone.Visible = Not service
    End Sub

    ''' <summary>Activity, activity group and service fee schedule, or their expense twins.</summary>
    Private Sub HideShowCombos()
        Dim service As Boolean = gridService.Visible
        txtact.Visible = service : lnkActList.Visible = service
        ddAGID.Visible = service : ddSFS.Visible = service
        txtExp.Visible = Not service : lnkExpList.Visible = Not service
        ddXGID.Visible = Not service : ddEFS.Visible = Not service
    End Sub

    Private Sub fp_AddLine(ByVal pMode As String)
        ' fp_SaveLine reads this mode to choose between INSERT and UPDATE and between the activity
        ' and expense tables.
        Session("BudgetMode") = pMode
        ' Only "New Activity" shows the service grid. Every other mode passed here shows the
        ' expense grid.
        gridService.Visible = (pMode = "New Activity")
        GridExpense.Visible = Not gridService.Visible
        gridService.SelectedIndex = -1
        GridExpense.SelectedIndex = -1
        fp_ShowHideControls()
        HideShowCombos()
        txtEmp.Text = "" : txtact.Text = "" : txtExp.Text = "" : txtDesc.Text = ""
        txtHrs.Text = 0 : txtRate.Text = 0
        ' These defaults are the same ones the expense group lookup uses: one unit, with cost,
        ' markup, taxes and done all 0.
        txtUnit.Text = 1 : txtCost.Text = 0 : txtMU.Text = 0 : txtTax1.Text = 0 : txtTax2.Text = 0 : txtTax3.Text = 0 : txtDone.Text = 0
        ' Setting an empty value works because all three combos are bound with a blank item.
        ddEmpGroupId.SelectedValue = "" : ddAGID.SelectedValue = "" : ddXGID.SelectedValue = ""
        ' A new line is saved through Save. Update stays disabled until a grid row is picked, and
        ' fp_EditMode turns it on then.
        cmdSave.Enabled = Session("AllowUpdate_Budget")
        lnkSave.Enabled = Session("AllowUpdate_Budget")
        cmdUpdate.Enabled = False
        lnkUpdate.Enabled = False
        cmdCancel.Enabled = True
        lnkCancel.Enabled = True
    End Sub

    Private Sub fp_AddActivity()
        fp_AddLine("New Activity")
    End Sub

    Private Sub fp_AddExpense()
        fp_AddLine("New Expense")
    End Sub

    Private Sub gridService_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles gridService.SelectedIndexChanged
        Session("BudgetMode") = "Edit Activity"
        cmd = New OleDbCommand("SELECT EmployeeID, EGID, ActivityID, AGID, BADescription, BAHours, BARate FROM BudgetActivity WHERE BAID = ?", Session("cnGlobal"))
        ' The grid cell holds the key without braces. The braces match the form fp_SaveLine uses
        ' when it writes new keys.
        cmd.Parameters.AddWithValue("@BAID", "{" & gridService.SelectedItem.Cells(0).Text & "}")
        dreader = cmd.ExecuteReader()
        If dreader.Read() Then
            txtEmp.Text = dreader("EmployeeID") & ""
            gf_HandleMissingComboItem(ddEmpGroupId, dreader("EGID") & "")
            txtact.Text = dreader("ActivityID") & ""
            gf_HandleMissingComboItem(ddAGID, dreader("AGID") & "")
            txtDesc.Text = dreader("BADescription") & ""
            txtHrs.Text = dreader("BAHours") & ""
            txtRate.Text = dreader("BARate") & ""
        End If
        dreader.Close() : dreader = Nothing
        cmd.Dispose() : cmd = Nothing
        ' This runs after the fields are filled, so the buttons switch to update only when a row
        ' has been loaded.
        fp_EditMode()
    End Sub

    Private Sub GridExpense_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles GridExpense.SelectedIndexChanged
        Session("BudgetMode") = "Edit Expense"
        cmd = New OleDbCommand("SELECT EmployeeID, EGID, ExpID, XGID, BEDescription, BEUnits, BECost, BEMarkup, BETax1, BETax2, BETax3, BEDone FROM BudgetExpense WHERE BEID = ?", Session("cnGlobal"))
        ' The key is wrapped in braces in the same way as the service grid's key.
        cmd.Parameters.AddWithValue("@BEID", "{" & GridExpense.SelectedItem.Cells(0).Text & "}")
        dreader = cmd.ExecuteReader()
        If dreader.Read() Then
            txtEmp.Text = dreader("EmployeeID") & ""
            gf_HandleMissingComboItem(ddEmpGroupId, dreader("EGID") & "")
            txtExp.Text = dreader("ExpID") & ""
            gf_HandleMissingComboItem(ddXGID, dreader("XGID") & "")
            txtDesc.Text = dreader("BEDescription") & ""
            txtUnit.Text = dreader("BEUnits") & ""
            txtCost.Text = dreader("BECost") & ""
            txtMU.Text = dreader("BEMarkup") & ""
            txtTax1.Text = dreader("BETax1") & ""
            txtTax2.Text = dreader("BETax2") & ""
            txtTax3.Text = dreader("BETax3") & ""
            txtDone.Text = dreader("BEDone") & ""
        End If
        dreader.Close() : dreader = Nothing
        cmd.Dispose() : cmd = Nothing
        fp_EditMode()
    End Sub

    Private Sub fp_EditMode()
        ' The button only reflects the mode. fp_SaveLine decides insert or update from BudgetMode,
        ' whichever of the four buttons was clicked.
        cmdSave.Enabled = False
        lnkSave.Enabled = False
        cmdUpdate.Enabled = Session("AllowUpdate_Budget")
        lnkUpdate.Enabled = Session("AllowUpdate_Budget")
        cmdCancel.Enabled = True
        lnkCancel.Enabled = True
    End Sub

    Private Sub ddBudgetId_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddBudgetId.SelectedIndexChanged
        ' The grids are refilled for the new budget first. The form then starts a new line of
        ' whichever kind is showing, so no row from the previous budget stays loaded.
        fp_SelectBudgetDetails()
        fp_CancelBud()
        If GridExpense.Visible = True Then
            fp_AddExpense()
        Else
            fp_AddActivity()
        End If
    End Sub

    Private Sub cmdSave_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdSave.Click
        ' Save and Update, as image and as link, all run fp_SaveLine, and the stored mode decides
        ' what it does.
        fp_SaveLine()
    End Sub

    Private Sub lnkSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkSave.Click
        fp_SaveLine()
    End Sub

    Private Sub cmdUpdate_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdUpdate.Click
        fp_SaveLine()
    End Sub

    Private Sub lnkUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkUpdate.Click
        fp_SaveLine()
    End Sub

    ''' <summary>
    ''' By BudgetMode: inserts the activity or expense line that the form holds into the selected
    ''' budget, or writes the form over the selected line; then refreshes as the delete does and
    ''' goes back to a new line of the same kind.
    ''' </summary>
    Private Sub fp_SaveLine()
        ' Appending "" turns a missing Session value into "", which the guard below treats as
        ' having no mode.
        Dim mode As String = Session("BudgetMode") & ""
        If mode = "" OrElse ddBudgetId.SelectedValue = "" Then
            Page.ClientScript.RegisterClientScriptBlock(GetType(Budget), "Alert Message", "<script language=Javascript> alert('Please Select a Budget and a Row.'); </script>")
            Exit Sub
        End If
        Try
            ' Any mode not named in the first three tests takes the expense UPDATE branch. Of the
            ' modes set in this class, that is "Edit Expense".
            If mode = "New Activity" Then
                sSql = "INSERT INTO BudgetActivity (EmployeeID, EGID, ActivityID, AGID, BADescription, BAHours, BARate, BudgetID, BAID) VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?)"
            ElseIf mode = "Edit Activity" Then
                sSql = "UPDATE BudgetActivity SET EmployeeID = ?, EGID = ?, ActivityID = ?, AGID = ?, BADescription = ?, BAHours = ?, BARate = ? WHERE BudgetID = ? AND BAID = ?"
            ElseIf mode = "New Expense" Then
                sSql = "INSERT INTO BudgetExpense (EmployeeID, EGID, ExpID, XGID, BEDescription, BEUnits, BECost, BEMarkup, BETax1, BETax2, BETax3, BEDone, BudgetID, BEID) VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)"
            Else
                sSql = "UPDATE BudgetExpense SET EmployeeID = ?, EGID = ?, ExpID = ?, XGID = ?, BEDescription = ?, BEUnits = ?, BECost = ?, BEMarkup = ?, BETax1 = ?, BETax2 = ?, BETax3 = ?, BEDone = ? WHERE BudgetID = ? AND BEID = ?"
            End If
            ' A mode ending in "Activity" selects the activity parameter set below. Any other mode
            ' gets the expense set.
            Dim activity As Boolean = mode.EndsWith("Activity")
            cmd = New OleDbCommand(sSql, Session("cnGlobal"))
            ' OLE DB binds the parameters by position, so they are added in the marker order. Both
            ' INSERT lists put BudgetID and the key last, matching each UPDATE's WHERE, so one
            ' sequence serves both. An empty ID is stored as NULL rather than as an empty string.
            cmd.Parameters.AddWithValue("@EmployeeID", IIf(txtEmp.Text.Trim = "", DBNull.Value, txtEmp.Text.Trim))
            cmd.Parameters.AddWithValue("@EGID", IIf(ddEmpGroupId.SelectedValue = "", DBNull.Value, ddEmpGroupId.SelectedValue))
            If activity Then
                cmd.Parameters.AddWithValue("@ActivityID", IIf(txtact.Text.Trim = "", DBNull.Value, txtact.Text.Trim))
                cmd.Parameters.AddWithValue("@AGID", IIf(ddAGID.SelectedValue = "", DBNull.Value, ddAGID.SelectedValue))
                cmd.Parameters.AddWithValue("@BADescription", txtDesc.Text)
                ' Val reads the leading number and gives 0 for empty text. For example, "12abc" is
                ' stored as 12.
                cmd.Parameters.AddWithValue("@BAHours", Val(txtHrs.Text))
                cmd.Parameters.AddWithValue("@BARate", Val(txtRate.Text))
            Else
                cmd.Parameters.AddWithValue("@ExpID", IIf(txtExp.Text.Trim = "", DBNull.Value, txtExp.Text.Trim))
                cmd.Parameters.AddWithValue("@XGID", IIf(ddXGID.SelectedValue = "", DBNull.Value, ddXGID.SelectedValue))
                cmd.Parameters.AddWithValue("@BEDescription", txtDesc.Text)
                cmd.Parameters.AddWithValue("@BEUnits", Val(txtUnit.Text))
                cmd.Parameters.AddWithValue("@BECost", Val(txtCost.Text))
                cmd.Parameters.AddWithValue("@BEMarkup", Val(txtMU.Text))
                cmd.Parameters.AddWithValue("@BETax1", Val(txtTax1.Text))
                cmd.Parameters.AddWithValue("@BETax2", Val(txtTax2.Text))
                cmd.Parameters.AddWithValue("@BETax3", Val(txtTax3.Text))
                cmd.Parameters.AddWithValue("@BEDone", Val(txtDone.Text))
            End If
            cmd.Parameters.AddWithValue("@BudgetID", ddBudgetId.SelectedValue)
            If mode.StartsWith("New") Then
                ' A new line gets a fresh GUID in braces, the form the selection handlers also use
                ' for keys.
                cmd.Parameters.AddWithValue("@ID", "{" & Guid.NewGuid().ToString() & "}")
            ElseIf activity Then
                ' On edit, the key comes from the selected grid row, wrapped in the same braces.
                cmd.Parameters.AddWithValue("@BAID", "{" & gridService.SelectedItem.Cells(0).Text & "}")
            Else
                cmd.Parameters.AddWithValue("@BEID", "{" & GridExpense.SelectedItem.Cells(0).Text & "}")
            End If
            cmd.ExecuteNonQuery()

            If activity Then
                ' The refreshed grid goes back to its first page with no row selected.
                gridService.CurrentPageIndex = 0
                gridService.SelectedIndex = -1
                fp_FillServiceGrid()
                HideShowCombos()
                ' After saving, the form starts an empty line of the same kind.
                fp_AddActivity()
            Else
                GridExpense.CurrentPageIndex = 0
                GridExpense.SelectedIndex = -1
                fp_FillExpenseGrid()
                HideShowCombos()
                fp_AddExpense()
            End If
        Catch ex As Exception
            ' A failed save shows no message. The refresh steps are skipped, so the form keeps the
            ' values that were entered.
            Exit Sub
        Finally
            ' The command is disposed whether the save succeeded or failed.
            If Not cmd Is Nothing Then
                cmd.Dispose()
                cmd = Nothing
            End If
        End Try
    End Sub

    Private Sub lnkNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkNew.Click
        ' Nothing is passed as the event argument, and cmdNew_Click does not read it.
        cmdNew_Click(sender, Nothing)
    End Sub

    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdClose.Click
        fp_NavigateToHome()
    End Sub

    Private Sub lnkClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkClose.Click
        fp_NavigateToHome()
    End Sub

    ''' <summary>Removes the budget's Session keys and goes back to the main menu.</summary>
    Private Sub fp_NavigateToHome()
        ' These are the page's Session keys: the mode, the stored queries, the sort settings and
        ' the permission flags. Removing them means a later visit starts from defaults.
        For Each key As String In New String() {"BudgetMode", "ls_BudgServSql", "ls_BudgExpSql", "fs_BudgServOrderBy", "fs_BudgExpOrderBy", _
                "BudgGridServ_LastSortField", "BudgGridServ_LastSortOrder", "BudgGridExp_LastSortField", "BudgGridExp_LastSortOrder", _
                "AllowAddNew_Budget", "AllowUpdate_Budget"}
            Session.Remove(key)
        Next
        MaintainScrollPositionOnPostBack = False
        Page.ClientScript.RegisterClientScriptBlock(GetType(Budget), "Alert Message", "<script language=Javascript> LogoutNavigator(); </script>")
    End Sub

End Class
