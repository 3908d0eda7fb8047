Imports System.Data.OleDb
Imports CrystalDecisions.CrystalReports.Engine
Imports System.Web

Partial Public Class Report_View

    ''' <summary>
    ''' The reports navigator's groups: the key that gp_OpenReportSelection hands over, the Session
    ''' right that opens the group (as in ReportsNavigator.fp_ImplementMainSecurity), then its reports.
    ''' </summary>
    Private Shared ReadOnly ReportGroups As String()() = { _
        New String() {"company_ReportItems", "giCompanyReports", "Expense Fee Schedule", "Service Fee Schedule", "Staff Performance", "Payroll Report", "Work In Hand Report", "Staff Performance by Project"}, _
        New String() {"expense_ReportItems", "giExpenseReports", "Expense Code Master File(Billable)", "Expense Code Master File(NonBillable)", "Expense Codes"}, _
        New String() {"Aging_ReportItems", "giAgingReports", "Aging Credit Balance", "Aging Report(120 Days)", "Aging Report"}, _
        New String() {"employee_ReportItems", "giEmployeeReports", "Employee Time Card Summary", "Employee Time Card Summary(Weekly)", "Employee Time Card Summary(Bi-Weekly)", "Employee Time Card Summary(Monthly)", "Employee Expense Report", "A-Hours B-Hours Comparison"}, _
        New String() {"billing_ReportItems", "giBillingReports", "Project Manager Billing Analysis", "Employee Default Bill Rates", "Write-Up,Write-Down Report by Project(Summary)"}, _
        New String() {"Activity_ReportItems", "giActivityReports", "Activity Codes Master File(NonBillable)", "Activity Codes Master File(Billable)", "Activity By Project(Detail)"}, _
        New String() {"project_ReportItems", "giProjectReports", "Project Billing Schedule", "Project Budget Comparison", "Project Management Report", "Project Master File (List)", "Project Summary by Activity", "Project Time and Expenses", "Project Time Records", "Project Expense Records"}, _
        New String() {"payment_ReportItems", "giPaymentReports", "Cash Receipts Journal", "Graph-Monthly Cash Receipts"}, _
        New String() {"client_ReportItems", "giClientReports", "Client Master File(List)", "Client Master File(Details)"}}

    ''' <summary>
    ''' Loads the report named by Session("Report_Name") (a template path for an invoice or bill, see
    ''' ff_SetReportFile) and the rows it selects into the viewer, and keeps the document in
    ''' Session("crReportDocument") for the post-backs. A navigator group shows the list of its
    ''' reports. Each report reads the rows of its subject table under the filters that are set
    ''' (and, printed from a page, the record that page holds); the same selection goes to the report
    ''' as its selection formula. False when the user may not see it or it can't be loaded.
    ''' </summary>
    Private Function InitCrystalViewer() As Boolean
        ' Appending an empty string turns a missing Session value into "", so the group search and
        ' the Select Case below never see Nothing.
        s_RName = Session("Report_Name") & ""
        Selection_Formula = String.Empty

        Dim group() As String = Nothing
        For Each g As String() In ReportGroups
            ' IndexOf = 0 matches a group key and > 1 matches a report of the group. For example,
            ' "Aging Report" is found at index 4 of the Aging row. Position 1 holds the Session
            ' right, so a name equal to it doesn't count. The loop doesn't stop at a match, so if
            ' a name sat in two rows the last one would win.
            If Array.IndexOf(g, s_RName) = 0 Or Array.IndexOf(g, s_RName) > 1 Then group = g
        Next
        ' Only names found in a navigator row are checked here; invoice and bill templates and
        ' names such as "Budget Details" go straight to loading. Access needs all three Session
        ' values: the group's own right, the reports right and read access.
        If Session("gb_SecurityOn") = True And group IsNot Nothing Then
            If Session(group(1)) = False Or Session("MainSecurity_REPORTS") = False Or Session("giAllowRead") = False Then
                Hide_Controls()
                message_SecurityOn()
                Return False
            End If
        End If

        ' Without CalledFrom the name is a navigator report and the file path is built from it.
        ' With the SQL provider, "Aging Report" becomes the app root plus Reports(SQL)\Aging
        ' Report(sql).rpt; otherwise it becomes Reports\Aging Report.rpt. With CalledFrom set,
        ' Report_Name itself is used as the file path.
        If Session("CalledFrom") & "" = "" Then
            ' UCase makes the provider test ignore case, so "sql" and "Sql" also pick the SQL
            ' folder.
            If UCase(Session("gs_DataProvider")) = "SQL" Then
                Session("s_FileName") = Request.PhysicalApplicationPath & "Reports(SQL)\" & s_RName & "(sql).rpt"
            Else
                Session("s_FileName") = Request.PhysicalApplicationPath & "Reports\" & s_RName & ".rpt"
            End If
        Else
            Session("s_FileName") = s_RName
        End If
        crReportDocument.Load(CStr(Session("s_FileName")))
        ' The company name is wrapped in single quotes so the formula reads it as a string
        ' literal. It is set only when ChkFieldinReport accepts the CompanyName field.
        If ChkFieldinReport("CompanyName") Then crReportDocument.DataDefinition.FormulaFields("CompanyName").Text = "'" & FormulaText(Session("gs_CoName")) & "'"

        Dim dt As New DataTable
        ' Only the group key itself shows the list. A report name that merely belongs to the group
        ' goes to the else branch and reads its data.
        If group IsNot Nothing AndAlso group(0) = s_RName Then
            dt.Columns.Add("Report")
            ' The loop starts at 2 to skip the key and the Session right. The project group thus
            ' yields eight rows in a single Report column.
            For i As Integer = 2 To group.Length - 1
                dt.Rows.Add(group(i))
            Next
        Else
            Dim lsTable As String = String.Empty
            Dim lsWhere As String = String.Empty
            Dim lsKey As String = String.Empty
            Dim loKey As Object = Nothing
            ' Each case sets the table to read. Only the two single-project reports and the two
            ' calling pages set a key, and only the billable/non-billable master files add a fixed
            ' lsWhere clause.
            Select Case s_RName
                Case "Project Master File (Details)", "Project Account Summary"
                    lsTable = "Project" : lsKey = "ProjectID" : loKey = Session("ProjectID")
                Case "Work In Hand Report", "Project Billing Schedule", "Project Budget Comparison", "Project Management Report", "Project Master File (List)", "Project Manager Billing Analysis", "Write-Up,Write-Down Report by Project(Summary)"
                    lsTable = "Project"
                Case "Staff Performance", "Staff Performance by Project", "Payroll Report", "Employee Time Card Summary", "Employee Time Card Summary(Weekly)", "Employee Time Card Summary(Bi-Weekly)", "Employee Time Card Summary(Monthly)", "A-Hours B-Hours Comparison", "Activity By Project(Detail)", "Project Summary by Activity", "Project Time and Expenses", "Project Time Records"
                    lsTable = "TimeEntry"
                Case "Employee Expense Report", "Project Expense Records"
                    lsTable = "ExpenseLog"
                Case "Employee Default Bill Rates"
                    lsTable = "Employee"
                Case "Client Master File(List)", "Client Master File(Details)"
                    lsTable = "Client"
                Case "Activity Codes Master File(Billable)", "Activity Codes Master File(NonBillable)"
                    ' The suffix picks the flag value: "(Billable)" selects ActivityBillable = -1
                    ' and "(NonBillable)" selects 0. lsWhere starts with AND so it can follow the
                    ' WHERE 1 = 1 below.
                    lsTable = "Activity" : lsWhere = IIf(s_RName.EndsWith("(Billable)"), " AND ActivityBillable = -1", " AND ActivityBillable = 0")
                Case "Expense Code Master File(Billable)", "Expense Code Master File(NonBillable)"
                    lsTable = "Expense" : lsWhere = IIf(s_RName.EndsWith("(Billable)"), " AND ExpBillable = -1", " AND ExpBillable = 0")
                Case "Expense Codes"
                    lsTable = "Expense"
                Case "Service Fee Schedule"
                    lsTable = "FeeScheduleDetail"
                Case "Expense Fee Schedule"
                    lsTable = "FeeScheduleDetailExp"
                Case "Aging Credit Balance", "Aging Report(120 Days)", "Aging Report", "Account Transaction Details"
                    lsTable = "TransactionTable"
                Case "Cash Receipts Journal", "Graph-Monthly Cash Receipts"
                    lsTable = "Payment"
                Case "Budget Details"
                    lsTable = "Budget"
                Case Else
                    ' Unlisted names are accepted only from the invoice review page (rows of one
                    ' invoice number) or the bill review page (time entries of one project).
                    ' Otherwise the name is shown HTML-encoded and the method returns False.
                    If Session("CalledFrom") = "Billing\InvReview.aspx" Then
                        lsTable = "TransactionTable" : lsKey = "TransactionInvNum" : loKey = Session("IR_InvNum")
                    ElseIf Session("CalledFrom") = "Billing\BReview.aspx" Then
                        lsTable = "TimeEntry" : lsKey = "ProjectID" : loKey = Session("BR_TEDProjectID")
                    Else
                        Label1.Text = "Report not found: " & HttpUtility.HtmlEncode(s_RName)
                        Hide_Controls()
                        Return False
                    End If
            End Select

            ' The command text is filled in at the end. The adapter uses the shared Session
            ' connection and is disposed in the Finally below.
            Dim da As New OleDbDataAdapter("", CType(Session("cnGlobal"), OleDbConnection))
            ' WHERE 1 = 1 lets every later clause start with AND, whether or not another clause
            ' came first. lsTable always comes from the fixed cases above.
            Dim lsSQL As String = "SELECT * FROM " & lsTable & " WHERE 1 = 1" & lsWhere
            ' OleDb binds ? markers by position, not by name. The key parameter must therefore be
            ' added before any filter parameter, matching its place in the text.
            If lsKey <> "" Then
                lsSQL += " AND " & lsTable & "." & lsKey & " = ?"
                da.SelectCommand.Parameters.AddWithValue("@" & lsKey, loKey & "")
                ' The report gets the same key as its selection formula, e.g. {Project.ProjectID}
                ' = 'P-100' for ProjectID P-100. A missing key becomes ''.
                Selection_Formula = "{" & lsTable & "." & lsKey & "} = '" & FormulaText(loKey) & "'"
            End If

            ' The filter columns of each subject table (project, client, employee, two dates).
            Dim lsColumns() As String = {"", "", "", "", ""}
            ' Tables not listed here (Activity, Expense, the two fee schedules and Budget) keep
            ' five empty columns, so no filter applies to them.
            Select Case lsTable
                Case "Project" : lsColumns = New String() {"ProjectID", "ClientID", "EmployeeID", "", ""}
                Case "TimeEntry" : lsColumns = New String() {"ProjectID", "", "EmployeeID", "TEDate", ""}
                Case "ExpenseLog" : lsColumns = New String() {"ProjectID", "", "EmployeeID", "ELDate", ""}
                Case "Employee" : lsColumns = New String() {"", "", "EmployeeID", "", ""}
                Case "Client" : lsColumns = New String() {"", "ClientID", "EmployeeID", "", ""}
                Case "TransactionTable" : lsColumns = New String() {"ProjectID", "ClientID", "EmployeeID", "TransactionDate", "InvoiceDate"}
                Case "Payment" : lsColumns = New String() {"", "ClientID", "", "PayDate", ""}
            End Select
            hash = "#"
            date1a = Session("DateFilter1a") & "" : date1b = Session("DateFilter1b") & ""
            date2a = Session("DateFilter2a") & "" : date2b = Session("DateFilter2b") & ""
            ' Entry i is true only when the table has column i and its filter helper returns text
            ' for the qualified name. AndAlso keeps a helper from being called for an empty
            ' column; for example, TimeEntry never calls filterClientID.
            Dim llApplied() As Boolean = { _
                lsColumns(0) <> "" AndAlso filterProjectID(lsTable & "." & lsColumns(0)) <> "", _
                lsColumns(1) <> "" AndAlso filterClientID(lsTable & "." & lsColumns(1)) <> "", _
                lsColumns(2) <> "" AndAlso filterEmployeeID(lsTable & "." & lsColumns(2)) <> "", _
                lsColumns(3) <> "" AndAlso filterDate1(lsTable & "." & lsColumns(3)) <> "", _
                lsColumns(4) <> "" AndAlso filterDate2(lsTable & "." & lsColumns(4)) <> ""}
            ' This array is index-aligned with lsColumns: entry i names the Session pair holding
            ' column i's bounds, e.g. DateFilter1a and DateFilter1b for the fourth column.
            Dim lsBounds() As String = {"OtherFilter1", "OtherFilter2", "OtherFilter3", "DateFilter1", "DateFilter2"}
            For i As Integer = 0 To 4
                If llApplied(i) Then
                    ' Each applied filter adds one BETWEEN with two parameters, in the same order
                    ' as its markers. For example, Payment with a date filter appends AND
                    ' Payment.PayDate BETWEEN ? AND ?, bound to DateFilter1a and then
                    ' DateFilter1b.
                    lsSQL += " AND " & lsTable & "." & lsColumns(i) & " BETWEEN ? AND ?"
                    da.SelectCommand.Parameters.AddWithValue("@" & lsBounds(i) & "a", Session(lsBounds(i) & "a") & "")
                    da.SelectCommand.Parameters.AddWithValue("@" & lsBounds(i) & "b", Session(lsBounds(i) & "b") & "")
                End If
            Next
            ' ORDER BY 1 sorts on the first column that SELECT * returns.
            da.SelectCommand.CommandText = lsSQL & " ORDER BY 1"
            ' A failing query shows the HTML-encoded error, hides the controls and returns False.
            ' Finally still disposes the adapter on that return.
            Try
                da.Fill(dt)
            Catch ex As Exception
                Label1.Text = gf_BuildHTMLErrMsg(HttpUtility.HtmlEncode(ex.Message))
                Hide_Controls()
                Return False
            Finally
                da.Dispose()
            End Try
        End If

        ' The formula is empty unless a key was set, so the group list and the filtered reports
        ' get no extra formula; their rows in dt are already filtered.
        crReportDocument.RecordSelectionFormula = Selection_Formula
        ' The document reads its rows from dt. For the group list that is a single Report column.
        crReportDocument.SetDataSource(dt)
        CrystalReportViewer1.ReportSource = crReportDocument
        Session("crReportDocument") = crReportDocument
        Return True
    End Function

End Class
