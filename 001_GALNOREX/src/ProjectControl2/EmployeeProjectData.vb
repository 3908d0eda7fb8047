Imports System.Data.OleDb

Namespace GALNOREX_EmployeeProjectData
    ''' <summary>
    ''' The rows of the project-control page ProjectControl2 (table EmployeeProjectData): the
    ''' control hours of an activity, or the control units of an expense, that one employee has on
    ''' one project. Each row holds either an activity or an expense.
    ''' </summary>
    Public Class EmployeeProjectData
        Private _Connection As OleDbConnection
        Private _DataBaseType As BQENUMS.DORVEDOR_DataBaseType
        Private _ConfirmationMessage As String = String.Empty

        Public Property ProjectID As String = String.Empty
        Public Property EmployeeID As String = String.Empty
        Public Property ActivityID As String = String.Empty
        Public Property ExpenseID As String = String.Empty
        Public Property LineID As String = String.Empty
        Public Property ControlHours As Double
        Public Property ControlUnits As Double

        Public Sub New(ByVal Connection As OleDbConnection, ByVal DataBaseType As BQENUMS.DORVEDOR_DataBaseType)
            _Connection = Connection
            _DataBaseType = DataBaseType
        End Sub

        ''' <summary>What the last insert, update or delete did, for the page's message.</summary>
        Public ReadOnly Property ConfirmationMessage() As String
            Get
                Return _ConfirmationMessage
            End Get
        End Property

        ''' <summary>
        ''' The project's rows: LineID, EmployeeID, ProjectID, ItemID (the activity or expense),
        ''' HoursUnits (control hours of an activity, control units of an expense) and IsExpense (-1/0).
        ''' </summary>
        Public Function GetEmployeeProjectData() As DataTable
            Dim sql As String
            If _DataBaseType = BQENUMS.DORVEDOR_DataBaseType.MSAccess Then
                sql = "SELECT LineID, EmployeeID, ProjectID, IIf(ExpID Is Null, ActivityID, ExpID) AS ItemID, IIf(ExpID Is Null, ControlHours, ControlUnits) AS HoursUnits, IIf(ExpID Is Null, 0, -1) AS IsExpense FROM EmployeeProjectData WHERE ProjectID = ? ORDER BY EmployeeID, ActivityID, ExpID"
            Else
                sql = "SELECT LineID, EmployeeID, ProjectID, isnull(ExpID, ActivityID) AS ItemID, (CASE WHEN ExpID IS NULL THEN ControlHours ELSE ControlUnits END) AS HoursUnits, (CASE WHEN ExpID IS NULL THEN 0 ELSE -1 END) AS IsExpense FROM EmployeeProjectData WHERE ProjectID = ? ORDER BY EmployeeID, ActivityID, ExpID"
            End If
            Dim da As New OleDbDataAdapter(sql, _Connection)
            da.SelectCommand.Parameters.AddWithValue("@ProjectID", ProjectID.Trim())
            Dim dt As New DataTable
            da.Fill(dt)
            da.Dispose()
            Return dt
        End Function

        ''' <summary>Adds the row; refused without a project and an employee, without exactly one of activity and expense, or when the employee already has that item on the project.</summary>
        Public Function InsertRecord() As Boolean
            If Not IsValid() Then Return False
            If Count("SELECT Count(*) FROM EmployeeProjectData WHERE ProjectID = ? AND EmployeeID = ? AND " & ItemColumn() & " = ?", ProjectID.Trim(), EmployeeID.Trim(), ItemID()) > 0 Then
                _ConfirmationMessage = "This item already has a control row for this employee on this project."
                Return False
            End If
            Execute("INSERT INTO EmployeeProjectData (ProjectID, EmployeeID, ActivityID, ExpID, ControlHours, ControlUnits, LastUpdated, LineID) VALUES (?, ?, ?, ?, ?, ?, ?, ?)", "{" & Guid.NewGuid().ToString() & "}")
            _ConfirmationMessage = "The control row has been saved."
            Return True
        End Function

        ''' <summary>Writes the fields over the row LineID, with the same checks as the insert.</summary>
        Public Function UpdateRecord() As Boolean
            If Not IsValid() Then Return False
            If Count("SELECT Count(*) FROM EmployeeProjectData WHERE ProjectID = ? AND EmployeeID = ? AND " & ItemColumn() & " = ? AND LineID <> ?", ProjectID.Trim(), EmployeeID.Trim(), ItemID(), LineID) > 0 Then
                _ConfirmationMessage = "This item already has a control row for this employee on this project."
                Return False
            End If
            Execute("UPDATE EmployeeProjectData SET ProjectID = ?, EmployeeID = ?, ActivityID = ?, ExpID = ?, ControlHours = ?, ControlUnits = ?, LastUpdated = ? WHERE LineID = ?", LineID)
            _ConfirmationMessage = "The control row has been updated."
            Return True
        End Function

        Public Function DeleteRecord() As Boolean
            Dim cmd As New OleDbCommand("DELETE FROM EmployeeProjectData WHERE LineID = ?", _Connection)
            cmd.Parameters.AddWithValue("@LineID", LineID)
            Dim deleted As Integer = cmd.ExecuteNonQuery()
            cmd.Dispose()
            _ConfirmationMessage = IIf(deleted > 0, "The control row has been deleted.", "Please select a row to delete.")
            Return deleted > 0
        End Function

        Private Function IsValid() As Boolean
            If ProjectID.Trim() = "" OrElse EmployeeID.Trim() = "" Then
                _ConfirmationMessage = "Please enter the project and the employee."
                Return False
            End If
            If (ActivityID.Trim() = "") = (ExpenseID.Trim() = "") Then
                _ConfirmationMessage = "Please enter either an activity or an expense."
                Return False
            End If
            Return True
        End Function

        Private Function ItemColumn() As String
            Return IIf(ExpenseID.Trim() = "", "ActivityID", "ExpID")
        End Function

        Private Function ItemID() As String
            Return IIf(ExpenseID.Trim() = "", ActivityID.Trim(), ExpenseID.Trim())
        End Function

        Private Function Count(ByVal sql As String, ByVal ParamArray values() As String) As Integer
            Dim cmd As New OleDbCommand(sql, _Connection)
            For Each value As String In values
                cmd.Parameters.AddWithValue("@p", value)
            Next
            Count = CInt(cmd.ExecuteScalar())
            cmd.Dispose()
        End Function

        ''' <summary>Runs an insert or update whose placeholders are the fields in order, then the key.</summary>
        Private Sub Execute(ByVal sql As String, ByVal key As String)
            Dim cmd As New OleDbCommand(sql, _Connection)
            cmd.Parameters.AddWithValue("@ProjectID", ProjectID.Trim())
            cmd.Parameters.AddWithValue("@EmployeeID", EmployeeID.Trim())
            cmd.Parameters.AddWithValue("@ActivityID", IIf(ActivityID.Trim() = "", DBNull.Value, ActivityID.Trim()))
            cmd.Parameters.AddWithValue("@ExpID", IIf(ExpenseID.Trim() = "", DBNull.Value, ExpenseID.Trim()))
            cmd.Parameters.AddWithValue("@ControlHours", ControlHours)
            cmd.Parameters.AddWithValue("@ControlUnits", ControlUnits)
            cmd.Parameters.AddWithValue("@LastUpdated", Now)
            cmd.Parameters.AddWithValue("@Key", key)
            cmd.ExecuteNonQuery()
            cmd.Dispose()
        End Sub
    End Class
End Namespace
