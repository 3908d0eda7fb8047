Option Strict Off
Option Explicit On

Imports System.Data.OleDb

''' <summary>
''' Code-behind for a pop-up list page that shows one list chosen by the query string, such as
''' employees, vendors, projects, activities, expenses, clients, groups or invoice numbers.
''' Page_Load reads the options, builds the query through ff_Build_ddTables and binds the first
''' page. That method stores the SQL text in Session("lstsSQL") and the result in
''' Session("ListTble"). The paging handler re-runs the stored SQL, and the sort handler re-sorts
''' the stored table, so both depend on that first load.
''' </summary>
Public Class frmList
    Inherits System.Web.UI.Page
    
    Implements System.Web.SessionState.IRequiresSessionState

#Region " Windows Form Designer generated code "



    
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Private designerPlaceholderDeclaration As System.Object
    ''' <summary>
    ''' Set to a label for the kind of list that was built; Page_Load assigns it and nothing shown
    ''' here reads it.
    ''' </summary>
    Private strVal As String = String.Empty
    ''' <summary>
    ''' Copied from the grid's declared PageSize on every request, so the first load and the paging
    ''' handler ask gf_GetDataTable for the same page size.
    ''' </summary>
    Private PageSize As Integer
    ''' <summary>
    ''' Query flag "EmpMNGR". It only matters when TERUDNUrTEs is False: True also lists the
    ''' employees whose EmpManager is the current user, and False lists the current user alone.
    ''' </summary>
    Private RUD_EmpMNGR As Boolean = True
    ''' <summary>
    ''' Query flag "TERUDNUrTEs". When False, the employee-style lists are limited to the current
    ''' user, and the project control, budget and saved-filter rules are skipped.
    ''' </summary>
    Private TERUDNUrTEs As Boolean = True
    Private curr_EmpID As String = String.Empty
    ''' <summary>
    ''' Query flag "status". True limits project lists to ProjectStatus 'Active'; False also
    ''' includes other statuses.
    ''' </summary>
    Private status As Boolean = True
    Private curr_ProjID As String = String.Empty
    ''' <summary>
    ''' Sort column(s) from "cSO". It is only taken when it passes the character check in Page_Load.
    ''' Each list case fills in its own default when it is empty. Because this is a field, a default
    ''' set by one call stays for the rest of the request.
    ''' </summary>
    Private curr_SortOrder As String = String.Empty
    ''' <summary>
    ''' Holds the last list of saved filters read through gf_GetSettings. It is pasted directly into
    ''' an IN(...) clause, so it must already be a comma-separated list of values.
    ''' </summary>
    Private curr_Filterlist As String = String.Empty
    ''' <summary>
    ''' Query flag "PC". It turns on the ProjectControl rules: ControlType 1 for employees, 2 for
    ''' activities and 3 for expenses. For project lists it also turns on the per-employee union
    ''' form.
    ''' </summary>
    Private projectcontrol As Boolean = False
    ''' <summary>
    ''' Query flag "CRul". When False, the employee list shows only the current user, and the client
    ''' list shows only the clients of projects whose Project.EmployeeID is the current user.
    ''' </summary>
    Private clientRule As Boolean = True
    Private filtersON As Boolean = True
    Private reqtextbxName As String = String.Empty
    ''' <summary>
    ''' Query flag "CLPS". When True, project lists are narrowed to the client in ClntID.
    ''' </summary>
    Private ClientProjects As Boolean = False
    Private ClntID As String = String.Empty
    ''' <summary>
    ''' Value of the "frm" query parameter. For the budget rule, "tc1", "tc2", "st" and "tmr" select
    ''' BudgetActivity, "el" selects BudgetExpense, and any other value adds no budget clause.
    ''' </summary>
    Private Reqfrm As String = String.Empty

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        With Session
            ' Compares the ID stored at login with the live session ID. Under Option Strict Off a
            ' missing item compares as an empty string, so a new or lost session fails this test
            ' too.
            If .Item("ID") <> Session.SessionID Then
                MaintainScrollPositionOnPostBack = False
                Response.Write("<center><font face=Arial><b>Session has expired<br>Please login again.")
                ' Response.End stops the request here, so nothing below runs for an expired
                ' session.
                Response.End()
            End If
        End With

        ' Each option below keeps its field default when the parameter is absent.
        If Not (Request.QueryString("frm") Is Nothing) Then
            Reqfrm = Request.QueryString("frm")
        End If
        If Not (Request.QueryString("EmpMNGR") Is Nothing) Then
            ' CBool accepts values such as "True", "False", "1" or "0". A value it cannot convert
            ' throws here, outside the Try further down.
            RUD_EmpMNGR = CBool(Request.QueryString("EmpMNGR"))
        End If
        If Not (Request.QueryString("TERUDNUrTEs") Is Nothing) Then
            TERUDNUrTEs = CBool(Request.QueryString("TERUDNUrTEs"))
        End If
        If Not (Request.QueryString("cEID") Is Nothing) Then
            curr_EmpID = Request.QueryString("cEID")
        End If
        If Not (Request.QueryString("cPID") Is Nothing) Then
            curr_ProjID = Request.QueryString("cPID")
        End If
        If Not (Request.QueryString("status") Is Nothing) Then
            status = CBool(Request.QueryString("status"))
        End If
        If Not (Request.QueryString("PC") Is Nothing) Then
            projectcontrol = CBool(Request.QueryString("PC"))
        End If
        If Not (Request.QueryString("cSO") Is Nothing) Then
            ' The pattern allows only letters, digits, underscore, whitespace, commas, dots and
            ' square brackets. For example, "EmployeeID DESC" passes, while a value containing a
            ' quote or a semicolon is dropped and the list falls back to its default order.
            If System.Text.RegularExpressions.Regex.IsMatch(Request.QueryString("cSO"), "^[\w\s,.\[\]]*$") Then
                curr_SortOrder = Request.QueryString("cSO")
            End If
        End If
        If Not (Request.QueryString("CRul") Is Nothing) Then
            clientRule = CBool(Request.QueryString("CRul"))
        End If
        If Not (Request.QueryString("flts") Is Nothing) Then
            filtersON = CBool(Request.QueryString("flts"))
        End If
        If Not (Request.QueryString("reqtextbxName") Is Nothing) Then
            reqtextbxName = Request.QueryString("reqtextbxName")
        End If
        If Not (Request.QueryString("CLPS") Is Nothing) Then
            ClientProjects = CBool(Request.QueryString("CLPS"))
        End If
        If Not (Request.QueryString("ClntID") Is Nothing) Then
            ClntID = Request.QueryString("ClntID")
        End If

        PageSize = gridlist.PageSize
        ' The list is only built on the first request; postbacks for paging and sorting rely on
        ' the SQL and table kept in Session.
        If Not Page.IsPostBack Then
            ' Stays an empty table when no branch below matches or when the build throws, so the
            ' grid then binds with no rows.
            Dim dtable As New DataTable

            Dim ObjTyp As String = String.Empty
            Dim TxtBx As String = String.Empty

            If Not (Request.QueryString("ReqObj") Is Nothing) Then
                ObjTyp = Request.QueryString("ReqObj")
            End If
            If Not (Request.QueryString("txtBx") Is Nothing) Then
                TxtBx = Request.QueryString("txtBx")
            End If

            ' These two values are stored so they can be read back when the row links are built
            ' below.
            Session("TxtBox") = TxtBx
            Session("ViewBy") = ObjTyp
            Try
                ' txtBx picks the kind of list. ReqObj only refines it for "1" and "2": with "1",
                ' ReqObj 0, 1 and 2 give employees, projects and vendors; with "2", ReqObj 0 and 2
                ' give projects and 1 gives the mixed employee/vendor list.
                If (TxtBx = "1") Then
                    Select Case ObjTyp
                        Case "0"
                            dtable = ff_Build_ddTables("Employee", filtersON, UCase(Session.Item("gs_UserID")), CInt(Session.Item("MaximumRecords")), UCase(Session.Item("gs_DataProvider")), CType(Session("cnGlobal"), System.Data.OleDb.OleDbConnection), curr_ProjID, curr_EmpID)
                            lblTitle.Text = "VelroVio Web Suite 2007 [ " & Session.Item("gs_Employee_CusLabels_0") & " ]"
                            strVal = "Employee"
                        Case "1"
                            dtable = ff_Build_ddTables("Project", filtersON, UCase(Session.Item("gs_UserID")), CInt(Session.Item("MaximumRecords")), UCase(Session.Item("gs_DataProvider")), CType(Session("cnGlobal"), System.Data.OleDb.OleDbConnection), curr_ProjID, curr_EmpID)
                            lblTitle.Text = "VelroVio Web Suite 2007 [ " & Session.Item("gs_Project_CusLabels_0") & " ]"
                            strVal = "Project"
                        Case "2"
                            dtable = ff_Build_ddTables("Vendor", filtersON, UCase(Session.Item("gs_UserID")), CInt(Session.Item("MaximumRecords")), UCase(Session.Item("gs_DataProvider")), CType(Session("cnGlobal"), System.Data.OleDb.OleDbConnection), curr_ProjID, curr_EmpID)
                            lblTitle.Text = "VelroVio Web Suite 2007 [ " & Session.Item("VNDRCustonLabel") & " ]"
                            strVal = "Vendor"
                    End Select
                End If
                ' These are separate If blocks, not ElseIf, but each compares the same TxtBx
                ' value, so at most one of them builds a list.
                If (TxtBx = "2") Then
                    Select Case ObjTyp
                        Case "0", "2"
                            dtable = ff_Build_ddTables("Project", filtersON, UCase(Session.Item("gs_UserID")), CInt(Session.Item("MaximumRecords")), UCase(Session.Item("gs_DataProvider")), CType(Session("cnGlobal"), System.Data.OleDb.OleDbConnection), curr_ProjID, curr_EmpID)
                            lblTitle.Text = "VelroVio Web Suite 2007 [ " & Session.Item("gs_Project_CusLabels_0") & " ]"
                            strVal = "Project"
                        Case "1"
                            dtable = ff_Build_ddTables("EmpVen", filtersON, UCase(Session.Item("gs_UserID")), CInt(Session.Item("MaximumRecords")), UCase(Session.Item("gs_DataProvider")), CType(Session("cnGlobal"), System.Data.OleDb.OleDbConnection), curr_ProjID, curr_EmpID)
                            lblTitle.Text = "VelroVio Web Suite 2007 [ " & Session.Item("gs_Employee_CusLabels_0") & " ]"
                            strVal = "EmpVen"
                    End Select
                End If
                If (TxtBx = "3") Then
                    ' The label comes from a custom-label session value; when that value is
                    ' missing the brackets are shown with nothing between them.
                    lblTitle.Text = "VelroVio Web Suite 2007 [ " & Session.Item("Activity_CustomLabel") & " ]"
                    dtable = ff_Build_ddTables("Activity", filtersON, UCase(Session.Item("gs_UserID")), CInt(Session.Item("MaximumRecords")), UCase(Session.Item("gs_DataProvider")), CType(Session("cnGlobal"), System.Data.OleDb.OleDbConnection), curr_ProjID, curr_EmpID)
                    strVal = "Activity"
                End If
                If (TxtBx = "4") Then
                    lblTitle.Text = "VelroVio Web Suite 2007 [ " & Session.Item("EC_CustomLabel") & " ]"
                    dtable = ff_Build_ddTables("Expense", filtersON, UCase(Session.Item("gs_UserID")), CInt(Session.Item("MaximumRecords")), UCase(Session.Item("gs_DataProvider")), CType(Session("cnGlobal"), System.Data.OleDb.OleDbConnection), curr_ProjID, curr_EmpID)
                    strVal = "Expense"
                End If
                If (TxtBx = "5") Then
                    lblTitle.Text = "VelroVio Web Suite 2007 [ " & Session.Item("Client_CustomLabel") & " ]"
                    dtable = ff_Build_ddTables("Client", filtersON, UCase(Session.Item("gs_UserID")), CInt(Session.Item("MaximumRecords")), UCase(Session.Item("gs_DataProvider")), CType(Session("cnGlobal"), System.Data.OleDb.OleDbConnection), curr_ProjID, curr_EmpID)
                    strVal = "Client"
                End If
                If (TxtBx = "6") Then
                    lblTitle.Text = "VelroVio Web Suite 2007 [ " & Session.Item("Client_CustomLabel") & " ]"
                    dtable = ff_Build_ddTables("EG", filtersON, UCase(Session.Item("gs_UserID")), CInt(Session.Item("MaximumRecords")), UCase(Session.Item("gs_DataProvider")), CType(Session("cnGlobal"), System.Data.OleDb.OleDbConnection), curr_ProjID, curr_EmpID)
                    ' txtBx values 6 to 10 ask for the group and parent-project lists, which take
                    ' none of the filter rules.
                    strVal = "EmployeeGroup"
                End If
                If (TxtBx = "7") Then
                    lblTitle.Text = "VelroVio Web Suite 2007 [ " & Session.Item("Client_CustomLabel") & " ]"
                    dtable = ff_Build_ddTables("AG", filtersON, UCase(Session.Item("gs_UserID")), CInt(Session.Item("MaximumRecords")), UCase(Session.Item("gs_DataProvider")), CType(Session("cnGlobal"), System.Data.OleDb.OleDbConnection), curr_ProjID, curr_EmpID)
                    strVal = "ActivityGroups"
                End If
                If (TxtBx = "8") Then
                    lblTitle.Text = "VelroVio Web Suite 2007 [ " & Session.Item("Client_CustomLabel") & " ]"
                    dtable = ff_Build_ddTables("ExG", filtersON, UCase(Session.Item("gs_UserID")), CInt(Session.Item("MaximumRecords")), UCase(Session.Item("gs_DataProvider")), CType(Session("cnGlobal"), System.Data.OleDb.OleDbConnection), curr_ProjID, curr_EmpID)
                    strVal = "ExpenseGroups"
                End If
                If (TxtBx = "9") Then
                    lblTitle.Text = "VelroVio Web Suite 2007 [ " & Session.Item("Client_CustomLabel") & " ]"
                    dtable = ff_Build_ddTables("PG", filtersON, UCase(Session.Item("gs_UserID")), CInt(Session.Item("MaximumRecords")), UCase(Session.Item("gs_DataProvider")), CType(Session("cnGlobal"), System.Data.OleDb.OleDbConnection), curr_ProjID, curr_EmpID)
                    strVal = "ProjectGroups"
                End If
                If (TxtBx = "10") Then
                    lblTitle.Text = "VelroVio Web Suite 2007 [ " & Session.Item("Client_CustomLabel") & " ]"
                    dtable = ff_Build_ddTables("CG", filtersON, UCase(Session.Item("gs_UserID")), CInt(Session.Item("MaximumRecords")), UCase(Session.Item("gs_DataProvider")), CType(Session("cnGlobal"), System.Data.OleDb.OleDbConnection), curr_ProjID, curr_EmpID)
                    strVal = "ClientGroups"
                End If
                If (TxtBx = "11") Then
                    lblTitle.Text = "VelroVio Web Suite 2007 Invoice Number"
                    dtable = ff_Build_ddTables("INVNUM", filtersON, UCase(Session.Item("gs_UserID")), CInt(Session.Item("MaximumRecords")), UCase(Session.Item("gs_DataProvider")), CType(Session("cnGlobal"), System.Data.OleDb.OleDbConnection), curr_ProjID, curr_EmpID)
                    strVal = "InvoiceNumbers"
                End If
                If (TxtBx = "12") Then
                    lblTitle.Text = "VelroVio Web Suite 2007 [ " & Session.Item("gs_Project_CusLabels_0") & " ]"
                    dtable = ff_Build_ddTables("PARENTPROJECT", filtersON, UCase(Session.Item("gs_UserID")), CInt(Session.Item("MaximumRecords")), UCase(Session.Item("gs_DataProvider")), CType(Session("cnGlobal"), System.Data.OleDb.OleDbConnection), curr_ProjID, curr_EmpID)
                    strVal = "Project"
                End If
            Catch ex As Exception

            End Try
            ' Column 0 is the clickable ID and column 1 the name; the headers are set in code
            ' rather than taken from the data.
            gridlist.Columns(0).HeaderText = "ID"
            gridlist.Columns(1).HeaderText = "Name"
            gridlist.AllowSorting = True

            ' For each row, {0} is replaced with the value of that row's bound field. The other
            ' arguments are passed through ScriptStringLiteral so they stay inside the
            ' single-quoted JavaScript strings passed to updateWin.
            CType(gridlist.Columns(0), System.Web.UI.WebControls.HyperLinkColumn).DataNavigateUrlFormatString = "Javascript:updateWin('{0}','" + ScriptStringLiteral(CStr(Session("TxtBox"))) + "','" + ScriptStringLiteral(CStr(Session.Item("ViewBy"))) + "', '" + ScriptStringLiteral(reqtextbxName) + "',this);"


            gridlist.DataSource = dtable
            gridlist.DataBind()
            ' Only the local reference is cleared; Session("ListTble") still holds the table for
            ' the sort handler.
            dtable = Nothing
        End If

    End Sub
    Private Shared Function ScriptStringLiteral(ByVal value As String) As String
        If value Is Nothing Then Return String.Empty
        Dim sb As New System.Text.StringBuilder()
        For Each c As Char In value
            If (c >= "a"c AndAlso c <= "z"c) OrElse (c >= "A"c AndAlso c <= "Z"c) OrElse (c >= "0"c AndAlso c <= "9"c) OrElse c = "_"c Then
                sb.Append(c)
            Else
                ' AscW gives a UTF-16 code unit, so a character outside the Basic Multilingual
                ' Plane comes out as two escapes, one for each surrogate.
                sb.Append("\u").Append(AscW(c).ToString("x4"))
            End If
        Next
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Builds the SQL for the list named by pTableName, runs it through gf_GetDataTable and returns
    ''' the table. It saves both the SQL text in Session("lstsSQL") and the table in
    ''' Session("ListTble") for the paging and sort handlers. For employee, vendor, activity and
    ''' expense lists, the rules are applied in this order: ProjectControl rows for the project,
    ''' then the project's budget, then the user's saved filters. An unknown name returns Nothing.
    ''' </summary>
    Function ff_Build_ddTables(ByVal pTableName As String, ByVal FiltersOn As Boolean, ByVal pUserID As String, ByVal MaxRecords As Integer, ByVal pDataProvider As String, ByRef CN As OleDbConnection, ByVal pProjectID As String, ByVal pEmployeeID As String) As DataTable
        Dim cmdSTring As String = String.Empty
        Dim dTable As New DataTable
        Dim projCtrlCount As String = String.Empty
        ' Single quotes are doubled because both IDs are placed inside quoted SQL literals; for
        ' example, A'B becomes A''B.
        pProjectID = Replace(pProjectID, "'", "''")
        pEmployeeID = Replace(pEmployeeID, "'", "''")
        ' The project's budget is looked up first. When the result is empty, the three budget
        ' flags are not read and keep their default of False.
        Dim BudgetID As String = gf_ExecuteQueryScalar("SELECT BudgetID FROM Project WHERE ProjectID ='" & pProjectID & "';", CN)
        Dim useEmpfromBudget As Boolean
        Dim useACfromBudget As Boolean
        Dim useECfromBudget As Boolean

        If BudgetID.Length <> 0 Then
            useEmpfromBudget = gf_ExecuteQueryScalar("SELECT Use_EmpfromBudgetOnly FROM Project WHERE ProjectID ='" & pProjectID & "';", CN)
            useACfromBudget = gf_ExecuteQueryScalar("SELECT Use_ACfromBudgetOnly FROM Project WHERE ProjectID ='" & pProjectID & "';", CN)
            useECfromBudget = gf_ExecuteQueryScalar("SELECT Use_ECfromBudgetOnly FROM Project WHERE ProjectID ='" & pProjectID & "';", CN)
        End If

        Select Case pTableName
            Case "Employee"
                cmdSTring = "SELECT EmployeeID as IDNAME, EmployeeID AS ID , EmpFName + ' ' + EmpLName as Name FROM Employee WHERE ((Status = 'Active' AND IsSub <> -1)) "
                If Session.Item("gs_EmpFilter") <> "" Then
                    cmdSTring = cmdSTring + Session.Item("gs_EmpFilter")
                End If
                ' The TERUDNUrTEs=False path restricts by user only, so the ProjectControl, budget
                ' and saved-filter steps in the Else branch do not run.
                If TERUDNUrTEs = False Then
                    If RUD_EmpMNGR = True Then
                        cmdSTring = cmdSTring + " AND Employee.EmployeeID='" & Session.Item("gs_UserID") & "'" & " OR (((Employee.EmployeeID) IN (SELECT EmployeeID FROM Employee WHERE Employee.EmpManager='" & Session.Item("gs_UserID") & "' AND (Status = 'Active' AND IsSub <> -1)))) "
                    Else
                        cmdSTring = cmdSTring + " AND Employee.EmployeeID='" & Session.Item("gs_UserID") & "' "
                    End If
                Else
                    ' The ProjectControl count is only queried when a project is given and PC is
                    ' on; otherwise it is "0" and the later rules treat the project as
                    ' unrestricted.
                    If pProjectID <> String.Empty And projectcontrol = True Then
                        projCtrlCount = gf_ExecuteQueryScalar("SELECT Count(*) FROM ProjectControl WHERE ControlType= 1 AND ProjectID ='" & pProjectID & "'", CN)
                    Else
                        projCtrlCount = CStr(0)
                    End If

                    ' The first rule that applies wins: CRul off gives only the current user, then
                    ' ControlType 1 rows for the project, then the budget's employees. At most one
                    ' of these clauses is added.
                    If clientRule = False Then
                        cmdSTring = cmdSTring + " AND Employee.EmployeeID='" & Session.Item("gs_UserID") & "' "
                    ElseIf (projCtrlCount <> "0") Then
                        cmdSTring = cmdSTring + " AND EmployeeID IN("
                        cmdSTring = cmdSTring + " SELECT ControlID FROM ProjectControl WHERE ControlType= 1 AND ProjectID='" & pProjectID & "'"
                        cmdSTring = cmdSTring + ") "
                    ElseIf BudgetID.Length <> 0 And useEmpfromBudget = True Then
                        Dim budgetstr As String = String.Empty
                        ' The requesting form decides which budget table supplies employees. An
                        ' employee counts when named directly on a budget line or through an
                        ' employee group (EGID) on such a line.
                        If Reqfrm = "tc1" Or Reqfrm = "tc2" Or Reqfrm = "st" Or Reqfrm = "tmr" Then
                            budgetstr = " AND ((EmployeeID IN(SELECT DISTINCT EmployeeID FROM BudgetActivity WHERE BudgetID = '" & BudgetID & "')) OR (EmployeeID IN(SELECT EmployeeGroupDetail.EmployeeID FROM BudgetActivity INNER JOIN EmployeeGroupDetail ON BudgetActivity.EGID = EmployeeGroupDetail.EGID WHERE BudgetActivity.BudgetID = '" & BudgetID & "'))) "
                        ElseIf Reqfrm = "el" Then
                            budgetstr = " AND ((EmployeeID IN(SELECT DISTINCT EmployeeID FROM BudgetExpense WHERE BudgetID = '" & BudgetID & "')) OR (EmployeeID IN(SELECT EmployeeGroupDetail.EmployeeID FROM BudgetExpense INNER JOIN EmployeeGroupDetail ON BudgetExpense.EGID = EmployeeGroupDetail.EGID WHERE BudgetExpense.BudgetID = '" & BudgetID & "'))) "
                        End If
                        cmdSTring = cmdSTring + budgetstr
                    End If

                    ' Saved filters are only added when no ProjectControl rows apply, so an
                    ' explicit control list for the project is not narrowed further by personal
                    ' filters.
                    If FiltersOn And projCtrlCount = "0" Then
                        curr_Filterlist = gf_GetSettings(CN, "EMP_FILTERS", "", True, pUserID)
                        If curr_Filterlist <> "" Then
                            cmdSTring = cmdSTring + " AND (EmployeeID IN(" & curr_Filterlist & ")) "
                        End If
                    End If
                End If
                ' EmployeeID is the default sort; a sort passed in through cSO is appended as it
                ' is.
                If curr_SortOrder = "" Then curr_SortOrder = "EmployeeID"
                cmdSTring = cmdSTring + " ORDER BY " & curr_SortOrder

                ' Saved before the query runs so the paging handler can re-run exactly this text.
                Session("lstsSQL") = cmdSTring
                dTable = gf_GetDataTable(CN, cmdSTring, 0, PageSize, MaxRecords, True)
                Session("ListTble") = dTable

                Return dTable
            Case "Vendor"
                ' Same structure as the Employee case, but it selects IsSub = -1 rows. It has no
                ' gs_EmpFilter and no CRul check.
                cmdSTring = "SELECT  EmployeeID as IDNAME, EmployeeID as ID, EmpFName + ' ' + EmpLName as Name FROM Employee WHERE ((Status = 'Active' AND IsSub = -1)) "

                If TERUDNUrTEs = False Then
                    If RUD_EmpMNGR = True Then
                        cmdSTring = cmdSTring + " AND Employee.EmployeeID='" & Session.Item("gs_UserID") & "'" & " OR (((Employee.EmployeeID) IN (SELECT EmployeeID FROM Employee WHERE Employee.EmpManager='" & Session.Item("gs_UserID") & "' AND (Status = 'Active' )))) "
                    Else
                        cmdSTring = cmdSTring + " AND Employee.EmployeeID='" & Session.Item("gs_UserID") & "' "
                    End If
                Else
                    If pProjectID <> String.Empty And projectcontrol = True Then
                        projCtrlCount = gf_ExecuteQueryScalar("SELECT Count(*) FROM ProjectControl WHERE ControlType= 1 AND ProjectID ='" & pProjectID & "'", CN)
                    Else
                        projCtrlCount = CStr(0)
                    End If

                    If (projCtrlCount <> "0") Then
                        cmdSTring = cmdSTring + " AND EmployeeID IN("
                        cmdSTring = cmdSTring + " SELECT ControlID FROM ProjectControl WHERE ControlType= 1 AND ProjectID='" & pProjectID & "'"
                        cmdSTring = cmdSTring + ") "
                    ElseIf BudgetID.Length <> 0 And useEmpfromBudget = True Then
                        Dim budgetstr As String = String.Empty
                        If Reqfrm = "tc1" Or Reqfrm = "tc2" Or Reqfrm = "st" Or Reqfrm = "tmr" Then
                            budgetstr = " AND ((EmployeeID IN(SELECT DISTINCT EmployeeID FROM BudgetActivity WHERE BudgetID = '" & BudgetID & "')) OR (EmployeeID IN(SELECT EmployeeGroupDetail.EmployeeID FROM BudgetActivity INNER JOIN EmployeeGroupDetail ON BudgetActivity.EGID = EmployeeGroupDetail.EGID WHERE BudgetActivity.BudgetID = '" & BudgetID & "'))) "
                        ElseIf Reqfrm = "el" Then
                            budgetstr = " AND ((EmployeeID IN(SELECT DISTINCT EmployeeID FROM BudgetExpense WHERE BudgetID = '" & BudgetID & "')) OR (EmployeeID IN(SELECT EmployeeGroupDetail.EmployeeID FROM BudgetExpense INNER JOIN EmployeeGroupDetail ON BudgetExpense.EGID = EmployeeGroupDetail.EGID WHERE BudgetExpense.BudgetID = '" & BudgetID & "'))) "
                        End If
                        cmdSTring = cmdSTring + budgetstr
                    End If

                    If FiltersOn And projCtrlCount = "0" Then
                        curr_Filterlist = gf_GetSettings(CN, "EMP_FILTERS", "", True, pUserID)
                        If curr_Filterlist <> "" Then
                            cmdSTring = cmdSTring + " AND (EmployeeID IN(" & curr_Filterlist & ")) "
                        End If
                    End If
                End If
                If curr_SortOrder = "" Then curr_SortOrder = "EmployeeID"
                cmdSTring = cmdSTring + " ORDER BY " & curr_SortOrder

                Session("lstsSQL") = cmdSTring
                dTable = gf_GetDataTable(CN, cmdSTring, 0, PageSize, MaxRecords, True)
                Session("ListTble") = dTable

                Return dTable
            Case "EmpVen"
                ' The Name column gets a ";. VEN" or ";. EMP" suffix from IsSub. JET uses IIf,
                ' while other providers use CASE with IsSub compared as the text '-1'.
                If pDataProvider = "JET" Then
                    cmdSTring = "SELECT  EmployeeID as IDNAME, EmployeeID as ID , EmpFName + ' ' + EmpLName + ';. ' + IIf(Employee.IsSub=-1,'VEN','EMP') as Name FROM Employee WHERE ((Status = 'Active'))"
                Else
                    cmdSTring = "SELECT  EmployeeID as IDNAME, EmployeeID as ID ,EmpFName + ' ' + EmpLName + ';. ' + (CASE WHEN Employee.IsSub='-1' then 'VEN' ELSE 'EMP' END) as Name FROM Employee WHERE ((Status = 'Active'))"
                End If


                ' The manager subquery here does not repeat the Status condition, unlike the
                ' Employee and Vendor cases.
                If TERUDNUrTEs = False Then
                    If RUD_EmpMNGR = True Then
                        cmdSTring = cmdSTring + " AND Employee.EmployeeID='" & Session.Item("gs_UserID") & "'" & " OR (((Employee.EmployeeID) In (Select EmployeeID from Employee WHERE Employee.EmpManager='" & Session.Item("gs_UserID") & "')))"
                    Else
                        cmdSTring = cmdSTring + " AND Employee.EmployeeID='" & Session.Item("gs_UserID") & "'"
                    End If
                Else
                    If pProjectID <> String.Empty And projectcontrol = True Then
                        projCtrlCount = gf_ExecuteQueryScalar("SELECT Count(*) FROM ProjectControl WHERE ControlType= 1 AND ProjectID ='" & pProjectID & "'", CN)
                    Else
                        projCtrlCount = CStr(0)
                    End If

                    If (projCtrlCount <> "0") Then
                        cmdSTring = cmdSTring + " AND EmployeeID IN("
                        cmdSTring = cmdSTring + " SELECT ControlID FROM ProjectControl WHERE ControlType= 1 AND ProjectID='" & pProjectID & "'"
                        cmdSTring = cmdSTring + ") "
                    ElseIf BudgetID.Length <> 0 And useEmpfromBudget = True Then
                        Dim budgetstr As String = String.Empty
                        If Reqfrm = "tc1" Or Reqfrm = "tc2" Or Reqfrm = "st" Or Reqfrm = "tmr" Then
                            budgetstr = " AND ((EmployeeID IN(SELECT DISTINCT EmployeeID FROM BudgetActivity WHERE BudgetID = '" & BudgetID & "')) OR (EmployeeID IN(SELECT EmployeeGroupDetail.EmployeeID FROM BudgetActivity INNER JOIN EmployeeGroupDetail ON BudgetActivity.EGID = EmployeeGroupDetail.EGID WHERE BudgetActivity.BudgetID = '" & BudgetID & "'))) "
                        ElseIf Reqfrm = "el" Then
                            budgetstr = " AND ((EmployeeID IN(SELECT DISTINCT EmployeeID FROM BudgetExpense WHERE BudgetID = '" & BudgetID & "')) OR (EmployeeID IN(SELECT EmployeeGroupDetail.EmployeeID FROM BudgetExpense INNER JOIN EmployeeGroupDetail ON BudgetExpense.EGID = EmployeeGroupDetail.EGID WHERE BudgetExpense.BudgetID = '" & BudgetID & "'))) "
                        End If
                        cmdSTring = cmdSTring + budgetstr
                    End If

                    If FiltersOn And projCtrlCount = "0" Then
                        curr_Filterlist = gf_GetSettings(CN, "EMP_FILTERS", "", True, pUserID)
                        If curr_Filterlist <> "" Then
                            cmdSTring = cmdSTring + " AND (EmployeeID IN(" & curr_Filterlist & ")) "
                        End If
                    End If
                End If
                If curr_SortOrder = "" Then curr_SortOrder = "EmployeeID"
                cmdSTring = cmdSTring + " ORDER BY " & curr_SortOrder

                Session("lstsSQL") = cmdSTring
                dTable = gf_GetDataTable(CN, cmdSTring, 0, PageSize, MaxRecords, True)
                Session("ListTble") = dTable

                Return dTable
            Case "Project"
                ' IDNAME joins ID and name with ";. ". JET concatenates with &, and other
                ' providers with +.
                If pDataProvider = "JET" Then
                    cmdSTring = "SELECT  ProjectID  & ';. ' & ProjectName as IDNAME, ProjectID as ID, ProjectName as Name FROM Project "
                Else
                    cmdSTring = "SELECT  ProjectID  + ';. ' +  ProjectName as IDNAME, ProjectID as ID, ProjectName as Name FROM Project "
                End If

                ' PreventTEEL <> -1 applies in both branches; status only decides whether inactive
                ' projects are also listed.
                If status = True Then
                    cmdSTring = cmdSTring + "WHERE (ProjectStatus = 'Active') AND (PreventTEEL <> -1) "
                Else
                    cmdSTring = cmdSTring + "WHERE  (PreventTEEL <> -1) "
                End If

                ' With project control on and an employee given, the query is rebuilt as a UNION.
                ' The first part lists projects that have a ControlType 1 row naming this
                ' employee, and the second lists projects with no ControlType 1 rows at all. The
                ' result is the projects the employee is assigned to plus the unrestricted ones.
                If projectcontrol = True AndAlso pEmployeeID <> "" Then
                    If pDataProvider = "JET" Then
                        cmdSTring = "SELECT  Project.ProjectID  & ';. ' & Project.ProjectName as IDNAME, Project.ProjectID as ID, Project.ProjectName as Name FROM Project "
                    Else
                        cmdSTring = "SELECT Project.ProjectID  + ';. ' +  Project.ProjectName as IDNAME, Project.ProjectID  as ID, Project.ProjectName  as Name  FROM Project "
                    End If

                    cmdSTring = cmdSTring + " LEFT JOIN ProjectControl ON Project.ProjectID = ProjectControl.ProjectID "

                    If status = True Then
                        cmdSTring = cmdSTring + " WHERE (ProjectStatus = 'Active') AND (PreventTEEL <> -1) "
                    Else
                        cmdSTring = cmdSTring + "WHERE  (PreventTEEL <> -1) "
                    End If

                    cmdSTring = cmdSTring + " AND (((ProjectControl.ProjectID) Is Not Null) AND ((ProjectControl.ControlType)=1) AND ((ProjectControl.ControlID)='" & pEmployeeID & "')) "

                    If pDataProvider = "JET" Then
                        cmdSTring = cmdSTring + " UNION SELECT Project.ProjectID  & ';. ' & Project.ProjectName as IDNAME, Project.ProjectID as ID, Project.ProjectName as Name "
                    Else
                        cmdSTring = cmdSTring + " UNION SELECT Project.ProjectID  + ';. ' +  Project.ProjectName as IDNAME,  Project.ProjectID as ID, Project.ProjectName as Name "
                    End If

                    ' The derived table keeps only ControlType 1 rows, so projects that have only
                    ' activity or expense controls still count as unrestricted for employees.
                    cmdSTring = cmdSTring + " FROM Project LEFT JOIN (SELECT ProjectControl.ProjectID FROM ProjectControl WHERE ControlType=1) dProjectControl ON Project.ProjectID = dProjectControl.ProjectID "

                    If status = True Then
                        cmdSTring = cmdSTring + " WHERE (ProjectStatus = 'Active') AND (PreventTEEL <> -1)  AND  (((dProjectControl.ProjectID) Is  Null)) "
                    Else
                        cmdSTring = cmdSTring + " WHERE  (PreventTEEL <> -1)  AND  (((dProjectControl.ProjectID) Is  Null)) "
                    End If
                End If

                If ClientProjects Then
                    ' Appended to the end of the text built so far, so in the UNION form it joins
                    ' the WHERE of the second SELECT. The client ID has its quotes doubled like
                    ' the other IDs.
                    cmdSTring = cmdSTring & "AND ClientID = '" & Replace(ClntID, "'", "''") & "'"
                End If

                Dim Filterlist As String
                ' Project filters are skipped whenever project control is on, whether or not an
                ' employee was given.
                If FiltersOn = True And projectcontrol = False Then
                    curr_Filterlist = gf_GetSettings(CN, "PROJ_FILTERS", "", True, pUserID)
                    Filterlist = curr_Filterlist
                    ' A trailing comma in the saved list is trimmed so the IN(...) clause stays
                    ' valid; for example, "A,B," becomes "A,B".
                    If Filterlist.EndsWith(",") = True Then
                        Filterlist = Filterlist.Substring(0, Filterlist.Length - 1)
                    End If
                    curr_Filterlist = Filterlist
                    If curr_Filterlist <> "" Then
                        cmdSTring = cmdSTring + "AND (Project.ProjectID IN(" & curr_Filterlist & ")) "
                    End If
                End If
                If curr_SortOrder = "" Then curr_SortOrder = "ProjectID"
                Dim saveSortorder As String = curr_SortOrder
                ' In this case the column names ProjectID and ProjectName are replaced by their
                ' aliases ID and Name. The original value is kept in saveSortorder and restored
                ' after the query, so the field keeps the column name.
                If Session("UseProjectCtrl") = True And pEmployeeID <> "" Then
                    If curr_SortOrder = "ProjectID" Then curr_SortOrder = "ID"
                    If curr_SortOrder = "ProjectName" Then curr_SortOrder = "Name"
                End If
                cmdSTring = cmdSTring + " ORDER BY " & curr_SortOrder & ";"

                Session("lstsSQL") = cmdSTring
                dTable = gf_GetDataTable(CN, cmdSTring, 0, PageSize, MaxRecords, True)
                curr_SortOrder = saveSortorder
                Session("ListTble") = dTable

                Return dTable
            Case "Activity"
                If pDataProvider = "JET" Then
                    ' Name carries description, billable flag and minimum hours separated by ";.
                    ' ". For example, ActivityDescription Travel, billable -1 and minimum hours
                    ' 0.5 give "Travel;. B;. 0.5", and IDNAME puts the ID in front.
                    cmdSTring = "SELECT ActivityID  & ';. ' & ActivityDescription & ';. ' & (IIf(Activity.ActivityBillable=-1,'B','NB')) & ';. ' &  AC_MinHours as IDNAME, ActivityID as ID , ActivityDescription & ';. ' & (IIf(Activity.ActivityBillable=-1,'B','NB')) & ';. ' &  AC_MinHours as Name FROM Activity WHERE (IsInActive = 0 OR IsInActive IS NULL) "
                Else
                    cmdSTring = "SELECT ActivityID  + ';. ' + ActivityDescription + ';. ' +  (CASE WHEN Activity.ActivityBillable = '-1' THEN 'B' ELSE 'NB' END)  + ';. ' +  cast(AC_MinHours as varchar) as IDNAME, ActivityID as ID,  ActivityDescription + ';. ' + (CASE WHEN Activity.ActivityBillable = '-1' THEN 'B' ELSE 'NB' END) + ';. ' +  cast(AC_MinHours as varchar) as Name FROM Activity WHERE (IsInActive = 0 OR IsInActive IS NULL) "
                End If


                ' The activity count uses ControlType 2 and is only queried when a project is
                ' given and PC is on.
                projCtrlCount = CStr(0)
                If pProjectID <> "" And projectcontrol = True Then
                    projCtrlCount = gf_ExecuteQueryScalar("SELECT Count(*) FROM ProjectControl WHERE ControlType= 2 AND ProjectID ='" & pProjectID & "';", CN)
                End If

                ' Project control rows take precedence. The budget's activities, named directly or
                ' through an activity group (AGID), are used only when the project has no
                ' ControlType 2 rows and its budget limits activities.
                If projCtrlCount <> "0" Then
                    cmdSTring = cmdSTring + "AND ActivityID IN("
                    cmdSTring = cmdSTring + "SELECT ControlID FROM ProjectControl WHERE ControlType= 2 AND ProjectID='" & pProjectID & "'"
                    cmdSTring = cmdSTring + ") "
                ElseIf projCtrlCount = "0" And BudgetID.Length <> 0 And useACfromBudget = True Then
                    Dim budgetstr As String = " AND ((ActivityID IN(SELECT DISTINCT ActivityID FROM BudgetActivity WHERE BudgetID = '" & BudgetID & "')) OR (ActivityID IN(SELECT ActivityGroupDetail.ActivityID FROM BudgetActivity INNER JOIN ActivityGroupDetail ON BudgetActivity.AGID = ActivityGroupDetail.AGID WHERE BudgetActivity.BudgetID = '" & BudgetID & "'))) "
                    cmdSTring = cmdSTring + budgetstr
                End If

                If FiltersOn = True And projCtrlCount = "0" Then
                    curr_Filterlist = gf_GetSettings(CN, "ACTIVITY_FILTERS", "", True, pUserID)
                    If curr_Filterlist <> "" Then
                        cmdSTring = cmdSTring + "AND (ActivityID IN(" & curr_Filterlist & ")) "
                    End If
                End If
                If curr_SortOrder = "" Then curr_SortOrder = "ActivityID"
                cmdSTring = cmdSTring + " ORDER BY " & curr_SortOrder & ";"

                Session("lstsSQL") = cmdSTring
                dTable = gf_GetDataTable(CN, cmdSTring, 0, PageSize, MaxRecords, True)
                Session("ListTble") = dTable

                Return dTable
            Case "Expense"
                ' IDNAME and Name pack description, B/NB, cost, markup and R/NR separated by ";.
                ' ". Other providers cast the numbers to varchar so they can be joined with +.
                If pDataProvider.Equals("JET") Then
                    cmdSTring = "SELECT [Expense].[ExpID] as ID, [Expense].[ExpID]+';. '+[Expense].[ExpDescription] +';. ' & (IIf([Expense].[ExpBillable]=-1,'B','NB')) & ';. ' & [ExpCost] & ';. ' &  [ExpMarkUp] & ';. ' + (IIf([Expense].[Reimbursable]=-1,'R','NR')) AS IDNAME, [Expense].[ExpDescription] +';. ' & (IIf([Expense].[ExpBillable]=-1,'B','NB')) & ';. ' & [ExpCost] & ';. ' &  [ExpMarkUp] & ';. ' + (IIf([Expense].[Reimbursable]=-1,'R','NR')) AS Name FROM Expense WHERE ([Expense].[IsInActive] = 0 Or [Expense].[IsInActive] Is Null) "
                Else
                    cmdSTring = "SELECT Expense.ExpID as ID,Expense.ExpID + ';. ' + Expense.ExpDescription + ';. ' + (CASE WHEN Expense.ExpBillable= '-1' THEN 'B' ELSE 'NB' END)  + ';. ' + cast(ExpCost as varchar) + ';. ' + cast(ExpMarkUp as varchar)  + ';. ' + (CASE WHEN Expense.Reimbursable= '-1' THEN 'R' ELSE 'NR' END) as IDNAME,Expense.ExpDescription + ';. ' + (CASE WHEN Expense.ExpBillable= '-1' THEN 'B' ELSE 'NB' END)  + ';. ' + cast(ExpCost as varchar) + ';. ' + cast(ExpMarkUp as varchar)  + ';. ' + (CASE WHEN Expense.Reimbursable= '-1' THEN 'R' ELSE 'NR' END) as Name FROM Expense WHERE (Expense.IsInActive = 0 OR Expense.IsInActive IS NULL) "
                End If

                projCtrlCount = CStr(0)
                If pProjectID <> "" And projectcontrol = True Then
                    projCtrlCount = gf_ExecuteQueryScalar("SELECT Count(*) FROM ProjectControl WHERE ControlType= 3 AND ProjectID ='" & pProjectID & "';", CN)
                End If

                If projCtrlCount <> "0" Then
                    cmdSTring = cmdSTring + "AND ExpID IN("
                    cmdSTring = cmdSTring + "SELECT ControlID FROM ProjectControl WHERE ControlType= 3 AND ProjectID='" & pProjectID & "'"
                    cmdSTring = cmdSTring + ") "
                ElseIf CDbl(projCtrlCount) = 0 And BudgetID.Length <> 0 And useECfromBudget = True Then
                    Dim budgetstr As String = "AND ((ExpID IN (SELECT DISTINCT ExpID FROM BudgetExpense WHERE BudgetID = '" & BudgetID & "')) OR (ExpID IN(SELECT ExpenseGroupDetail.ExpID FROM BudgetExpense INNER JOIN ExpenseGroupDetail ON BudgetExpense.XGID = ExpenseGroupDetail.XGID WHERE BudgetExpense.BudgetID = '" & BudgetID & "'))) "
                    cmdSTring = cmdSTring + budgetstr
                End If

                If FiltersOn = True And projCtrlCount = "0" Then
                    curr_Filterlist = gf_GetSettings(CN, "EXPENSE_FILTERS", "", True, pUserID)
                    If curr_Filterlist <> "" Then
                        cmdSTring = cmdSTring + "AND (ExpID IN(" & curr_Filterlist & ")) "
                    End If
                End If
                If curr_SortOrder = "" Then curr_SortOrder = "ExpID"
                cmdSTring = cmdSTring + " ORDER BY " & curr_SortOrder

                Session("lstsSQL") = cmdSTring
                ' This case and the ones after it pass a fixed page size of 10, while the paging
                ' handler re-runs the stored SQL with the grid's PageSize.
                dTable = gf_GetDataTable(CN, cmdSTring, 0, 10, MaxRecords, True)
                Session("ListTble") = dTable

                Return dTable

            Case "Client"
                ' The provider is read from Session here rather than from pDataProvider; the
                ' Client case checks the Session value before the saved filters and pDataProvider
                ' in the CRul check below.
                If UCase(Session("gs_DataProvider")) = "JET" Then
                    cmdSTring = "SELECT ClientID + ';. ' + IIF(ISNULL(ClientCompany),'',ClientCompany) AS IDNAME,ClientID as ID,ClientCompany as Name FROM Client  "
                Else
                    cmdSTring = "SELECT ClientID + ';. ' + ISNULL(ClientCompany,'') AS IDNAME,CLIENTID as ID,ClientCompany as Name FROM Client  "
                End If

                If FiltersOn = True Then
                    curr_Filterlist = gf_GetSettings(CN, "CLIENT_FILTERS", "", True, pUserID)

                    If curr_Filterlist <> "" Then
                        cmdSTring = cmdSTring + " WHERE (ClientID IN(" & curr_Filterlist & ")) "
                    End If
                End If

                ' With CRul off, the text built above, including any saved client filter, is
                ' replaced by a join to the user's own projects, excluding projects with status
                ' 'Main'. No ORDER BY is added in that case.
                If clientRule = False Then
                    If pDataProvider = "JET" Then
                        cmdSTring = "SELECT DISTINCT(Client.ClientID & ';. ' & Client.ClientCompany)  as IDNAME,ClientID as ID, ClientCompany as Name"
                    Else
                        cmdSTring = "SELECT DISTINCT(Client.ClientID + ';. ' + Client.ClientCompany)  as IDNAME,ClientID as ID,ClientCompany as Name "
                    End If
                    cmdSTring = cmdSTring + " FROM Client INNER JOIN Project ON Client.ClientID = Project.ClientID  "
                    cmdSTring = cmdSTring + " WHERE Project.EmployeeID ='" & Session.Item("gs_UserID").ToString & "' AND Project.ProjectStatus <> 'Main' "
                Else
                    If curr_SortOrder = "" Then curr_SortOrder = "ClientID"
                    ' The sort column is prefixed with "Client.", so a cSO value must be a bare
                    ' Client column name.
                    cmdSTring = cmdSTring + "ORDER BY Client." & curr_SortOrder & ";"
                End If

                Session("lstsSQL") = cmdSTring
                dTable = gf_GetDataTable(CN, cmdSTring, 0, 10, MaxRecords, True)
                Session("ListTble") = dTable

                Return dTable
            ' The group lists take no filters and no ORDER BY; the rows come back in whatever
            ' order the database returns.
            Case "EG"
                If UCase(Session("gs_DataProvider")) = "JET" Then
                    cmdSTring = "SELECT EGID + ';. ' + IIF(ISNULL(EGName),'',EGName) AS IDNAME,EGID as ID,EGName as Name FROM EmployeeGroup  "
                Else
                    cmdSTring = "SELECT EGID + ';. ' + ISNULL(EGName,'') AS IDNAME,EGID as ID,EGName as Name FROM EmployeeGroup  "
                End If
                dTable = gf_GetDataTable(CN, cmdSTring, 0, 10, MaxRecords, True)
                Session("lstsSQL") = cmdSTring
                Session("ListTble") = dTable

                Return dTable
            Case "AG"
                If UCase(Session("gs_DataProvider")) = "JET" Then
                    cmdSTring = "SELECT AGID + ';. ' + IIF(ISNULL(AGDesc),'',AGDesc) AS IDNAME,AGID as ID,AGDesc as Name FROM ActivityGroup  "
                Else
                    cmdSTring = "SELECT AGID + ';. ' + ISNULL(AGDesc,'') AS IDNAME,AGID as ID,AGDesc as Name FROM ActivityGroup  "
                End If
                dTable = gf_GetDataTable(CN, cmdSTring, 0, 10, MaxRecords, True)
                Session("ListTble") = dTable
                Session("lstsSQL") = cmdSTring

                Return dTable
            Case "PG"
                If UCase(Session("gs_DataProvider")) = "JET" Then
                    cmdSTring = "SELECT PGID + ';. ' + IIF(ISNULL(PGName),'',PGName) AS IDNAME,PGID as ID,PGName as Name FROM ProjectGroup  "
                Else
                    cmdSTring = "SELECT PGID + ';. ' + ISNULL(PGName,'') AS IDNAME,PGID as ID,PGName as Name FROM ProjectGroup  "
                End If
                dTable = gf_GetDataTable(CN, cmdSTring, 0, 10, MaxRecords, True)
                Session("ListTble") = dTable
                Session("lstsSQL") = cmdSTring

                Return dTable
            Case "CG"
                If UCase(Session("gs_DataProvider")) = "JET" Then
                    cmdSTring = "SELECT CGID + ';. ' + IIF(ISNULL(CGName),'',CGName) AS IDNAME,CGID as ID,CGName as Name FROM ClientGroup  "
                Else
                    cmdSTring = "SELECT CGID + ';. ' + ISNULL(CGName,'') AS IDNAME,CGID as ID,CGName as Name FROM ClientGroup  "
                End If
                dTable = gf_GetDataTable(CN, cmdSTring, 0, 10, MaxRecords, True)
                Session("ListTble") = dTable
                Session("lstsSQL") = cmdSTring

                Return dTable
            Case "ExG"
                If UCase(Session("gs_DataProvider")) = "JET" Then
                    cmdSTring = "SELECT XGID + ';. ' + IIF(ISNULL(XGName),'',XGName) AS IDNAME,XGID as ID,XGName as Name FROM ExpenseGroup  "
                Else
                    cmdSTring = "SELECT XGID + ';. ' + ISNULL(XGName,'') AS IDNAME,XGID as ID,XGName as Name FROM ExpenseGroup  "
                End If
                dTable = gf_GetDataTable(CN, cmdSTring, 0, 10, MaxRecords, True)
                Session("ListTble") = dTable
                Session("lstsSQL") = cmdSTring

                Return dTable
            Case "INVNUM"
                ' One row per invoice number, excluding drafts (isDraft NULL or 0). Name shows the
                ' largest ProjectID among that invoice's rows.
                cmdSTring = "SELECT DISTINCT TransactionInvNum as IDNAME, TransactionInvNum as ID, MAX(ProjectID) as Name  FROM TransactionTable WHERE (isDraft IS NULL OR isDraft = 0) GROUP BY TransactionInvNum"
                dTable = gf_GetDataTable(CN, cmdSTring, 0, 10, MaxRecords, True)
                Session("ListTble") = dTable
                Session("lstsSQL") = cmdSTring

                Return dTable
            Case "PARENTPROJECT"
                ' Only a provider of "SQL" gets the coalesce form. Every other provider, JET
                ' included, gets the & form, which joins ID and name with " || ".
                If UCase(Session("gs_DataProvider")) = "SQL" Then
                    cmdSTring = "SELECT ProjectID + ' || ' + coalesce(ProjectName,'')  AS IDNAME, ProjectID AS ID, ProjectName AS Name FROM Project "
                Else
                    cmdSTring = "SELECT ProjectID & "" || ""  & ProjectName  AS IDNAME, ProjectID AS ID, ProjectName AS Name   FROM Project "
                End If
                cmdSTring = cmdSTring + " WHERE (ParentProjectID IS NULL OR ParentProjectID = '' OR ProjectIsPhase=0) "
                ' Users without the all-projects right see only projects whose EmployeeID is their
                ' own, unless their user ID upper-cases to SUPERVISOR.
                If (Session("AllowReadUpdateDeleteAll_Proj") = False) And (UCase(Session.Item("gs_UserID")) <> "SUPERVISOR") Then
                    cmdSTring = cmdSTring & " AND EmployeeID='" & Session("gs_UserID") & "'"
                End If

                cmdSTring = cmdSTring + "  ORDER BY ID;"
                dTable = gf_GetDataTable(CN, cmdSTring, 0, 10, MaxRecords, True)
                Session("ListTble") = dTable
                Session("lstsSQL") = cmdSTring

                Return dTable
            Case Else
                Return Nothing
        End Select
    End Function

    ''' <summary>
    ''' Re-runs the SQL saved on the first load for the new page index, so paging follows the
    ''' query's ORDER BY rather than any in-memory sort from the sort handler.
    ''' </summary>
    Private Sub gridlist_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles gridlist.PageIndexChanged
        gridlist.CurrentPageIndex = e.NewPageIndex
        gridlist.DataSource = Nothing
        gridlist.PageSize = PageSize
        gridlist.DataSource = gf_GetDataTable(CType(Session("cnGlobal"), System.Data.OleDb.OleDbConnection), Session("lstsSQL"), CShort(gridlist.CurrentPageIndex), CShort(PageSize), CInt(Session.Item("MaximumRecords")), True)
        gridlist.DataBind()
    End Sub

    ''' <summary>
    ''' Runs gp_SetCSSGrid on every render, including after paging and sorting postbacks.
    ''' </summary>
    Protected Sub gridlist_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles gridlist.PreRender
        gp_SetCSSGrid(gridlist)
    End Sub
    ''' <summary>
    ''' Sorts the cached table from the first load in memory instead of querying again; each click
    ''' on a column header flips the direction.
    ''' </summary>
    Private Sub gridlist_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles gridlist.SortCommand
        Dim strtProjExpn As String

        Dim dView As New DataView
        dView = CType(Session("ListTble"), Data.DataTable).DefaultView

        ' The direction toggles per session, not per column. For example, after an ascending sort,
        ' clicking the ID header gives "ID DESC", and the next click on any header sorts
        ' ascending. With no stored value, the first sort is ascending.
        If Session.Item("TLIST_LastSortOrder") = "ASC" Then
            strtProjExpn = e.SortExpression.ToString & " DESC"
            Session("TLIST_LastSortOrder") = "DESC"
        Else
            strtProjExpn = e.SortExpression.ToString & " ASC"
            Session("TLIST_LastSortOrder") = "ASC"
        End If
        dView.Sort = strtProjExpn
        gridlist.DataSource = dView
        gridlist.DataBind()
        ' Clears any row selection so a previously selected index does not point to a different
        ' row after reordering.
        gridlist.SelectedIndex = -1
    End Sub
End Class
