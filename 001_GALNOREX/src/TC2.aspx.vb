' Serves a time-entry page that checks the session and access rights on every request. On the
' first request it fills its labels, dropdowns and calendar from per-user session values and turns
' buttons on or off to match the user's rights. It also builds the entry-list SQL and an employee
' filter, and stores employee, vendor, project and activity tables in session state under TcWV
' keys. Page_Load runs the whole sequence and calls setSecurity partway through, then overrides
' several of the button states that setSecurity just set. On postbacks it only copies two posted
' text fields back into their controls.
Imports System.Data.OleDb
Imports System.Web
Imports System.Web.UI
Imports System.Web.Caching

Imports GALNOREX.BQENUMS
Imports GALNOREX.AJAXEngine

Partial Public Class TimeEntryPage
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Created anew on every request, choosing the Access or SQL mode from the provider setting.
    ''' Its filter and ID properties are set only on the first request, before the GetDataTable
    ''' calls that need them.
    ''' </summary>
    Dim obj_GetDataTable As GALNOREX.AJAXEngine.GetDataTables

#Region " Web Form Designer Generated Code "


    ''' <summary>
    ''' ddStartTime, ddStopTime and their labels Label1 and Label2 are filled with times on first
    ''' load and then hidden in the same pass.
    ''' </summary>
    Protected WithEvents ddStartTime As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddStopTime As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents txtEmpProj2 As System.Web.UI.WebControls.TextBox
    Protected WithEvents ddYear2 As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddDay2 As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddMonth2 As System.Web.UI.WebControls.DropDownList
    Protected WithEvents lblActivityID As System.Web.UI.WebControls.Label
    Protected WithEvents txtTEDescription As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblTECostRate As System.Web.UI.WebControls.Label
    Protected WithEvents lblTEBillRate As System.Web.UI.WebControls.Label
    Protected WithEvents lblProjectName As System.Web.UI.WebControls.Label
    Protected WithEvents txtTECostRate As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtTEBillRate As System.Web.UI.WebControls.TextBox

    Protected WithEvents txtMsg As System.Web.UI.WebControls.TextBox

    Protected WithEvents Calendar1 As System.Web.UI.WebControls.Calendar

    Protected WithEvents rViewBy As System.Web.UI.WebControls.RadioButton
    Protected WithEvents rViewBy2 As System.Web.UI.WebControls.RadioButton

    Protected WithEvents pnCalendar As System.Web.UI.WebControls.Panel

    Protected WithEvents ImgCover As System.Web.UI.WebControls.Image
    Protected WithEvents Form1 As System.Web.UI.HtmlControls.HtmlForm

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' The expiry and module-access checks run on every request, postbacks included. Either failure
    ''' writes a message and ends the response, so nothing below runs.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        ' The timestamp is written before the session check, so even a request that is then
        ' rejected updates it.
        Session("Timercount") = (Now())
        If Session("ID") <> Session.SessionID Then
            MaintainScrollPositionOnPostBack = False
            Response.Write("<center><font face=Arial><b>Session has been expired<br>Please login again.")
            Response.End()
        End If


        'LOGIC HERE FOR PERMISSIONS TO VIEW PAGE (IF MODULE ACCESS = FALSE/TRUE)
        If Session("MainSecurity_TC") = False Then
            Response.Write("<center><font face=Arial><b>You don't have VelroVio Permissions to access this page.<br>Please contact your System Administrator.<br>Thank You!")
            Response.End()
        End If

        ' ToString is called on the session value directly, so a missing gs_DataProvider throws
        ' here. Any provider other than JET, in any letter case, selects the SQL mode.
        If Session("gs_DataProvider").ToString.ToUpper = "JET" Then
            obj_GetDataTable = New GALNOREX.AJAXEngine.GetDataTables(CType(Session("cnGlobal"), System.Data.OleDb.OleDbConnection), GALNOREX.BQENUMS.DORVEDOR_DataBaseType.MSAccess)
        Else
            obj_GetDataTable = New GALNOREX.AJAXEngine.GetDataTables(CType(Session("cnGlobal"), System.Data.OleDb.OleDbConnection), GALNOREX.BQENUMS.DORVEDOR_DataBaseType.SQL)
        End If

        lblProjectName.Text = Session("gs_Project_CusLabels_0") & " Name :"
        lblActivityID.Text = Session("Activity_CustomLabel") & ":"

        ' Set on every request, not just the first.
        Session("IS_FRMTC2_LOADED") = True

        If Not Page.IsPostBack Then
            'INITIAL LOAD TO POPULATE STATIC FIELDS;
            lblCompany.Text = CType(Session("CoName"), String)
            Session("ReturnURL") = "TimeExpense\TC2.aspx"
            cmbViewBy.Items(0).Text = Session("gs_Employee_CusLabels_0")
            cmbViewBy.Items(1).Text = Session("gs_Project_CusLabels_0")
            cmbViewBy.Items(2).Text = Session("VNDRCustonLabel")
            chkFlag1.Text = Session("TECustomLabelFlag1")
            chkFlag2.Text = Session("TECustomLabelFlag2")
            chkFlag3.Text = Session("TECustomLabelFlag3")


            'STYLE ALL CONTROLS DEPENDING ON IE OR NS
            fp_ControlStyleforMAC()

            'LOAD SECURITY RIGHTS FOR USER
            fp_GetTimeCardUserSecurity(CType(Session("gs_UserID"), String))
            fp_GetOtherSettings()

            'load timecard times
            GlobalProcedures.PopulateStartTimeAndEndTimeCombos(ddStartTime, ddStopTime, Session("SSTimeIncr"))

            'CONTROL ENABLE ONOFF DEPENDS ON SECURITY
            fp_ControlAttributes()

            ' There are three outcomes. Users allowed to see all entries get no filter, and so do
            ' employee managers. Everyone else is limited to their own EmployeeID, with single
            ' quotes doubled, so an ID of ab'c becomes EmployeeID='ab''c'.
            If Session("giTERUDNUrTEs") = False Then
                If Session("gi_TEAllow_RUD_EmpMNGR") = True Then
                    Session("gs_EmpFilter") = ""
                Else
                    Session("gs_EmpFilter") = " AND (EmployeeID='" & Replace(CStr(Session("gs_UserID")), "'", "''") & "') "
                End If
            Else
                Session("gs_EmpFilter") = ""
            End If

            Dim bFilters As Boolean = chkFilters.Checked

            ' Select, Where, employee filter and order-by are stored as separate session parts so
            ' the query can be rebuilt with a different WHERE. TCWV_OrderBy is not set here. If it
            ' is missing, & treats it as an empty string.
            Session("TCWV_Select") = "SELECT TEID, TEDate, ProjectID, EmployeeID, ActivityID, aHours, TEHours, TEDescription, ProjectName, TEBill, TEPosted FROM TimeEntry "

            ' This seed WHERE matches only rows with an empty EmployeeID. The first query
            ' therefore lists only those rows until a real employee is chosen.
            Session("TCWV_Where") = "WHERE EmployeeID = '' "
            Session("TCWV_sSQL") = Session("TCWV_Select") & Session("TCWV_Where") & Session("gs_EmpFilter") & Session("TCWV_OrderBy") & ";"


            ' The setting is read with the default "0", which converts to False when it has never
            ' been stored.
            Session("IGNORE_OTRatesFor_COMP_VAC_SICK_HOL") = CType(gf_GetSettings(CType(Session("cnGlobal"), System.Data.OleDb.OleDbConnection), "MODULE_FRMTIMECARD_IGNORE_OT", "0", False, ""), Boolean)

            Session("TCWV_CurrentProjectID") = ""
            Session("TCWV_CurrentEmployeeID") = ""
            Session("TCWV_CurrentActivityID") = ""
            'SET THESE TWO VALUES FIRST TO PLACE THE CORRECT TOP ITEM (EMPLOYEEID) TO CONTROL WHAT SHOULD SHOW UP IN COMBO B (PARAMETER LIST (BY: PROJECT / BY: EMPLOYEE)
            'SET AN ACTIVE EMPLOYEEID IN THE FIRST COMBO OR FLIP QW COULD GET THE PREVIOS EMPLOYEE DATA 
            If cmbViewBy.SelectedIndex = 0 Or cmbViewBy.SelectedIndex = 2 Then
                obj_GetDataTable.CurrentEmployeeID = txtEmpProj.Text
                obj_GetDataTable.CurrentProjectID = txtEmpProj2.Text
            Else
                obj_GetDataTable.CurrentEmployeeID = txtEmpProj2.Text
                obj_GetDataTable.CurrentProjectID = txtEmpProj.Text
            End If

            obj_GetDataTable.CurrentUserLoggedIn = Session("gs_UserID")
            obj_GetDataTable.EmpFilter = CType(Session("gs_EmpFilter"), String)
            obj_GetDataTable.FiltersONOFF = chkFilters.Checked
            obj_GetDataTable.ProjectFieldNames = "ProjectID + ';.' + ProjectName"
            ' If no session limit exists, lists are capped at 1000 rows. Project control likewise
            ' defaults to False.
            If Session("MaximumRecords") IsNot Nothing Then
                obj_GetDataTable.MaximumRecords = CType(Session("MaximumRecords"), Integer)
            Else
                obj_GetDataTable.MaximumRecords = 1000
            End If
            If Session("UseProjectCtrl") IsNot Nothing Then
                obj_GetDataTable.ProjectControl = CType(Session("UseProjectCtrl"), Boolean)
            Else
                obj_GetDataTable.ProjectControl = False
            End If
            obj_GetDataTable.GetAllEmployeeData = CType(Session("giTERUDNUrTEs"), Boolean)
            obj_GetDataTable.EmployeeManagerSecurity = CType(Session("gi_TEAllow_RUD_EmpMNGR"), Boolean)
            ' All five tables are fetched with Active status, after every property above has been
            ' set.
            Session("TcWVEmpVenTableAJAX") = obj_GetDataTable.GetDataTable(DORVEDOR_TableName.EmpVen, DORVEDOR_Status.Active, DORVEDOR_CallingPage.TimeCardPage)
            Session("TcWVEmployeeTableAJAX") = obj_GetDataTable.GetDataTable(DORVEDOR_TableName.Employees, DORVEDOR_Status.Active, DORVEDOR_CallingPage.TimeCardPage)
            Session("TcWVVendorTableAJAX") = obj_GetDataTable.GetDataTable(DORVEDOR_TableName.Vendors, DORVEDOR_Status.Active, DORVEDOR_CallingPage.TimeCardPage)
            Session("TcWVProjectTableAJAX") = obj_GetDataTable.GetDataTable(DORVEDOR_TableName.Projects, DORVEDOR_Status.Active, DORVEDOR_CallingPage.TimeCardPage)
            Session("TcWVActivityTableAJAX") = obj_GetDataTable.GetDataTable(DORVEDOR_TableName.Activities, DORVEDOR_Status.Active, DORVEDOR_CallingPage.TimeCardPage)

            fp_GetLastUserInfo()
            Session("TCWV_ReFillDDs") = True

            ' The last and current project, employee and activity IDs start empty, and the
            ' previous row markers start at 0. This is so the first selection is not compared with
            ' data from an earlier visit.
            Session("TCWV_LastProjectID") = ""
            Session("TCWV_LastEmployeeID") = ""
            Session("TCWV_LastActivityID") = ""

            Session("PreviousTEIDCol") = 0
            Session("PreviousRow") = 0

            'LETS DO THE CALENDER CONTROLS.
            On Error Resume Next
            ddMonth2.SelectedValue = DateAndTime.Month(Now)
            ddDay2.SelectedValue = Microsoft.VisualBasic.DateAndTime.Day(Now)
            ddYear2.SelectedValue = DateAndTime.Year(Now)

            ' The stored value appears to run 1 to 7, while the Calendar FirstDayOfWeek enum
            ' starts at Sunday = 0. A stored "2" therefore gives 1, Monday. A stored "0" leaves
            ' the calendar's default in place.
            If Session("FirstDayOfWeek") <> "0" Then
                Calendar1.FirstDayOfWeek = (CInt(Session("FirstDayOfWeek")) - 1)
            End If

            ' Error trapping is switched off around setSecurity, so its failures are not silently
            ' skipped. Resume Next is then restored for the rest of the block, including the New
            ' handler call.
            On Error GoTo 0
            setSecurity()
            On Error Resume Next

            ' These assignments run after setSecurity and override its grants. On first load
            ' Delete, Submit, Print and Update always start disabled, whatever the rights. The
            ' Save, New, checkbox, memo and rate settings from setSecurity stay as set.
            cmdDelete.Enabled = False
            lnkDelete.Enabled = False


            'DISABLE THE SUBMIT BUTTON; ONLY ENABLE IF WE HAVE AN OPEN CURRENT TIMECARD RECORD.
            cmdSubmit.Enabled = False
            lnkSubmit.Enabled = False

            cmdPrint.Enabled = False
            lnkPrint.Enabled = False

            'this button should always be diabled for the time being
            cmdUpdate.Enabled = False
            lnkUpdate.Enabled = False

            ddStartTime.Visible = False
            ddStopTime.Visible = False
            Label1.Visible = False
            Label2.Visible = False

            ' cmdNew's state here comes from setSecurity (giTEAllowAddNew) when security is on. A
            ' user who may add therefore starts with the New handler already run, as if clicked,
            ' with no event arguments.
            If cmdNew.Enabled Then
                cmdNew_Click(cmdNew, Nothing)
            End If
        Else
            ' A ReadOnly TextBox ignores its posted value, and setSecurity can make
            ' txtTEDescription ReadOnly. The raw form fields are copied back so values changed in
            ' the browser survive the postback.
            txtProjectName.Text = Request.Form("txtProjectName")
            txtTEDescription.Text = Request.Form("txtTEDescription")
        End If
    End Sub

    ''' <summary>
    ''' Maps the user's rights to control states. Each button is enabled or disabled together with
    ''' its matching link, and Update and Submit share one right. With security off, only Print,
    ''' Submit and Approved are enabled, and every other control keeps its current state.
    ''' </summary>
    Private Sub setSecurity()
        '----------------------------------------------------------------------------------------
        'SECURITY SECTION (SETTING USER ATTRIBUTES IF NOT AN ADMIN)
        '----------------------------------------------------------------------------------------
        '***************THIS IS THE MASTER TURN ON/OFF OF TIMEEXPNESE UNIT ON/OFF*********************************
        If Session("gb_SecurityOn") = True Then

            '@I can access Time/Expense*********
            If Session("giAllowToUseTC") = False Then
                Response.Write("<center><font face=Arial><b>You don't have VelroVio Permissions to access this page.<br>Please contact your System Administrator.<br>Thank You!")
                Response.End()

            End If
            '**********07.06.04 SECURITY LAYER MODIFICATIONS*************************************

            '@I can modify Date*********
            'IF WE CAN UPDATE, THIS IS GOING TO ALLOW US SUBMIT THIS TIME SAVING WITHOUT EXIT.
            If Session("giTEAllowUpdate") = True Then
                cmdUpdate.Enabled = True
                lnkUpdate.Enabled = True

                cmdSubmit.Enabled = True
                lnkSubmit.Enabled = True

            Else
                'FINAL VALUES MAYBE CHANGE BY USING THE SUBMIT BUTTON.
                cmdUpdate.Enabled = False
                lnkUpdate.Enabled = False

                cmdSubmit.Enabled = False
                lnkSubmit.Enabled = False

            End If

            '@I can delete*********
            If Session("giTEAllowDelete") = True Then
                cmdDelete.Enabled = True
                lnkDelete.Enabled = True

            Else
                cmdDelete.Enabled = False
                lnkDelete.Enabled = False

            End If

            '@I can add*********
            If Session("giTEAllowAddNew") = True Then
                cmdSave.Enabled = True
                lnkSave.Enabled = True

                cmdNew.Enabled = True
                lnkNew.Enabled = True

            Else
                cmdSave.Enabled = False
                lnkSave.Enabled = False

                cmdNew.Enabled = False
                lnkNew.Enabled = False

            End If
            If Session("giTERUDNUrTEs") = True Then
                'GLOBAL USER SECURITY CONTROLLED HERE       
            End If


            '@I can approve TE
            If Session("giAllowToApproveTEs") = True Then
                chkApproved.Enabled = True
            Else
                chkApproved.Enabled = False
            End If
            '@I can Bill*********
            If Session("giAllowBN_NB") = True Then
                chkBillable.Enabled = True
            Else
                chkBillable.Enabled = False
            End If

            '@I can print*********
            If Session("giTEAllowPrint") = True Then
                cmdPrint.Enabled = True
                lnkPrint.Enabled = True
            Else
                cmdPrint.Enabled = False
                lnkPrint.Enabled = False

            End If

            'CONTINUED FROM TCWV.ASPX
            '---------------------------------------------------------------------------
            '----------------------------------------------------------------------------
            '-----------------------------------------------------------------------------
            '@I can adjust the date 
            If Session("giTEAdjustDateBeyondSystemSettings") = True Then
            End If
            '@I can edit billed timecard 
            If Session("gi_TEAllowBilledEdit") = True Then
            End If

            '@I can edit memo
            If Session("giTEAllowMemo") = True Then
                txtTEMemo.Enabled = True
            Else
                txtTEMemo.Enabled = False
            End If

            '@I can see bill/cost rates
            If Session("gi_TEShowBill_CostRates") = True Then
                txtTEBillRate.Visible = True
                txtTECostRate.Visible = True

                lblTECostRate.Visible = True
                lblTEBillRate.Visible = True
            Else
                txtTEBillRate.Visible = False
                txtTECostRate.Visible = False

                lblTECostRate.Visible = False
                lblTEBillRate.Visible = False
            End If

            '@I can delete/edit posted time entry
            If Session("gi_TEAllowPostedEdit") = True Then
                'this varaible is used in validating a tc updated/deleted and submitted via AJAX
            End If

            '@I can edit the description
            If Session("gi_TEAllowDescriptionEdit") = True Then
                txtTEDescription.ReadOnly = False
            Else
                txtTEDescription.ReadOnly = True
            End If

            '@I can view/update/delete all employee t/e
            If Session("gi_TEAllow_RUD_EmpMNGR") = True Then
                'Control filter at loadup page, by employee or manager

            End If

            '@I can enter overtime*********
            If Session("gi_TEAllow_OT") = True Then
                chkOT.Enabled = True
            Else
                chkOT.Enabled = False
            End If

            '@I have access to time eval*********
            If Session("giTEAccesTopEval") = True Then
            End If
        Else
            cmdPrint.Enabled = True
            lnkPrint.Enabled = True

            cmdSubmit.Enabled = True
            lnkSubmit.Enabled = True

            chkApproved.Enabled = True

        End If
    End Sub
End Class
