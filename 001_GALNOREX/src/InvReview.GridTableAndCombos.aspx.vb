Imports System.Data.OleDb

Partial Public Class InvReview
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

#Region "Populate Grid Procedures"
    ''' <summary>
    ''' Restores the filter form in one of two ways. When Session("ShowOpenUnPrinted") is True,
    ''' every date is set to today. Otherwise the form is rebuilt from the user's saved
    ''' comma-separated IR_DisplaySettings string. In both branches the invoice combo and the
    ''' drop-down tables are loaded before any saved filter selection is applied.
    ''' </summary>
    Private Sub fp_GetLastUserInfo()
        ' Any assignment that fails, such as a saved index or value that a dropdown does not
        ' contain, is skipped and the next line runs, so one bad setting does not stop the rest of
        ' the form from loading.
        On Error Resume Next

        'Get last used setup information from the User table

        If Session("ShowOpenUnPrinted") = True Then
            ' In this mode the saved settings are not read. The from, to and late-fee dates are
            ' all set to today, and the row count and filter switch go back to their defaults.
            chkDated.Checked = False

            ddFromMonth.SelectedValue = Month(Now)
            ddFromDay.SelectedValue = Day(Now)
            ddFromYear.SelectedValue = Year(Now)

            ddToMonth.SelectedValue = Month(Now)
            ddToDay.SelectedValue = Day(Now)
            ddToYear.SelectedValue = Year(Now)

            ddLFMonth.SelectedValue = Month(Now)
            ddLFDay.SelectedValue = Day(Now)
            ddLFYear.SelectedValue = Year(Now)

            ddRows.SelectedIndex = 0
            chkFilters.Checked = False


            'Load the Invoice combo box
            fp_FillInvoiceCombos(chkDraftInv.Checked)
            'Fill all the combo boxes (except invoice no, of course - we 
            'don't want to save this each time, really...)
            Call fp_FloodDropDownCombos()

            ' Only "OPEN" and "UNPRINTED" tick a status box. Any other value leaves both unticked.
            If Session("ShowInvoiceType").ToString = "OPEN" Then
                chkISO.Checked = True
            ElseIf Session("ShowInvoiceType").ToString = "UNPRINTED" Then
                chkUnprinted.Checked = True
            End If
        Else
            ' Settings are stored per user under the upper-cased user ID. When nothing is saved,
            ' the default "0" is returned.
            Dim strUser As String = UCase(Session("gs_UserID"))
            Dim strDisplaySettings As String = gf_GetSettings(Session("cnGlobal"), "IR_DisplaySettings", "0", True, strUser)
            'Split the string into the respective values
            Dim tempsplit() As String = Split(strDisplaySettings, ",")
            ' Tokens are read by position. Tokens 0 to 11 are six pairs of a filter value followed
            ' by its flag. Tokens 12 to 17 are the from and to date indexes, 18 to 21 the status
            ' boxes, 22 draft, 23 rows, 24 filters, 25 to 27 the late-fee date and 28 the late-fee
            ' box. The default "0" gives UBound 0, so it falls to the Else branch.
            If UBound(tempsplit) > 2 Then
                'Set the values of the form
                chkDraftInv.Checked = tempsplit(22)

                'Load the Invoice combo box
                fp_FillInvoiceCombos(chkDraftInv.Checked)

                ' chkFilters is set before the combos are flooded because ff_GetDropDownDataTable
                ' reads chkFilters.Checked to decide whether to add the saved ID lists to its
                ' queries.
                chkFilters.Checked = tempsplit(24)

                'Fill all the combo boxes (except invoice no, of course - we 
                'don't want to save this each time, really...)
                Call fp_FloodDropDownCombos()

                ' "N" in the flag token marks a filter that is not in use. The token before the
                ' flag holds that filter's saved value.
                If tempsplit(1) <> "N" Then                'Invoice numbers
                    Call gp_SetFilterSettings(chkInv, lbInvNo, txtInvNo, tempsplit(0), tempsplit(1), True)
                End If
                If tempsplit(3) <> "N" Then                'Project IDs
                    Call gp_SetFilterSettings(chkProj, lstMatch, txtProj, tempsplit(2), tempsplit(3), False)
                End If
                If tempsplit(5) <> "N" Then                'Client IDs
                    Call gp_SetFilterSettings(chkClient, lbClient, txtClient, tempsplit(4), tempsplit(5), False)
                End If
                If tempsplit(7) <> "N" Then                'Client Group IDs
                    Call gp_SetFilterSettings(chkCG, lbCG, txtCG, tempsplit(6), tempsplit(7), False)
                End If
                If tempsplit(9) <> "N" Then                'Project Group IDs
                    Call gp_SetFilterSettings(chkPG, lbPG, txtPG, tempsplit(8), tempsplit(9), False)
                End If
                If tempsplit(11) <> "N" Then               'Project Manager IDs
                    Call gp_SetFilterSettings(chkPM, lbPM, txtPM, tempsplit(10), tempsplit(11), False)
                End If

                'Dates
                ddFromDay.SelectedIndex = tempsplit(12)
                ' Saved dates are restored by list position (SelectedIndex), while the today
                ' branches set them by SelectedValue.
                ddFromMonth.SelectedIndex = tempsplit(13)
                ddFromYear.SelectedIndex = tempsplit(14)

                ddToDay.SelectedIndex = tempsplit(15)
                ddToMonth.SelectedIndex = tempsplit(16)
                ddToYear.SelectedIndex = tempsplit(17)

                ' The saved tokens are text such as "True" or "False", and they are converted
                ' implicitly when assigned to Checked.
                chkISC.Checked = tempsplit(18)
                chkISO.Checked = tempsplit(19)
                chkUnprinted.Checked = tempsplit(20)
                chkPrinted.Checked = tempsplit(21)
                ddRows.SelectedIndex = tempsplit(23)

                'Set the Late Fee Date
                ddLFDay.SelectedIndex = tempsplit(25)
                ddLFMonth.SelectedIndex = tempsplit(26)
                ddLFYear.SelectedIndex = tempsplit(27)
                chkLateFee.Checked = tempsplit(28)
            Else
                'Set the values of the form
                ddFromMonth.SelectedValue = Month(Now)
                ' This branch is reached when the saved string has fewer than four tokens. It uses
                ' the same defaults as the ShowOpenUnPrinted branch but does not touch the status
                ' boxes.
                ddFromDay.SelectedValue = Day(Now)
                ddFromYear.SelectedValue = Year(Now)

                ddToMonth.SelectedValue = Month(Now)
                ddToDay.SelectedValue = Day(Now)
                ddToYear.SelectedValue = Year(Now)

                'Set the Late Fee Date
                ddLFMonth.SelectedValue = Month(Now)
                ddLFDay.SelectedValue = Day(Now)
                ddLFYear.SelectedValue = Year(Now)

                ddRows.SelectedIndex = 0
                chkFilters.Checked = False

                'Load the Invoice combo box
                fp_FillInvoiceCombos(chkDraftInv.Checked)

                'Fill all the combo boxes (except invoice no, of course - we 
                'don't want to save this each time, really...)
                Call fp_FloodDropDownCombos()
            End If

        End If
    End Sub
    ''' <summary>
    ''' Builds the empty schema for the review grid and stores it as Session("dtIR"). The sort,
    ''' paging and late-fee handlers read that table back and rebind from it. Columns added without
    ''' a type hold strings.
    ''' </summary>
    Private Sub fp_CreateGridTable()
        Dim dt As DataTable
        Dim cols As DataColumnCollection

        'Setting the DataGrid names to references cause the ones in here are too long..
        dt = New DataTable("IR")
        cols = dt.Columns
        cols.Add("Inv")
        cols.Add("Sta")
        cols.Add("Inv#")
        cols.Add("Date", Type.GetType("System.DateTime"))
        cols.Add("Project ID")
        cols.Add("Project Name")
        cols.Add("Net Amount", Type.GetType("System.Decimal"))
        'Hidden fields
        cols.Add("TransactionID")
        cols.Add("TransactionInvSendBill")
        cols.Add("TransactionJointInv")
        ' Row is the key that the late-fee handler uses to find the table row behind a grid line,
        ' through dt.Select("Row=" & cell 0).
        cols.Add("Row", Type.GetType("System.Decimal"))
        cols.Add("Memo")
        cols.Add("Paid", Type.GetType("System.Decimal"))
        cols.Add("Balance", Type.GetType("System.Decimal"))
        cols.Add("Late Fee", Type.GetType("System.Decimal"))
        cols.Add("InvType")
        cols.Add("InvFile")
        cols.Add("StatementType")
        cols.Add("StatementFile")
        cols.Add("JointInvType")
        cols.Add("JointInvFile")
        cols.Add("EmailFlag")
        cols.Add("Client ID")
        cols.Add("Emp ID")
        cols.Add("ProjectIRateDays")
        cols.Add("ProjectIRate")
        cols.Add("ProjectConType")
        cols.Add("LateFeeRecd")
        cols.Add("ProjIDJoint")
        ' Rows that never set ProjIDJoint hold "" rather than DBNull, so splitting it on "|" for
        ' joint invoices does not meet a null.
        dt.Columns("ProjIDJoint").DefaultValue = ""
        cols.Add("Amount", Type.GetType("System.Decimal"))
        cols.Add("MST", Type.GetType("System.Decimal"))
        cols.Add("MET", Type.GetType("System.Decimal"))
        cols.Add("Total Tax", Type.GetType("System.Decimal"))
        cols.Add("Due Date", Type.GetType("System.DateTime"))
        cols.Add("OverDue")
        cols.Add("TransactionManInv")
        ' Only the local collection reference is cleared. The table itself stays reachable through
        ' the session.
        cols = Nothing
        Session("dtIR") = dt
    End Sub
    Private Sub fp_SetControlSizes()
        'Purpose:       Sets sizes of list boxes and text boxes

        Me.lbInvNo.Style.Add("width", "120px")
        Me.lbInvNo.Style.Add("height", "128px")

        Me.lstMatch.Style.Add("width", "257px")
        Me.lstMatch.Style.Add("height", "128px")

        Me.lbClient.Style.Add("width", "257px")
        Me.lbClient.Style.Add("height", "128px")

        Me.lbCG.Style.Add("width", "194px")
        Me.lbCG.Style.Add("height", "128px")
        Me.lbPG.Style.Add("width", "194px")
        Me.lbPG.Style.Add("height", "128px")
        Me.lbPM.Style.Add("width", "194px")
        Me.lbPM.Style.Add("height", "128px")

        Me.txtInvNo.Style.Add("width", "120px")
        Me.txtProj.Style.Add("width", "120px")
        Me.txtClient.Style.Add("width", "120px")
        Me.txtPG.Style.Add("width", "120px")
        Me.txtCG.Style.Add("width", "120px")
        Me.txtPM.Style.Add("width", "120px")
    End Sub

    ''' <summary>
    ''' Project-group and client-group lists are bound directly. The client, project and employee
    ''' tables are only placed in the session for later lookups. This is rerun when chkFilters
    ''' changes because the queries depend on it.
    ''' </summary>
    Private Sub fp_FloodDropDownCombos()
        lbPG.DataSource = ff_GetDropDownDataTable("PG")
        lbPG.DataBind()
        lbCG.DataSource = ff_GetDropDownDataTable("CG")
        lbCG.DataBind()

        Session("InvReviewClientTableAJAX") = ff_GetDropDownDataTable("Client")

        ' The old project table is dropped first, so if the reload fails the session holds Nothing
        ' instead of stale data.
        Session("InvReviewProjectTableAJAX") = Nothing
        Session("InvReviewProjectTableAJAX") = ff_GetDropDownDataTable("Project")

        Session("InvReviewEmployeeTableAJAX") = ff_GetDropDownDataTable("PM")
    End Sub
    ''' <summary>
    ''' Returns a one-column table whose ID values have the form "key;. name". The ";." marker is
    ''' what fp_keepListsAlive looks for when it rebuilds lists from posted values. An unknown
    ''' tableName returns Nothing.
    ''' </summary>
    Private Function ff_GetDropDownDataTable(ByVal tableName As String) As DataTable
        Dim strSQL As String = String.Empty
        Dim HiddenCrit As Boolean = chkFilters.Checked
        Dim cn As OleDbConnection = Session("cnGlobal")
        Dim strUser As String = UCase(Session("gs_UserID"))
        Dim rowMax As Integer = Session("MaximumRecords")
        Dim dt As DataTable = Nothing
        Dim PreviousFilter As String
        Select Case tableName
            Case "PM"
                ' For example, EmployeeID "E1" with names "Ann" and "Lee" gives "E1;. Ann Lee".
                strSQL = "SELECT EmployeeID + ';. ' + EmpFName + ' ' + EmpLName as ID FROM Employee "
                strSQL = strSQL & "WHERE IsSub=0 "
                ' The employee filter is appended verbatim after "WHERE IsSub=0 ", so it must
                ' begin with its own connective such as AND.
                If Session("gs_EmpFilter") <> "" Then
                    strSQL = strSQL + Session("gs_EmpFilter")
                End If
                If HiddenCrit = True Then
                    Session("fs_EmployeeFilterList") = gf_GetSettings(cn, "EMP_FILTERS", "", True, strUser)

                    ' The saved list is spliced into IN(...) as stored, and only when the filter
                    ' box is on and the list is not empty.
                    If Session("fs_EmployeeFilterList") <> "" Then strSQL += "AND (EmployeeID IN(" & Session("fs_EmployeeFilterList") & ")) "

                End If
                ' The sort column comes from the session and defaults to the key column when none
                ' has been chosen.
                If Session("IR_EmployeeListSortField") = "" Then Session("IR_EmployeeListSortField") = "EmployeeID"
                strSQL += "ORDER BY " & Session("IR_EmployeeListSortField") & ";"
                dt = gf_GetDataTable(cn, strSQL, 0, 10, rowMax, True)
            Case "PG"
                ' For JET, null names are replaced through IIF(ISNULL(x)) because Access's ISNULL
                ' takes one argument. Other providers use the two-argument ISNULL. Without this, a
                ' null name would make the whole concatenated ID null.
                Select Case UCase(Session("gs_DataProvider"))
                    Case "JET"
                        strSQL = "SELECT PGID + ';. ' + IIF(ISNULL(PGName),'',PGName) AS ID FROM ProjectGroup  "
                    Case Else
                        strSQL = "SELECT PGID + ';. ' + ISNULL(PGName,'') AS ID FROM ProjectGroup  "
                End Select

                ' Project groups get no user filter and no ORDER BY.
                dt = gf_GetDataTable(Session("cnGlobal"), strSQL, 0, 10, Session("MaximumRecords"), True)

            Case "Project"
                strSQL = "SELECT ProjectID + ';. ' + ProjectName as ID FROM Project  "
                If HiddenCrit = True Then
                    Session("fs_ProjectFilterList") = gf_GetSettings(cn, "PROJ_FILTERS", "", True, strUser)
                    PreviousFilter = Session("fs_ProjectFilterList")
                    ' A trailing comma is trimmed so the IN list stays valid, for example "A,B,"
                    ' becomes "A,B".
                    If PreviousFilter.EndsWith(",") Then
                        PreviousFilter = PreviousFilter.Substring(0, PreviousFilter.Length - 1)
                    End If
                    Session("fs_ProjectFilterList") = PreviousFilter

                    ' The project query has no base WHERE, so the filter clause opens with WHERE
                    ' rather than AND.
                    If Session("fs_ProjectFilterList") <> "" Then strSQL += "WHERE (ProjectID IN(" & Session("fs_ProjectFilterList") & ")) "

                End If
                If Session("IR_ProjectListSortField") = "" Then Session("IR_ProjectListSortField") = "ProjectID"
                strSQL += "ORDER BY " & Session("IR_ProjectListSortField") & ";"
                dt = gf_GetDataTable(cn, strSQL, 0, 10, rowMax, True)

            Case "Client"

                Select Case UCase(Session("gs_DataProvider"))
                    Case "JET"
                        strSQL = "SELECT ClientID + ';. ' + IIF(ISNULL(ClientCompany),'',ClientCompany) AS ID FROM Client  "
                    Case Else
                        strSQL = "SELECT ClientID + ';. ' + ISNULL(ClientCompany,'') AS ID FROM Client  "
                End Select

                If HiddenCrit = True Then
                    Session("fs_ClientFilterList") = gf_GetSettings(cn, "CLIENT_FILTERS", "", True, strUser)
                    ' The clause starts with a space because the base query for clients has no
                    ' WHERE of its own.
                    If Session("fs_ClientFilterList") <> "" Then strSQL += " WHERE (ClientID IN(" & Session("fs_ClientFilterList") & ")) "
                End If
                If Session("IR_ClientListSortField") = "" Then Session("IR_ClientListSortField") = "ClientID"
                strSQL += "ORDER BY " & Session("IR_ClientListSortField") & ";"
                dt = gf_GetDataTable(cn, strSQL, 0, 10, rowMax, True)

            Case "CG"

                Select Case UCase(Session("gs_DataProvider"))
                    Case "JET"
                        strSQL = "SELECT CGID + ';. ' + IIF(ISNULL(CGName),'',CGName) AS ID FROM ClientGroup  "
                    Case Else
                        strSQL = "SELECT CGID + ';. ' + ISNULL(CGName,'') AS ID FROM ClientGroup  "
                End Select
                ' Client groups, like project groups, are loaded unfiltered and unsorted.
                dt = gf_GetDataTable(cn, strSQL, 0, 10, rowMax, True)

        End Select
        Return dt
    End Function
    ''' <summary>
    ''' Lists distinct invoice numbers other than '0', sorted. In draft mode only rows with IsDraft
    ''' = -1 are included. Otherwise rows with IsDraft 0 or Null are included, so rows with no draft
    ''' flag count as final. The table goes to the session and is not bound here.
    ''' </summary>
    Private Sub fp_FillInvoiceCombos(ByVal isDraft As Boolean)
        Dim sql As String
        If isDraft Then
            sql = " SELECT Distinct(TransactionInvNum) AS ID From TransactionTable WHERE TransactionInvNum <> '0' AND isDraft = -1 ORDER BY TransactionInvNum;"
        Else
            sql = " SELECT Distinct(TransactionInvNum) AS ID From TransactionTable WHERE TransactionInvNum <> '0'  AND ((IsDraft = 0) Or (IsDraft Is Null)) ORDER BY TransactionInvNum;"
        End If
        Session("InvReviewInvoiceTableAJAX") = gf_GetDataTable(Session("cnGlobal"), sql, 0, 10, Session("MaximumRecords"), True)
    End Sub
#End Region

End Class
