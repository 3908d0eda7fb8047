Imports System.Web.UI.WebControls
Imports GALNOREX.BQENUMS
Imports GALNOREX.BQWebSuite_ProjectControl

Namespace ProjectControl2
    ''' <summary>
    ''' The project-control page (projectcontrol.aspx, where ProjectControl2 closes to): the
    ''' employees, activities and expenses with their assigned state for a project, saved through
    ''' BL_ProjectControl, and assigned from the project's budget through ProjectControl_FromBudget.
    ''' </summary>
    Public Class Project_ProjectControl
        Inherits System.Web.UI.Page

        ''' <summary>
        ''' The trimmed text is the project key for every grid load, save and budget assignment;
        ''' while it is empty, the save and budget buttons return without doing anything.
        ''' </summary>
        Protected WithEvents txtProject As TextBox
        Protected WithEvents gridEmployee As DataGrid
        Protected WithEvents gridActivity As DataGrid
        Protected WithEvents gridExpense As DataGrid
        Protected WithEvents btnSave As Button
        Protected WithEvents btnAssignFromBudget As Button
        Protected WithEvents btnClose As Button
        Protected WithEvents lblMessage As Label

        Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
            ' The session counts as expired when the ID stored in the session differs from this
            ' session's ID; Response.End stops the request so only the message is sent.
            If Session("ID") <> Session.SessionID Then
                Response.Write("<center><font face=Arial><b>Session has been expired<br>Please login again.")
                Response.End()
            End If
            If Session("MainSecurity_PROJECTCONTROL") = False Then
                Response.Write("<center><font face=Arial><b>You don't have VelroVio Permissions to access this page.<br>Please contact your System Administrator.<br>Thank You!")
                Response.End()
            End If
        End Sub

        ''' <summary>
        ''' The provider match is case-insensitive: "jet" or "Jet" selects MSAccess, and any other
        ''' provider is treated as SQL.
        ''' </summary>
        Private Function fp_DataBaseType() As DORVEDOR_DataBaseType
            Return IIf(Session("gs_DataProvider").ToUpper() = "JET", DORVEDOR_DataBaseType.MSAccess, DORVEDOR_DataBaseType.SQL)
        End Function

        ''' <summary>
        ''' Each call builds a new object from the session settings and the current project text, so
        ''' the callers here close it with CloseDBConnection once their work is done.
        ''' </summary>
        Private Function fp_NewBL() As BL_ProjectControl
            Dim objBL As New BL_ProjectControl(fp_DataBaseType())
            objBL.ConnectionString = Session("gs_ConnectString")
            objBL.MaximumRecords = Session("MaximumRecords")
            objBL.ProjectID = txtProject.Text.Trim()
            Return objBL
        End Function

        ''' <summary>
        ''' One object serves all three fills, and its connection is closed only after the expense
        ''' grid is filled.
        ''' </summary>
        Private Sub fp_FillGrids()
            Dim objBL As BL_ProjectControl = fp_NewBL()
            fp_FillGrid(objBL, gridEmployee, DORVEDOR_FillGridAS.Employee)
            fp_FillGrid(objBL, gridActivity, DORVEDOR_FillGridAS.Activity)
            fp_FillGrid(objBL, gridExpense, DORVEDOR_FillGridAS.Expense)
            objBL.CloseDBConnection()
        End Sub

        Private Sub fp_FillGrid(ByVal objBL As BL_ProjectControl, ByVal grid As DataGrid, ByVal fg As DORVEDOR_FillGridAS)
            ' The check boxes are ticked from table rows counted from 0, so grid item 0 must match
            ' the table's first row. A row is ticked when its IsAssigned value is -1. When the
            ' table is Nothing, only BindGrid runs.
            Dim dt As DataTable = objBL.FillGrid(fg)
            BindGrid(grid, dt)
            If dt IsNot Nothing Then
                Dim objUserMgmt As New UserManagement
                ' The box is found by the ID chkAssigned; if that is missing, the first check box
                ' in cell 2 is used instead.
                objUserMgmt.fp_BindGridCheckBox(dt, grid, "chkAssigned", "IsAssigned", 0, Page, 2, -1)
            End If
        End Sub

        Private Sub txtProject_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtProject.TextChanged
            lblMessage.Text = ""
            fp_FillGrids()
        End Sub

        Private Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click
            If txtProject.Text.Trim() = "" Then Exit Sub
            Dim objBL As BL_ProjectControl = fp_NewBL()
            ' The grids are saved in the order employees, activities, expenses, all through one
            ' object. The grids are then refilled, so the page shows what was stored rather than
            ' what was posted.
            objBL.SaveProjectControl(gridEmployee, DORVEDOR_ProjectControlType.Employee)
            objBL.SaveProjectControl(gridActivity, DORVEDOR_ProjectControlType.Activity)
            objBL.SaveProjectControl(gridExpense, DORVEDOR_ProjectControlType.Expense)
            objBL.CloseDBConnection()
            lblMessage.Text = "Project control saved."
            fp_FillGrids()
        End Sub

        Private Sub btnAssignFromBudget_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAssignFromBudget.Click
            If txtProject.Text.Trim() = "" Then Exit Sub
            Dim objFromBudget As New ProjectControl_FromBudget(Session("gs_ConnectString"), fp_DataBaseType())
            objFromBudget.ProjectID = txtProject.Text.Trim()
            ' Activities and expenses are assigned only when the employee step returns True. A
            ' False result is reported as no budget assigned, and nothing else is assigned.
            If objFromBudget.AssignEmployeesToProjectControl() Then
                objFromBudget.AssignActivitiesToProjectControl()
                objFromBudget.AssignExpensesToProjectControl()
                lblMessage.Text = "Assigned from budget " & objFromBudget.BudgetIDAssignedToProject & "."
            Else
                lblMessage.Text = "No budget is assigned to this project."
            End If
            objFromBudget.CloseDBConnection()
            ' The grids are refilled in both outcomes, after the connection is closed.
            fp_FillGrids()
        End Sub

        Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
            ' The script runs when the page reaches the browser and calls LogoutNavigator there;
            ' the server does nothing else.
            Page.ClientScript.RegisterClientScriptBlock(GetType(Project_ProjectControl), "Alert Message", "<script language=Javascript> LogoutNavigator(); </script>")
        End Sub
    End Class
End Namespace
