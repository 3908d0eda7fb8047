Imports Microsoft.VisualBasic
Imports System.Data
Imports System
Imports System.Web
Imports System.Web.UI.WebControls
Imports GALNOREX.BQENUMS
Imports GALNOREX.AJAXEngine
Imports GALNOREX.GALNOREX_EmployeeProjectData

Namespace ProjectControl2
Partial Class Project_ProjectControl2
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState
#Region "Private Varibles"
    ''' <summary>
    ''' Holds the record object that the click handlers fill and call. A new page instance is built
    ''' for each request, so this is Nothing when each request starts. Page_Load creates it before
    ''' any click handler runs, and Page_PreRender replaces it with a fresh instance to load the
    ''' grid.
    ''' </summary>
    Private Obj_ProjCtrl2 As EmployeeProjectData
#End Region

    ''' <summary>
    ''' Inserts a new control row from the text boxes. A blank hours or units box leaves that
    ''' property unassigned rather than setting it to zero. When the insert succeeds, both save
    ''' controls are disabled. Page_PreRender runs afterwards and sets their Enabled state again
    ''' from Session("PCSecurity")(2) whenever security is on.
    ''' </summary>
    Protected Sub btnSave_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnSave.Click
        ' Stops before any property is assigned when hours or units hold text that is not a
        ' number. No alert is registered in that case, so the page simply re-renders.
        If Not fp_HoursAndUnitsAreNumbers() Then Return

        Obj_ProjCtrl2.EmployeeID = txtEmployee.Text
        Obj_ProjCtrl2.ProjectID = txtProject.Text
        Obj_ProjCtrl2.ExpenseID = txtExpense.Text
        Obj_ProjCtrl2.ActivityID = txtActivity.Text
        If Not txtControlHours.Text.Trim().Equals(String.Empty) Then
            Obj_ProjCtrl2.ControlHours = txtControlHours.Text
        End If
        If Not txtControlUnits.Text.Trim().Equals(String.Empty) Then
            Obj_ProjCtrl2.ControlUnits = txtControlUnits.Text
        End If

        If Not Obj_ProjCtrl2.InsertRecord Then

        Else
            btnSave.Enabled = False
            lnkSave.Enabled = False
        End If
        'Message
        Page.ClientScript.RegisterStartupScript(Page.GetType(), "Alert1Message", "<script language=Javascript>alert('" & HttpUtility.JavaScriptStringEncode(Obj_ProjCtrl2.ConfirmationMessage) & "') </script>")
    End Sub

    ''' <summary>
    ''' Does the same insert as btnSave_Click, but it ignores the result of InsertRecord and leaves
    ''' both save controls enabled either way.
    ''' </summary>
    Protected Sub lnkSave_Click(sender As Object, e As System.EventArgs) Handles lnkSave.Click
        If Not fp_HoursAndUnitsAreNumbers() Then Return


        Obj_ProjCtrl2.EmployeeID = txtEmployee.Text
        Obj_ProjCtrl2.ProjectID = txtProject.Text
        Obj_ProjCtrl2.ExpenseID = txtExpense.Text
        Obj_ProjCtrl2.ActivityID = txtActivity.Text
        If Not txtControlHours.Text.Trim().Equals(String.Empty) Then
            Obj_ProjCtrl2.ControlHours = txtControlHours.Text
        End If
        If Not txtControlUnits.Text.Trim().Equals(String.Empty) Then
            Obj_ProjCtrl2.ControlUnits = txtControlUnits.Text
        End If
        'Save
        Obj_ProjCtrl2.InsertRecord()
        'Message
        Page.ClientScript.RegisterStartupScript(Page.GetType(), "Alert1Message", "<script language=Javascript>alert('" & HttpUtility.JavaScriptStringEncode(Obj_ProjCtrl2.ConfirmationMessage) & "') </script>")
    End Sub

    ''' <summary>
    ''' Leaves the page and discards the four lookup tables cached in session. Without this,
    ''' ProjCtrl2Proj would be reused on the next visit, because fp_FillDataTable only loads it when
    ''' it is missing.
    ''' </summary>
    Protected Sub btnClose_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnClose.Click

        Session.Remove("ProjCtrl2Proj")
        Session.Remove("ProjCtrl2EV")
        Session.Remove("ProjCtrl2Act")
        Session.Remove("ProjCtrl2Exp")

        If (Not Obj_ProjCtrl2 Is Nothing) Then
            Obj_ProjCtrl2 = Nothing
        End If
        Page.Dispose()

        ' Passing True ends the response here, so nothing later in the page life cycle runs,
        ' including Page_PreRender.
        Response.Redirect("projectcontrol.aspx", True)
    End Sub

    ''' <summary>
    ''' Link version of btnClose_Click with identical steps. Keep the two handlers in step when
    ''' either one changes.
    ''' </summary>
    Protected Sub lnkClose_Click(sender As Object, e As System.EventArgs) Handles lnkClose.Click

        Session.Remove("ProjCtrl2Proj")
        Session.Remove("ProjCtrl2EV")
        Session.Remove("ProjCtrl2Act")
        Session.Remove("ProjCtrl2Exp")

        If (Not Obj_ProjCtrl2 Is Nothing) Then
            Obj_ProjCtrl2 = Nothing
        End If
        Page.Dispose()

        Response.Redirect("projectcontrol.aspx", True)
    End Sub

    ''' <summary>
    ''' Runs on every request before the control event handlers. It checks page access, then builds
    ''' the record object, and on the first request only it loads the cached tables. Labels and grid
    ''' headers are reset from session on every request.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Response.End stops the request at this point, so a user without access never reaches the
        ' object creation or the handlers.
        If (Session("MainSecurity_PROJECTCONTROL") = False) Then
            Response.Write("<center><font face=Arial><b>You don't have VelroVio Permissions to access this page.<br>Please contact your System Administrator.<br>Thank You!")
            Response.End()
        End If
        fp_GetPCSecurity(Session("gs_UserID"))
        ' Checked at load, before the click handlers, so that a user without access changes nothing.
        If Session("gb_SecurityOn") = True Then
            ' Element 0 of Session("PCSecurity") gates page access. Page_PreRender reads element 1
            ' for update and delete, and element 2 for new and save. These checks apply only when
            ' Session("gb_SecurityOn") is True.
            If Session("PCSecurity")(0) = 0 Then
                Response.Write("<left><font face=Arial><b>You don't have VelroVio Permissions to access this page.<br>Please contact your System Administrator.<br>Thank You!")
                Response.End()
            End If
        End If

        If Obj_ProjCtrl2 Is Nothing Then
            ' The provider name is compared in upper case, so "Jet" or "jet" also selects
            ' MSAccess. Any other provider value selects SQL. The same session connection is
            ' passed in both cases.
            If Session("gs_DataProvider").ToUpper() = "JET" Then
                Obj_ProjCtrl2 = New EmployeeProjectData(CType(Session("cnGlobal"), OleDb.OleDbConnection), DORVEDOR_DataBaseType.MSAccess)
            Else
                Obj_ProjCtrl2 = New EmployeeProjectData(CType(Session("cnGlobal"), OleDb.OleDbConnection), DORVEDOR_DataBaseType.SQL)
            End If
        End If

        ' These steps run only on the first request. The session tables and the hover attributes
        ' are not rebuilt on postbacks.
        If Not Page.IsPostBack Then
            fp_FillDataTable()
            ControlAttributes()
            gp_SetCSSGrid(gridEmpControlData)
        End If

        ' Each label is the custom name held in session followed by " ID". If the session value is
        ' empty, the label reads just " ID".
        lblActivity.Text = Session("Activity_CustomLabel") & " ID"
        lblEmployeeID.Text = Session("gs_Employee_CusLabels_0") & " ID"
        lblProjectID.Text = Session("gs_Project_CusLabels_0") & " ID"
        lblExpense.Text = Session("EC_CustomLabel") & " ID"

        ' Column indexes follow the grid layout used in
        ' grdEmployeeProjectData_SelectedIndexChanged. Column 1 is the line ID, 2 the employee,
        ' and 3 the project. Column 4 holds the activity or expense ID and column 5 the hours or
        ' units, depending on the IsExpense check box in column 6.
        With gridEmpControlData
            .Columns(2).HeaderText = Session("gs_Employee_CusLabels_0") & " ID"
            .Columns(3).HeaderText = Session("gs_Project_CusLabels_0") & " ID"
            .Columns(4).HeaderText = "ID"
            .Columns(5).HeaderText = "Units"
            .Columns(6).HeaderText = "Is " & Session("EC_CustomLabel")
        End With
    End Sub

    ''' <summary>
    ''' Adds client-side handlers that swap each image button between its normal and glowing image
    ''' on hover, and points the help link at the project control help page.
    ''' </summary>
    Private Sub ControlAttributes()
        btnClose.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../ImagesButton2007/closeglow.gif')")
        btnClose.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../ImagesButton2007/close.gif')")
        btnSave.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../ImagesButton2007/saveglow.gif')")
        btnSave.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../ImagesButton2007/save.gif')")
        btnNew.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../ImagesButton2007/Newglow.gif')")
        btnNew.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../ImagesButton2007/New.gif')")
        cmddelete.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../ImagesButton2007/deleteglow.gif')")
        cmddelete.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../ImagesButton2007/delete.gif')")
        cmdUpdate.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../ImagesButton2007/updateglow.gif')")
        cmdUpdate.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../ImagesButton2007/update.gif')")
        lnkHelp.Attributes.Add("href", "javascript:DisplayHelp('/management/project_control.htm','false')")
    End Sub

    ''' <summary>
    ''' Copies the selected grid row into the edit boxes and puts the page into edit mode. The row's
    ''' line ID goes into the hidden field lineid, which is the only key the update and delete
    ''' handlers use.
    ''' </summary>
    Protected Sub grdEmployeeProjectData_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles gridEmpControlData.SelectedIndexChanged

        lineid.Value = gridEmpControlData.SelectedItem.Cells(1).Text
        txtEmployee.Text = gridEmpControlData.SelectedItem.Cells(2).Text
        txtProject.Text = gridEmpControlData.SelectedItem.Cells(3).Text

        ' The check box state comes from the IsExpense column, bound in Page_PreRender by
        ' fp_BindGridCheckBox. If the check box is not found, only the employee, project and line
        ' ID are loaded, and the other boxes keep their previous text.
        Dim cb As CheckBox = CType(gridEmpControlData.SelectedItem.FindControl("chkIsExpense"), CheckBox)
        If Not cb Is Nothing Then
            ' An expense row edits expense ID and units, so the activity and hours boxes are
            ' cleared and made read-only. An activity row does the reverse. For example, a checked
            ' row with 12 in column 5 puts 12 in txtControlUnits and leaves hours blank.
            If cb.Checked Then
                txtExpense.Text = gridEmpControlData.SelectedItem.Cells(4).Text
                txtControlUnits.Text = gridEmpControlData.SelectedItem.Cells(5).Text
                txtActivity.Text = ""
                txtControlHours.Text = ""
                txtActivity.ReadOnly = True
                txtControlHours.ReadOnly = True
                txtExpense.ReadOnly = False
                txtControlUnits.ReadOnly = False
            Else
                txtActivity.Text = gridEmpControlData.SelectedItem.Cells(4).Text
                txtControlHours.Text = gridEmpControlData.SelectedItem.Cells(5).Text
                txtExpense.Text = ""
                txtControlUnits.Text = ""
                txtActivity.ReadOnly = False
                txtControlHours.ReadOnly = False
                txtExpense.ReadOnly = True
                txtControlUnits.ReadOnly = True
            End If
        End If
        ' Save is turned off so that the selected row is changed through update or delete and is
        ' not inserted again. When security is on, Page_PreRender may override these settings from
        ' the PCSecurity flags.
        btnSave.Enabled = False
        lnkSave.Enabled = False
        cmdUpdate.Enabled = True
        lnkUpdate.Enabled = True
        cmddelete.Enabled = True
        lnkDelete.Enabled = True
    End Sub

    ''' <summary>
    ''' Loads the lookup tables for projects, employees, activities and expenses into session on the
    ''' first request. The project table is loaded once per session, until one of the close handlers
    ''' removes it. The other three tables are reloaded on every first request.
    ''' </summary>
    Private Sub fp_FillDataTable()

        Dim clsGetDatatables As GetDataTables
        If Session("gs_DataProvider").ToUpper() = "JET" Then
            clsGetDatatables = New GetDataTables(CType(Session("cnGlobal"), OleDb.OleDbConnection), DORVEDOR_DataBaseType.MSAccess)
        Else
            clsGetDatatables = New GetDataTables(CType(Session("cnGlobal"), OleDb.OleDbConnection), DORVEDOR_DataBaseType.SQL)
        End If

        ' Project rows are given a display value built by joining ProjectID and ProjectName with
        ' the literal ";." between them.
        clsGetDatatables.ProjectFieldNames = "ProjectID + ';.' + ProjectName"

        If Session("ProjCtrl2Proj") Is Nothing Then
            Session("ProjCtrl2Proj") = clsGetDatatables.GetDataTable(DORVEDOR_TableName.Projects, DORVEDOR_Status.Active, DORVEDOR_CallingPage.TimeCardPage)
        End If

        ' These two settings apply to the employee query that follows. The activity and expense
        ' queries also run with them still set on the same instance.
        clsGetDatatables.GetAllEmployeeData = True
        clsGetDatatables.ProjectControl = CBool(Session("UseProjectCtrl"))
        Session("ProjCtrl2EV") = clsGetDatatables.GetDataTable(DORVEDOR_TableName.EmpVen, DORVEDOR_Status.Active, DORVEDOR_CallingPage.TimeCardPage)
        Session("ProjCtrl2Act") = clsGetDatatables.GetDataTable(DORVEDOR_TableName.Activities, DORVEDOR_Status.Active, DORVEDOR_CallingPage.TimeCardPage)
        Session("ProjCtrl2Exp") = clsGetDatatables.GetDataTable(DORVEDOR_TableName.Expenses, DORVEDOR_Status.Active, DORVEDOR_CallingPage.TimeCardPage)

    End Sub

    ''' <summary>
    ''' Runs after all event handlers on every request, so the grid always shows data as it stands
    ''' after any insert, update or delete. The button states set here when security is on are final
    ''' for the response.
    ''' </summary>
    Protected Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreRender

        ' These four text boxes share the same client lookup behaviour: typing runs GetItems,
        ' focus registers the box, and blur closes the list. Browser autocomplete is turned off so
        ' that it does not cover the list.
        txtProject.Attributes.Add("onkeyup", "javascript:GetItems(this,event)")
        txtProject.Attributes.Add("autocomplete", "off")
        txtProject.Attributes.Add("onblur", "javascript:onclicklst()")
        txtProject.Attributes.Add("onfocus", "javascript:setReqObject(this)")

        txtActivity.Attributes.Add("onkeyup", "javascript:GetItems(this,event)")
        txtActivity.Attributes.Add("autocomplete", "off")
        txtActivity.Attributes.Add("onblur", "javascript:onclicklst()")
        txtActivity.Attributes.Add("onfocus", "javascript:setReqObject(this)")

        txtEmployee.Attributes.Add("onkeyup", "javascript:GetItems(this,event)")
        txtEmployee.Attributes.Add("autocomplete", "off")
        txtEmployee.Attributes.Add("onblur", "javascript:onclicklst()")
        txtEmployee.Attributes.Add("onfocus", "javascript:setReqObject(this)")

        txtExpense.Attributes.Add("onkeyup", "javascript:GetItems(this,event)")
        txtExpense.Attributes.Add("autocomplete", "off")
        txtExpense.Attributes.Add("onblur", "javascript:onclicklst()")
        txtExpense.Attributes.Add("onfocus", "javascript:setReqObject(this)")

        ' Hours and units are checked on the client when focus leaves the box.
        ' fp_HoursAndUnitsAreNumbers repeats the check on the server.
        txtControlHours.Attributes.Add("onblur", "javascript:IsNumeric2(this)")
        txtControlUnits.Attributes.Add("onblur", "javascript:IsNumeric2(this)")

        ' A new record object is built here, replacing the one the handlers used. Its ProjectID is
        ' set from the project box before the query, so the grid follows whatever project text the
        ' page now holds.
        If Session("gs_DataProvider").ToUpper() = "JET" Then
            Obj_ProjCtrl2 = New EmployeeProjectData(CType(Session("cnGlobal"), OleDb.OleDbConnection), DORVEDOR_DataBaseType.MSAccess)
        Else
            Obj_ProjCtrl2 = New EmployeeProjectData(CType(Session("cnGlobal"), OleDb.OleDbConnection), DORVEDOR_DataBaseType.SQL)
        End If
        Obj_ProjCtrl2.ProjectID = txtProject.Text
        Dim dt As DataTable
        dt = Obj_ProjCtrl2.GetEmployeeProjectData

        ' Setting PageSize to the row count shows every row on one page. With zero rows the
        ' assignment is skipped and the previous page size is kept.
        If dt.Rows.Count <> 0 Then
            gridEmpControlData.PageSize = dt.Rows.Count
        End If
        gridEmpControlData.DataSource = dt
        gridEmpControlData.DataBind()

        Dim objusermgmt As New UserManagement
        ' The start index is the current page index times the page size. With all rows on one page
        ' it is 0; for example, page 0 with 25 rows gives 0 * 25 = 0.
        objusermgmt.fp_BindGridCheckBox(dt, gridEmpControlData, "chkIsExpense", "IsExpense", CShort(gridEmpControlData.CurrentPageIndex * gridEmpControlData.PageSize), Page, 2, -1)

        ' When security is on, element 1 enables or disables update and delete, and element 2 does
        ' the same for new and save. These settings override whatever a handler set earlier in the
        ' request. When security is off, the handlers' settings stand.
        If Session("gb_SecurityOn") = True Then
            If Session("PCSecurity")(1) = 0 Then
                cmdUpdate.Enabled = False
                lnkUpdate.Enabled = False
                cmddelete.Enabled = False
                lnkDelete.Enabled = False

            Else
                cmdUpdate.Enabled = True
                lnkUpdate.Enabled = True
                cmddelete.Enabled = True
                lnkDelete.Enabled = True
            End If

            If Session("PCSecurity")(2) = 0 Then
                btnNew.Enabled = False
                lnkNew.Enabled = False
                btnSave.Enabled = False
                lnkSave.Enabled = False
            Else
                btnNew.Enabled = True
                lnkNew.Enabled = True
                btnSave.Enabled = True
                lnkSave.Enabled = True
            End If

        End If

    End Sub

    ''' <summary>
    ''' Updates the row named by the hidden line ID. Nothing happens when no row has been selected,
    ''' and it also returns early when the employee or project box is blank.
    ''' </summary>
    Protected Sub cmdUpdate_Click(sender As System.Object, e As System.Web.UI.ImageClickEventArgs) Handles cmdUpdate.Click

        If lineid.Value.Length = 0 Then
            'For more information if the current record is not selected
        Else

            ' Or evaluates both sides, unlike OrElse; the result is the same, because both tests
            ' are plain string checks.
            If txtEmployee.Text.Trim().Equals(String.Empty) Or txtProject.Text.Trim().Equals(String.Empty) Then

                Return
                'If the user didn't provide all the necissary information
            End If
            If Not fp_HoursAndUnitsAreNumbers() Then Return
            Obj_ProjCtrl2.EmployeeID = txtEmployee.Text
            Obj_ProjCtrl2.ProjectID = txtProject.Text
            Obj_ProjCtrl2.ExpenseID = txtExpense.Text
            Obj_ProjCtrl2.ActivityID = txtActivity.Text
            Obj_ProjCtrl2.LineID = lineid.Value
            ' Unlike the insert handlers, a blank box becomes 0.0 here. IIf evaluates both
            ' branches, and the chosen value is then converted, so "7.5" becomes 7.5 and ""
            ' becomes 0.0.
            Obj_ProjCtrl2.ControlHours = CType(IIf(txtControlHours.Text <> "", txtControlHours.Text, 0.0), Double)
            Obj_ProjCtrl2.ControlUnits = CType(IIf(txtControlUnits.Text <> "", txtControlUnits.Text, 0.0), Double)
            ' On success the hours, units, employee and expense boxes are cleared. The project,
            ' activity and lineid keep their values.
            If Obj_ProjCtrl2.UpdateRecord Then
                txtControlHours.Text = String.Empty
                txtControlUnits.Text = String.Empty
                txtEmployee.Text = String.Empty
                txtExpense.Text = String.Empty
            End If
            'Message
            Page.ClientScript.RegisterStartupScript(Page.GetType(), "Alert1Message", "<script language=Javascript>alert('" & HttpUtility.JavaScriptStringEncode(Obj_ProjCtrl2.ConfirmationMessage) & "') </script>")
        End If
    End Sub

    ''' <summary>
    ''' Link version of cmdUpdate_Click with the same checks and steps.
    ''' </summary>
    Protected Sub lnkUpdate_Click(sender As Object, e As System.EventArgs) Handles lnkUpdate.Click
        If lineid.Value.Length = 0 Then
            'For more information if the current record is not selected
        Else

            If txtEmployee.Text.Trim().Equals(String.Empty) Or txtProject.Text.Trim().Equals(String.Empty) Then

                Return
                'If the user didn't provide all the necissary information
            End If
            If Not fp_HoursAndUnitsAreNumbers() Then Return
            Obj_ProjCtrl2.EmployeeID = txtEmployee.Text
            Obj_ProjCtrl2.ProjectID = txtProject.Text
            Obj_ProjCtrl2.ExpenseID = txtExpense.Text
            Obj_ProjCtrl2.ActivityID = txtActivity.Text
            Obj_ProjCtrl2.LineID = lineid.Value
            Obj_ProjCtrl2.ControlHours = CType(IIf(txtControlHours.Text <> "", txtControlHours.Text, 0.0), Double)
            Obj_ProjCtrl2.ControlUnits = CType(IIf(txtControlUnits.Text <> "", txtControlUnits.Text, 0.0), Double)
            If Obj_ProjCtrl2.UpdateRecord Then
                txtControlHours.Text = String.Empty
                txtControlUnits.Text = String.Empty
                txtEmployee.Text = String.Empty
                txtExpense.Text = String.Empty

            End If
            'Message
            Page.ClientScript.RegisterStartupScript(Page.GetType(), "Alert1Message", "<script language=Javascript>alert('" & HttpUtility.JavaScriptStringEncode(Obj_ProjCtrl2.ConfirmationMessage) & "') </script>")

        End If
    End Sub

    ''' <summary>
    ''' Clears the form and switches to insert mode: save is on, update and delete are off, and all
    ''' four detail boxes are editable. This image-button version also clears the project box, which
    ''' lnkNew_Click keeps. The hidden lineid is not cleared.
    ''' </summary>
    Protected Sub btnNew_Click(sender As Object, e As System.Web.UI.ImageClickEventArgs) Handles btnNew.Click
        btnSave.Enabled = True
        lnkSave.Enabled = True
        cmdUpdate.Enabled = False
        lnkUpdate.Enabled = False
        txtActivity.ReadOnly = False
        txtControlHours.ReadOnly = False
        txtExpense.ReadOnly = False
        txtControlUnits.ReadOnly = False
        cmddelete.Enabled = False
        lnkDelete.Enabled = False
        txtActivity.Text = String.Empty
        txtControlHours.Text = String.Empty
        txtControlUnits.Text = String.Empty
        txtEmployee.Text = String.Empty
        txtExpense.Text = String.Empty
        txtProject.Text = String.Empty

    End Sub

    ''' <summary>
    ''' Same as btnNew_Click except that the project box keeps its text.
    ''' </summary>
    Protected Sub lnkNew_Click(sender As Object, e As System.EventArgs) Handles lnkNew.Click
        btnSave.Enabled = True
        lnkSave.Enabled = True
        cmdUpdate.Enabled = False
        lnkUpdate.Enabled = False
        txtActivity.ReadOnly = False
        txtControlHours.ReadOnly = False
        txtExpense.ReadOnly = False
        txtControlUnits.ReadOnly = False
        cmddelete.Enabled = False
        lnkDelete.Enabled = False
        txtActivity.Text = String.Empty
        txtControlHours.Text = String.Empty
        txtControlUnits.Text = String.Empty
        txtEmployee.Text = String.Empty
        txtExpense.Text = String.Empty
    End Sub

    ''' <summary>
    ''' Deletes using only the hidden line ID, with no check of the other boxes. On success the
    ''' detail boxes are cleared and update is disabled, while the delete controls keep their state.
    ''' </summary>
    Protected Sub cmddelete_Click(sender As Object, e As System.Web.UI.ImageClickEventArgs) Handles cmddelete.Click

        If lineid.Value.Length = 0 Then
            'For more information if the current record is not selected
        Else
            Obj_ProjCtrl2.LineID = lineid.Value

            If Obj_ProjCtrl2.DeleteRecord Then
                txtActivity.Text = String.Empty
                txtControlHours.Text = String.Empty
                txtControlUnits.Text = String.Empty
                txtEmployee.Text = String.Empty
                txtExpense.Text = String.Empty
                cmdUpdate.Enabled = False
                lnkUpdate.Enabled = False
            End If
            'Message
            Page.ClientScript.RegisterStartupScript(Page.GetType(), "Alert1Message", "<script language=Javascript>alert('" & HttpUtility.JavaScriptStringEncode(Obj_ProjCtrl2.ConfirmationMessage) & "') </script>")
        End If

    End Sub
    ''' <summary>
    ''' Link version of cmddelete_Click with the same steps.
    ''' </summary>
    Protected Sub lnkDelete_Click(sender As Object, e As System.EventArgs) Handles lnkDelete.Click
        If lineid.Value.Length = 0 Then
            'For more information if the current record is not selected
        Else
            Obj_ProjCtrl2.LineID = lineid.Value

            If Obj_ProjCtrl2.DeleteRecord Then
                txtActivity.Text = String.Empty
                txtControlHours.Text = String.Empty
                txtControlUnits.Text = String.Empty
                txtEmployee.Text = String.Empty
                txtExpense.Text = String.Empty
                cmdUpdate.Enabled = False
                lnkUpdate.Enabled = False
            End If
            'Message
            Page.ClientScript.RegisterStartupScript(Page.GetType(), "Alert1Message", "<script language=Javascript>alert('" & HttpUtility.JavaScriptStringEncode(Obj_ProjCtrl2.ConfirmationMessage) & "') </script>")
        End If
    End Sub

    ''' <summary>
    ''' Reloads the employee, activity and expense tables for the project now typed, and clears the
    ''' detail boxes so no values from another project remain. On a postback that also carries a
    ''' button click, this change event runs before the click handler, so that handler reads the
    ''' cleared boxes.
    ''' </summary>
    Protected Sub txtProject_TextChanged(sender As Object, e As System.EventArgs) Handles txtProject.TextChanged
        Dim clsGetDatatables As GetDataTables
        If Session("gs_DataProvider").ToUpper() = "JET" Then
            clsGetDatatables = New GetDataTables(CType(Session("cnGlobal"), OleDb.OleDbConnection), DORVEDOR_DataBaseType.MSAccess)
        Else
            clsGetDatatables = New GetDataTables(CType(Session("cnGlobal"), OleDb.OleDbConnection), DORVEDOR_DataBaseType.SQL)
        End If
        clsGetDatatables.CurrentProjectID = txtProject.Text.Trim()
        clsGetDatatables.ProjectControl = CBool(Session("UseProjectCtrl"))
        clsGetDatatables.GetAllEmployeeData = True

        txtExpense.Text = String.Empty
        txtActivity.Text = String.Empty
        txtEmployee.Text = String.Empty
        txtControlUnits.Text = String.Empty
        txtControlHours.Text = String.Empty
        btnSave.Enabled = True
        lnkSave.Enabled = True
        Session("ProjCtrl2EV") = clsGetDatatables.GetDataTable(DORVEDOR_TableName.EmpVen, DORVEDOR_Status.Active, DORVEDOR_CallingPage.TimeCardPage)
        Session("ProjCtrl2Act") = clsGetDatatables.GetDataTable(DORVEDOR_TableName.Activities, DORVEDOR_Status.Active, DORVEDOR_CallingPage.TimeCardPage)
        Session("ProjCtrl2Exp") = clsGetDatatables.GetDataTable(DORVEDOR_TableName.Expenses, DORVEDOR_Status.Active, DORVEDOR_CallingPage.TimeCardPage)

    End Sub
    ''' <summary>
    ''' Returns True when each box is blank, whitespace only, or numeric. For example, "" and "12.5"
    ''' pass, but "abc" fails.
    ''' </summary>
    Private Function fp_HoursAndUnitsAreNumbers() As Boolean
        ' Control hours and units are blank or numbers; other text would throw where it is
        ' converted, so the save or update is not run.
        Return (txtControlHours.Text.Trim() = "" OrElse IsNumeric(txtControlHours.Text)) AndAlso (txtControlUnits.Text.Trim() = "" OrElse IsNumeric(txtControlUnits.Text))
    End Function
End Class
End Namespace
