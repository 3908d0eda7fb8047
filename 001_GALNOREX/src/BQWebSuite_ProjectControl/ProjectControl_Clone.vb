' Copies the ProjectControl entries of one project to every project in a project group. Clone is
' the entry point: it reads the group's ProjectIDs into m_ProjectGroupItems, then handles the
' Employees, Activities and Expenses control types in turn. For each type it loads the source
' project's ControlIDs into an array and calls the inherited InsertPCItem once per target project
' and ControlID. All queries share one inherited command and connection, so each step resets
' CommandText and parameters before the next. The source is whatever ProjectID the inherited state
' holds when Clone is called, and ProjectGroupID must be set beforehand.
Imports System.Data.OleDb
Imports System.Web.UI

Namespace BQWebSuite_ProjectControl
    Public Class ProjectControl_Clone
        Inherits DL_ProjectControl


        ''' <summary>
        ''' Holds the SQL text of the current step, and the helper methods set it to Nothing after
        ''' use.
        ''' </summary>
        Private m_Query As String = String.Empty
        Private m_ProjectGroupID As String = String.Empty
        ''' <summary>
        ''' Source ProjectID saved by Clone so it can be restored after the insert loops overwrite
        ''' the inherited _ProjectID.
        ''' </summary>
        Private m_ProjID As String = String.Empty
        ''' <summary>
        ''' These three arrays hold the source project's ControlIDs for each control type, sized
        ''' from a count query before the reader fills them.
        ''' </summary>
        Private m_PcEmployees() As String
        Private m_PcActivities() As String
        Private m_PcExpences() As String
        ''' <summary>
        ''' ProjectIDs of the group members; only the entries up to the count returned by
        ''' GetProjectsFromProjectGroup are filled.
        ''' </summary>
        Private m_ProjectGroupItems() As String


        ''' <summary>
        ''' Load or set the control's ProjectGroupID.
        ''' </summary>
        ''' <remarks>
        ''' The projects of this group receive the ProjectControl items of the source project.
        ''' </remarks>
        Public Property ProjectGroupID() As String
            Get
                Return Me.m_ProjectGroupID
            End Get
            Set(ByVal Value As String)
                Me.m_ProjectGroupID = Value
            End Set
        End Property

#Region "CONSTRUCTOR"

        ''' <summary>
        ''' The connection string is assigned to the inherited connection before GetConnection is
        ''' called, and the command is then bound to whatever connection GetConnection returns.
        ''' </summary>
        Public Sub New(ByVal ConnectionString As String)
            Me.oledbCmd = New OleDbCommand()
            Me.oledbCmd.CommandType = CommandType.Text
            Me.oledbConn.ConnectionString = ConnectionString
            Me.oledbConn = Me.GetConnection()
            Me.oledbCmd.Connection = Me.oledbConn
        End Sub

        ''' <summary>
        ''' Same setup as the other constructor, plus recording the database type on the inherited
        ''' DatabaseType.
        ''' </summary>
        Public Sub New(ByVal ConnectionString As String, ByVal DatabaseType As BQENUMS.DORVEDOR_DataBaseType)
            Me.oledbCmd = New OleDbCommand()
            Me.oledbCmd.CommandType = CommandType.Text
            Me.oledbConn.ConnectionString = ConnectionString
            Me.oledbConn = Me.GetConnection()
            Me.oledbCmd.Connection = Me.oledbConn
            Me.DatabaseType = DatabaseType
        End Sub
#End Region

        Private Sub SetQueryParameters(ByVal ParamArray values() As String)
            Me.oledbCmd.Parameters.Clear()
            For i As Integer = 0 To values.Length - 1
                Me.oledbCmd.Parameters.AddWithValue("@p" & i, If(values(i), String.Empty))
            Next
        End Sub

        Private Function GetProjectsFromProjectGroup() As Integer
            '
            ' Gets the array of ProjectID items from the ProjectGroupDetail table using the
            ' ProjectGroupID provided. 
            '

            Me.m_Query = "SELECT DISTINCT Count(ProjectID) FROM ProjectGroupDetail WHERE PGID=?"
            Me.oledbCmd.CommandText = Me.m_Query
            Me.SetQueryParameters(Me.m_ProjectGroupID)
            ' A group with no rows gives a count of 0, so the method returns before allocating the
            ' array.
            Dim arrLen As Integer = CInt(Me.oledbCmd.ExecuteScalar())
            Me.oledbCmd.Parameters.Clear()


            If arrLen <= 0 Then
                Return 0
            Else
                ' Allocate the array
                Me.m_ProjectGroupItems = New String(arrLen - 1) {}

                ' get the values from the ProjectGroupDetail Table
                Dim arrCount As Integer = 0
                ' The same command is reused with new text, so the parameter is set again. The
                ' DISTINCT list can be shorter than the count above when a project appears twice:
                ' rows A, A, B give a count of 3, but only A and B are read, leaving the third
                ' slot as Nothing.
                Me.m_Query = "SELECT DISTINCT ProjectID FROM ProjectGroupDetail WHERE PGID=?"
                Me.oledbCmd.CommandText = Me.m_Query
                Me.SetQueryParameters(Me.m_ProjectGroupID)

                Dim drTemp As OleDbDataReader = Me.oledbCmd.ExecuteReader()
                Me.oledbCmd.Parameters.Clear()

                Try
                    While drTemp.Read()
                        Me.m_ProjectGroupItems(arrCount) = CStr(drTemp.Item("ProjectID"))
                        arrCount += 1
                    End While

                    ' Returns the number of rows read, not the counted length.
                    Return arrCount
                Catch ex As Exception
                    ' Throw without an argument rethrows the original exception with its stack,
                    ' and Finally still closes the reader.
                    Throw
                    '
                    ' DO NOT RETURN anything from the catch block
                    ' end of try block
                Finally
                    ' clean up
                    Me.m_Query = Nothing
                    arrCount = 0
                    If drTemp IsNot Nothing Then drTemp.Close()
                    Me.oledbCmd.CommandText = Nothing
                End Try
            End If
        End Function

        Private Function ProjectHasProjectControlItems() As Integer
            ' The control type is written into the SQL text from the inherited field, while
            ' ProjectID goes through the single ? parameter, so both must be set before calling.
            Me.m_Query = "Select Count(*) FROM ProjectControl WHERE (ProjectID=? AND ControlType=" & MyBase._ControlType & ")"
            Me.oledbCmd.CommandText = Me.m_Query
            Me.SetQueryParameters(MyBase._ProjectID)

            Dim Count As Integer = CInt(Me.oledbCmd.ExecuteScalar())
            Me.oledbCmd.Parameters.Clear()
            ' Zero and negative counts both map to 0, so callers can test with > 0.
            If Count <= 0 Then
                Return 0
            Else
                Return Count
            End If
        End Function

        ''' <summary>
        ''' Sets the inherited control type to Employees as a side effect, then counts and reads the
        ''' source project's ControlIDs of that type into m_PcEmployees; it returns False without
        ''' touching the array when there are none.
        ''' </summary>
        Private Function GetProjectControlEmployees() As Boolean
            '
            ' Stores the array of Employees from the ProjectControl table using the
            ' ProjectID and Control Type "Employee" provided. 
            '
            MyBase._ControlType = Parameters.ControlType.Employees
            Dim ArrayLen As Integer = Me.ProjectHasProjectControlItems()
            If ArrayLen <= 0 Then
                Return False
            Else
                ' A count of 4 gives indexes 0 to 3, which the reader fills in row order.
                Me.m_PcEmployees = New String(ArrayLen - 1) {}

                ' get the values from the ProjectControl Table
                Dim ArrCount As Integer = 0
                Me.m_Query = "SELECT ControlID FROM ProjectControl WHERE (ProjectID=? AND ControlType=" & MyBase._ControlType & ")"
                Me.oledbCmd.CommandText = Me.m_Query
                Me.SetQueryParameters(MyBase._ProjectID)

                Dim drTemp As OleDbDataReader = Me.oledbCmd.ExecuteReader()
                Me.oledbCmd.Parameters.Clear()

                Try
                    While drTemp.Read()
                        Me.m_PcEmployees(ArrCount) = CStr(drTemp.Item("ControlID"))
                        ArrCount += 1
                    End While

                    ' Returning from inside Try still runs Finally, so the reader is closed before
                    ' the caller sees True.
                    Return True
                Catch ex As Exception
                    Throw
                    '
                    ' DO NOT RETURN anything from the catch block
                    ' end of try block
                Finally
                    ' clean up
                    If drTemp IsNot Nothing Then drTemp.Close()
                    Me.m_Query = Nothing
                    ArrayLen = 0
                    ArrCount = 0

                End Try
            End If
        End Function

        ''' <summary>
        ''' Same pattern as GetProjectControlEmployees for the Activities type, filling
        ''' m_PcActivities and leaving _ControlType set to Activities.
        ''' </summary>
        Private Function GetProjectControlActivities() As Boolean
            '
            ' Stores the array of Activities from the ProjectControl table using the
            ' ProjectID and   Control Type "Activities" provided. 
            '
            MyBase._ControlType = Parameters.ControlType.Activities
            Dim ArrayLen As Integer = Me.ProjectHasProjectControlItems()
            If ArrayLen <= 0 Then
                Return False
            Else
                Me.m_PcActivities = New String(ArrayLen - 1) {}

                ' get the values from the ProjectControl Table
                Dim ArrCount As Integer = 0
                Me.m_Query = "SELECT ControlID FROM ProjectControl WHERE (ProjectID=? AND ControlType=" & MyBase._ControlType & ")"
                Me.oledbCmd.CommandText = Me.m_Query
                Me.SetQueryParameters(MyBase._ProjectID)

                Dim drTemp As OleDbDataReader = Me.oledbCmd.ExecuteReader()
                Me.oledbCmd.Parameters.Clear()

                Try
                    While drTemp.Read()
                        Me.m_PcActivities(ArrCount) = CStr(drTemp.Item("ControlID"))
                        ArrCount += 1
                    End While

                    Return True
                Catch ex As Exception
                    Throw
                    '
                    ' DO NOT RETURN anything from the catch block
                    ' end of try block
                Finally
                    ' clean up
                    If drTemp IsNot Nothing Then drTemp.Close()
                    Me.m_Query = Nothing
                    ArrCount = 0

                End Try
            End If
        End Function

        ''' <summary>
        ''' Same pattern for the Expenses type, filling m_PcExpences and leaving _ControlType set to
        ''' Expenses.
        ''' </summary>
        Private Function GetProjectControlExpenses() As Boolean
            '
            ' Stores the array of Expenses from the ProjectControl table using the
            ' ProjectID and Control Type "Expenses" provided. 
            '
            MyBase._ControlType = Parameters.ControlType.Expenses
            Dim ArrayLen As Integer = Me.ProjectHasProjectControlItems()
            If ArrayLen <= 0 Then
                Return False
            Else
                Me.m_PcExpences = New String(ArrayLen - 1) {}

                ' get the values from the ProjectControl Table
                Dim ArrCount As Integer = 0
                Me.m_Query = "SELECT ControlID FROM ProjectControl WHERE (ProjectID=? AND ControlType=" & MyBase._ControlType & ")"
                Me.oledbCmd.CommandText = Me.m_Query
                Me.SetQueryParameters(MyBase._ProjectID)

                Dim drTemp As OleDbDataReader = Me.oledbCmd.ExecuteReader()
                Me.oledbCmd.Parameters.Clear()

                Try
                    While drTemp.Read()
                        Me.m_PcExpences(ArrCount) = CStr(drTemp.Item("ControlID"))
                        ArrCount += 1
                    End While

                    Return True
                Catch ex As Exception
                    Throw
                    '
                    ' DO NOT RETURN anything from the catch block
                    ' end of try block
                Finally
                    ' clean up
                    If drTemp IsNot Nothing Then drTemp.Close()
                    Me.m_Query = Nothing
                    ArrayLen = 0
                    ArrCount = 0
                    Me.oledbCmd.CommandText = Nothing
                End Try
            End If
        End Function

        ''' <summary>
        ''' Inserts the source project's control items into each project of the group, one control
        ''' type at a time; nothing is inserted for a type the source project has no entries for.
        ''' </summary>
        Public Sub Clone()
            '
            ' By considering the First Item of the Project Group List of ProjectIDs as the
            ' source record 
            '
            ' *********************************************************************
            Me.m_ProjID = MyBase._ProjectID ' store the  ProjectID

            ' The return value is the number of ProjectIDs actually read, and it bounds the outer
            ' loops below.
            Dim arrLength As Integer = Me.GetProjectsFromProjectGroup()

            ' An empty group ends the clone with nothing inserted.
            If arrLength <= 0 Then
                Return
            Else
                Dim ArrayItemCount As Integer
                Dim recordsCount As Integer
                Dim itemIndex As Integer


                ' EMPLOYEES 
                ' ---------
                MyBase._ControlType = Parameters.ControlType.Employees
                ' The same count is checked again inside GetProjectControlEmployees; here it only
                ' decides whether to enter the section.
                Dim isEmployeeIDExisting As Integer = Me.ProjectHasProjectControlItems()

                If isEmployeeIDExisting > 0 Then
                    If Me.GetProjectControlEmployees() Then
                        ArrayItemCount = Me.m_PcEmployees.Length

                        ' Every target project receives every ControlID: with 2 projects in the
                        ' group and 3 employee IDs, InsertPCItem runs 6 times, first for project 1
                        ' with IDs 1 to 3, then for project 2.
                        For recordsCount = 0 To arrLength - 1
                            For itemIndex = 0 To ArrayItemCount - 1
                                '
                                ' exec the insert method
                                MyBase._ProjectID = Me.m_ProjectGroupItems(recordsCount)
                                MyBase._ControlID = Me.m_PcEmployees(itemIndex)
                                ' InsertPCItem takes no arguments, so the inherited _ProjectID,
                                ' _ControlID and _ControlType must already hold the row to add.
                                MyBase.InsertPCItem()
                            Next
                        Next
                    End If
                End If
                ' end of Employees


                ' ACTIVITIES
                ' ---------
                MyBase._ProjectID = Me.m_ProjID ' store the  ProjectID
                ' The employee loop left _ProjectID at the last target project, so it is restored
                ' to the source on the line above; without that, the count and read below would
                ' query a target project instead.
                MyBase._ControlType = Parameters.ControlType.Activities
                isEmployeeIDExisting = Me.ProjectHasProjectControlItems()

                If isEmployeeIDExisting > 0 Then
                    If Me.GetProjectControlActivities() Then
                        ArrayItemCount = Me.m_PcActivities.Length

                        For recordsCount = 0 To arrLength - 1
                            For itemIndex = 0 To ArrayItemCount - 1
                                '
                                ' exec the insert method
                                MyBase._ProjectID = Me.m_ProjectGroupItems(recordsCount)
                                MyBase._ControlID = Me.m_PcActivities(itemIndex)
                                MyBase.InsertPCItem()
                            Next
                        Next
                    End If
                End If
                ' end of Activities

                ' EXPENSES
                ' ---------
                MyBase._ProjectID = Me.m_ProjID ' store the  ProjectID
                ' Restored the same way as before the Activities section, for the same reason.
                MyBase._ControlType = Parameters.ControlType.Expenses
                isEmployeeIDExisting = Me.ProjectHasProjectControlItems()

                If isEmployeeIDExisting > 0 Then
                    If Me.GetProjectControlExpenses() Then
                        ArrayItemCount = Me.m_PcExpences.Length

                        ' Same nested loop as for employees, using the expense IDs.
                        For recordsCount = 0 To arrLength - 1
                            For itemIndex = 0 To ArrayItemCount - 1
                                '
                                ' exec the insert method
                                MyBase._ProjectID = Me.m_ProjectGroupItems(recordsCount)
                                MyBase._ControlID = Me.m_PcExpences(itemIndex)
                                MyBase.InsertPCItem()
                            Next
                        Next
                    End If
                End If
                ' end of Expenses
            End If
        End Sub
    End Class
End Namespace
