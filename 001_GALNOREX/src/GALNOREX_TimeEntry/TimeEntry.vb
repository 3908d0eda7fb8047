Imports System.Data.OleDb

Namespace GALNOREX_TimeEntry

    ''' <summary>
    ''' One time entry (a TimeEntry row): read, insert, update and delete. An insert by a user who
    ''' may record overtime is split by CalculateCompTimeOverTime into a regular row and an
    ''' overtime or comp-time row.
    ''' </summary>
    Public Class TimeEntry

        ''' <summary>
        ''' Stored in the ApprovalStatus column: AddValues writes it as a Short, and
        ''' GetTimeEntryDetails casts the stored number back into this enum.
        ''' </summary>
        Public Enum TimeEntryApprovalStatus
            NotSubmitted = 0
            Submitted = 1
        End Enum

        ''' <summary>
        ''' Every command in this class and its helpers runs on this connection. ExecuteNonQuery and
        ''' ExecuteScalar need it open, while da.Fill opens and closes a closed connection by
        ''' itself.
        ''' </summary>
        Private ReadOnly _connection As OleDbConnection
        ''' <summary>
        ''' Used only when InsertTimeEntry builds a CalculateCompTimeOverTime.
        ''' </summary>
        Private ReadOnly _DBtype As BQENUMS.DORVEDOR_DataBaseType
        ''' <summary>
        ''' The three tables are kept whole because InsertTimeEntry and GetRates read other columns
        ''' from their first rows, such as the activity description, FSID and the employee rates.
        ''' </summary>
        Private _EmployeeTable As DataTable
        Private _ProjectTable As DataTable
        Private _ActivityTable As DataTable
        ''' <summary>
        ''' Cached by the table setters and by GetTimeEntryDetails; AddValues writes these values,
        ''' not the tables.
        ''' </summary>
        Private _EmployeeID As String = ""
        Private _ProjectID As String = ""
        Private _ProjectName As String = ""
        Private _ActivityID As String = ""
        ''' <summary>
        ''' Set only when a row is loaded; UpdateTimeEntry passes it on, so an update keeps the
        ''' row's TEComp flag.
        ''' </summary>
        Private _IsCompTime As Boolean
        ''' <summary>
        ''' Insert writes the literal 'N' and update never touches TEBillStatus, so this value only
        ''' mirrors a loaded row.
        ''' </summary>
        Private _BillStatus As String = "N"
        ''' <summary>
        ''' Each public method sets this on success and on failure; the methods return only
        ''' True/False or nothing.
        ''' </summary>
        Private _ReturnMessage As String = ""
        Private _InsertedGUIDArray As String = ""
        Private _BillRate As Double
        Private _CostRate As Double
        ''' <summary>
        ''' Once True, SetRates never looks rates up for this instance. Loading a row also sets it,
        ''' so a reloaded entry keeps its stored rates.
        ''' </summary>
        Private _RatesGiven As Boolean

        Public Property TEID As String = ""
        Public Property Description As String = ""
        Public Property Memo As String = ""
        Public Property TEOther1 As String = ""
        Public Property ApprovedBy As String = ""
        Public Property SSTimeIncr As String = "15"
        Public Property GeneralTimeEntry As GeneralTimeEntry
        ''' <summary>
        ''' When left Nothing, InsertTimeEntry creates one on the same connection. A caller may
        ''' assign its own before inserting.
        ''' </summary>
        Public Property GetCorrectRates As RatesForTimeEntry
        ''' <summary>
        ''' Gates the overtime/comp-time split in InsertTimeEntry. Entries already marked IsOverTime
        ''' are never split.
        ''' </summary>
        Public Property AllowOverTime As Boolean
        ''' <summary>
        ''' When True, SetRates asks GetRates for non-overtime rates even for a row flagged as
        ''' overtime.
        ''' </summary>
        Public Property IGNORE_OTRatesFor_COMP_VAC_SICK_HOL As Boolean
        Public Property Billable As Boolean
        Public Property ExtraWork As Boolean
        Public Property IsOverTime As Boolean
        Public Property IsApproved As Boolean
        Public Property Flag1 As Boolean
        Public Property Flag2 As Boolean
        Public Property Flag3 As Boolean
        ''' <summary>
        ''' Only the date part is written (AddValues uses TEDate.Date).
        ''' </summary>
        Public Property TEDate As Date = Today
        ''' <summary>Date.MinValue (Nothing, #12:00:00 AM#) means no start or stop time.</summary>
        Public Property StartTime As Date
        ''' <summary>
        ''' Same rule as StartTime: Date.MinValue is written as DBNull.
        ''' </summary>
        Public Property StopTime As Date
        ''' <summary>
        ''' aHours are the actual hours and TEHours the billed hours. Insert splits both in the same
        ''' ratio.
        ''' </summary>
        Public Property aHours As Double
        Public Property TEHours As Double
        Public Property Tax1 As Double
        Public Property Tax2 As Double
        Public Property Tax3 As Double
        ''' <summary>Hours are rounded up to a multiple of this; 1 or more counts as minutes (15 = 0.25 hour).</summary>
        Public Property MinimumTimeIncrement As Double = 0.25
        Public Property ApprovalStatus As TimeEntryApprovalStatus

        Public Sub New(ByVal Connection As OleDbConnection, ByVal DataBaseType As BQENUMS.DORVEDOR_DataBaseType)
            _connection = Connection
            _DBtype = DataBaseType
        End Sub

        ''' <summary>A rate set by the caller is kept; otherwise the insert looks the rates up.</summary>
        Public Property BillRate As Double
            Get
                Return _BillRate
            End Get
            Set(ByVal value As Double)
                ' Setting either rate marks both as given. For example, setting only BillRate =
                ' 100 leaves CostRate at 0, and that 0 is written instead of a looked-up cost
                ' rate.
                _BillRate = value
                _RatesGiven = True
            End Set
        End Property

        Public Property CostRate As Double
            Get
                Return _CostRate
            End Get
            Set(ByVal value As Double)
                _CostRate = value
                _RatesGiven = True
            End Set
        End Property

        ''' <summary>The employee's Employee row (Select *); gives EmployeeID.</summary>
        Public Property EmployeeTable As DataTable
            Get
                Return _EmployeeTable
            End Get
            Set(ByVal value As DataTable)
                _EmployeeTable = value
                ' With Nothing or an empty table, the previous EmployeeID stays; CheckEntry still
                ' rejects the entry because it tests the table.
                If HasRow(value) Then _EmployeeID = value.Rows(0)("EmployeeID") & ""
            End Set
        End Property

        ''' <summary>The project's Project row (Select *); gives ProjectID and ProjectName.</summary>
        Public Property ProjectTable As DataTable
            Get
                Return _ProjectTable
            End Get
            Set(ByVal value As DataTable)
                _ProjectTable = value
                If HasRow(value) Then
                    ' Both values come from the same first row; a table without rows leaves the
                    ' old ID and name.
                    _ProjectID = value.Rows(0)("ProjectID") & ""
                    _ProjectName = value.Rows(0)("ProjectName") & ""
                End If
            End Set
        End Property

        ''' <summary>The activity's Activity row (Select *); gives ActivityID.</summary>
        Public Property ActivityTable As DataTable
            Get
                Return _ActivityTable
            End Get
            Set(ByVal value As DataTable)
                _ActivityTable = value
                ' Same rule as the other setters: no row means ActivityID is left unchanged.
                If HasRow(value) Then _ActivityID = value.Rows(0)("ActivityID") & ""
            End Set
        End Property

        ''' <summary>
        ''' Read-only. It changes only through EmployeeTable or GetTimeEntryDetails.
        ''' </summary>
        Public ReadOnly Property EmployeeID As String
            Get
                Return _EmployeeID
            End Get
        End Property

        Public ReadOnly Property ProjectID As String
            Get
                Return _ProjectID
            End Get
        End Property

        Public ReadOnly Property ProjectName As String
            Get
                Return _ProjectName
            End Get
        End Property

        Public ReadOnly Property ActivityID As String
            Get
                Return _ActivityID
            End Get
        End Property

        Public ReadOnly Property IsCompTime As Boolean
            Get
                Return _IsCompTime
            End Get
        End Property

        ''' <summary>TEBillStatus: N = not billed.</summary>
        Public ReadOnly Property BillStatus As String
            Get
                Return _BillStatus
            End Get
        End Property

        Public ReadOnly Property ReturnMessage As String
            Get
                Return _ReturnMessage
            End Get
        End Property

        ''' <summary>The TEIDs of the rows the last insert wrote, comma-separated.</summary>
        Public ReadOnly Property InsertedGUIDArray As String
            Get
                Return _InsertedGUIDArray
            End Get
        End Property

        ''' <summary>
        ''' Nothing and a table with zero rows both count as missing.
        ''' </summary>
        Private Shared Function HasRow(ByVal t As DataTable) As Boolean
            Return t IsNot Nothing AndAlso t.Rows.Count > 0
        End Function

        ''' <summary>Loads the row of pTEID (or, when it is empty, of TEID); False when there is none.</summary>
        Public Function GetTimeEntryDetails(ByVal pTEID As String) As Boolean
            ' An empty argument reloads the entry's current TEID.
            If pTEID <> "" Then TEID = pTEID
            ' OleDb parameters are positional, so the "?" takes the first parameter added,
            ' whatever its name.
            Dim cmd As New OleDbCommand("SELECT * FROM TimeEntry WHERE TEID = ?", _connection)
            cmd.Parameters.AddWithValue("@TEID", TEID)
            Dim t As New DataTable
            Try
                ' The adapter is built from the text only, then given cmd so that the TEID
                ' parameter is used.
                Dim da As New OleDbDataAdapter(cmd.CommandText, _connection)
                da.SelectCommand = cmd
                da.Fill(t)
            Catch ex As Exception
                ' Any failure while reading ends here with False and leaves the properties as they
                ' were.
                _ReturnMessage = "The time entry could not be read."
                Return False
            End Try
            If t.Rows.Count = 0 Then
                _ReturnMessage = "The time entry no longer exists."
                Return False
            End If
            ' Only the first matching row is read.
            Dim r As DataRow = t.Rows(0)
            TEID = r("TEID").ToString()
            TEDate = r("TEDate")
            _EmployeeID = r("EmployeeID") & ""
            _ProjectID = r("ProjectID") & ""
            _ProjectName = r("ProjectName") & ""
            _ActivityID = r("ActivityID") & ""
            ' Num turns DBNull into 0, so a null hours column loads as 0.
            aHours = Num(r("aHours"))
            TEHours = Num(r("TEHours"))
            Description = r("TEDescription") & ""
            Memo = r("TEMemo") & ""
            ' DBNull becomes Nothing, i.e. Date.MinValue, which AddValues turns back into DBNull
            ' on write.
            StartTime = If(IsDBNull(r("TEStartTime")), Nothing, r("TEStartTime"))
            StopTime = If(IsDBNull(r("TEStopTime")), Nothing, r("TEStopTime"))
            _BillRate = Num(r("TEBillRate"))
            _CostRate = Num(r("TECostRate"))
            ' Loaded rates count as caller-given, so saving this instance again keeps them.
            _RatesGiven = True
            Tax1 = Num(r("TETax1"))
            Tax2 = Num(r("TETax2"))
            Tax3 = Num(r("TETax3"))
            ' Flags are stored as -1/0 by Flag; any nonzero value reads as True.
            Billable = Num(r("TEBill")) <> 0
            IsApproved = Num(r("TEPosted")) <> 0
            IsOverTime = Num(r("TEOT")) <> 0
            ExtraWork = Num(r("TEXtraWork")) <> 0
            _IsCompTime = Num(r("TEComp")) <> 0
            _BillStatus = r("TEBillStatus") & ""
            ' The stored number is cast to the enum without a range check.
            ApprovalStatus = CInt(Num(r("ApprovalStatus")))
            ApprovedBy = r("ApprovedBy") & ""
            Flag1 = Num(r("TEFlag1")) <> 0
            Flag2 = Num(r("TEFlag2")) <> 0
            Flag3 = Num(r("TEFlag3")) <> 0
            TEOther1 = r("TEOther1") & ""
            Return True
        End Function

        ''' <summary>
        ''' DBNull gives 0. Any other value goes through CDbl, which throws on text that is not
        ''' numeric.
        ''' </summary>
        Private Shared Function Num(ByVal value As Object) As Double
            If IsDBNull(value) Then Return 0
            Return CDbl(value)
        End Function

        ''' <summary>
        ''' Inserts the entry. When the user may record overtime and did not mark it as overtime,
        ''' CalculateCompTimeOverTime splits the hours against the employee's standard day, week
        ''' and comp-time limits: the regular part and the extra part (flagged overtime or comp
        ''' time) become two rows.
        ''' </summary>
        Public Function InsertTimeEntry() As Boolean
            ' Cleared first, so a failed insert leaves no TEIDs from an earlier call.
            _InsertedGUIDArray = ""
            If Not CheckEntry() Then Return False
            ' CheckEntry has just ensured the activity row exists, so this default is always
            ' readable.
            If Description = "" Then Description = _ActivityTable.Rows(0)("ActivityDescription") & ""
            If GeneralTimeEntry Is Nothing Then GeneralTimeEntry = New GeneralTimeEntry(_connection)
            If GetCorrectRates Is Nothing Then GetCorrectRates = New RatesForTimeEntry(_connection)
            ' Rounding happens before the split. For example, 7.1 hours with an increment of 0.25
            ' becomes 7.25.
            aHours = GeneralTimeEntry.RoundHours(aHours, MinimumTimeIncrement)
            TEHours = GeneralTimeEntry.RoundHours(TEHours, MinimumTimeIncrement)

            ' By default the whole entry goes into one row with no extra part.
            Dim regularHours As Double = aHours
            Dim extraHours As Double = 0
            Dim extraIsOT As Boolean = False
            If AllowOverTime And Not IsOverTime Then
                Dim calc As New CalculateCompTimeOverTime(_connection, _DBtype)
                calc.EmployeeDataTable = _EmployeeTable
                calc.ActivityCode = _ActivityID
                ' A missing or non-numeric setting gives 0 through Val. Any value outside 1 to 7
                ' is ignored, so calc keeps its own first day.
                Dim firstDay As Integer = Val(System.Configuration.ConfigurationManager.AppSettings("FirstDay") & "")
                If firstDay >= 1 And firstDay <= 7 Then calc.FirstDayOfWeek = firstDay
                calc.TimeEntryDate = TEDate
                calc.aHours = aHours
                calc.CalculateOverTimeCompTime()
                ' The split is taken only when the calculator reports extra hours and flags them
                ' as overtime or comp time. Its aHours is then read back as the regular part.
                If calc.ExtraHours > 0 And (calc.IsOTEntry Or calc.IsCompTimeEntry) Then
                    regularHours = calc.aHours
                    extraHours = calc.ExtraHours
                    extraIsOT = calc.IsOTEntry
                End If
            End If

            ' Billed hours follow actual hours proportionally. With aHours 10 and TEHours 12 the
            ' ratio is 1.2, so an 8 + 2 split is billed as 9.6 + 2.4. When aHours is 0 the ratio
            ' is 1, which avoids a division by zero.
            Dim billedPerActual As Double = If(aHours = 0, 1, TEHours / aHours)
            Try
                ' The regular row is written when it has hours, or when there is no extra row, so
                ' an entry of 0 hours still produces one row.
                If regularHours <> 0 Or extraHours = 0 Then
                    ' Rates are fetched for each row because the extra row may take the employee's
                    ' overtime rates. The second call overwrites the first row's rates.
                    SetRates(IsOverTime)
                    ' The regular row keeps the entry's own overtime flag and is never comp time.
                    _InsertedGUIDArray = GeneralTimeEntry.InsertRow(Me, regularHours, regularHours * billedPerActual, IsOverTime, False)
                End If
                ' The extra row is either overtime (TEOT set) or comp time (TEComp set), never
                ' both.
                If extraHours <> 0 Then
                    SetRates(extraIsOT)
                    If _InsertedGUIDArray <> "" Then _InsertedGUIDArray &= ","
                    _InsertedGUIDArray &= GeneralTimeEntry.InsertRow(Me, extraHours, extraHours * billedPerActual, extraIsOT, Not extraIsOT)
                End If
            Catch ex As Exception
                _ReturnMessage = "The time entry could not be saved."
                Return False
            End Try
            ' TEID becomes the first row written: the regular row when there is one, otherwise the
            ' extra row.
            TEID = _InsertedGUIDArray.Split(","c)(0)
            If extraHours = 0 Then
                _ReturnMessage = "The time entry has been saved."
            Else
                ' For example: "saved: 8 regular hours and 2 overtime hours."
                _ReturnMessage = "The time entry has been saved: " & regularHours & " regular hours and " & extraHours & IIf(extraIsOT, " overtime hours.", " comp time hours.")
            End If
            Return True
        End Function

        ''' <summary>The rates for the employee, project and activity, unless the caller gave rates.</summary>
        Private Sub SetRates(ByVal pOverTime As Boolean)
            ' Caller-given or loaded rates are used unchanged for both rows.
            If _RatesGiven Then Return
            GetCorrectRates.GetRates(Me, pOverTime And Not IGNORE_OTRatesFor_COMP_VAC_SICK_HOL, _BillRate, _CostRate)
        End Sub

        ''' <summary>An entry needs an employee, a project and an activity that exist.</summary>
        Private Function CheckEntry() As Boolean
            ' The checks run in order, so only the first missing table is reported.
            If Not HasRow(_EmployeeTable) Then
                _ReturnMessage = "Please select a valid employee."
            ElseIf Not HasRow(_ProjectTable) Then
                _ReturnMessage = "Please select a valid project."
            ElseIf Not HasRow(_ActivityTable) Then
                _ReturnMessage = "Please select a valid activity."
            Else
                Return True
            End If
            Return False
        End Function

        ''' <summary>Writes the entry's values over its row (TEID). pOldHours are the hours it had before.</summary>
        Public Function UpdateTimeEntry(ByVal pOldHours As Double) As Boolean
            ' Update neither splits hours nor looks up rates; it writes the entry's current
            ' values.
            If Not CheckEntry() Then Return False
            If GeneralTimeEntry Is Nothing Then GeneralTimeEntry = New GeneralTimeEntry(_connection)
            aHours = GeneralTimeEntry.RoundHours(aHours, MinimumTimeIncrement)
            TEHours = GeneralTimeEntry.RoundHours(TEHours, MinimumTimeIncrement)
            Try
                ' Zero changed rows means no row has this TEID.
                If GeneralTimeEntry.UpdateRow(Me, _IsCompTime) = 0 Then
                    _ReturnMessage = "The time entry no longer exists."
                    Return False
                End If
            Catch ex As Exception
                _ReturnMessage = "The time entry could not be updated."
                Return False
            End Try
            _ReturnMessage = "The time entry has been updated."
            Return True
        End Function

        ''' <summary>
        ''' The row to delete is chosen only by pTEID; the entry's own properties are not used.
        ''' </summary>
        Public Sub DeleteTimeEntry(ByVal pTEID As String)
            Dim cmd As New OleDbCommand("DELETE FROM TimeEntry WHERE TEID = ?", _connection)
            cmd.Parameters.AddWithValue("@TEID", pTEID)
            Try
                cmd.ExecuteNonQuery()
                _ReturnMessage = "The time entry has been deleted."
            Catch ex As Exception
                _ReturnMessage = "The time entry could not be deleted."
            End Try
        End Sub

    End Class

    ''' <summary>Writes TimeEntry rows and rounds hours to the minimum time increment.</summary>
    Public Class GeneralTimeEntry
        Private ReadOnly _connection As OleDbConnection

        Public Sub New(ByVal Connection As OleDbConnection)
            _connection = Connection
        End Sub

        ''' <summary>Rounds hours away from zero to a multiple of the increment (hours, or minutes when 1 or more).</summary>
        Public Function RoundHours(ByVal pHours As Double, ByVal pIncrement As Double) As Double
            ' A value of 1 or more is taken as minutes: 15 becomes 0.25 hour. Smaller values are
            ' already hours.
            Dim increment As Double = IIf(pIncrement >= 1, pIncrement / 60, pIncrement)
            ' A zero or negative increment leaves the hours unrounded.
            If increment <= 0 Then Return pHours
            ' The quotient is rounded to 6 places before Ceiling so that binary noise (such as
            ' 28.0000000001) does not add an increment. For example, 7.1 / 0.25 = 28.4 → 29 →
            ' 7.25, and -7.1 gives -7.25.
            Return Math.Sign(pHours) * Math.Ceiling(Math.Round(Math.Abs(pHours) / increment, 6)) * increment
        End Function

        ''' <summary>Inserts one row of the entry with the given hours and flags; returns its TEID.</summary>
        Public Function InsertRow(ByVal te As TimeEntry, ByVal pHours As Double, ByVal pBilledHours As Double, ByVal pOverTime As Boolean, ByVal pCompTime As Boolean) As String
            ' Each row, including each half of a split entry, gets its own new GUID.
            Dim id As Guid = Guid.NewGuid()
            ' TEBillStatus is the literal 'N'. The 29 placeholders take the 28 values from
            ' AddValues, then TEID.
            Dim cmd As New OleDbCommand("INSERT INTO TimeEntry (TEDate, EmployeeID, ProjectID, ProjectName, ActivityID, aHours, TEHours, " & _
                "TEDescription, TEMemo, TEStartTime, TEStopTime, TEBillRate, TECostRate, TETax1, TETax2, TETax3, TEBill, TEPosted, TEOT, " & _
                "TEXtraWork, TEComp, ApprovalStatus, ApprovedBy, TEFlag1, TEFlag2, TEFlag3, TEOther1, TEBillStatus, LastUpdated, TEID) " & _
                "VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, 'N', ?, ?)", _connection)
            ' AddValues adds its parameters in the column order above. TEID must be added after
            ' them, to match the last placeholder.
            AddValues(cmd, te, pHours, pBilledHours, pOverTime, pCompTime)
            cmd.Parameters.AddWithValue("@TEID", id)
            cmd.ExecuteNonQuery()
            ' The string form of the GUID is what InsertedGUIDArray collects and what TEID holds
            ' afterwards.
            Return id.ToString()
        End Function

        ''' <summary>Writes the entry's values over its row; returns the number of rows changed.</summary>
        Public Function UpdateRow(ByVal te As TimeEntry, ByVal pCompTime As Boolean) As Integer
            ' TEBillStatus is not in the SET list, so an update keeps the row's bill status.
            Dim cmd As New OleDbCommand("UPDATE TimeEntry SET TEDate = ?, EmployeeID = ?, ProjectID = ?, ProjectName = ?, ActivityID = ?, " & _
                "aHours = ?, TEHours = ?, TEDescription = ?, TEMemo = ?, TEStartTime = ?, TEStopTime = ?, TEBillRate = ?, TECostRate = ?, " & _
                "TETax1 = ?, TETax2 = ?, TETax3 = ?, TEBill = ?, TEPosted = ?, TEOT = ?, TEXtraWork = ?, TEComp = ?, ApprovalStatus = ?, " & _
                "ApprovedBy = ?, TEFlag1 = ?, TEFlag2 = ?, TEFlag3 = ?, TEOther1 = ?, LastUpdated = ? WHERE TEID = ?", _connection)
            ' Unlike insert, this uses the entry's own hours and overtime flag.
            AddValues(cmd, te, te.aHours, te.TEHours, te.IsOverTime, pCompTime)
            cmd.Parameters.AddWithValue("@TEID", te.TEID)
            Return cmd.ExecuteNonQuery()
        End Function

        ''' <summary>
        ''' Adds 28 positional parameters whose order must match both the INSERT column list and the
        ''' UPDATE SET list.
        ''' </summary>
        Private Shared Sub AddValues(ByVal cmd As OleDbCommand, ByVal te As TimeEntry, ByVal pHours As Double, ByVal pBilledHours As Double, ByVal pOverTime As Boolean, ByVal pCompTime As Boolean)
            With cmd.Parameters
                ' The time of day is dropped.
                .AddWithValue("@TEDate", te.TEDate.Date)
                .AddWithValue("@EmployeeID", te.EmployeeID)
                .AddWithValue("@ProjectID", te.ProjectID)
                .AddWithValue("@ProjectName", te.ProjectName)
                .AddWithValue("@ActivityID", te.ActivityID)
                ' Hours and money values are sent as Decimal.
                .AddWithValue("@aHours", CDec(pHours))
                .AddWithValue("@TEHours", CDec(pBilledHours))
                ' The description is cut to its first 50 characters.
                .AddWithValue("@TEDescription", Left(te.Description & "", 50))
                .AddWithValue("@TEMemo", te.Memo & "")
                ' Date.MinValue means no time and is stored as DBNull.
                .AddWithValue("@TEStartTime", IIf(te.StartTime = Date.MinValue, DBNull.Value, te.StartTime))
                .AddWithValue("@TEStopTime", IIf(te.StopTime = Date.MinValue, DBNull.Value, te.StopTime))
                .AddWithValue("@TEBillRate", CDec(te.BillRate))
                .AddWithValue("@TECostRate", CDec(te.CostRate))
                .AddWithValue("@TETax1", CDec(te.Tax1))
                .AddWithValue("@TETax2", CDec(te.Tax2))
                .AddWithValue("@TETax3", CDec(te.Tax3))
                .AddWithValue("@TEBill", Flag(te.Billable))
                .AddWithValue("@TEPosted", Flag(te.IsApproved))
                .AddWithValue("@TEOT", Flag(pOverTime))
                .AddWithValue("@TEXtraWork", Flag(te.ExtraWork))
                .AddWithValue("@TEComp", Flag(pCompTime))
                .AddWithValue("@ApprovalStatus", CShort(te.ApprovalStatus))
                .AddWithValue("@ApprovedBy", te.ApprovedBy & "")
                .AddWithValue("@TEFlag1", Flag(te.Flag1))
                .AddWithValue("@TEFlag2", Flag(te.Flag2))
                .AddWithValue("@TEFlag3", Flag(te.Flag3))
                .AddWithValue("@TEOther1", te.TEOther1 & "")
                ' The write time is taken from the local clock at the moment of the call.
                .AddWithValue("@LastUpdated", Now)
            End With
        End Sub

        ''' <summary>
        ''' True is stored as -1 and False as 0.
        ''' </summary>
        Private Shared Function Flag(ByVal value As Boolean) As Short
            Return IIf(value, -1, 0)
        End Function
    End Class

    ''' <summary>
    ''' The bill and cost rates of a time entry: the bill rate from the project's fee schedule
    ''' (the line for the employee and activity, else for the employee, else for the activity),
    ''' else the activity's rate, else the employee's; the cost rate is the employee's. Overtime
    ''' uses the employee's overtime rates where they are set.
    ''' </summary>
    Public Class RatesForTimeEntry
        Private ReadOnly _connection As OleDbConnection

        Public Sub New(ByVal Connection As OleDbConnection)
            _connection = Connection
        End Sub

        Public Sub GetRates(ByVal te As TimeEntry, ByVal pOverTime As Boolean, ByRef pBillRate As Double, ByRef pCostRate As Double)
            ' Needs rows in the employee, project and activity tables; InsertTimeEntry's
            ' CheckEntry ensures these rows exist.
            Dim emp As DataRow = te.EmployeeTable.Rows(0)
            ' Without an FSID the fee schedule is skipped and the activity rate is tried first.
            Dim fsid As String = te.ProjectTable.Rows(0)("FSID") & ""
            Dim rate As Object = Nothing
            If fsid <> "" Then
                ' Matches lines for this employee or with a blank employee, and for this activity
                ' or with a blank activity. The DESC ordering puts named employees before blanks
                ' and then named activities before blanks, so for lines (E, A), (E, blank) and
                ' (blank, A) the (E, A) line wins.
                Dim cmd As New OleDbCommand("SELECT FSBillRate FROM FeeScheduleDetail WHERE FSID = ? " & _
                    "AND (EmployeeID = ? OR coalesce(EmployeeID, '') = '') AND (ActivityID = ? OR coalesce(ActivityID, '') = '') " & _
                    "ORDER BY coalesce(EmployeeID, '') DESC, coalesce(ActivityID, '') DESC", _connection)
                cmd.Parameters.AddWithValue("@FSID", fsid)
                cmd.Parameters.AddWithValue("@EmployeeID", te.EmployeeID)
                cmd.Parameters.AddWithValue("@ActivityID", te.ActivityID)
                ' ExecuteScalar returns the first column of the first row, or Nothing when no line
                ' matches.
                rate = cmd.ExecuteScalar()
            End If
            ' With no matching line or a null rate, the activity's rate is tried.
            If rate Is Nothing OrElse IsDBNull(rate) Then rate = te.ActivityTable.Rows(0)("AC_BillRate")
            ' A null or zero rate falls back to the employee's rate, so a schedule rate of 0 is
            ' also replaced.
            If IsDBNull(rate) OrElse CDbl(rate) = 0 Then rate = emp("EmpBillRate")
            pBillRate = IIf(IsDBNull(rate), 0, rate)
            ' The cost rate always comes from the employee; null gives 0.
            pCostRate = IIf(IsDBNull(emp("EmpCostRate")), 0, emp("EmpCostRate"))
            ' Overtime rates replace the regular ones only when they are set and nonzero, each
            ' rate on its own.
            If pOverTime Then
                If Not IsDBNull(emp("EmpOTBillRate")) AndAlso emp("EmpOTBillRate") <> 0 Then pBillRate = emp("EmpOTBillRate")
                If Not IsDBNull(emp("EmpOTCostRate")) AndAlso emp("EmpOTCostRate") <> 0 Then pCostRate = emp("EmpOTCostRate")
            End If
        End Sub
    End Class

End Namespace
