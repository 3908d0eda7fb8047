' Handles a change in either of the two ID text boxes on the expense log page. The combo box's
' selection decides which box holds the employee ID and which holds the project ID. The handler
' then records in session state which control should get focus next, and copies session and
' checkbox settings onto the shared data-table helper. Finally it reloads five active tables into
' session keys and saves the display settings.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Web

Imports Jayrock.Json


Partial Public Class ExpenseLogPage2
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState


#Region "Declarations"
    Private obj_GetDataTable As GALNOREX.AJAXEngine.GetDataTables

    Protected WithEvents txtExpense As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtEmpProj2 As Global.System.Web.UI.WebControls.TextBox
#End Region

#Region "Methods"



    ''' <summary>
    ''' One handler serves both boxes, so sender is the only way to tell which box changed. The
    ''' sender check below relies on this.
    ''' </summary>
    Protected Sub txtEmpProj_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtEmpProj2.TextChanged, txtEmpProj.TextChanged

        Dim pID As String


        'REVIEW CODE SET WHICH TEXTBOX IS EMPLOYEE AND WHICH IS PROJECT ID
        If cmbViewBy.SelectedIndex = 0 Or cmbViewBy.SelectedIndex = 2 Then
            obj_GetDataTable.CurrentEmployeeID = txtEmpProj.Text
            obj_GetDataTable.CurrentProjectID = txtEmpProj2.Text

            'REVIEW CODE DETERMINES WHICH CONTROL NEEDS THE FOCUS
            If sender Is Nothing Then
            Else
                ' Focus moves forward one step: leaving txtEmpProj sends it to txtEmpProj2, and
                ' leaving txtEmpProj2 sends it to txtExpense.
                pID = (DirectCast(sender, TextBox)).ID
                If pID = "txtEmpProj" Then

                    Session("gs_ELFocusID") = "txtEmpProj2"

                Else
                    Session("gs_ELFocusID") = "txtExpense"


                End If
            End If
        Else
            obj_GetDataTable.CurrentEmployeeID = txtEmpProj2.Text
            obj_GetDataTable.CurrentProjectID = txtEmpProj.Text

            pID = (DirectCast(sender, TextBox)).ID
            If pID = "txtEmpProj" Then

                Session("gs_ELFocusID") = "txtEmpProj2"

            Else
                Session("gs_ELFocusID") = "txtExpense"


            End If
        End If


        'CREATE NEW COPY OF EMPLOYEE, VENDOR AND CLIENT TABLES
        obj_GetDataTable.CurrentUserLoggedIn = Session("gs_UserID")

        obj_GetDataTable.EmpFilter = Session("gs_EmpFilter")
        obj_GetDataTable.FiltersONOFF = chkFilters.Checked
        obj_GetDataTable.ProjectFieldNames = "ProjectID + ';.' + ProjectName"


        ' When the session values are absent, the record cap falls back to 1000 and project
        ' control is turned off.
        If Session("MaximumRecords") IsNot Nothing Then
            obj_GetDataTable.MaximumRecords = Session("MaximumRecords")
        Else
            obj_GetDataTable.MaximumRecords = 1000
        End If

        If Session("UseProjectCtrl") IsNot Nothing Then
            obj_GetDataTable.ProjectControl = Session("UseProjectCtrl")

        Else
            obj_GetDataTable.ProjectControl = False
        End If



        'READ ALL EMPLOYEE DATA FROM DB
        obj_GetDataTable.GetAllEmployeeData = Session("giELReadAllEmpData")

        'EMPLOYEE/MANAGER SECURITY
        obj_GetDataTable.EmployeeManagerSecurity = Session("gi_ELAllow_RUD_EmpMNGR")


        ' These five calls run only after every helper property above has been assigned. Each
        ' result overwrites its own session key, so the tables are rebuilt on each text change.
        Session("ExpEmpVenTableAJAX") = obj_GetDataTable.GetDataTable(BQENUMS.DORVEDOR_TableName.EmpVen, BQENUMS.DORVEDOR_Status.Active, BQENUMS.DORVEDOR_CallingPage.ExpenseLogPage)
        Session("ExpEmployeeTableAJAX") = obj_GetDataTable.GetDataTable(BQENUMS.DORVEDOR_TableName.Employees, BQENUMS.DORVEDOR_Status.Active, BQENUMS.DORVEDOR_CallingPage.ExpenseLogPage)
        Session("ExpVendorTableAJAX") = obj_GetDataTable.GetDataTable(BQENUMS.DORVEDOR_TableName.Vendors, BQENUMS.DORVEDOR_Status.Active, BQENUMS.DORVEDOR_CallingPage.ExpenseLogPage)
        Session("ExpProjectTableAJAX") = obj_GetDataTable.GetDataTable(BQENUMS.DORVEDOR_TableName.Projects, BQENUMS.DORVEDOR_Status.Active, BQENUMS.DORVEDOR_CallingPage.ExpenseLogPage)
        Session("ExpenseTableAJAX") = obj_GetDataTable.GetDataTable(BQENUMS.DORVEDOR_TableName.Expenses, BQENUMS.DORVEDOR_Status.Active, BQENUMS.DORVEDOR_CallingPage.ExpenseLogPage)

        fp_SaveDisplaySettings()

    End Sub


#End Region

End Class
