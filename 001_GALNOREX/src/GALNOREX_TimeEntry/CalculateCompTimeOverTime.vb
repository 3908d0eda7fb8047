' Splits the hours of one time entry into a regular part and an overtime or comp time part. It
' does this by comparing them with what the employee has already logged in the TimeEntry table for
' the entry day, the week containing it and the comp time period. A caller with an open connection
' sets EmployeeDataTable (its first row supplies the daily, weekly and comp time limits), aHours
' and TimeEntryDate, optionally FirstDayOfWeek and ActivityCode, and then calls
' CalculateOverTimeCompTime. That method runs the sum queries through the protected
' GetLoggedHours, which moves the period window held in _StartDate and _EndDate. It leaves the
' regular part in aHours, the extra part in ExtraHours and the outcome in IsOTEntry and
' IsCompTimeEntry.
Imports System.Data.OleDb
Imports System.Globalization

Namespace GALNOREX_TimeEntry
Public Class CalculateCompTimeOverTime
    Private _connection As OleDbConnection = Nothing
    Private _PerDayHours As Double = 0
    Private _PerWeekHours As Double = 0
    Private _CompTimeHours As Double = 0
    ''' <summary>
    ''' Decides which period CalculateStartDateEndDate builds; GetLoggedHours switches it to Weekly
    ''' for the week total and then restores it.
    ''' </summary>
    Private _CompTimeFrequency As GALNOREX.BQENUMS.DORVEDOR_CompTimeFrequency = BQENUMS.DORVEDOR_CompTimeFrequency.Weekly
    Private _DBtype As GALNOREX.BQENUMS.DORVEDOR_DataBaseType = BQENUMS.DORVEDOR_DataBaseType.MSAccess
    ''' <summary>
    ''' Only row 0 is read, both for the limits and for EmployeeID in every sum query, so this must
    ''' be set with at least one row before CalculateOverTimeCompTime runs.
    ''' </summary>
    Private _EmpDataTable As DataTable = Nothing
    Private _aHours As Double = 0 'time entered not considering OT
    Private _ExtraHours As Double = 0 'extrahours calculated for comp time or OT
    ''' <summary>
    ''' Loaded from AutoOTCheck; when False, CalculateOverTimeCompTime skips the daily and weekly
    ''' overtime checks and tests comp time only.
    ''' </summary>
    Private _IsOTChecked As Boolean = False
    Private _IsOTEntry As Boolean = False
    Private _CompTime As Boolean = False
    Private _TEDate As Date = Now()
    ''' <summary>
    ''' _StartDate and _EndDate hold the inclusive date window of the current period; they are
    ''' rebuilt from _TEDate on each CalculateStartDateEndDate call and hold the comp time period
    ''' after GetLoggedHours.
    ''' </summary>
    Private _StartDate As Date
    Private _EndDate As Date
    Private _FirstDayOfWeek As Integer = 1 'strat day of wwek - sunday
    Private _AlreadyLoggedHoursDay As Double = 0 'already logged hours in DB for the specified day
    Private _AlreadyLoggedHoursPerWeek As Double = 0 'already logged hours in DB for the specified week
    ''' <summary>
    ''' Hours already logged between _StartDate and _EndDate of the comp time period.
    ''' </summary>
    Private _AlreadyLoggedHoursCTFrequency As Double = 0
    ''' <summary>
    ''' Slots 0 to 3 hold the vacation, sick, holiday and comp activity codes that
    ''' CalculateOverTimeCompTime compares against _ActivityCode.
    ''' </summary>
    Private _CustomizableActivityCodes(4) As String
    Private _ActivityCode As String = String.Empty

    'constructor
    Public Sub New(ByVal Connection As OleDbConnection, _
                    ByVal DataBaseType As GALNOREX.BQENUMS.DORVEDOR_DataBaseType)
        _connection = Connection
        _DBtype = DataBaseType
        ' Runs queries at construction, so the connection should be open by then; if it is not,
        ' each lookup swallows its error and the default codes stay.
        GetCustomizableActivityCodes()
    End Sub
    Public WriteOnly Property EmployeeDataTable() As System.Data.DataTable
        Set(ByVal value As System.Data.DataTable)
            _EmpDataTable = value
            'get activity properties for UseOT 
            _PerDayHours = IIf(_EmpDataTable.Rows(0).Item("StandardDayHours").ToString = "", 0, _EmpDataTable.Rows(0).Item("StandardDayHours"))
            _PerWeekHours = IIf(_EmpDataTable.Rows(0).Item("StandardHours").ToString = "", 0, _EmpDataTable.Rows(0).Item("StandardHours"))
            _CompTimeHours = IIf(_EmpDataTable.Rows(0).Item("CompTimeHours").ToString = "", 0, _EmpDataTable.Rows(0).Item("CompTimeHours"))
            ' A null AutoOTCheck becomes 0, that is False.
            _IsOTChecked = IIf(_EmpDataTable.Rows(0).Item("AutoOTCheck") Is DBNull.Value, 0, _EmpDataTable.Rows(0).Item("AutoOTCheck"))
            ' A null frequency falls back to Weekly.
            _CompTimeFrequency = IIf(IsDBNull(_EmpDataTable.Rows(0).Item("CompTimeFreq")), BQENUMS.DORVEDOR_CompTimeFrequency.Weekly, _EmpDataTable.Rows(0).Item("CompTimeFreq"))
        End Set
    End Property
    Public WriteOnly Property ActivityCode() As String
        Set(ByVal value As String)
            'code added to check if value is passed, if passed then this value is used to verify if AutoOT is to be calculated for the activity
            _ActivityCode = value
        End Set
    End Property
    Public ReadOnly Property EmpPerDayHours() As Double
        Get
            Return _PerDayHours
        End Get
    End Property
    Public ReadOnly Property EmpPerWeekHours() As Double
        Get
            Return _PerWeekHours
        End Get
    End Property
    Public ReadOnly Property IsOTEntry() As Boolean
        Get
            Return _IsOTEntry
        End Get
    End Property

    Public ReadOnly Property IsCompTimeEntry() As Boolean
        Get
            Return _CompTime
        End Get
    End Property
    Public ReadOnly Property CompTimeHours() As Double
        Get
            Return _CompTimeHours
        End Get
    End Property
    Public ReadOnly Property CompTimeFrequency() As BQENUMS.DORVEDOR_CompTimeFrequency
        Get
            Return _CompTimeFrequency
        End Get
    End Property
    Public Property aHours() As Double
        Set(ByVal value As Double)
            ' Setting the hours clears the previous split; CalculateOverTimeCompTime overwrites
            ' _aHours with the regular part, so set it again before recalculating the same entry.
            _aHours = value
            _ExtraHours = 0
        End Set
        Get
            Return _aHours
        End Get
    End Property
    Public ReadOnly Property ExtraHours() As Double
        Get
            Return _ExtraHours
        End Get
    End Property
    Public Property TimeEntryDate() As Date
        Get
            Return _TEDate
        End Get
        Set(ByVal value As Date)
            _TEDate = value
            _StartDate = _TEDate
            CalculateStartDateEndDate()
        End Set
    End Property
    Public WriteOnly Property FirstDayOfWeek() As Integer
        Set(ByVal value As Integer)
            ' Uses Weekday numbering with Sunday as 1, so 2 means Monday and 7 means Saturday.
            _FirstDayOfWeek = value
            CalculateStartDateEndDate()
        End Set
    End Property
    ''' <summary>
    ''' Fills _StartDate and _EndDate with the inclusive period containing _TEDate for the current
    ''' _CompTimeFrequency; starting again from _TEDate each time keeps repeated calls from shifting
    ''' the window further.
    ''' </summary>
    Private Sub CalculateStartDateEndDate()

        'settign _StartDate & _EndDate
        Dim weekstartday As Short
        _StartDate = CStr(_TEDate)

        Select Case _CompTimeFrequency
            Case BQENUMS.DORVEDOR_CompTimeFrequency.BiWeekly
                ' Same alignment as the Weekly case, but the window runs 14 days from the start of
                ' the week containing the entry date, so that date always lies in its first week.
                If Weekday(_StartDate, Microsoft.VisualBasic.FirstDayOfWeek.Sunday) <> _FirstDayOfWeek Then
                    'Day is not equal to StartDay of week - get new _StartDate
                    weekstartday = (-1 * (Weekday(_StartDate, Microsoft.VisualBasic.FirstDayOfWeek.Sunday) - _FirstDayOfWeek))
                    _StartDate = DateAdd(DateInterval.Day, weekstartday, _StartDate)
                    If weekstartday > 0 Then
                        _StartDate = DateAdd(DateInterval.Day, -7, _StartDate)
                    End If
                End If
                'End Date
                _EndDate = DateAdd("d", 13, _StartDate)
            Case BQENUMS.DORVEDOR_CompTimeFrequency.Daily
                _EndDate = _StartDate

            Case BQENUMS.DORVEDOR_CompTimeFrequency.Monthly
                Dim days As Short
                'Start Date
                days = Val(CStr(DatePart(DateInterval.Day, _StartDate))) - 1
                _StartDate = DateAdd(DateInterval.Day, -1 * days, _StartDate)
                'End Date
                _EndDate = DateAdd(DateInterval.Month, 1, _StartDate)
                _EndDate = DateAdd(DateInterval.Day, -1, _EndDate)

            Case BQENUMS.DORVEDOR_CompTimeFrequency.SemiMonthly
                ' Days 1 to 15 fall in the first half and day 16 onward in the second, which ends
                ' at DaysInMonth (20 April gives 16 to 30 April). The text is built day first or
                ' month first to match the current culture's short date pattern because it is
                ' converted back to a Date implicitly.
                If DateTimeFormatInfo.CurrentInfo.ShortDatePattern.StartsWith("d") Then
                    If _StartDate.Day < 16 Then
                        'Start Date
                        _StartDate = "#1/" & _StartDate.Month & "/" & _StartDate.Year & "#"
                        'End Date
                        _EndDate = "#15/" & _StartDate.Month & "/" & _StartDate.Year & "#"
                    Else
                        'Start Date
                        _StartDate = "#16/" & _StartDate.Month & "/" & _StartDate.Year & "#"
                        'End Date
                        _EndDate = "#" & DateTime.DaysInMonth(_StartDate.Year, _StartDate.Month) & "/" & _StartDate.Month & "/" & _StartDate.Year & "#"
                    End If
                Else
                    If _StartDate.Day < 16 Then
                        'Start Date
                        _StartDate = "#" & _StartDate.Month & "/1/" & _StartDate.Year & "#"
                        'End Date
                        _EndDate = "#" & _StartDate.Month & "/15/" & _StartDate.Year & "#"
                    Else
                        'Start Date
                        _StartDate = "#" & _StartDate.Month & "/16/" & _StartDate.Year & "#"
                        'End Date
                        _EndDate = "#" & _StartDate.Month & "/" & DateTime.DaysInMonth(_StartDate.Year, _StartDate.Month) & "/" & _StartDate.Year & "#"
                    End If
                End If

            Case BQENUMS.DORVEDOR_CompTimeFrequency.Weekly
                If Weekday(_StartDate, Microsoft.VisualBasic.FirstDayOfWeek.Sunday) <> _FirstDayOfWeek Then
                    'Day is not equal to StartDay of week - get new _StartDate
                    weekstartday = (-1 * (Weekday(_StartDate, Microsoft.VisualBasic.FirstDayOfWeek.Sunday) - _FirstDayOfWeek))
                    _StartDate = DateAdd(DateInterval.Day, weekstartday, _StartDate)
                    If weekstartday > 0 Then
                        _StartDate = DateAdd(DateInterval.Day, -7, _StartDate)
                    End If
                End If
                'End Date
                _EndDate = DateAdd("d", 6, _StartDate)

            ' Calendar year of the entry, 1 January to 31 December.
            Case BQENUMS.DORVEDOR_CompTimeFrequency.Yearly
                'Start Date
                _StartDate = New Date(_StartDate.Year, 1, 1)
                'End Date
                _EndDate = New Date(_StartDate.Year, 12, 31)
        End Select
    End Sub
    ''' <summary>
    ''' Total hours ever logged for one employee, project and activity, with no date filter; apart
    ''' from the connection it uses no instance state. OleDb binds the ? placeholders by position,
    ''' so parameters must be added in the query's order. SUM returns NULL when nothing matches,
    ''' which becomes 0.
    ''' </summary>
    Public Function GetLoggedHours(ByVal EmployeeID As String, ByVal ProjectID As String, _
                                    ByVal ActivityID As String) As Double
        Dim obj As Object = Nothing
        Dim StrSQL As String = String.Empty
        StrSQL = "SELECT SUM(TimeEntry.aHours) FROM TimeEntry WHERE EmployeeID = ? AND ProjectID = ? AND ActivityID = ?;"
        Dim oCmd As New OleDbCommand(StrSQL, _connection)
        oCmd.Parameters.AddWithValue("?", EmployeeID & "")
        oCmd.Parameters.AddWithValue("?", ProjectID & "")
        oCmd.Parameters.AddWithValue("?", ActivityID & "")
        obj = oCmd.ExecuteScalar
        If obj IsNot DBNull.Value Then
            GetLoggedHours = CType(obj, Double)
        Else
            GetLoggedHours = 0
        End If

    End Function
    ''' <summary>
    ''' Loads the three totals CalculateOverTimeCompTime compares against: the entry day, the week
    ''' containing it, and the comp time period. Dates go into the SQL as literals, quoted for SQL
    ''' Server and wrapped in # for Access, while EmployeeID is a bound parameter.
    ''' </summary>
    Protected Sub GetLoggedHours()
        Dim obj As Object = Nothing
        Dim StrSQL As String = String.Empty
        Dim CTFrequency As BQENUMS.DORVEDOR_CompTimeFrequency
        'logged hours for the specified day
        _StartDate = _TEDate
        If _DBtype = BQENUMS.DORVEDOR_DataBaseType.SQL Then
            StrSQL = "SELECT SUM(TimeEntry.aHours) FROM TimeEntry WHERE EmployeeID = ? AND TimeEntry.TEDate = '" & MakeUSDATE(_StartDate) & "';"
        ElseIf _DBtype = BQENUMS.DORVEDOR_DataBaseType.MSAccess Then
            StrSQL = "SELECT SUM(TimeEntry.aHours) FROM TimeEntry WHERE EmployeeID = ? AND TimeEntry.TEDate = #" & MakeUSDATE(_StartDate) & "#;"
        End If
        Dim oCmd As New OleDbCommand(StrSQL, _connection)
        oCmd.Parameters.AddWithValue("?", _EmpDataTable.Rows(0).Item("EmployeeID") & "")
        obj = oCmd.ExecuteScalar
        If obj IsNot DBNull.Value Then
            _AlreadyLoggedHoursDay = CType(obj, Double)
        Else
            _AlreadyLoggedHoursDay = 0
        End If
        'logged hours for the specified week based PerWeekHours and CompTimeFrequency
        CTFrequency = _CompTimeFrequency
        ' Forces the Weekly window so the weekly total uses the FirstDayOfWeek-aligned week
        ' whatever the comp time frequency; the saved value is put back before the third query.
        _CompTimeFrequency = CInt(BQENUMS.DORVEDOR_CompTimeFrequency.Weekly)
        CalculateStartDateEndDate()
        If _DBtype = BQENUMS.DORVEDOR_DataBaseType.SQL Then
            StrSQL = "SELECT SUM(TimeEntry.aHours) FROM TimeEntry WHERE EmployeeID = ? AND TimeEntry.TEDate BETWEEN '" & MakeUSDATE(_StartDate) & "' AND '" & MakeUSDATE(_EndDate) & "';"
        ElseIf _DBtype = BQENUMS.DORVEDOR_DataBaseType.MSAccess Then
            StrSQL = "SELECT SUM(TimeEntry.aHours) FROM TimeEntry WHERE EmployeeID = ? AND TimeEntry.TEDate BETWEEN #" & MakeUSDATE(_StartDate) & "# AND #" & MakeUSDATE(_EndDate) & "#;"
        End If
        oCmd = New OleDbCommand(StrSQL, _connection)
        oCmd.Parameters.AddWithValue("?", _EmpDataTable.Rows(0).Item("EmployeeID") & "")
        obj = oCmd.ExecuteScalar
        If obj IsNot DBNull.Value Then
            _AlreadyLoggedHoursPerWeek = CType(obj, Double)
        Else
            _AlreadyLoggedHoursPerWeek = 0
        End If
        ' Restoring the frequency and recomputing gives the comp time period; _StartDate and
        ' _EndDate keep this window after the method returns.
        _CompTimeFrequency = CTFrequency
        CalculateStartDateEndDate()
        If _DBtype = BQENUMS.DORVEDOR_DataBaseType.SQL Then
            StrSQL = "SELECT SUM(TimeEntry.aHours) FROM TimeEntry WHERE EmployeeID = ? AND TimeEntry.TEDate BETWEEN '" & MakeUSDATE(_StartDate) & "' AND '" & MakeUSDATE(_EndDate) & "';"
        ElseIf _DBtype = BQENUMS.DORVEDOR_DataBaseType.MSAccess Then
            StrSQL = "SELECT SUM(TimeEntry.aHours) FROM TimeEntry WHERE EmployeeID = ? AND TimeEntry.TEDate BETWEEN #" & MakeUSDATE(_StartDate) & "# AND #" & MakeUSDATE(_EndDate) & "#;"
        End If
        oCmd = New OleDbCommand(StrSQL, _connection)
        oCmd.Parameters.AddWithValue("?", _EmpDataTable.Rows(0).Item("EmployeeID") & "")
        obj = oCmd.ExecuteScalar
        If obj IsNot DBNull.Value Then
            _AlreadyLoggedHoursCTFrequency = CType(obj, Double)
        Else
            _AlreadyLoggedHoursCTFrequency = 0
        End If
    End Sub
    ''' <summary>
    ''' Starts from built-in defaults and replaces each with the non-blank ParamValue stored in
    ''' BQSTable; a missing row, blank value or failed query leaves the default, so slots 0 to 3 are
    ''' never blank.
    ''' </summary>
    Private Sub GetCustomizableActivityCodes()
        Dim oCmd As New OleDbCommand
        Dim DBObj As String
        oCmd.Connection = _connection
        'set default activity codes for VAC, SICK etc
        _CustomizableActivityCodes(0) = "GEN:VAC"
        _CustomizableActivityCodes(1) = "GEN:SICK"
        _CustomizableActivityCodes(2) = "GEN:HOL"
        _CustomizableActivityCodes(3) = "GEN:COMP"

        'Begin populating ACTIVITY_COMP
        Try
            oCmd.CommandText = "SELECT ParamValue FROM BQSTable WHERE ParamName = 'ACTIVITY_COMP' ;"
            DBObj = oCmd.ExecuteScalar & ""
            If DBObj.Trim <> "" Then
                _CustomizableActivityCodes(3) = DBObj
            End If
        Catch
        End Try

        'Begin populating ACTIVITY_HOL
        Try
            oCmd.CommandText = "SELECT ParamValue FROM BQSTable WHERE ParamName ='ACTIVITY_HOL';"
            DBObj = oCmd.ExecuteScalar & ""
            If DBObj.Trim <> "" Then
                _CustomizableActivityCodes(2) = DBObj
            End If
        Catch
        End Try

        'Begin populating ACTIVITY_SICK
        Try
            oCmd.CommandText = "SELECT ParamValue FROM BQSTable WHERE ParamName ='ACTIVITY_SICK';"
            DBObj = oCmd.ExecuteScalar & ""
            If DBObj.Trim <> "" Then
                _CustomizableActivityCodes(1) = DBObj
            End If
        Catch
        End Try

        'Begin populating ACTIVITY_VAC 
        Try
            oCmd.CommandText = "SELECT ParamValue FROM BQSTable WHERE ParamName ='ACTIVITY_VAC';"
            DBObj = oCmd.ExecuteScalar & ""
            If DBObj.Trim <> "" Then
                _CustomizableActivityCodes(0) = DBObj
            End If
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Splits _aHours after reading the logged totals: overtime is checked per day and then per
    ''' week, comp time per its period, and which split is returned depends on whether overtime was
    ''' found.
    ''' </summary>
    Public Sub CalculateOverTimeCompTime()
        'calculate OverTime and/or CompTime for an employee
        Dim ExtraOvertimeHours As Double
        Dim ExtraCompTimeHours As Double
        Dim ExtraHoursAvailable As Double
        Dim CompTimeLeft As Double
        ' ExtraHours and CompRegularHours start as the whole entry, which is the regular part when
        ' no limit is crossed.
        Dim HoursEntered As Double = _aHours
        Dim ExtraHours As Double = _aHours
        Dim CompRegularHours As Double = _aHours

        ' The flags of an earlier calculation on this instance do not carry over.
        _IsOTEntry = False
        _CompTime = False
        GetLoggedHours()

        If _IsOTChecked Then
            '****************************Calculate the Overtime Spent per day
            If _aHours + _AlreadyLoggedHoursDay <= _PerDayHours Or _PerDayHours = 0 Then
            Else
                ' With an 8 hour day, 6 already logged and 4 entered gives 2 regular and 2
                ' overtime; 9 already logged makes all 4 overtime.
                If _AlreadyLoggedHoursDay > _PerDayHours Then
                    _IsOTEntry = True
                    ExtraHours = 0
                    ExtraOvertimeHours = _aHours
                Else
                    ExtraHoursAvailable = _PerDayHours - _AlreadyLoggedHoursDay
                    ExtraOvertimeHours = _aHours - ExtraHoursAvailable
                    ExtraHours = ExtraHoursAvailable
                    _IsOTEntry = True
                End If
            End If

            '****************************Calculate the Overtime Spent per Week
            If _PerWeekHours > 0 Then
                If HoursEntered + _AlreadyLoggedHoursPerWeek <= _PerWeekHours Or _
                    _PerWeekHours = 0 Then
                Else
                    ' When the week limit is crossed its split replaces the daily one, so with 40
                    ' a week, 38 logged and 4 entered the result is 2 regular and 2 overtime
                    ' whatever the daily step found.
                    If _AlreadyLoggedHoursPerWeek > _PerWeekHours Then
                        _IsOTEntry = True
                        ExtraOvertimeHours = HoursEntered
                        ExtraHours = 0
                    Else
                        ExtraHoursAvailable = _PerWeekHours - _AlreadyLoggedHoursPerWeek
                        ExtraOvertimeHours = HoursEntered - ExtraHoursAvailable
                        ExtraHours = ExtraHoursAvailable
                        _IsOTEntry = True
                    End If
                End If
            End If

            '****************************Calculate the Comp Time Spent per Frequency***********
            If _CompTimeHours > 0 Then
                If HoursEntered + _AlreadyLoggedHoursCTFrequency <= _CompTimeHours Or _
                    _CompTimeHours = 0 Then
                    ExtraCompTimeHours = 0
                Else
                    ' Same split against the comp time period total; e.g. limit 40, 38 logged and
                    ' 4 entered gives CompTimeLeft 2, so 2 regular and 2 comp.
                    If _AlreadyLoggedHoursCTFrequency > _CompTimeHours Then
                        CompRegularHours = 0
                        ExtraCompTimeHours = HoursEntered
                    Else
                        CompTimeLeft = _CompTimeHours - _AlreadyLoggedHoursCTFrequency
                        ExtraCompTimeHours = HoursEntered - CompTimeLeft
                        CompRegularHours = CompTimeLeft
                    End If
                    ' And binds tighter than Or, so this reads: more comp hours than overtime
                    ' hours, or the period was already over its limit and no overtime was found.
                    If ExtraCompTimeHours > ExtraOvertimeHours Or _
                        _AlreadyLoggedHoursCTFrequency > _CompTimeHours And _
                         ExtraOvertimeHours = 0 Then
                        _CompTime = True
                    Else
                        _CompTime = False
                    End If
                End If
            End If
            ' Overtime takes precedence: when overtime was found the overtime split is returned
            ' even if _CompTime is also True.
            If _IsOTEntry Then
                _aHours = ExtraHours
                _ExtraHours = ExtraOvertimeHours
            Else
                _aHours = CompRegularHours
                _ExtraHours = ExtraCompTimeHours
            End If

        Else
            'NO OVertime
            If _CompTimeHours > 0 Then
                '****************************Calculate the Comp Time Spent per Frequency***********
                If HoursEntered + _AlreadyLoggedHoursCTFrequency <= _CompTimeHours Or _
                    _CompTimeHours = 0 Then
                    ExtraCompTimeHours = 0
                Else
                    If _AlreadyLoggedHoursCTFrequency > _CompTimeHours Then
                        CompRegularHours = 0
                        ExtraCompTimeHours = HoursEntered
                    Else
                        CompTimeLeft = _CompTimeHours - _AlreadyLoggedHoursCTFrequency
                        ExtraCompTimeHours = HoursEntered - CompTimeLeft
                        CompRegularHours = CompTimeLeft
                    End If
                    ' ExtraOvertimeHours is still 0 on this path, so any positive comp excess, or
                    ' a period already over its limit, sets _CompTime.
                    If ExtraCompTimeHours > ExtraOvertimeHours Or _
                        _AlreadyLoggedHoursCTFrequency > _CompTimeHours And _
                         ExtraOvertimeHours = 0 Then
                        _CompTime = True
                    Else
                        _CompTime = False
                    End If
                    ' Hours are replaced only when the comp limit is crossed; within it _aHours
                    ' stays as entered and _ExtraHours keeps its current value, 0 after the aHours
                    ' setter.
                    _aHours = CompRegularHours
                    _ExtraHours = ExtraCompTimeHours
                End If
            End If
        End If

        ' An entry booked to a vacation, sick, holiday or comp code is never flagged. Only the
        ' flags are cleared; the split already written to _aHours and _ExtraHours is kept. An
        ' empty ActivityCode matches no slot, since those slots are never blank.
        If _IsOTEntry Then
            ' Slots 0 to 3 only, as in the comp time loop below.
            For i As Integer = 0 To _CustomizableActivityCodes.Length - 2
                If _ActivityCode = _CustomizableActivityCodes(i) Then
                    _IsOTEntry = False
                    Exit For
                End If
            Next
        End If

        ' Checked separately from the overtime flag because both flags can be True after the
        ' calculation.
        If _CompTime Then
            For i As Integer = 0 To _CustomizableActivityCodes.Length - 2
                If _ActivityCode = _CustomizableActivityCodes(i) Then
                    _CompTime = False
                    Exit For
                End If
            Next
        End If

    End Sub
End Class
End Namespace
