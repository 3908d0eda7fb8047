Imports System
Imports System.Runtime.InteropServices

Namespace AJAXEngine
Public Class GetDataTables
    ''' <summary>
    ''' The _Connection variable holds the OleDbConnection object
    ''' </summary>
    ''' <remarks>This property must be set to return proper data</remarks>
    Private _Connection As OleDb.OleDbConnection = Nothing
    Private _CurrentProjectID As String = String.Empty
    Private _CurrentUserLoggedIn As String = String.Empty
    ''' <summary>
    ''' The SQL strings below write this separator as the literal ';. ' (with a trailing space) when
    ''' joining fields into the ID column. Changing this value alone would not change what the
    ''' queries return, though it would change what callers split on.
    ''' </summary>
    Private _DelimiterCharacter As String = ";."
    ''' <summary>
    ''' Read only when GetAllEmployeeData is False. When True, the employee list is widened from the
    ''' logged-in user alone to also include employees whose EmpManager is that user.
    ''' </summary>
    Private _EmployeeManagerSecurity As Boolean = False
    Private _FieldNames As String = String.Empty
    Private _FilterList As String = String.Empty
    ''' <summary>
    ''' When True, and no ProjectControl restriction was applied, a per-user saved ID list from
    ''' gf_GetSettings (EMP_FILTERS, PROJ_FILTERS, EXPENSE_FILTERS or ACTIVITY_FILTERS) is appended
    ''' as an IN(...) condition.
    ''' </summary>
    Private _FiltersONOFF As Boolean = False
    ''' <summary>
    ''' False limits employee and vendor lists to the logged-in user, or to that user and their
    ''' reports. True skips that limit and narrows instead by project control, project budget and
    ''' saved filters.
    ''' </summary>
    Private _GetAllEmployeeData As Boolean = False
    ''' <summary>
    ''' Passed to gf_GetDataTable by every data method as the row cap for the query.
    ''' </summary>
    Private _MaximumRecords As Integer = 1000
    ''' <summary>
    ''' Enables ProjectControl lookups for the current project. The methods below use ControlType 1
    ''' for employees and projects, 2 for activities and 3 for expenses.
    ''' </summary>
    Private _ProjectControl As Boolean = False
    ''' <summary>
    ''' Overwritten by each GetDataTable call. Only GenerateQueryForProject and GetProjects read it.
    ''' </summary>
    Private _Status As GALNOREX.BQENUMS.DORVEDOR_Status = BQENUMS.DORVEDOR_Status.Active
    ''' <summary>
    ''' Selects Access syntax (iif, isnull(x), &amp; joins) or SQL Server syntax (isnull(x,y), CASE,
    ''' cast). In GetActivities, every value other than MSAccess takes the SQL Server branch.
    ''' </summary>
    Private _DataBaseType As BQENUMS.DORVEDOR_DataBaseType = BQENUMS.DORVEDOR_DataBaseType.MSAccess

    ''' <summary>
    ''' Holds the query text assembled by the most recent data call. Each builder sets a base SELECT
    ''' and then appends WHERE conditions in order, so the order of the appends below matters.
    ''' </summary>
    Private _ssql As String = String.Empty
    Private _BudgetID As String = String.Empty
    Private _CurrentEmployeeID As String = String.Empty
    ''' <summary>
    ''' Appended verbatim right after the base WHERE condition of the employee and vendor queries.
    ''' It must therefore begin with its own connector, such as " AND ...".
    ''' </summary>
    Private _EmpFilter As String = String.Empty
    ''' <summary>
    ''' Holds the calling page enum as text. The CallingPage property and GetDataTable convert it to
    ''' and from the enum.
    ''' </summary>
    Public _CallingPage As String = String.Empty
    ''' <summary>
    ''' Compared to the exact text "True" in GenerateQueryForProject. Any other value restricts
    ''' projects to rows whose EmployeeID is the logged-in user.
    ''' </summary>
    Public _View_all_proj As String = "True"


    ''' <summary>
    ''' Leaves the database type at its MSAccess default, so SQL Server callers must also set
    ''' DataBaseType.
    ''' </summary>
    Sub New(ByVal Connection As OleDb.OleDbConnection)
        _Connection = Connection
    End Sub


    Sub New(ByVal Connection As OleDb.OleDbConnection, ByVal DataBaseType As BQENUMS.DORVEDOR_DataBaseType)
        _Connection = Connection
        _DataBaseType = DataBaseType
    End Sub


    WriteOnly Property DataBaseType() As BQENUMS.DORVEDOR_DataBaseType
        Set(ByVal value As BQENUMS.DORVEDOR_DataBaseType)
            _DataBaseType = value
        End Set
    End Property

    Property ProjectControl() As Boolean
        Get
            Return _ProjectControl
        End Get
        Set(ByVal Value As Boolean)
            _ProjectControl = Value
        End Set
    End Property
    WriteOnly Property CurrentEmployeeID() As String
        Set(ByVal Value As String)
            _CurrentEmployeeID = Value
        End Set
    End Property
    Property Allow_View_all_proj() As String
        
        Get
            Return _View_all_proj
        End Get

        Set(ByVal Value As String)
            _View_all_proj = Value
        End Set
    End Property


    ''' <summary>
    ''' Inserted as-is between SELECT and AS ID in GenerateQueryForProject, so it must be a single
    ''' column expression. It is not used when GetProjects takes the ProjectControl path, which has
    ''' its own column list.
    ''' </summary>
    WriteOnly Property ProjectFieldNames() As String
        Set(ByVal Value As String)
            _FieldNames = Value
        End Set
    End Property

    ''' <summary>
    ''' Exposed so callers can split the ID column returned by the data methods back into its parts.
    ''' </summary>
    ReadOnly Property DelimiterCharacter() As String
        Get
            Return _DelimiterCharacter
        End Get
    End Property

    Property FiltersONOFF() As Boolean
        Get
            Return _FiltersONOFF
        End Get
        Set(ByVal Value As Boolean)
            _FiltersONOFF = Value
        End Set
    End Property

    WriteOnly Property CurrentUserLoggedIn() As String
        Set(ByVal Value As String)
            _CurrentUserLoggedIn = Value
        End Set
    End Property


    WriteOnly Property CurrentProjectID() As String
        Set(ByVal Value As String)
            _CurrentProjectID = Value
        End Set
    End Property


    Property GetAllEmployeeData() As Boolean
        Get
            Return _GetAllEmployeeData
        End Get
        Set(ByVal Value As Boolean)
            _GetAllEmployeeData = Value
        End Set
    End Property

    WriteOnly Property Connection() As OleDb.OleDbConnection
        Set(ByVal Value As OleDb.OleDbConnection)
            _Connection = Value
        End Set
    End Property

    Property EmployeeManagerSecurity() As Boolean
        Get
            Return _EmployeeManagerSecurity
        End Get
        Set(ByVal Value As Boolean)
            _EmployeeManagerSecurity = Value
        End Set
    End Property
    ''' <summary>
    ''' No lower bound is checked; the value goes straight to gf_GetDataTable.
    ''' </summary>
    Property MaximumRecords() As Integer
        Get
            Return _MaximumRecords
        End Get
        Set(ByVal Value As Integer)
            _MaximumRecords = Value
        End Set
    End Property

    WriteOnly Property EmpFilter() As String
        Set(ByVal Value As String)
            _EmpFilter = Value
        End Set
    End Property
    ''' <summary>
    ''' Stores the enum as text in _CallingPage and converts it back on read, so the field must
    ''' always hold text that converts to this enum.
    ''' </summary>
    Property CallingPage() As BQENUMS.DORVEDOR_CallingPage
        Get

            Return CType(_CallingPage, BQENUMS.DORVEDOR_CallingPage)
        End Get
        Set(ByVal value As BQENUMS.DORVEDOR_CallingPage)
            _CallingPage = CType(value, String)
        End Set
    End Property

    ''' <summary>
    ''' Doubles each single quote so that a value can sit inside a '...' SQL literal, for example
    ''' O'Brien becomes O''Brien. No other characters are changed.
    ''' </summary>
    Private Shared Function SqlText(ByVal value As String) As String
        Return Replace(value, "'", "''")
    End Function

    ''' <summary>
    ''' Lists active Employee rows. "E" excludes rows with IsSub = -1, "V" keeps only those rows,
    ''' and "EV" keeps both and appends VEN or EMP. pCallingPage decides whether budget filtering
    ''' reads BudgetActivity or BudgetExpense.
    ''' </summary>
    Private Function GetEmpVenData(ByVal str_TableName As String, Optional ByVal pCallingPage As BQENUMS.DORVEDOR_CallingPage = BQENUMS.DORVEDOR_CallingPage.TimeCardPage) As DataTable
        Dim lsCount As String = String.Empty
        Dim pStrBudgetID As String = String.Empty
        Dim pUseEmpFromBudget As Boolean
        ' Reads the project's BudgetID and, only if one exists, its Use_EmpfromBudgetOnly flag.
        ' These two values matter only in the GetAllEmployeeData branch further down.
        If _CurrentProjectID <> String.Empty Then
            pStrBudgetID = gf_ExecuteQueryScalar("SELECT BudgetID FROM Project WHERE ProjectID ='" & SqlText(_CurrentProjectID) & "';", _Connection)
            If pStrBudgetID.Length <> 0 Then
                pUseEmpFromBudget = gf_ExecuteQueryScalar("SELECT Use_EmpfromBudgetOnly FROM Project WHERE ProjectID ='" & SqlText(_CurrentProjectID) & "';", _Connection)
            End If
        End If
        ' Example: EmployeeID E01 with EmpFName Ann and a null EmpLName yields "E01;. Ann ",
        ' because the null name becomes an empty string.
        If str_TableName = "E" Then
            If _DataBaseType = GALNOREX.BQENUMS.DORVEDOR_DataBaseType.MSAccess Then
                _ssql = "SELECT EmployeeID + ';. ' + iif(isnull(EmpFName),'',EmpFName) + ' ' + iif(isnull(EmpLName),'',EmpLName) as ID FROM Employee WHERE ((Status = 'Active' AND IsSub <> -1)) "
            ElseIf _DataBaseType = BQENUMS.DORVEDOR_DataBaseType.SQL Then
                _ssql = "SELECT EmployeeID + ';. ' + isnull(EmpFName,'') + ' ' + isnull(EmpLName,'') as ID FROM Employee WHERE ((Status = 'Active' AND IsSub <> -1)) "

            End If

        ElseIf str_TableName = "V" Then
            If _DataBaseType = GALNOREX.BQENUMS.DORVEDOR_DataBaseType.MSAccess Then
                _ssql = "SELECT EmployeeID + ';. ' + iif(isnull(EmpFName),'',EmpFName) + ' ' + iif(isnull(EmpLName),'',EmpLName) as ID FROM Employee WHERE ((Status = 'Active' AND IsSub = -1)) "
            ElseIf _DataBaseType = BQENUMS.DORVEDOR_DataBaseType.SQL Then
                _ssql = "SELECT EmployeeID + ';. ' + isnull(EmpFName,'') + ' ' + isnull(EmpLName,'') as ID FROM Employee WHERE ((Status = 'Active' AND IsSub = -1)) "

            End If

        ElseIf str_TableName = "EV" Then
            If _DataBaseType = GALNOREX.BQENUMS.DORVEDOR_DataBaseType.MSAccess Then
                ' Example: a row with IsSub = -1, EmployeeID V5, EmpFName Acme and EmpLName Co
                ' yields "V5;. Acme Co;. VEN".
                _ssql = "SELECT EmployeeID + ';. ' +iif(isnull(EmpFName),'',EmpFName) + ' ' + iif(isnull(EmpLName),'',EmpLName) + ';. ' + IIf(Employee.IsSub=-1,'VEN','EMP') as ID FROM Employee WHERE ((Status = 'Active'))"
            ElseIf _DataBaseType = BQENUMS.DORVEDOR_DataBaseType.SQL Then
                _ssql = "SELECT EmployeeID + ';. ' + isnull(EmpFName,'') + ' ' + isnull(EmpLName,'') + ';. ' + (CASE WHEN Employee.IsSub='-1' then 'VEN' ELSE 'EMP' END) as ID FROM Employee WHERE ((Status = 'Active'))"

            End If

        End If
        If _EmpFilter <> "" Then
            _ssql = _ssql & _EmpFilter
        End If
        ' The regular path ignores the project entirely and limits rows to the logged-in user,
        ' optionally together with that user's reports.
        If _GetAllEmployeeData = False Then 'Regular filtering
            ' Adds the logged-in user's own EmployeeID or any active employee managed by that
            ' user. Each subquery repeats the IsSub test of the matching table letter.
            If _EmployeeManagerSecurity = True Then
                If str_TableName = "E" Then
                    _ssql = _ssql & " AND Employee.EmployeeID='" & SqlText(_CurrentUserLoggedIn) & "' OR (((Employee.EmployeeID) IN (SELECT EmployeeID FROM Employee WHERE Employee.EmpManager='" & SqlText(_CurrentUserLoggedIn) & "' AND (Status = 'Active' AND IsSub <> -1)))) "
                ElseIf str_TableName = "V" Then
                    _ssql = _ssql & " AND Employee.EmployeeID='" & SqlText(_CurrentUserLoggedIn) & "' OR (((Employee.EmployeeID) IN (SELECT EmployeeID FROM Employee WHERE Employee.EmpManager='" & SqlText(_CurrentUserLoggedIn) & "' AND (Status = 'Active' AND IsSub = -1)))) "
                ElseIf str_TableName = "EV" Then
                    _ssql = _ssql & " AND Employee.EmployeeID='" & SqlText(_CurrentUserLoggedIn) & "' OR (((Employee.EmployeeID) IN (SELECT EmployeeID FROM Employee WHERE Employee.EmpManager='" & SqlText(_CurrentUserLoggedIn) & "' AND (Status = 'Active')))) "
                End If

            Else
                ' Only the logged-in user's own row.
                _ssql = _ssql & " AND Employee.EmployeeID='" & SqlText(_CurrentUserLoggedIn) & "' "
            End If
        Else
            ' Counts ControlType 1 rows for the current project. With no project, or with
            ' ProjectControl off, the count is taken as "0" and the control list is skipped.
            If _CurrentProjectID <> String.Empty And _ProjectControl Then
                lsCount = gf_ExecuteQueryScalar("SELECT Count(*) FROM ProjectControl WHERE ControlType= 1 AND ProjectID ='" & SqlText(_CurrentProjectID) & "'", _Connection)
            Else
                lsCount = CType(0, String)
            End If
            ' A project control list takes precedence over the budget. The budget filter applies
            ' only when there are no control rows, the project has a BudgetID, and
            ' Use_EmpfromBudgetOnly is set.
            If lsCount <> "0" Then
                _ssql = _ssql & " AND EmployeeID IN("
                _ssql = _ssql & " SELECT ControlID FROM ProjectControl WHERE ControlType= 1 AND ProjectID='" & SqlText(_CurrentProjectID) & "'"
                _ssql = _ssql & ") "
            ElseIf pStrBudgetID.Length <> 0 And pUseEmpFromBudget Then
                Dim strFilter As String
                ' TimeCardPage reads BudgetActivity, and every other calling page reads
                ' BudgetExpense. Both forms include employees listed directly and members of
                ' employee groups joined through EGID.
                If pCallingPage = GALNOREX.BQENUMS.DORVEDOR_CallingPage.TimeCardPage Then
                    strFilter = " AND ((EmployeeID IN(SELECT DISTINCT EmployeeID FROM BudgetActivity WHERE BudgetID = '" & SqlText(pStrBudgetID) & "')) " & _
                    "OR (EmployeeID IN(SELECT EmployeeGroupDetail.EmployeeID FROM BudgetActivity INNER JOIN EmployeeGroupDetail ON BudgetActivity.EGID = EmployeeGroupDetail.EGID WHERE BudgetActivity.BudgetID = '" & SqlText(pStrBudgetID) & "'))) "
                Else
                    strFilter = " AND ((EmployeeID IN(SELECT DISTINCT EmployeeID FROM BudgetExpense WHERE BudgetID = '" & SqlText(pStrBudgetID) & "')) " & _
                    "OR (EmployeeID IN(SELECT EmployeeGroupDetail.EmployeeID FROM BudgetExpense INNER JOIN EmployeeGroupDetail ON BudgetExpense.EGID = EmployeeGroupDetail.EGID WHERE BudgetExpense.BudgetID = '" & SqlText(pStrBudgetID) & "'))) "
                End If
                _ssql = _ssql & strFilter
            End If

            ' Unlike expenses and activities, this check is not an ElseIf, so saved filters are
            ' appended even after a budget filter, and both then apply.
            If lsCount = "0" And _FiltersONOFF = True Then 'Checks array filters to see if no filters.. if there are filters it restricts all other filtering
                ' The settings text is inserted as-is inside IN(...), so it must already be a
                ' comma-separated list of ID literals.
                _FilterList = gf_GetSettings(_Connection, "EMP_FILTERS", "", True, _CurrentUserLoggedIn)
                If _FilterList.Length <> 0 Then
                    _ssql = _ssql & " AND (EmployeeID IN(" & _FilterList & ")) "

                End If
            End If
        End If

        ' The final query is run against _Connection and capped at _MaximumRecords rows.
        Dim dt As DataTable = gf_GetDataTable(_Connection, _ssql, 0, 10, _MaximumRecords, True)
        Return dt
    End Function

    ''' <summary>
    ''' Builds the default project query from _FieldNames and _Status. The not-view-all branch adds
    ''' a condition on the project's EmployeeID.
    ''' </summary>
    Private Function GenerateQueryForProject() As String
        Dim query As String = String.Empty
        If Allow_View_all_proj = "True" Then
            query = "SELECT " & _FieldNames & " AS ID FROM PROJECT WHERE "
            If _Status = BQENUMS.DORVEDOR_Status.Active Then
                query = query & " (ProjectStatus = 'Active')  AND (PreventTEEL <> -1)"
            ElseIf _Status = BQENUMS.DORVEDOR_Status.InActive Then
                query = query & "  (ProjectStatus = 'InActive') AND (PreventTEEL <> -1)"
            ElseIf _Status = BQENUMS.DORVEDOR_Status.All Then
                query = query & " (PreventTEEL <> -1)"
            End If
            Return query.ToString()

        Else
            query = "SELECT " & _FieldNames & " AS ID FROM PROJECT WHERE "
            If _Status = BQENUMS.DORVEDOR_Status.Active Then
                query = query & " (ProjectStatus = 'Active')  AND (PreventTEEL <> -1)"
            ElseIf _Status = BQENUMS.DORVEDOR_Status.All Then
                query = query & " (PreventTEEL <> -1)"
            ElseIf _Status = BQENUMS.DORVEDOR_Status.InActive Then
                query = query & "  (ProjectStatus = 'InActive') AND (PreventTEEL <> -1)"
            End If
            ' Keeps only projects whose EmployeeID equals the logged-in user, after quote
            ' doubling.
            query = query & " AND ( EmployeeID ='" & SqlText(_CurrentUserLoggedIn) & "')"
            Return query.ToString()

        End If

       
    End Function

    ''' <summary>
    ''' Starts from GenerateQueryForProject. When ProjectControl is on and a CurrentEmployeeID is
    ''' set, that query is discarded and replaced by a UNION with fixed columns.
    ''' </summary>
    Private Function GetProjects() As DataTable

        _ssql = GenerateQueryForProject()
        If _ProjectControl = True AndAlso _CurrentEmployeeID <> "" Then
            ' The first half returns projects that list this employee as a ControlType 1 control.
            ' The second half returns projects that have no ControlType 1 rows at all. Example: P1
            ' controls employees A and B, and P2 has no controls. Employee C gets only P2, while A
            ' gets P1 and P2.
            _ssql = "SELECT Project.ProjectID + ';. ' + Project.ProjectName as ID, Project.ProjectID, Project.ProjectName  FROM Project "
            _ssql = _ssql & " LEFT JOIN ProjectControl ON Project.ProjectID = ProjectControl.ProjectID "
            If _Status = BQENUMS.DORVEDOR_Status.Active Then

                _ssql = _ssql & "WHERE (ProjectStatus = 'Active') AND (PreventTEEL <> -1) "
            ElseIf _Status = BQENUMS.DORVEDOR_Status.All Then
                _ssql = _ssql & "WHERE (PreventTEEL <> -1) "
            ElseIf _Status = BQENUMS.DORVEDOR_Status.InActive Then
                _ssql = _ssql & "WHERE (ProjectStatus = 'InActive') AND (PreventTEEL <> -1) "
            End If
            _ssql = _ssql & " AND (((ProjectControl.ProjectID) Is Not Null) AND ((ProjectControl.ControlType)=1) AND ((ProjectControl.ControlID)='" & SqlText(_CurrentEmployeeID) & "')) "
            _ssql = _ssql & " UNION SELECT Project.ProjectID + ';. ' + Project.ProjectName as ID , Project.ProjectID, Project.ProjectName"
            ' The derived table lists every project that has any ControlType 1 row. The LEFT JOIN
            ' followed by IS NULL keeps only projects absent from that list, and UNION removes
            ' duplicate rows.
            _ssql = _ssql & " FROM Project LEFT JOIN (SELECT ProjectControl.ProjectID FROM ProjectControl WHERE ControlType=1) dProjectControl ON Project.ProjectID = dProjectControl.ProjectID "
            If _Status = BQENUMS.DORVEDOR_Status.Active Then
                _ssql = _ssql & " WHERE (ProjectStatus = 'Active') AND (PreventTEEL <> -1) "
            ElseIf _Status = BQENUMS.DORVEDOR_Status.All Then
                _ssql = _ssql & " WHERE (PreventTEEL <> -1) "
            ElseIf _Status = BQENUMS.DORVEDOR_Status.InActive Then
                _ssql = _ssql & " WHERE (ProjectStatus = 'InActive') AND (PreventTEEL <> -1) "
            End If
            _ssql = _ssql & "  AND  (((dProjectControl.ProjectID) Is  Null)) "
        End If
        ' Saved project filters apply only when ProjectControl is off. A trailing comma is trimmed
        ' first, for example 'P1','P2', becomes 'P1','P2'.
        If _ProjectControl = False And _FiltersONOFF = True Then 'Checks array filters to see if no filters.. if there are filters it restricts all other filtering
            _FilterList = gf_GetSettings(_Connection, "PROJ_FILTERS", "", True, _CurrentUserLoggedIn)
            If _FilterList.EndsWith(",") Then
                _FilterList = _FilterList.Substring(0, _FilterList.Length - 1)
            End If
            If _FilterList.Length <> 0 Then
                _ssql = _ssql & "AND (Project.ProjectID IN(" & _FilterList & ")) "

            End If
        End If

        Dim dt As DataTable = gf_GetDataTable(_Connection, _ssql, 0, 10, _MaximumRecords, True)
        Return dt
    End Function

    ''' <summary>
    ''' Each ID reads ExpID;. description;. B/NB;. cost;. markup;. R/NR. Example: X1, Taxi,
    ''' billable, cost 12.5, markup 10, not reimbursable gives "X1;. Taxi;. B;. 12.5;. 10;. NR".
    ''' ExpID is also returned as its own column.
    ''' </summary>
    Private Function GetExpenses() As DataTable
        Dim lsCount As String = String.Empty
        Dim pStrBudgetID As String = String.Empty
        Dim pUseExpFromBudget As Boolean

        If _CurrentProjectID <> String.Empty Then
            pStrBudgetID = gf_ExecuteQueryScalar("SELECT BudgetID FROM Project WHERE ProjectID ='" & SqlText(_CurrentProjectID) & "';", _Connection)
            If (pStrBudgetID.Length > 0) Then
                pUseExpFromBudget = gf_ExecuteQueryScalar("SELECT Use_ECfromBudgetOnly FROM Project WHERE ProjectID ='" & SqlText(_CurrentProjectID) & "';", _Connection)
            End If
        End If
        If _DataBaseType = GALNOREX.BQENUMS.DORVEDOR_DataBaseType.MSAccess Then
            ' In Access, & turns the numeric ExpCost and ExpMarkUp into text, while + joins the
            ' text fields.
            _ssql = "SELECT [Expense].[ExpID], [Expense].[ExpID]+';. '+[Expense].[ExpDescription] +';. ' & (IIf([Expense].[ExpBillable]=-1,'B','NB')) & ';. ' & [ExpCost] & ';. ' &  [ExpMarkUp] & ';. ' + (IIf([Expense].[Reimbursable]=-1,'R','NR')) AS ID FROM Expense WHERE ([Expense].[IsInActive] = 0 Or [Expense].[IsInActive] Is Null) "


        ElseIf _DataBaseType = GALNOREX.BQENUMS.DORVEDOR_DataBaseType.SQL Then
            _ssql = "SELECT Expense.ExpID,Expense.ExpID + ';. ' + Expense.ExpDescription + ';. ' + (CASE WHEN Expense.ExpBillable= '-1' THEN 'B' ELSE 'NB' END)  + ';. ' + cast(ExpCost as varchar) + ';. ' + cast(ExpMarkUp as varchar)  + ';. ' + (CASE WHEN Expense.Reimbursable= '-1' THEN 'R' ELSE 'NR' END) as ID FROM Expense WHERE (Expense.IsInActive = 0 OR Expense.IsInActive IS NULL) "

        End If

        ' The count starts at "0" so that the numeric checks below still pass when the
        ' ProjectControl lookup is skipped.
        lsCount = CType(0, String)
        ' ControlType 3 rows in ProjectControl list the expenses allowed for the project. If any
        ' exist, only those ExpIDs are kept.
        If _ProjectControl = True AndAlso _CurrentProjectID <> String.Empty Then
            lsCount = gf_ExecuteQueryScalar("SELECT Count(*) FROM ProjectControl WHERE ControlType= 3 AND ProjectID ='" & SqlText(_CurrentProjectID) & "';", _Connection)
            If lsCount <> "0" Then
                _ssql = _ssql & "AND ExpID IN("
                _ssql = _ssql & "SELECT ControlID FROM ProjectControl WHERE ControlType= 3 AND ProjectID='" & SqlText(_CurrentProjectID) & "'"
                _ssql = _ssql & ") "
            End If
        End If
        ' The budget filter and saved filters are exclusive, and the budget wins. Example: count
        ' 0, BudgetID B1 and Use_ECfromBudgetOnly set append only the BudgetExpense filter, and
        ' EXPENSE_FILTERS is never read.
        If CType(lsCount, Double) = 0 And pStrBudgetID.Length <> 0 And pUseExpFromBudget = True Then
            Dim strFilter As String = _
            "AND ((ExpID IN (SELECT DISTINCT ExpID FROM BudgetExpense WHERE BudgetID = '" & SqlText(pStrBudgetID) & "')) " _
            & "OR (ExpID IN(SELECT ExpenseGroupDetail.ExpID FROM BudgetExpense INNER JOIN ExpenseGroupDetail ON BudgetExpense.XGID = ExpenseGroupDetail.XGID WHERE BudgetExpense.BudgetID = '" & SqlText(pStrBudgetID) & "')))"
            _ssql = _ssql & strFilter
        ElseIf CType(lsCount, Double) = 0 And _FiltersONOFF = True Then 'Checks array filters to see if no filters.. if there are filters it restricts all other filtering
            _FilterList = gf_GetSettings(_Connection, "EXPENSE_FILTERS", "", True, _CurrentUserLoggedIn)
            If _FilterList.Length <> 0 Then
                _ssql = _ssql & "AND (ExpID IN(" & _FilterList & ")) "
            End If
        End If

        Dim dt As DataTable = gf_GetDataTable(_Connection, _ssql, 0, 10, _MaximumRecords, True)
        Return dt
    End Function

    ''' <summary>
    ''' Each ID reads ActivityID;. description;. B/NB;. AC_MinHours. ActivityID is also returned as
    ''' its own column.
    ''' </summary>
    Private Function GetActivities() As DataTable
        Dim pUseActFromBudget As Boolean = False
        Dim pStrBudgetID As String = String.Empty
        ' Reads the project's BudgetID and, if one is present, the Use_ACfromBudgetOnly flag that
        ' gates the budget filter below.
        If _CurrentProjectID <> String.Empty Then
            pStrBudgetID = gf_ExecuteQueryScalar("SELECT BudgetID FROM Project WHERE ProjectID ='" & SqlText(_CurrentProjectID) & "';", _Connection)
            If pStrBudgetID.Length > 0 Then
                pUseActFromBudget = gf_ExecuteQueryScalar("SELECT Use_ACfromBudgetOnly FROM Project WHERE ProjectID ='" & SqlText(_CurrentProjectID) & "';", _Connection)
            End If
        End If
        Dim lsCount As String = String.Empty
        If _DataBaseType = GALNOREX.BQENUMS.DORVEDOR_DataBaseType.MSAccess Then
            _ssql = "SELECT ActivityID,ActivityID & ';. ' & ActivityDescription & ';. ' & (IIf(Activity.ActivityBillable=-1,'B','NB')) & ';. ' &  AC_MinHours AS ID FROM Activity WHERE (IsInActive = 0 OR IsInActive IS NULL) "
        Else
            _ssql = "SELECT ActivityID,ActivityID + ';. ' + ActivityDescription + ';. ' + (CASE WHEN Activity.ActivityBillable = '-1' THEN 'B' ELSE 'NB' END) + ';. ' +  cast(AC_MinHours as varchar) AS ID FROM Activity WHERE (IsInActive = 0 OR IsInActive IS NULL) "
        End If


        lsCount = CType(0, String)
        ' ControlType 2 rows in ProjectControl list the activities allowed for the project. When
        ' present, they override both the budget filter and saved filters.
        If _CurrentProjectID <> "" And _ProjectControl = True Then
            lsCount = gf_ExecuteQueryScalar("SELECT Count(*) FROM ProjectControl WHERE ControlType= 2 AND ProjectID ='" & SqlText(_CurrentProjectID) & "';", _Connection)
            If lsCount <> "0" Then
                _ssql = _ssql & "AND ActivityID IN("
                _ssql = _ssql & "SELECT ControlID FROM ProjectControl WHERE ControlType= 2 AND ProjectID='" & SqlText(_CurrentProjectID) & "'"
                _ssql = _ssql & ") "
            End If
        End If

        ' With no control rows and the budget flag set, keeps activities listed directly on the
        ' budget or reached through activity groups joined by AGID.
        If lsCount = "0" And pStrBudgetID IsNot String.Empty And pUseActFromBudget = True Then
            'Checks both individual and groups
            Dim strFilter As String = _
            " AND ((ActivityID IN(SELECT DISTINCT ActivityID FROM BudgetActivity WHERE BudgetID = '" & SqlText(pStrBudgetID) & "')) " _
             & "OR (ActivityID IN(SELECT ActivityGroupDetail.ActivityID FROM BudgetActivity INNER JOIN ActivityGroupDetail ON BudgetActivity.AGID = ActivityGroupDetail.AGID WHERE BudgetActivity.BudgetID = '" & SqlText(pStrBudgetID) & "')))"
            _ssql = _ssql & strFilter

        ElseIf lsCount = "0" And _FiltersONOFF = True Then 'Checks array filters to see if no filters.. if there are filters it restricts all other filtering

            ' Reached only when no control list and no budget filter applied. The saved
            ' ACTIVITY_FILTERS list is inserted as-is.
            _FilterList = gf_GetSettings(_Connection, "ACTIVITY_FILTERS", "", True, _CurrentUserLoggedIn)
            If _FilterList.Length <> 0 Then
                _ssql = _ssql & "AND (ActivityID IN(" & _FilterList & ")) "

            End If
        End If


        Dim dt As DataTable = gf_GetDataTable(_Connection, _ssql, 0, 10, _MaximumRecords, True)
        Return dt

    End Function


    ''' <summary>
    ''' This method returns Datatable of Projects, Vendors, Activities, Employees and Expenses depending on the TableName.
    ''' </summary>
    ''' <param name="TableName">Name of the Table</param>
    ''' <param name="Status">DORVEDOR_Status</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetDataTable(ByVal TableName As BQENUMS.DORVEDOR_TableName, _
                                 ByVal Status As BQENUMS.DORVEDOR_Status, _
                                 Optional ByVal pCallingPage As BQENUMS.DORVEDOR_CallingPage = BQENUMS.DORVEDOR_CallingPage.TimeCardPage) As DataTable
        Dim dt As DataTable
        ' Status and calling page are stored in fields before dispatch because the private
        ' builders read them from there rather than as parameters.
        _Status = Status
        _CallingPage = CType(pCallingPage, String)
        If TableName = BQENUMS.DORVEDOR_TableName.Activities Then
            dt = GetActivities()
            Return dt

        ElseIf TableName = BQENUMS.DORVEDOR_TableName.Employees Then
            ' Employees, EmpVen and Vendors share one builder that differs only by the table
            ' letter.
            dt = GetEmpVenData("E", CType(_CallingPage, BQENUMS.DORVEDOR_CallingPage))
            Return dt
        ElseIf TableName = BQENUMS.DORVEDOR_TableName.EmpVen Then
            dt = GetEmpVenData("EV", CType(_CallingPage, BQENUMS.DORVEDOR_CallingPage))
            Return dt
        ElseIf TableName = BQENUMS.DORVEDOR_TableName.Expenses Then
            dt = GetExpenses()
            Return dt
        ElseIf TableName = BQENUMS.DORVEDOR_TableName.Projects Then
            dt = GetProjects()
            Return dt
        ElseIf TableName = BQENUMS.DORVEDOR_TableName.Vendors Then
            dt = GetEmpVenData("V", CType(_CallingPage, BQENUMS.DORVEDOR_CallingPage))
            Return dt
        Else
            ' An unrecognised table value returns Nothing instead of raising an error, so callers
            ' must check the result.
            Return Nothing
        End If

    End Function

End Class
End Namespace
