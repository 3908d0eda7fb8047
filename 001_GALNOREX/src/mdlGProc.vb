Imports System.Data.OleDb
Imports System.Globalization
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Web
Imports System.Web.UI.WebControls

''' <summary>
''' The web suite's global procedures (also reached as GlobalProcedures through a project import).
''' </summary>
Public Module mdlGProc

    ''' <summary>Reads a setting; a per-user setting is the user's own row, a global one the row with no user.</summary>
    Public Function gf_GetSettings(ByVal pCN As OleDbConnection, ByVal pKey As String, ByVal pDefault As String, ByVal pPerUser As Boolean, ByVal pUserID As String) As String
        Dim cmd As New OleDbCommand("SELECT SettingValue FROM WebSettings WHERE EmployeeID = ? AND SettingName = ?", pCN)
        cmd.Parameters.AddWithValue("@EmployeeID", IIf(pPerUser, pUserID & "", ""))
        cmd.Parameters.AddWithValue("@SettingName", pKey)
        Dim value As Object = cmd.ExecuteScalar()
        cmd.Dispose()
        If value Is Nothing OrElse IsDBNull(value) Then Return pDefault
        Return value.ToString()
    End Function

    ''' <summary>One page of the rows of a query (or, with GetAllRows, up to maxRecords rows); Nothing when it fails.</summary>
    Public Function gf_GetDataTable( _
    ByRef pcnGlobal As OleDb.OleDbConnection, ByVal SQL As String, _
    ByVal pCurrentPage As Int16, ByVal pPageSize As Int16, ByVal maxRecords As Integer, Optional ByVal GetAllRows As Boolean = False) As DataTable

        Dim da As OleDb.OleDbDataAdapter = New OleDb.OleDbDataAdapter(SQL, pcnGlobal)
        Dim ds As DataSet = New DataSet
        Dim dt As DataTable = New DataTable
        Dim pIndex As Integer = CType(pCurrentPage * pPageSize, Int16)
        Try
            ds.EnforceConstraints = False

            If (GetAllRows) Then
                da.Fill(ds, 0, maxRecords, "WS")
                dt = ds.Tables("WS")
            Else
                da.Fill(ds, pIndex, pPageSize, "WS")
                dt = ds.Tables("WS")
            End If

            Return dt
        Catch ex As Exception
            Return Nothing
        Finally
            dt.Dispose()
            ds.Dispose()
            da.Dispose()
        End Try

    End Function

    ''' <summary>Binds a table to a grid; a page index past the last page goes back to the first page.</summary>
    Public Sub BindGrid(ByVal pGrid As DataGrid, ByVal pTable As DataTable)
        pGrid.DataSource = pTable
        Try
            pGrid.DataBind()
        Catch ex As HttpException
            pGrid.CurrentPageIndex = 0
            pGrid.DataBind()
        End Try
    End Sub

    ''' <summary>
    ''' Gives the parts of a grid the suite's style classes (not the grid's own style: Mono's DataGrid
    ''' can't load back the view state of a control style changed at run time).
    ''' </summary>
    Public Sub gp_SetCSSGrid(ByVal pGrid As DataGrid)
        pGrid.HeaderStyle.CssClass = "GridHeader"
        pGrid.ItemStyle.CssClass = "GridItem"
        pGrid.AlternatingItemStyle.CssClass = "GridAltItem"
        pGrid.SelectedItemStyle.CssClass = "GridSelectedItem"
        pGrid.PagerStyle.CssClass = "GridPager"
    End Sub

    ''' <summary>Selects a value in a list, adding it first when the list doesn't hold it.</summary>
    Public Sub gf_HandleMissingComboItem(ByVal pCombo As DropDownList, ByVal pValue As String)
        If pCombo.Items.FindByValue(pValue) Is Nothing Then pCombo.Items.Add(New ListItem(pValue, pValue))
        pCombo.ClearSelection()
        pCombo.Items.FindByValue(pValue).Selected = True
    End Sub

    ''' <summary>Fills the start and stop time lists with the times of a day, increment minutes apart.</summary>
    Public Sub PopulateStartTimeAndEndTimeCombos(ByVal pStart As DropDownList, ByVal pStop As DropDownList, ByVal pIncrement As Object)
        Dim increment As Integer = CInt(Val(pIncrement & ""))
        If increment <= 0 Then increment = 15
        pStart.Items.Clear()
        pStop.Items.Clear()
        For minutes As Integer = 0 To 24 * 60 - 1 Step increment
            Dim time As String = Date.Today.AddMinutes(minutes).ToShortTimeString()
            pStart.Items.Add(time)
            pStop.Items.Add(time)
        Next
    End Sub

    ''' <summary>The plain text of a rich-text (RTF) memo; other text is returned as it is.</summary>
    Public Function CRTF2Text(ByVal pRTF As String) As String
        If Not pRTF.TrimStart().StartsWith("{\rtf") Then Return pRTF
        Dim text As New StringBuilder
        Dim outer As New Stack(Of Boolean)
        Dim skipping As Boolean = False
        Dim i As Integer = 0
        While i < pRTF.Length
            Dim c As Char = pRTF(i)
            If c = "{"c Then
                outer.Push(skipping)
                If Regex.IsMatch(pRTF.Substring(i), "^\{\\(\*|fonttbl|colortbl|stylesheet|info)") Then skipping = True
                i += 1
            ElseIf c = "}"c Then
                If outer.Count > 0 Then skipping = outer.Pop()
                i += 1
            ElseIf c = "\"c Then
                Dim m As Match = Regex.Match(pRTF.Substring(i), "^\\([a-zA-Z]+)(-?\d+)? ?|^\\'([0-9a-fA-F]{2})|^\\(.)")
                If Not skipping Then
                    If m.Groups(1).Value = "par" OrElse m.Groups(1).Value = "line" Then
                        text.Append(vbCrLf)
                    ElseIf m.Groups(1).Value = "tab" Then
                        text.Append(vbTab)
                    ElseIf m.Groups(3).Success Then
                        text.Append(Chr(Convert.ToInt32(m.Groups(3).Value, 16)))
                    ElseIf m.Groups(4).Success AndAlso "\{}".Contains(m.Groups(4).Value) Then
                        text.Append(m.Groups(4).Value)
                    End If
                End If
                i += Math.Max(m.Length, 1)
            Else
                If Not skipping AndAlso c <> vbCr AndAlso c <> vbLf Then text.Append(c)
                i += 1
            End If
        End While
        Return text.ToString().Trim()
    End Function

    ''' <summary>Deletes the rows of a table whose key field holds the key: 0 when done, -1 when it failed.</summary>
    Public Function gf_DeleteRecord(ByVal pKey As String, ByVal pKeyField As String, ByVal pTable As String, ByVal pDataProvider As String, ByVal pCN As OleDbConnection) As Short
        Return gf_DeleteRecord(pKey, "TEXT", pKeyField, pTable, pDataProvider, pCN)
    End Function

    ''' <summary>As above, for a key of the given type (text or GUID).</summary>
    Public Function gf_DeleteRecord(ByVal pKey As String, ByVal pKeyType As String, ByVal pKeyField As String, ByVal pTable As String, ByVal pDataProvider As String, ByVal pCN As OleDbConnection) As Short
        Dim cmd As New OleDbCommand("DELETE FROM " & pTable & " WHERE " & pKeyField & " = ?", pCN)
        cmd.Parameters.AddWithValue("@" & pKeyField, pKey)
        Try
            cmd.ExecuteNonQuery()
            Return 0
        Catch ex As Exception
            Return -1
        Finally
            cmd.Dispose()
        End Try
    End Function

    Public Sub gf_WriteSettings(ByVal pCN As OleDbConnection, ByVal pKey As String, ByVal pValue As String, ByVal pPerUser As Boolean, ByVal pUserID As String)
        Dim cmd As New OleDbCommand("UPDATE WebSettings SET SettingValue = ? WHERE EmployeeID = ? AND SettingName = ?", pCN)
        cmd.Parameters.AddWithValue("@SettingValue", pValue & "")
        cmd.Parameters.AddWithValue("@EmployeeID", IIf(pPerUser, pUserID & "", ""))
        cmd.Parameters.AddWithValue("@SettingName", pKey)
        If cmd.ExecuteNonQuery() = 0 Then
            cmd.CommandText = "INSERT INTO WebSettings (SettingValue, EmployeeID, SettingName) VALUES (?, ?, ?)"
            cmd.ExecuteNonQuery()
        End If
        cmd.Dispose()
    End Sub

    ''' <summary>The "|"-separated flags of one security module for one user; "" when none are stored.</summary>
    Public Function gf_GetSecuritySettings(ByVal pModule As Integer, ByVal pUserID As String, ByVal pCN As OleDbConnection, ByVal pFlag As Boolean) As String
        Dim cmd As New OleDbCommand("SELECT SecString FROM WebSecurity WHERE EmployeeID = ? AND SecModule = ?", pCN)
        cmd.Parameters.AddWithValue("@EmployeeID", pUserID & "")
        cmd.Parameters.AddWithValue("@SecModule", pModule)
        Dim value As Object = cmd.ExecuteScalar()
        cmd.Dispose()
        If value Is Nothing OrElse IsDBNull(value) Then Return ""
        Return value.ToString()
    End Function

    Public Sub gf_ExecuteQuery(ByVal pCN As OleDbConnection, ByVal pSQL As String)
        Dim cmd As New OleDbCommand(pSQL, pCN)
        cmd.ExecuteNonQuery()
        cmd.Dispose()
    End Sub

    ''' <summary>The first column of the first row as text; "" when there is none or the query fails.</summary>
    Public Function gf_ExecuteQueryScalar(ByVal pString As String, ByVal pls_Connection As OleDbConnection) As String
        If pString.Trim = "" Then Return ""
        Try
            Dim temp As Object = New OleDbCommand(pString, pls_Connection).ExecuteScalar
            If temp IsNot Nothing Then Return temp.ToString
        Catch ex As Exception
        End Try
        Return ""
    End Function

    ''' <summary>Doubles the single quotes of a value that goes inside a SQL string literal.</summary>
    Public Function gf_CleanString(ByVal pValue As String) As String
        Return (pValue & "").Replace("'", "''")
    End Function

    ''' <summary>A date as month/day/year text for SQL, with the time when it has one.</summary>
    Public Function MakeUSDATE(ByVal pDate As Date) As String
        If pDate.TimeOfDay = TimeSpan.Zero Then Return pDate.ToString("MM/dd/yyyy", CultureInfo.InvariantCulture)
        Return pDate.ToString("MM/dd/yyyy HH:mm:ss", CultureInfo.InvariantCulture)
    End Function

    ''' <summary>A date as SQL Server's number of days since 1900-01-01.</summary>
    Public Function gf_GetDecimalDate(ByVal pDate As Date) As String
        Return (pDate.ToOADate() - 2).ToString(CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' The message about a newer version, from the update list at the address in the UpdateURL
    ''' setting (lines 1, 3 and 5: major, minor and service version); "" when there is none.
    ''' </summary>
    Public Function gp_GetUpdates(Optional ByVal MessageOnly As Boolean = False) As String
        Dim url As String = System.Configuration.ConfigurationManager.AppSettings("UpdateURL") & ""
        If url = "" Then Return ""
        Try
            Dim result() As String = New System.Net.WebClient().DownloadString(url).Replace(vbLf, "").Split(vbCr)
            Dim current As Version = Reflection.Assembly.GetExecutingAssembly().GetName().Version
            Dim available As New Version(CInt(result(1)), CInt(result(3)), CInt(result(5)))
            If available > New Version(current.Major, current.Minor, current.Build) Then
                Return "A VelroVio Web Suite update is available: version " & available.ToString() & "."
            End If
        Catch ex As Exception
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Opens the report viewer in a window of its own for a named report (or "IR"/"BR", the invoice
    ''' or bill the calling page selected). pFromScreen: True from a page's Print button, False from the
    ''' reports navigator, whose reports start without the last report's filters. Every caller passes
    ''' False as the last argument; nothing here reads it.
    ''' </summary>
    Public Sub gp_OpenReport(ByVal pReportName As String, ByVal pSession As System.Web.SessionState.HttpSessionState, ByVal pPage As System.Web.UI.Page, ByVal pFromScreen As Boolean, ByVal pReserved As Boolean)
        pSession("Report_Name") = pReportName
        pSession("ReportFromNavigator") = Not pFromScreen
        pPage.ClientScript.RegisterStartupScript(GetType(mdlGProc), "OpenReport", "window.open('" & pPage.ResolveUrl("~/Reports/Report_View.aspx") & "','Report','status=0,toolbar=0,height=700,width=760,scrollbars=1,resizable=1');", True)
    End Sub

    ''' <summary>Opens the report viewer on a group of the reports navigator (a key such as "project_ReportItems"): the list of its reports.</summary>
    Public Sub gp_OpenReportSelection(ByVal pGroupKey As String, ByVal pSession As System.Web.SessionState.HttpSessionState, ByVal pPage As System.Web.UI.Page)
        gp_OpenReport(pGroupKey, pSession, pPage, False, False)
    End Sub

    ''' <summary>
    ''' The code after the last one handed out: the number in it (its first run of digits, braces
    ''' left out) goes up by one and comes back in braces with the text around it, e.g. "{PROJ1001}"
    ''' gives "PROJ{1002}". With no last code the count starts after prefix{1000}, as the login
    ''' starts the invoice numbers at {1000}. The session, key and flag are not needed for this.
    ''' </summary>
    Public Function gf_AutoIncrement(ByVal pSession As SessionState.HttpSessionState, ByVal pLast As String, ByVal pKey As String, ByVal pFlag As Boolean, ByVal pPrefix As String) As String
        Dim last As String = (pLast & "").Replace("{", "").Replace("}", "").Trim()
        If last = "" Then last = pPrefix & "1000"
        Dim m As Match = Regex.Match(last, "^(\D*)(\d*)(.*)$", RegexOptions.Singleline)
        Return m.Groups(1).Value & "{" & (Val(m.Groups(2).Value) + 1) & "}" & m.Groups(3).Value
    End Function

    ''' <summary>Puts a new record into the group of all records of its kind (group 'ALL').</summary>
    Public Sub gp_UpdateGroupTables(ByVal pCN As OleDbConnection, ByVal pID As String, ByVal pTable As String, ByVal pDataProvider As String, ByVal pGroupID As String)
        Select Case pTable
            Case "Project"
                Dim cmd As New OleDbCommand("INSERT INTO ProjectGroupDetail (PGID, ProjectID) VALUES ('ALL', ?)", pCN)
                cmd.Parameters.AddWithValue("@ProjectID", pID)
                cmd.ExecuteNonQuery()
                cmd.Dispose()
        End Select
    End Sub

    ''' <summary>
    ''' The control units (pIsExpense -1: an expense, ExpenseLog units) or control hours (0: an
    ''' activity, TimeEntry hours) that project control (EmployeeProjectData) gives one employee
    ''' for one item on one project, and what the employee has recorded of it so far, leaving out
    ''' the entry pExcludeID that is being edited. pFound: whether a control row exists.
    ''' </summary>
    Public Sub gp_CheckControlHoursUnits(ByVal pSession As SessionState.HttpSessionState, ByVal pProjectID As String, ByVal pEmployeeID As String, ByVal pItemID As String, ByVal pIsExpense As Integer, ByRef pUsed As Double, ByRef pAssigned As Double, ByRef pFound As Boolean, ByVal pExcludeID As String)
        Dim cmd As New OleDbCommand(IIf(pIsExpense <> 0, "SELECT ControlUnits FROM EmployeeProjectData WHERE ProjectID = ? AND EmployeeID = ? AND ExpID = ?", _
            "SELECT ControlHours FROM EmployeeProjectData WHERE ProjectID = ? AND EmployeeID = ? AND ActivityID = ?"), pSession("cnGlobal"))
        cmd.Parameters.AddWithValue("@ProjectID", pProjectID)
        cmd.Parameters.AddWithValue("@EmployeeID", pEmployeeID)
        cmd.Parameters.AddWithValue("@ItemID", pItemID)
        Dim value As Object = cmd.ExecuteScalar()
        pFound = value IsNot Nothing
        pAssigned = IIf(pFound AndAlso Not IsDBNull(value), value, 0)
        cmd.CommandText = IIf(pIsExpense <> 0, "SELECT isnull(SUM(ELUnits), 0) FROM ExpenseLog WHERE ProjectID = ? AND EmployeeID = ? AND ExpID = ?", _
            "SELECT isnull(SUM(aHours), 0) FROM TimeEntry WHERE ProjectID = ? AND EmployeeID = ? AND ActivityID = ?")
        If (pExcludeID & "").Trim <> "" Then
            cmd.CommandText &= IIf(pIsExpense <> 0, " AND ELID <> ?", " AND TEID <> ?")
            cmd.Parameters.AddWithValue("@ID", pExcludeID.Trim)
        End If
        pUsed = cmd.ExecuteScalar()
        cmd.Dispose()
    End Sub

    ''' <summary>
    ''' Whether a project that stops at its limit (Project.StopatLimit) has reached its contract
    ''' amount (ProjectConAmt) with the billable amounts recorded on it (expenses' charge amounts,
    ''' time entries' hours at their bill rates), so that a billable entry (pBillable -1) may not be
    ''' recorded; pMessage then says so. pFSExpID: the project's expense fee schedule.
    ''' </summary>
    Public Function gp_CheckLockContractAmount(ByVal pSession As SessionState.HttpSessionState, ByVal pProjectID As String, ByVal pCN As OleDbConnection, ByRef pBillable As Short, ByRef pMessage As String, ByRef pFSExpID As String) As Boolean
        Dim t As New DataTable
        Dim da As New OleDbDataAdapter("SELECT FSExpID, StopatLimit, ProjectConAmt, (SELECT isnull(SUM(ELChgAmt), 0) FROM ExpenseLog WHERE ExpenseLog.ProjectID = Project.ProjectID AND ELBillable = -1) + " & _
            "(SELECT isnull(SUM(TEHours * TEBillRate), 0) FROM TimeEntry WHERE TimeEntry.ProjectID = Project.ProjectID AND TEBill = -1) AS Recorded FROM Project WHERE ProjectID = ?", pCN)
        da.SelectCommand.Parameters.AddWithValue("@ProjectID", pProjectID)
        da.Fill(t)
        da.Dispose()
        If t.Rows.Count = 0 Then Return False
        pFSExpID = t.Rows(0)("FSExpID") & ""
        If pBillable <> -1 OrElse t.Rows(0)("StopatLimit") & "" <> "-1" OrElse Val(t.Rows(0)("ProjectConAmt") & "") <= 0 Then Return False
        If CDec(t.Rows(0)("Recorded")) < CDec(t.Rows(0)("ProjectConAmt")) Then Return False
        pMessage = "The contract amount of " & CDec(t.Rows(0)("ProjectConAmt")) & " for this project has been reached (" & CDec(t.Rows(0)("Recorded")) & " recorded).\n" & _
            "The settings for this project prevent recording billable entries beyond it."
        Return True
    End Function

End Module
