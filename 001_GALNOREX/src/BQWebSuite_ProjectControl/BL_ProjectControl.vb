' Maintains the PROJECTCONTROL links between a project and its employees, activities or expenses,
' using SQL text over OLE DB. BL_ProjectControl builds the grid listing queries, which carry an
' IsAssigned flag. It also turns a checkbox grid into deletes and inserts. DL_ProjectControl
' builds the per-link SQL with SqlText escaping and GUID literals that depend on the database
' type, and it runs paged reads into a DataTable. Both classes read state inherited from
' Variables_ProjectControl, such as _ProjectID, _DatabaseType and _SqlQuery. A link write needs
' ProjectID, ControlType and ControlID set on the DL object before InsertPCItem or DeletePCItem is
' called.
Imports System.Data
Imports System.Data.OleDb
Imports System.Text
Imports System.Web.UI.WebControls


Namespace BQWebSuite_ProjectControl


    ''' <summary>
    ''' Data layer for one link row at a time: the inherited ProjectID and the ControlType and
    ''' ControlID properties select the row, and one command object is reused across the insert and
    ''' delete calls of an instance.
    ''' </summary>
    Public Class DL_ProjectControl
        Inherits Variables_ProjectControl

#Region "Global Variables"
        ''' <summary>
        ''' Holds a bare GUID string without braces; InsertPCItem generates it and
        ''' DeletePCItemUsingProjectControlID wraps it in braces.
        ''' </summary>
        Protected _ProjectControlID As String
        ''' <summary>
        ''' Numeric type code written unquoted into the SQL; it stays 0 until ControlType is set to
        ''' one of the three mapped values.
        ''' </summary>
        Protected _ControlType As Integer
        Protected _ControlID As String = String.Empty
        ''' <summary>
        ''' Evaluated once when the object is created, so every insert made by the same instance
        ''' stamps the same UTC time.
        ''' </summary>
        Protected _LastUpdated As DateTime = TimeZone.CurrentTimeZone.ToUniversalTime(Now)

        ''' <summary>
        ''' Created on first use by the insert and delete methods and kept afterwards, so its
        ''' Connection carries over from one call to the next.
        ''' </summary>
        Protected oledbCmd As OleDbCommand
        Protected str_Query As StringBuilder
#End Region

#Region "Properties"

        Public Property ProjectControlID() As String
            Get
                Return _ProjectControlID
            End Get
            Set(ByVal value As String)
                _ProjectControlID = value
            End Set
        End Property

        ''' <summary>
        ''' Maps the public enum to the stored code; a value outside Employee, Activity and Expense
        ''' leaves the previous code unchanged.
        ''' </summary>
        Public WriteOnly Property ControlType() As BQENUMS.DORVEDOR_ProjectControlType
            Set(ByVal value As BQENUMS.DORVEDOR_ProjectControlType)
                If value = BQENUMS.DORVEDOR_ProjectControlType.Employee Then
                    _ControlType = Parameters.ControlType.Employees
                ElseIf value = BQENUMS.DORVEDOR_ProjectControlType.Activity Then
                    _ControlType = Parameters.ControlType.Activities
                ElseIf value = BQENUMS.DORVEDOR_ProjectControlType.Expense Then
                    _ControlType = Parameters.ControlType.Expenses
                End If
            End Set
        End Property

        Public Property ControlID() As String
            Get
                Return _ControlID
            End Get
            Set(ByVal value As String)
                _ControlID = value
            End Set
        End Property

#End Region

#Region "Public Methods"

        ''' <summary>
        ''' Escapes a value for use inside a quoted SQL string literal
        ''' </summary>
        Friend Shared Function SqlText(ByVal value As String) As String
            ' Doubles each single quote so the value stays inside its quoted literal, for example
            ' O'Brien becomes O''Brien; Nothing is returned unchanged, and StringBuilder.Append
            ' then adds nothing for it.
            If value Is Nothing Then Return value
            Return value.Replace("'", "''")
        End Function

        ''' <summary>
        ''' Inserting Items in Project Control
        ''' </summary>
        Public Sub InsertPCItem()
            ' The INSERT text is built first but runs only after the duplicate check below finds
            ' no matching row.
            str_Query = New StringBuilder
            If oledbCmd Is Nothing Then oledbCmd = New OleDbCommand
            str_Query.Append("INSERT INTO PROJECTCONTROL (ProjectControlID,ProjectID,ControlType,ControlID,LastUpdated) Values (")
            ' A new GUID is made on every call and stored before the duplicate check, so
            ' ProjectControlID holds it even when the insert is skipped.
            _ProjectControlID = Guid.NewGuid().ToString()
            ' Access gets the braced GUID as a bare literal, while other databases get it as a
            ' quoted string such as '{…}'.
            If _DatabaseType = BQENUMS.DORVEDOR_DataBaseType.MSAccess Then
                str_Query.Append("{")
                str_Query.Append(_ProjectControlID)
                str_Query.Append("},'")
            Else
                str_Query.Append("'{")
                str_Query.Append(_ProjectControlID)
                str_Query.Append("}','")
            End If
            str_Query.Append(SqlText(_ProjectID))
            str_Query.Append("',")
            str_Query.Append(_ControlType)
            str_Query.Append(",'")
            str_Query.Append(SqlText(_ControlID))
            str_Query.Append("','")
            str_Query.Append(MakeUSDATE(_LastUpdated))
            str_Query.Append("')")
            oledbCmd.CommandType = CommandType.Text
            ' The connection is replaced with GetConnection's result on every insert, and the
            ' delete methods reuse it later through oledbCmd.
            oledbCmd.Connection = GetConnection()
            Dim strQuery As New StringBuilder
            ' If the count query throws, the exception is caught and the insert below is still
            ' attempted.
            Try
                ' Counts rows with the same project, type and control ID, the same triple that
                ' DeletePCItem matches.
                strQuery.Append("SELECT Count(*) FROM ProjectControl WHERE (")
                strQuery.Append("ProjectID='")
                strQuery.Append(SqlText(_ProjectID))
                strQuery.Append("' AND ControlType=")
                strQuery.Append(_ControlType)
                strQuery.Append(" AND ControlID='")
                strQuery.Append(SqlText(_ControlID))
                strQuery.Append("')")
                oledbCmd.CommandText = strQuery.ToString

                Dim rCount As Integer = CInt(oledbCmd.ExecuteScalar)
                ' A nonzero count, for example 1 when the employee is already linked to this
                ' project, leaves without inserting; the Finally block still clears CommandText.
                If rCount <> 0 Then Exit Sub

            Catch ex As Exception
            Finally
                strQuery = Nothing
                oledbCmd.CommandText = Nothing
            End Try

            ' Errors are passed on to the caller, so a row that was not written is reported.
            Try
                ' Runs the INSERT built at the top with the command's CommandType of Text and the
                ' connection set above.
                oledbCmd.CommandText = str_Query.ToString
                oledbCmd.ExecuteNonQuery()
            Catch ex As Exception
                Throw
            Finally
                str_Query = Nothing
                oledbCmd.CommandText = Nothing
            End Try
        End Sub


        ''' <summary>
        ''' Deleting Items from Project Control Based on ProjectControlID
        ''' </summary>
        Public Sub DeletePCItemUsingProjectControlID()
            ' Removes one link by its row GUID, which must be supplied bare because the braces are
            ' added here.
            str_Query = New StringBuilder
            If oledbCmd Is Nothing Then oledbCmd = New OleDbCommand
            str_Query.Append("DELETE FROM PROJECTCONTROL WHERE PROJECTCONTROLID=")
            ' Uses the same literal format as InsertPCItem, so an ID written there matches here on
            ' the same database type.
            If _DatabaseType = BQENUMS.DORVEDOR_DataBaseType.MSAccess Then
                str_Query.Append("{")
                str_Query.Append(SqlText(_ProjectControlID))
                str_Query.Append("}")
            Else
                str_Query.Append("'{")
                str_Query.Append(SqlText(_ProjectControlID))
                str_Query.Append("}'")
            End If
            oledbCmd.CommandText = str_Query.ToString
            oledbCmd.CommandType = CommandType.Text
            Try
                ' Keeps a connection left by an earlier call on this instance, such as
                ' InsertPCItem; only a command without one falls back to the inherited oledbConn.
                If oledbCmd.Connection Is Nothing Then
                    oledbCmd.Connection = oledbConn
                End If
                ' ExecuteScalar still runs the DELETE. Any exception is caught and dropped, so the
                ' caller gets no signal that nothing was removed.
                oledbCmd.ExecuteScalar()
            Catch err As Exception
            Finally
                str_Query = Nothing
            End Try
        End Sub

        ''' <summary>
        ''' Deleting Items From Project Control
        ''' </summary>
        Public Sub DeletePCItem()
            ' Deletes by project, type and control ID, so every row matching that triple goes,
            ' including duplicates.
            str_Query = New StringBuilder
            If oledbCmd Is Nothing Then oledbCmd = New OleDbCommand
            str_Query.Append("DELETE FROM PROJECTCONTROL WHERE ")
            str_Query.Append("(ProjectID='")
            str_Query.Append(SqlText(_ProjectID))
            str_Query.Append("' AND ControlType=")
            str_Query.Append(_ControlType)
            str_Query.Append(" AND ControlID='")
            str_Query.Append(SqlText(_ControlID))
            str_Query.Append("')")
            oledbCmd.CommandText = str_Query.ToString
            oledbCmd.CommandType = CommandType.Text
            Try
                ' Same connection rule as DeletePCItemUsingProjectControlID, preferring one
                ' already set on the shared command.
                If oledbCmd.Connection Is Nothing Then
                    oledbCmd.Connection = oledbConn
                End If
                oledbCmd.ExecuteScalar()
            Catch err As Exception
                ' Unlike the delete by ID, failures are passed to the caller. The save methods
                ' therefore stop at the first failed delete.
                Throw
            Finally
                str_Query = Nothing
            End Try
        End Sub

#End Region

#Region "Getting Data Into Datatable"
        ''' <summary>
        ''' Getting data into Datatable
        ''' </summary>
        Public Function GetDataTable(ByRef pcnGlobal As OleDbConnection, ByVal SQL As String, _
            ByVal pCurrentPage As Short, _
            ByVal pPageSize As Short, _
            Optional ByVal GetAllRows As Boolean = False) As DataTable

            ' Reads one page of SQL results into a table named "WS", or every row when GetAllRows
            ' is True.
            Dim oadCommand As OleDbDataAdapter = New OleDbDataAdapter(SQL, pcnGlobal)
            Dim dstMaster As DataSet = New DataSet
            Dim dtbMaster As DataTable = New DataTable
            ' The page number is zero-based: page 0 of size 20 starts at row 0, and page 3 of size
            ' 25 starts at row 75. The Short product overflows above 32767, and because this line
            ' sits outside the Try, that exception reaches the caller.
            Dim startrow As Short = pCurrentPage * pPageSize

            Try
                ' In this mode the page arguments play no part; the save methods use it to see
                ' every existing link.
                If GetAllRows = True Then
                    oadCommand.Fill(dstMaster, "WS")
                    dtbMaster = dstMaster.Tables.Item("WS")
                    Return dtbMaster
                End If

                ' Skips startrow result rows and keeps at most pPageSize rows. The last page may
                ' be shorter, and a page past the end yields an empty table.
                oadCommand.Fill(dstMaster, startrow, pPageSize, "WS")
                dtbMaster = dstMaster.Tables.Item("WS")

                Return dtbMaster
            Catch ex As Exception
                ' Any failure to fill becomes Nothing rather than an exception, so callers must
                ' check the result before reading its rows.
                Return Nothing
            Finally
                dtbMaster.Dispose()
                dstMaster.Dispose()
                oadCommand.Dispose()
            End Try
        End Function
#End Region

    End Class

    ''' <summary>
    ''' Business layer for the project control screens: it builds the listing SQL for grids and
    ''' saves checkbox choices by diffing them against the stored links.
    ''' </summary>
    Public Class BL_ProjectControl
        Inherits Variables_ProjectControl

#Region "Global Variables"

        ''' <summary>
        ''' Rebuilt at the start of each save method to hold the unchecked IDs that currently have a
        ''' stored link.
        ''' </summary>
        Private strItemToAdd() As String
        Private strItemToRemove() As String
        ''' <summary>
        ''' When False, the employee queries keep only rows with IsSub=0.
        ''' </summary>
        Private m_ShowVendors As Boolean = False
        ''' <summary>
        ''' Used only for reads; each save method writes through a separately configured
        ''' DL_ProjectControl.
        ''' </summary>
        Private _obj_DL_ProjCtrl As DL_ProjectControl

#End Region


#Region "Properties"

        Public WriteOnly Property ShowVendors() As Boolean
            Set(ByVal value As Boolean)
                m_ShowVendors = value
            End Set
        End Property


#End Region

#Region "Constructors"
        ''' <summary>
        ''' The database type must be fixed here, because every query builder branches on it.
        ''' </summary>
        Public Sub New(ByVal DataBaseType As BQENUMS.DORVEDOR_DataBaseType)
            _DatabaseType = DataBaseType
            _obj_DL_ProjCtrl = New DL_ProjectControl
        End Sub

#End Region

#Region "Public Methods"

        ''' <summary>
        ''' Fill Grid with Data as Employee / Activity or Expenses
        ''' </summary>
        ''' <param name="Fg">Assignment property from FillGrid as enum</param>
        Public Function FillGrid(ByVal Fg As BQENUMS.DORVEDOR_FillGridAS) As DataTable
            ' Paging comes from the inherited CurrentPage, PageSize and GetAllRows fields; an Fg
            ' value outside the three cases returns Nothing.
            Dim dtContents As DataTable = Nothing
            If Fg = BQENUMS.DORVEDOR_FillGridAS.Employee Then
                dtContents = _obj_DL_ProjCtrl.GetDataTable(GetConnection(), EmployeeQuery(), _CurrentPage, _PageSize, _GetAllRows)
            ElseIf Fg = BQENUMS.DORVEDOR_FillGridAS.Activity Then
                dtContents = _obj_DL_ProjCtrl.GetDataTable(GetConnection(), ActivityQuery(), _CurrentPage, _PageSize, _GetAllRows)
            ElseIf Fg = BQENUMS.DORVEDOR_FillGridAS.Expense Then
                dtContents = _obj_DL_ProjCtrl.GetDataTable(GetConnection(), ExpenseQuery(), _CurrentPage, _PageSize, _GetAllRows)
            End If
            Return dtContents
        End Function

        ''' <summary>
        ''' Save the project control data into project control table from Assigned and unassigned grids
        ''' </summary>
        Public Function SaveProjectControl(ByRef Grid As DataGrid, ByVal ControlType As BQENUMS.DORVEDOR_ProjectControlType) As Boolean
            ' Both arrays start at the grid's row count and are trimmed after the loop; an empty
            ' grid gives bounds of -1, that is empty arrays.
            Dim strAssignedItems(Grid.Items.Count - 1) As String
            Dim strUnAssignedItmes(Grid.Items.Count - 1) As String
            Dim objItem As DataGridItem
            Dim objCheckBox As CheckBox
            Dim CountA As Integer
            Dim CountUA As Integer
            For Each objItem In Grid.Items
                ' Expects the row's ID as plain text in cell 0 and a CheckBox as control 1 of cell
                ' 2; any other layout fails the cast and throws.
                objCheckBox = CType(objItem.Cells(2).Controls(1), CheckBox)
                If (objCheckBox.Checked) Then
                    strAssignedItems(CountA) = objItem.Cells(0).Text
                    CountA += 1
                ElseIf objCheckBox.Checked = False Then
                    strUnAssignedItmes(CountUA) = objItem.Cells(0).Text
                    CountUA += 1
                End If
            Next
            ' Trims each array to the rows it received. For example, 5 rows with 2 checked give 2
            ' assigned and 3 unassigned IDs, and a count of 0 gives an empty array.
            ReDim Preserve strAssignedItems(CountA - 1)
            ReDim Preserve strUnAssignedItmes(CountUA - 1)
            ' An unmatched ControlType saves nothing, yet the method still returns True.
            If ControlType = BQENUMS.DORVEDOR_ProjectControlType.Employee Then
                SaveEmployeeIntoProjectControl(strAssignedItems, strUnAssignedItmes)
            ElseIf ControlType = BQENUMS.DORVEDOR_ProjectControlType.Activity Then
                SaveActivitiesIntoProjectControl(strAssignedItems, strUnAssignedItmes)
            ElseIf ControlType = BQENUMS.DORVEDOR_ProjectControlType.Expense Then
                SaveExpensesIntoProjectControl(strAssignedItems, strUnAssignedItmes)
            End If
            ' True is returned whenever the method finishes; failed writes surface only as
            ' exceptions from the save methods.
            Return True
        End Function

#End Region

#Region "Private Methods"

        ''' <summary>
        ''' Builds the employee listing SQL into the inherited _SqlQuery and returns it, limited to
        ''' Active employees.
        ''' </summary>
        Private Function EmployeeQuery() As String
            If _DatabaseType = BQENUMS.DORVEDOR_DataBaseType.MSAccess Then
                ' List mode: the RIGHT JOIN keeps every employee, and DISTINCT removes repeats
                ' from multiple links. The subquery gives -1 when a link exists for this project
                ' and NULL otherwise, and it does not filter on ControlType.
                If _ShowOnlyAssigned = False Then
                    _SqlQuery = "SELECT DISTINCT Employee.EmployeeID AS ITEMID, Employee.EmpFName+'  '+Employee.EmpLName AS Item1, (SELECT -1 From ProjectCOntrol WHERE ProjectID='" & DL_ProjectControl.SqlText(_ProjectID) & "' AND Employee.EmployeeID=ProjectControl.ControlID ) AS IsAssigned FROM ProjectControl RIGHT JOIN Employee ON ProjectControl.ControlID = Employee.EmployeeID WHERE (Employee.STATUS='Active' "
                Else
                    ' Assigned mode: since AND binds before OR, the filter reads ProjectID equals
                    ' this project OR (ProjectID IS NULL AND ControlType=1). Access returns IIf
                    ' True/False; the other branch returns -1 and 0, the integer forms of Access
                    ' True and False.
                    _SqlQuery = "SELECT Employee.EmployeeID as ItemID, Employee.EmpFName + '  ' + Employee.EmpLName as Item1, IIf((ProjectControl.ProjectID='" & DL_ProjectControl.SqlText(_ProjectID) & "' AND ProjectControl.ControlType=1 ),True,False) AS IsAssigned FROM ProjectControl RIGHT JOIN Employee ON ProjectControl.ControlID=Employee.EmployeeID WHERE  (ProjectControl.ProjectID='" & DL_ProjectControl.SqlText(_ProjectID) & "' OR ProjectControl.ProjectID IS NULL AND ProjectControl.ControlType=1) AND (Employee.STATUS='Active' "
                End If
            Else
                If _ShowOnlyAssigned = False Then
                    _SqlQuery = "SELECT DISTINCT Employee.EmployeeID AS ITEMID, Employee.EmpFName+'  '+Employee.EmpLName AS Item1, (SELECT -1 From ProjectCOntrol WHERE ProjectID='" & DL_ProjectControl.SqlText(_ProjectID) & "' AND Employee.EmployeeID=ProjectControl.ControlID ) AS IsAssigned FROM ProjectControl RIGHT JOIN Employee ON ProjectControl.ControlID = Employee.EmployeeID WHERE (Employee.STATUS='Active' "
                Else
                    _SqlQuery = "SELECT Employee.EmployeeID as ItemID, Employee.EmpFName + '  ' + Employee.EmpLName as Item1, (CASE WHEN (ProjectControl.ProjectID='" & DL_ProjectControl.SqlText(_ProjectID) & "' AND ProjectControl.ControlType=1 ) THEN - 1 ELSE 0 END) AS IsAssigned FROM ProjectControl RIGHT JOIN Employee ON ProjectControl.ControlID=Employee.EmployeeID WHERE  (ProjectControl.ProjectID='" & DL_ProjectControl.SqlText(_ProjectID) & "' OR ProjectControl.ProjectID IS NULL AND ProjectControl.ControlType=1) AND (Employee.STATUS='Active' "
                End If
            End If
            ' The base strings leave the "(Employee.STATUS='Active'" group open, and each branch
            ' here closes that parenthesis, so the query is only valid after this suffix.
            If m_ShowVendors = False Then
                _SqlQuery &= "And Employee.IsSub=0)"
            Else
                _SqlQuery &= " )"
            End If
            Return _SqlQuery
        End Function

        ''' <summary>
        ''' Builds the activity listing SQL in the same shape as EmployeeQuery, with ControlType 2
        ''' and IsInActive=0 instead of the status and vendor filters.
        ''' </summary>
        Private Function ActivityQuery() As String
            If _DatabaseType = BQENUMS.DORVEDOR_DataBaseType.MSAccess Then
                If _ShowOnlyAssigned = False Then
                    _SqlQuery = "SELECT DISTINCT Activity.ActivityID as ItemID, Activity.ActivityDescription as Item1, (SELECT -1 From ProjectCOntrol WHERE ProjectID='" & DL_ProjectControl.SqlText(_ProjectID) & "' AND Activity.ActivityID=ProjectControl.ControlID ) AS IsAssigned FROM ProjectControl RIGHT JOIN Activity ON ProjectControl.ControlID = Activity.ActivityID WHERE ACTIVITY.IsInActive=0"
                Else
                    ' By precedence, IsInActive=0 applies only to the unlinked branch. A linked
                    ' activity is listed for this project whatever its IsInActive value.
                    _SqlQuery = "SELECT Activity.ActivityID as ItemID, Activity.ActivityDescription as Item1, IIf(ProjectControl.ProjectID='" & DL_ProjectControl.SqlText(_ProjectID) & "',True,False) AS IsAssigned FROM ProjectControl RIGHT JOIN Activity ON ProjectControl.ControlID=Activity.ActivityID WHERE  (ProjectControl.ProjectID='" & DL_ProjectControl.SqlText(_ProjectID) & "' OR ProjectControl.ProjectID IS NULL AND ProjectControl.ControlType=2 AND ACTIVITY.IsInActive=0)"
                End If
            Else
                If _ShowOnlyAssigned = False Then
                    _SqlQuery = "SELECT DISTINCT Activity.ActivityID as ItemID, Activity.ActivityDescription as Item1, (SELECT -1 From ProjectCOntrol WHERE ProjectID='" & DL_ProjectControl.SqlText(_ProjectID) & "' AND Activity.ActivityID=ProjectControl.ControlID ) AS IsAssigned FROM ProjectControl RIGHT JOIN Activity ON ProjectControl.ControlID = Activity.ActivityID WHERE ACTIVITY.IsInActive=0"
                Else
                    _SqlQuery = "SELECT Activity.ActivityID as ItemID, Activity.ActivityDescription as Item1, (CASE WHEN ProjectControl.ProjectID='" & DL_ProjectControl.SqlText(_ProjectID) & "' THEN - 1 ELSE 0 END) AS IsAssigned FROM ProjectControl RIGHT JOIN Activity ON ProjectControl.ControlID=Activity.ActivityID WHERE  (ProjectControl.ProjectID='" & DL_ProjectControl.SqlText(_ProjectID) & "' OR ProjectControl.ProjectID IS NULL AND ProjectControl.ControlType=2 AND ACTIVITY.IsInActive=0)"
                End If
            End If

            Return _SqlQuery
        End Function

        ''' <summary>
        ''' Builds the expense listing SQL in the same shape, with ControlType 3 and
        ''' Expense.IsInActive=0.
        ''' </summary>
        Private Function ExpenseQuery() As String
            If _DatabaseType = BQENUMS.DORVEDOR_DataBaseType.MSAccess Then
                If _ShowOnlyAssigned = False Then
                    _SqlQuery = "SELECT DISTINCT Expense.ExpID as ItemID, Expense.ExpDescription as Item1, (SELECT -1 From ProjectCOntrol WHERE ProjectID='" & DL_ProjectControl.SqlText(_ProjectID) & "' AND Expense.ExpID=ProjectControl.ControlID ) AS IsAssigned FROM ProjectControl RIGHT JOIN Expense ON ProjectControl.ControlID = Expense.ExpID WHERE Expense.IsInActive=0"
                Else
                    ' As for activities, the inactive filter is grouped with the IS NULL branch,
                    ' so it only limits expenses without a link.
                    _SqlQuery = "SELECT Expense.ExpID as ItemID, Expense.ExpDescription as Item1, IIf(ProjectControl.ProjectID='" & DL_ProjectControl.SqlText(_ProjectID) & "',True,False)  AS IsAssigned FROM ProjectControl RIGHT JOIN Expense ON ProjectControl.ControlID=Expense.ExpID WHERE  (ProjectControl.ProjectID='" & DL_ProjectControl.SqlText(_ProjectID) & "' OR ProjectControl.ProjectID IS NULL AND ProjectControl.ControlType=3 AND Expense.IsInActive=0 )"
                End If
            Else
                If _ShowOnlyAssigned = False Then
                    _SqlQuery = "SELECT DISTINCT Expense.ExpID as ItemID, Expense.ExpDescription as Item1, (SELECT -1 From ProjectCOntrol WHERE ProjectID='" & DL_ProjectControl.SqlText(_ProjectID) & "' AND Expense.ExpID=ProjectControl.ControlID ) AS IsAssigned FROM ProjectControl RIGHT JOIN Expense ON ProjectControl.ControlID = Expense.ExpID WHERE Expense.IsInActive=0"
                Else
                    _SqlQuery = "SELECT Expense.ExpID as ItemID, Expense.ExpDescription as Item1, (CASE WHEN ProjectControl.ProjectID='" & DL_ProjectControl.SqlText(_ProjectID) & "' THEN - 1 ELSE 0 END)  AS IsAssigned FROM ProjectControl RIGHT JOIN Expense ON ProjectControl.ControlID=Expense.ExpID WHERE  (ProjectControl.ProjectID='" & DL_ProjectControl.SqlText(_ProjectID) & "' OR ProjectControl.ProjectID IS NULL AND ProjectControl.ControlType=3 AND Expense.IsInActive=0)"
                End If
            End If

            Return _SqlQuery
        End Function

        ''' <summary>
        ''' Diffs the grid against stored employee links. Given stored {A,B}, checked {A,C} and
        ''' unchecked {B,D}, only B is deleted, because D has no link. Then A and C are passed to
        ''' InsertPCItem, which skips A because it already exists.
        ''' </summary>
        Private Sub SaveEmployeeIntoProjectControl(ByVal AssignedEmp() As String, ByVal UnAssignedEmp() As String)
            Dim dtContent As New DataTable
            ' The unchecked count is the upper bound of IDs to remove, since each stored row adds
            ' at most one entry.
            ReDim strItemToRemove(UnAssignedEmp.Length - 1)
            Dim intCount As Integer
            ' All existing links are read, so every unchecked ID that is linked is deleted.
            dtContent = _obj_DL_ProjCtrl.GetDataTable(GetConnection(), "SELECT * FROM ProjectControl WHERE (ControlType=1 AND ProjectID='" & DL_ProjectControl.SqlText(_ProjectID) & "')", CurrentPage, PageSize, True)
            Dim objRow As DataRow
            ' If GetDataTable failed and returned Nothing, reading Rows here throws, and nothing
            ' is deleted or inserted.
            For Each objRow In dtContent.Rows
                Dim j As Integer
                For j = 0 To UnAssignedEmp.Length - 1
                    ' Exit For stops at the first matching unchecked ID, so each stored row
                    ' contributes at most one entry.
                    If UnAssignedEmp(j) = objRow("ControlID") Then
                        strItemToRemove(intCount) = UnAssignedEmp(j)
                        intCount += 1
                        Exit For
                    End If
                Next
            Next
            ' Trims to the IDs found; with no matches the array becomes empty, and the next branch
            ' skips deleting.
            ReDim Preserve strItemToRemove(intCount - 1)
            Dim objProjCtrl As New DL_ProjectControl
            ' The writer object gets the database type, connection string and project before
            ' ControlType maps Employee to its stored code. GetConnection is called here once
            ' before the deletes.
            objProjCtrl.DatabaseType = _DatabaseType
            objProjCtrl.ConnectionString = _ConnectionString
            objProjCtrl.GetConnection()
            objProjCtrl.ProjectID = _ProjectID
            objProjCtrl.ControlType = BQENUMS.DORVEDOR_ProjectControlType.Employee

            ' The single-item branch and the loop delete in the same way, one DeletePCItem call
            ' per ID on the same object.
            If strItemToRemove.Length = 1 And strItemToRemove.Length > 0 Then
                objProjCtrl.ControlID = strItemToRemove(0)
                objProjCtrl.DeletePCItem()
            ElseIf strItemToRemove.Length = 0 Then
            Else
                Dim j As Integer
                For j = 0 To strItemToRemove.Length - 1
                    _SqlQuery &= "'" & strItemToRemove(j) & "',"
                    objProjCtrl.ControlID = strItemToRemove(j)
                    objProjCtrl.DeletePCItem()
                Next
            End If
            ' Each insert is its own statement, with no shared transaction. A failure part way
            ' through leaves the earlier deletes and inserts in place.
            For Count As Integer = 0 To AssignedEmp.Length - 1
                ' Each checked ID is offered for insertion, and InsertPCItem skips IDs already
                ' linked, so saving the same grid twice adds no duplicate rows.
                objProjCtrl.ControlID = AssignedEmp(Count)
                objProjCtrl.InsertPCItem()
            Next
            If Not objProjCtrl Is Nothing Then
                objProjCtrl = Nothing
            End If
        End Sub

        ''' <summary>
        ''' Same diff-and-write sequence as the employee save, applied to activity links with
        ''' ControlType 2.
        ''' </summary>
        Private Sub SaveActivitiesIntoProjectControl(ByVal AssignedActivities() As String, ByVal UnAssignedActivities() As String)
            Dim dtContent As New DataTable
            ReDim strItemToRemove(UnAssignedActivities.Length - 1)
            Dim intCount As Integer
            ' As with employees, all existing links are compared.
            dtContent = _obj_DL_ProjCtrl.GetDataTable(GetConnection(), "SELECT * FROM ProjectControl WHERE (ControlType=2 AND ProjectID='" & DL_ProjectControl.SqlText(_ProjectID) & "')", CurrentPage, PageSize, True)
            Dim objRow As DataRow
            For Each objRow In dtContent.Rows
                Dim j As Integer
                For j = 0 To UnAssignedActivities.Length - 1
                    If UnAssignedActivities(j) = objRow("ControlID") Then
                        strItemToRemove(intCount) = UnAssignedActivities(j)
                        intCount += 1
                        Exit For
                    End If
                Next
            Next
            ReDim Preserve strItemToRemove(intCount - 1)
            Dim objProjCtrl As New DL_ProjectControl
            objProjCtrl.ConnectionString = _ConnectionString
            objProjCtrl.DatabaseType = _DatabaseType
            objProjCtrl.GetConnection()
            objProjCtrl.ProjectID = _ProjectID
            ' Maps to the activity code, which DeletePCItem and InsertPCItem use for their match
            ' and their new rows.
            objProjCtrl.ControlType = BQENUMS.DORVEDOR_ProjectControlType.Activity
            If strItemToRemove.Length = 1 And strItemToRemove.Length > 0 Then
                objProjCtrl.ControlID = strItemToRemove(0)
                objProjCtrl.DeletePCItem()
            ElseIf strItemToRemove.Length = 0 Then
            Else
                Dim j As Integer
                For j = 0 To strItemToRemove.Length - 1
                    _SqlQuery &= "'" & strItemToRemove(j) & "',"
                    objProjCtrl.ControlID = strItemToRemove(j)
                    objProjCtrl.DeletePCItem()
                Next
            End If

            For Count As Integer = 0 To AssignedActivities.Length - 1
                ' A delete failure above rethrows before this loop, so in that case no activity is
                ' inserted.
                objProjCtrl.ControlID = AssignedActivities(Count)
                objProjCtrl.InsertPCItem()
            Next
            If Not objProjCtrl Is Nothing Then
                objProjCtrl = Nothing
            End If
        End Sub

        ''' <summary>
        ''' Same diff-and-write sequence for expense links with ControlType 3.
        ''' </summary>
        Private Sub SaveExpensesIntoProjectControl(ByVal AssignedExp() As String, ByVal UnAssignedExp() As String)
            Dim dtContent As New DataTable
            ReDim strItemToRemove(UnAssignedExp.Length - 1)
            Dim intCount As Integer
            ' Reads every stored expense link for this project to find which unchecked IDs are
            ' actually linked.
            dtContent = _obj_DL_ProjCtrl.GetDataTable(GetConnection(), "SELECT * FROM ProjectControl WHERE (ControlType=3 AND ProjectID='" & DL_ProjectControl.SqlText(_ProjectID) & "')", CurrentPage, PageSize, True)
            Dim objRow As DataRow
            For Each objRow In dtContent.Rows
                Dim j As Integer
                For j = 0 To UnAssignedExp.Length - 1
                    If UnAssignedExp(j) = objRow("ControlID") Then
                        strItemToRemove(intCount) = UnAssignedExp(j)
                        intCount += 1
                        Exit For
                    End If
                Next
            Next
            ReDim Preserve strItemToRemove(intCount - 1)
            Dim objProjCtrl As New DL_ProjectControl
            objProjCtrl.ConnectionString = _ConnectionString
            objProjCtrl.DatabaseType = _DatabaseType
            objProjCtrl.GetConnection()
            objProjCtrl.ProjectID = _ProjectID
            ' Maps to the expense code used by the deletes and inserts below.
            objProjCtrl.ControlType = BQENUMS.DORVEDOR_ProjectControlType.Expense
            ' As in the other save methods, one ID or many are each removed by their own
            ' DeletePCItem call.
            If strItemToRemove.Length = 1 And strItemToRemove.Length > 0 Then
                objProjCtrl.ControlID = strItemToRemove(0)
                objProjCtrl.DeletePCItem()
            ElseIf strItemToRemove.Length = 0 Then

            Else
                Dim j As Integer
                For j = 0 To strItemToRemove.Length - 1
                    objProjCtrl.ControlID = strItemToRemove(j)
                    objProjCtrl.DeletePCItem()
                Next
            End If

            For Count As Integer = 0 To AssignedExp.Length - 1
                ' Already linked expenses are skipped by InsertPCItem's count check; only new ones
                ' get a row with a fresh GUID.
                objProjCtrl.ControlID = AssignedExp(Count)
                objProjCtrl.InsertPCItem()
            Next
            If Not objProjCtrl Is Nothing Then
                objProjCtrl = Nothing
            End If
        End Sub

#End Region

    End Class

End Namespace
