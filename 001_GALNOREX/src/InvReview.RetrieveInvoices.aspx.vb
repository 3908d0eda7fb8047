' Builds the invoice review list from the filter controls on the page. The checked boxes and
' selected list items become one SQL WHERE clause. A grouping query then counts the matching
' invoices, and a second query returns one aggregated row per invoice number. Each row is copied
' into the session DataTable under dtIR, with its balance, late fee, template, due date and
' overdue days worked out along the way. The table goes back to session, is bound to gridIR, and
' printed invoices are shown in blue. The open connection in cnGlobal and a dtIR table with the
' expected columns must already be in session.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Text
Imports System.Data.OleDb
Imports Microsoft.VisualBasic
Imports System.Math
Imports System.Globalization
Imports System.Web.Mail.SmtpMail
Imports System.Web.Mail.MailMessage
Imports CrystalDecisions.Web
Imports CrystalDecisions.Shared
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.CrystalReports.Engine


Partial Public Class InvReview
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState


#Region "Filters"

#End Region


#Region "Retrieve Invoice routine"

    ''' <summary>
    ''' Rebuilds the whole invoice list on each call. Filters are combined with AND in the order
    ''' they appear below. Any runtime error before the reader is closed jumps to RetrieveInv_Err,
    ''' which leaves the grid as it was.
    ''' </summary>
    Private Sub fp_RetrieveInvoices()
        On Error GoTo RetrieveInv_Err

        ' ---------------------------------------------------------------------
        'Purpose 	: This routine fills the invoice review grid with all the relevant 
        '               invoices, based on the parameters the users has specified.
        'Inputs		: 
        'Returns	: 
        'Assumes	: 
        'Side Effects   :
        ' ---------------------------------------------------------------------

        'variables for filters
        Dim s_strWhere As String = String.Empty
        ' Shared loop counter for every filter list and for the grid colouring loop at the end.
        Dim i As Integer = 0
        ' Never assigned before the read loop, so it starts at 0. It numbers each reader row,
        ' including rows that are later rejected, so the Row values kept in the table can have
        ' gaps.
        Dim i_Row As Integer

        ' Both keys are cleared at the start of each retrieval.
        Session("IR_ContractType") = Nothing
        Session("IR_TransID") = Nothing
        'first parse through the invoice review filters
        'Unprinted, printed, and draft

        If chkUnprinted.Checked = True And chkPrinted.Checked = False Then

            ' Only the Unprinted box is checked: keep flag 'Y'. When both boxes or neither are
            ' checked, no send-bill condition is added.
            s_strWhere = "(TransactionTable.TransactionInvSendBillFlag = 'Y') "

        End If

        ' Only the Printed box is checked: keep flag 'B'. The grid colouring at the end uses this
        ' same value.
        If chkUnprinted.Checked = False And chkPrinted.Checked = True Then

            s_strWhere = "(TransactionTable.TransactionInvSendBillFlag = 'B') "

        End If

        '' add to scope picked personal in charge

        Dim s_temp2 As String, arr_Strtemp As StringBuilder

        '' add 13 apr 2005

        '' add picked person to scope
        If chkPM.Checked = True Then
            ' Each entry's ID is the text before the first ";." marker, with single quotes doubled
            ' for the SQL literal. For example, two entries give 'A','B', with a trailing comma.
            ' If an entry lacks the marker, IndexOf returns -1, Substring throws, and control goes
            ' to the error handler.
            arr_Strtemp = New StringBuilder

            For i = 0 To getEmplyeeIds.Length - 1
                s_temp2 = getEmplyeeIds(i).ToString()
                arr_Strtemp.Append("'" & Replace(s_temp2.Substring(0, s_temp2.IndexOf(";.")), "'", "''") & "',")
            Next i
            s_temp2 = arr_Strtemp.ToString()
            ' An empty builder means nothing was picked, so no condition is added even though the
            ' box is checked.
            If s_temp2.Length > 0 Then
                'change next query to "if s_strwhere<>""" 
                If s_strWhere <> "" Then
                    s_strWhere = s_strWhere & " AND "
                End If
                s_strWhere = s_strWhere & "(Project.EmployeeID IN( "
                s_strWhere = s_strWhere & s_temp2
                ' Drops the trailing comma left by the loop. s_temp2 is the last text appended, so
                ' the last character of s_strWhere is that comma.
                s_strWhere = s_strWhere.Substring(0, s_strWhere.Length - 1) & ")) "
            End If
        End If

        ' add picked project to scope 
        If chkProj.Checked = True Then
            arr_Strtemp = New StringBuilder
            For i = 0 To getProjectIds.Length - 1
                s_temp2 = getProjectIds(i).ToString()
                arr_Strtemp.Append("'" & Replace(s_temp2.Substring(0, s_temp2.IndexOf(";.")), "'", "''") & "',")
            Next i

            s_temp2 = arr_Strtemp.ToString()
            ' Trimmed before the check, unlike the other lists. The comma-terminated text is never
            ' blank when anything was appended, so the result is the same.
            If s_temp2.Trim().Length > 0 Then
                'change next query to "if s_strwhere<>""" 
                If s_strWhere <> "" Then
                    s_strWhere = s_strWhere & " AND "
                End If
                s_strWhere = s_strWhere & "(Project.ProjectID IN("
                s_strWhere = s_strWhere & s_temp2
                s_strWhere = s_strWhere.Substring(0, s_strWhere.Length - 1) & ")) "
            End If

        End If

        ' add picked project group to scope

        If chkPG.Checked = True Then
            arr_Strtemp = New StringBuilder
            For i = 0 To lbPG.Items.Count - 1

                If lbPG.Items(i).Selected = True Then
                    s_temp2 = lbPG.Items(i).Text
                    ' Group list items use the ";. " marker, with a trailing space. Only selected
                    ' items count.
                    arr_Strtemp.Append("'" & Replace(s_temp2.Substring(0, s_temp2.IndexOf(";. ")), "'", "''") & "',")
                End If
            Next i
            s_temp2 = arr_Strtemp.ToString()
            If s_temp2.Length > 0 Then
                'change next query to "if s_strwhere<>""" 
                If s_strWhere <> "" Then
                    s_strWhere = s_strWhere & " AND "
                End If
                ' Group IDs are matched through a subquery on ProjectGroupDetail, so a project is
                ' kept if it belongs to any of the chosen groups.
                s_strWhere = s_strWhere & " (Project.ProjectID IN(SELECT ProjectGroupDetail.ProjectID FROM ProjectGroupDetail "
                s_strWhere = s_strWhere & " WHERE ProjectGroupDetail.PGID "
                s_strWhere = s_strWhere & " IN ("
                s_strWhere = s_strWhere & s_temp2

                ' Removes the trailing comma, then closes the IN list, the subquery and the outer
                ' bracket.
                s_strWhere = s_strWhere.Substring(0, s_strWhere.Length - 1) & "))) "
            End If
        End If

        ' add pich client to scope
        If chkClient.Checked = True Then
            arr_Strtemp = New StringBuilder
            For i = 0 To getClientIds.Length - 1
                s_temp2 = getClientIds(i).ToString()
                ' The ID is the text before ";.", quotes are doubled, and a missing marker sends
                ' control to the error handler.
                arr_Strtemp.Append("'" & Replace(s_temp2.Substring(0, s_temp2.IndexOf(";.")), "'", "''") & "',")
            Next i
            s_temp2 = arr_Strtemp.ToString()
            If s_temp2.Length > 0 Then
                'change next query to "if s_strwhere<>""" 
                If s_strWhere <> "" Then
                    s_strWhere = s_strWhere & " AND "
                End If
                s_strWhere = s_strWhere & "(Project.ClientID IN ("
                s_strWhere = s_strWhere & s_temp2
                s_strWhere = s_strWhere.Substring(0, s_strWhere.Length - 1) & ")) "
            End If
        End If

        ' add picked company group list item to search scope

        If chkCG.Checked = True Then
            arr_Strtemp = New StringBuilder
            For i = 0 To lbCG.Items.Count - 1

                If lbCG.Items(i).Selected = True Then
                    s_temp2 = lbCG.Items(i).Text
                    ' Same marker handling as the project group list.
                    arr_Strtemp.Append("'" & Replace(s_temp2.Substring(0, s_temp2.IndexOf(";. ")), "'", "''") & "',")
                End If
            Next i
            s_temp2 = arr_Strtemp.ToString()
            If s_temp2.Length > 0 Then
                'change next query to "if s_strwhere<>""" 
                If s_strWhere <> "" Then
                    s_strWhere = s_strWhere & " AND "
                End If
                ' Client group IDs resolve to client IDs through ClientGroupDetail.
                s_strWhere = s_strWhere & " (Project.ClientID IN(SELECT ClientGroupDetail.ClientID FROM ClientGroupDetail "
                s_strWhere = s_strWhere & " WHERE ClientGroupDetail.CGID "
                s_strWhere = s_strWhere & " IN ("
                s_strWhere = s_strWhere & s_temp2

                s_strWhere = s_strWhere.Substring(0, s_strWhere.Length - 1) & "))) "
            End If
        End If

        If chkDated.Checked = True Then

            Dim s_FromDate As String
            Dim s_ToDate As String

            ' CDate parses with the current culture, so the parts are put in the order that
            ' culture expects. Under a day-first pattern it is day/month/year; otherwise it is
            ' month/day/year.
            If DateTimeFormatInfo.CurrentInfo.ShortDatePattern.StartsWith("d") Then

                ' For example, day 5 and month 3 give "5/3/" plus the year under a day-first
                ' culture and "3/5/" plus the year otherwise, so CDate reads the same day either
                ' way.
                s_FromDate = ddFromDay.SelectedValue & "/" & ddFromMonth.SelectedValue & "/" & ddFromYear.SelectedValue
                s_ToDate = ddToDay.SelectedValue & "/" & ddToMonth.SelectedValue & "/" & ddToYear.SelectedValue

            Else

                s_FromDate = ddFromMonth.SelectedValue & "/" & ddFromDay.SelectedValue & "/" & ddFromYear.SelectedValue
                s_ToDate = ddToMonth.SelectedValue & "/" & ddToDay.SelectedValue & "/" & ddToYear.SelectedValue

            End If

            ' Single-line If statements here join the date range with AND, the same way as the
            ' block form above.
            If s_strWhere <> "" Then s_strWhere = s_strWhere & " AND "

            s_strWhere = s_strWhere & "(TransactionTable.InvoiceDate "


            Select Case UCase(Session("gs_DataProvider"))
                Case "SQL"
                    ' The times 00:00:00 and 23:59:59 make both end days inclusive. SQL Server
                    ' takes quoted literals, and every other provider gets #-delimited literals.
                    s_strWhere = s_strWhere & "BETWEEN '" & MakeUSDATE(CDate(s_FromDate))
                    s_strWhere = s_strWhere & " 00:00:00' AND '" & MakeUSDATE(CDate(s_ToDate))
                    s_strWhere = s_strWhere & " 23:59:59') "

                Case Else
                    s_strWhere = s_strWhere & "BETWEEN #" & MakeUSDATE(CDate(s_FromDate))
                    s_strWhere = s_strWhere & " 00:00:00# AND #" & MakeUSDATE(CDate(s_ToDate))
                    s_strWhere = s_strWhere & " 23:59:59#) "


            End Select
        End If

        If chkInv.Checked = True Then

            Dim s_InvNo As String
            'Get selected invoice numbers.

            arr_Strtemp = New StringBuilder

            For i = 0 To lbInvNo.Items.Count - 1

                If lbInvNo.Items(i).Selected = True Then
                    s_InvNo = lbInvNo.Items(i).Text
                    ' Invoice numbers are used as the whole item text, with no marker stripping.
                    arr_Strtemp.Append("'" & Replace(s_InvNo, "'", "''") & "',")
                End If

            Next i

            s_InvNo = arr_Strtemp.ToString()
            If s_InvNo.Length > 0 Then
                If s_strWhere <> "" Then
                    s_strWhere = s_strWhere & " AND "
                End If
                s_strWhere = s_strWhere & "(TransactionTable.TransactionInvNum IN("
                s_strWhere = s_strWhere & s_InvNo
                ' Drops the trailing comma and closes the IN list. There is no trailing space,
                ' which is harmless because the next condition starts with " AND ".
                s_strWhere = s_strWhere.Substring(0, s_strWhere.Length - 1) & "))"
            End If

        End If

        ' Exactly one draft condition is always appended, so s_strWhere is never empty after this
        ' block. The IsDraftInvs session flag records which mode was used.
        If chkDraftInv.Checked = True Then
            Session("IsDraftInvs") = True
            If s_strWhere <> "" Then s_strWhere = s_strWhere & " AND "
            ' Drafts are stored as -1. Non-drafts are 0 or NULL, so both are accepted in the other
            ' branch.
            s_strWhere = s_strWhere & "(TransactionTable.IsDraft = -1 ) "
        Else
            Session("IsDraftInvs") = False
            If s_strWhere <> "" Then s_strWhere = s_strWhere & " AND "
            s_strWhere = s_strWhere & "(TransactionTable.IsDraft = 0 OR TransactionTable.IsDraft Is Null) "
        End If

        'get only the invoice numbers, sorted by descending, and get count:

        Dim s_SQL2 As String

        ' Counting query: grouping by invoice number gives one row per invoice, and the RIGHT JOIN
        ' keeps transactions that have no payment.
        s_SQL2 = "SELECT TransactionTable.TransactionInvNum "
        s_SQL2 = s_SQL2 & "FROM Project INNER JOIN (Payment RIGHT JOIN TransactionTable ON Payment.PayID = TransactionTable.PayID) "
        s_SQL2 = s_SQL2 & "ON Project.ProjectID = TransactionTable.ProjectID "
        ' The bracket opened after WHERE is closed by the ")" after <>'0' below.
        s_SQL2 = s_SQL2 & "WHERE (" & s_strWhere & " "

        ' Always true at this point, because of the draft condition.
        If s_strWhere <> "" Then s_SQL2 = s_SQL2 & " AND "

        ' Users without the AllowRUDAllEmpData_IR right see only transactions whose EmployeeID
        ' equals their own user ID.
        If Session("AllowRUDAllEmpData_IR") = False Then
            s_SQL2 = s_SQL2 & "(TransactionTable.TransactionInvNum)<>'0') AND (TransactionTable.EmployeeID ='" & Replace(CStr(Session("gs_Userid") & ""), "'", "''") & "') "
        Else
            s_SQL2 = s_SQL2 & "(TransactionTable.TransactionInvNum)<>'0') "
        End If

        s_SQL2 = s_SQL2 & "GROUP BY TransactionTable.TransactionInvNum "

        s_SQL2 = s_SQL2 & "ORDER BY TransactionTable.TransactionInvNum DESC; "

        Dim Adapter As OleDbDataAdapter
        Dim ds As DataSet

        ' This query runs on its own OleDb connection built from gs_Connectstring, not on the
        ' shared cnGlobal connection.
        Adapter = New OleDbDataAdapter(s_SQL2, Session("gs_Connectstring").ToString)
        ds = New DataSet()

        ' Fetches at most 5001 rows, one more than the cap, so that going over 5000 can be
        ' detected without reading everything.
        Adapter.Fill(ds, 0, 5001, "Temp")
        Adapter.Dispose()

        ' fi_Rows holds the number of invoices to be listed, capped at 5000 below.
        fi_Rows = ds.Tables("Temp").Rows.Count

        If fi_Rows > 5000 Then

            Dim s_msg As String

            s_msg = "There are over ten thousand invoices. Web i will display\n"
            s_msg = s_msg & "the first 5000. Please use filters to narrow down your query\n"
            s_msg = s_msg & "results."

            ' The cap matches the n > 5000 exit in the read loop, so the table never holds more
            ' than 5000 invoices.
            fi_Rows = 5000

            ' The alert is registered under one key, so it appears once per response.
            Page.ClientScript.RegisterClientScriptBlock(GetType(InvReview), "Alert Message", _
                "<script language=Javascript> alert('" & s_msg & "'); </script>")

        End If

        'now write the actual sql:

        s_SQL2 = "SELECT TransactionTable.TransactionInvNum, Min(TransactionTable.InvoiceDate) AS cTransactionDate, "
        ' Main query: one aggregated row per invoice number. Sums give the totals, and Min or Max
        ' pick a single value for project-level and flag columns.
        s_SQL2 = s_SQL2 & "Max(TransactionTable.ProjectID) AS cProjectID, Max(Project.ProjectName) AS "
        ' On the SQL provider the transaction ID is cast to VARCHAR(40) before Max. Either way it
        ' is read with ToString later.
        If Session("gs_DataProvider").ToString.ToUpper() = "SQL" Then
            s_SQL2 = s_SQL2 & "cProjectName, Sum(TransactionTable.TransactionInvBillAmt) AS cNetAmount, Max(CONVERT(VARCHAR(40),TransactionTable.TransactionID)) AS cTransactionID, "
        Else
            s_SQL2 = s_SQL2 & "cProjectName, Sum(TransactionTable.TransactionInvBillAmt) AS cNetAmount, Max(TransactionTable.TransactionID) AS cTransactionID, "
        End If
        s_SQL2 = s_SQL2 & " Min(TransactionTable.TransactionInvSendBillFlag) AS cTransactionInvSendBillFlag, Min(TransactionTable.QBLinkID) AS cQBLinkID, "
        s_SQL2 = s_SQL2 & " Max(TransactionTable.TransactionInvBillAmt) as cMaxAmt, Max(TransactionTable.EmployeeID) as cMaxEmpID,"
        s_SQL2 = s_SQL2 & "Min(TransactionTable.TransactionJointInv) AS cTransactionJointInv,MAX(TransactionTable.LateFeeAmt) AS cTransactionLateFeeAmt, Sum(TransactionTable.TransactionPayLateFeeRecd) as cTransactionLateFeeRecd, Sum(TransactionTable.TransactionPayAmtApplied) "
        s_SQL2 = s_SQL2 & "AS TotPaid,  Max(Project.ProjectInvoiceType) AS cProjectInvoiceType, Max(Project.ProjectMIType) "
        s_SQL2 = s_SQL2 & "AS cProjectMIType, Max(Project.ProjectInvoiceFile) AS cProjectInvoiceFile, Max(Project.ProjectMIFile) "
        s_SQL2 = s_SQL2 & "AS cProjectMIFile, Max(Project.ProjectStatementType) AS cProjectStatementType, "
        s_SQL2 = s_SQL2 & "Max(Project.ProjectStatementFile) AS cProjectStatementFile, Max(Project.ProjectIRateDays) as cProjectIRateDays, "
        s_SQL2 = s_SQL2 & "Max(Project.ProjectIRate) as cProjectIRate, Max(Project.ProjectConType) as cProjectConType, "
        s_SQL2 = s_SQL2 & "Min(TransactionTable.TransactionManInv) as cTransactionManInv,  Max(Project.ProjectJointInvType) AS cProjectJointInvType, "
        s_SQL2 = s_SQL2 & "Max(Project.ProjectJointInvFile) AS cProjectJointInvFile, Min(Project.Email_Invoice) as cEmail_Invoice, Max(Project.ClientID) as cClientID, "
        s_SQL2 = s_SQL2 & "(Sum(TransactionTable.ServiceAmt) + Sum(TransactionTable.ExpAmt)) AS cAmount, "
        'the below 3 lines are added for GST calculation
        s_SQL2 = s_SQL2 & "Sum(TransactionTable.MainServiceTaxAmt) AS cMST, Sum(TransactionTable.MainExpenseTaxAmt) AS cMET, (Sum(TransactionTable.MainServiceTaxAmt)+Sum(TransactionTable.MainExpenseTaxAmt)) AS cTotalTax  "
        ' The FROM, WHERE, ownership and GROUP BY parts repeat the counting query, so both queries
        ' see the same invoices.
        s_SQL2 = s_SQL2 & "FROM Project INNER JOIN (Payment RIGHT JOIN TransactionTable ON Payment.PayID = TransactionTable.PayID) "
        s_SQL2 = s_SQL2 & "ON Project.ProjectID = TransactionTable.ProjectID "
        s_SQL2 = s_SQL2 & "WHERE (" & s_strWhere & " "


        If s_strWhere <> "" Then s_SQL2 = s_SQL2 & " AND "

        If Session("AllowRUDAllEmpData_IR") = False Then
            s_SQL2 = s_SQL2 & "(TransactionTable.TransactionInvNum)<>'0') AND (TransactionTable.EmployeeID ='" & Replace(CStr(Session("gs_UserID") & ""), "'", "''") & "') "
        Else
            s_SQL2 = s_SQL2 & "(TransactionTable.TransactionInvNum)<>'0') "
        End If

        s_SQL2 = s_SQL2 & "GROUP BY TransactionTable.TransactionInvNum "

        s_SQL2 = s_SQL2 & "ORDER BY TransactionTable.TransactionInvNum DESC; "

        Dim CmdInvoices As OleDbCommand
        Dim rsInvoices As OleDbDataReader

        ' to print contract type 20 sep 2004
        ' create a datatable to hold the invoices found from the query

        CmdInvoices = New OleDbCommand(s_SQL2, Session("cnGlobal"))
        ' The session table is reused, and column order matters: columns are filled both by index
        ' (0 to 34) and by name.
        _invoiceTable = Session("dtIR")
        ' Rows from any earlier retrieval are removed before refilling.
        _invoiceTable.Rows.Clear()

        rsInvoices = CmdInvoices.ExecuteReader()

        On Error GoTo RetrieveInv_Err

        Dim drInv As DataRow

        fi_LastRow = 0
        ' add user details in datatable
        Dim n As Short = 0

        ' n counts every reader row, kept or rejected, so at most 5000 rows are examined. Short is
        ' large enough for that limit.
        While rsInvoices.Read()
            n = n + 1
            If n > 5000 Then Exit While

            drInv = _invoiceTable.NewRow()

            drInv("Row") = i_Row
            i_Row += 1

            drInv(0) = "-1"
            drInv(1) = "0"

            ' Null sums, meaning no matching amounts, are stored as 0 so the balance arithmetic
            ' below works.
            drInv(6) = rsInvoices("cNetAmount")

            If IsDBNull(drInv(6)) Then
                drInv(6) = 0
            End If

            drInv(12) = rsInvoices("TotPaid")

            If IsDBNull(drInv(12)) Then
                drInv(12) = 0
            End If

            ' Balance = net billed minus total applied payments. For example, 100.00 minus 99.995
            ' gives 0.005, which is rounded to 0 below so the invoice counts as settled.
            drInv(13) = CDbl(drInv(6)) - CDbl(drInv(12))

            If IsDBNull(drInv(13)) Then
                drInv(13) = 0
            End If

            If Abs(CDbl(drInv(13))) < 0.01 Then
                drInv(13) = 0
            End If

            ' Only ISO checked: keep invoices with a positive balance. Only ISC checked: keep
            ' those under 0.01, which means zero or negative after the rounding above. Both or
            ' neither checked: keep all. A rejected row was never added to the table, so it is
            ' simply dropped.
            If chkISO.Checked = True And chkISC.Checked = False Then
                If drInv(13) <= 0 Then
                    drInv.RejectChanges()
                    GoTo NextInvoice
                End If
            ElseIf chkISO.Checked = False And chkISC.Checked = True Then
                If drInv(13) >= 0.01 Then
                    drInv.RejectChanges()
                    GoTo NextInvoice
                End If
            End If

            ' A NULL Max bill amount means no transaction on the invoice has a bill amount, so the
            ' invoice is skipped.
            If IsDBNull(rsInvoices("cMaxAmt")) Then
                drInv.RejectChanges()
                GoTo NextInvoice
            End If


            drInv("Late Fee") = 0

            drInv(7) = rsInvoices("cTransactionID").ToString
            drInv(8) = rsInvoices("cTransactionInvSendBillFlag") & ""
            ' A blank (NULL) joint flag is read as not joint.
            drInv(9) = If(IsDBNull(rsInvoices("cTransactionJointInv")), "0", rsInvoices("cTransactionJointInv") & "")
            drInv("TransactionManInv") = rsInvoices("cTransactionManInv") & ""

            drInv(11) = ""

            drInv(2) = rsInvoices("TransactionInvNum") & ""

            drInv(3) = rsInvoices("cTransactionDate") & ""

            drInv(4) = rsInvoices("cProjectID") & ""

            drInv("ProjectIRateDays") = rsInvoices("cProjectIRateDays") & ""
            drInv("ProjectIRate") = rsInvoices("cProjectIRate") & ""
            If CBool(drInv(9)) Then
                drInv(5) = "JOINT INV"
            Else
                drInv(5) = rsInvoices("cProjectName") & ""
            End If
            ' to print contract type 20 sep 2004
            drInv("ProjectConType") = rsInvoices("cProjectConType") & ""
            ' Blank invoice, joint and statement template types fall back to "Standard".
            drInv(15) = rsInvoices("cProjectInvoiceType") & ""
            If drInv(15) = "" Then
                drInv(15) = "Standard"
            End If

            drInv(16) = rsInvoices("cProjectInvoiceFile") & ""

            drInv(19) = rsInvoices("cProjectJointInvType") & ""
            If drInv(19) = "" Then
                drInv(19) = "Standard"
            End If

            drInv(20) = rsInvoices("cProjectjointInvFile") & ""

            drInv(17) = rsInvoices("cProjectStatementType") & ""
            If drInv(17) = "" Then
                drInv(17) = "Standard"
            End If

            drInv(18) = rsInvoices("cProjectStatementFile") & ""

            ' The field keeps the last row's manual-invoice file after the loop ends.
            fs_ProjectMIFile = rsInvoices("cProjectMIFile") & ""

            drInv(22) = rsInvoices("cClientID") & ""
            drInv(23) = rsInvoices("cMaxEmpID") & ""

            ' Manual invoices switch to the Custom template and use the project's MI file, or
            ' Session("ManInvDef") if that is blank. The joint block below runs afterwards, so for
            ' a joint manual invoice the joint template wins.
            If rsInvoices("cTransactionManInv") = True Then

                drInv(15) = "Custom"
                drInv(16) = fs_ProjectMIFile

                If Trim(drInv(16)) = "" Then

                    drInv(16) = Session("ManInvDef")

                End If

            End If

            If Not IsDBNull(rsInvoices("cTransactionLateFeeAmt")) Then

                ' The late fee is the largest fee on the invoice.
                drInv("Late Fee") = rsInvoices("cTransactionLateFeeAmt")

            Else

                drInv("Late Fee") = "0"

            End If

            If Not IsDBNull(rsInvoices("cTransactionLateFeeRecd")) Then

                drInv("LateFeeRecd") = rsInvoices("cTransactionLateFeeRecd")
                ' Received late fees are subtracted from that fee. For example, a fee of 25 with
                ' 10 received leaves 15.
                drInv("Late Fee") = CDec(drInv("Late Fee")) - rsInvoices("cTransactionLateFeeRecd")

            Else

                drInv("LateFeeRecd") = "0"

            End If

            ' For joint invoices, the Project ID value is copied into ProjIDJoint, pipe-separated
            ' if it already has text, and column 4 is then set to "JOINT INV". The joint template
            ' type and file replace the standard ones, and a blank file falls back to
            ' Session("JointInvDef").
            If CBool(drInv(9)) Then
                If drInv("ProjIDJoint") = "" Then
                    drInv("ProjIDJoint") = drInv("Project ID")
                Else
                    drInv("ProjIDJoint") += "|" & drInv("Project ID")
                End If

                drInv(4) = "JOINT INV"

                drInv(15) = drInv(19)
                drInv(16) = drInv(20)

                If Trim(drInv(16)) = "" Then

                    drInv(16) = Session("JointInvDef")

                End If

                'drInv(24) = ""

            End If

            drInv(21) = rsInvoices("cEmail_Invoice") & ""
            ' The invoice date text is reformatted to the short date form. The due date below
            ' reads the raw date from the reader, so it is not affected.
            drInv(3) = Format(drInv(3), "short date")

            ' Service plus expense total, followed by the two tax sums and their total. Each NULL
            ' is stored as 0.
            drInv(29) = rsInvoices("cAmount")

            If IsDBNull(drInv(29)) Then
                drInv(29) = 0
            End If

            drInv(30) = rsInvoices("cMST")
            If IsDBNull(drInv(30)) Then
                drInv(30) = 0
            End If

            drInv(31) = rsInvoices("cMET")
            If IsDBNull(drInv(31)) Then
                drInv(31) = 0
            End If

            drInv(32) = rsInvoices("cTotalTax")
            If IsDBNull(drInv(32)) Then
                drInv(32) = 0
            End If


            If CBool(drInv(9)) Then

                ' The due date comes from ff_getDueDate, called with the joint flag, project,
                ' client and invoice date. Both branches differ only in the flag.
                drInv(33) = ff_getDueDate(True, _
                    rsInvoices("cProjectID") & "", _
                    rsInvoices("cClientID") & "", _
                    CDate(rsInvoices("cTransactionDate") & ""))
                '    new cal for due date
            Else

                drInv(33) = ff_getDueDate(False, _
                    rsInvoices("cProjectID") & "", _
                    rsInvoices("cClientID") & "", _
                    CDate(rsInvoices("cTransactionDate") & ""))

            End If
            ' for overdued invoices


            If DateDiff(DateInterval.Day, CDate(drInv(33)), Today) > 0 Then

                ' Days past due counted from the due date to today. For example, a due date 10
                ' days ago gives 10. A due date today or in the future gives 0.
                drInv(34) = DateDiff(DateInterval.Day, CDate(drInv(33)), Today)

            Else

                drInv(34) = 0

            End If

            ' Only rows that pass every check reach this point. fi_LastRow counts them.
            _invoiceTable.Rows.Add(drInv)

            drInv = Nothing
            fi_LastRow = fi_LastRow + 1
NextInvoice:

        End While

        ' From here on errors are ignored instead of jumping to the handler, so a failure while
        ' binding or colouring never reaches RetrieveInv_Err.
        On Error Resume Next
        rsInvoices.Close()

        'add changes to datatable to the session object

        Session("dtIR") = _invoiceTable

        'now bind the grid to the datasource - dtIR

        gridIR.CurrentPageIndex = 0
        ' The grid goes back to the first page with nothing selected, so an index from the
        ' previous list cannot point at a different invoice.
        gridIR.SelectedIndex = -1     ' added 7 Nov 2005 - for deselecting a deleted item.


        ' The grid is bound to the table just saved in session.
        BindGrid(gridIR, CType(Session("dtIR"), DataTable))
        gridIR.SelectedIndex = -1

        ' For adding the invoice No to combo box after deleting the invoice.

        fp_FillInvNoGridColumn()

        On Error Resume Next
        'This may generate error for new user
        For i = 0 To gridIR.Items.Count - 1
            ' The first cell of each grid item holds the Row value, which finds the matching table
            ' row. Rows whose TransactionInvSendBill is "B", the printed flag, are drawn in blue.
            ' A failed lookup is skipped because of Resume Next.
            Dim arr_Rows As DataRow() = _invoiceTable.Select("Row=" & gridIR.Items(i).Cells(0).Text)

            If Trim(arr_Rows(0)("TransactionInvSendBill") & "") = "B" Then
                gridIR.Items(i).ForeColor = System.Drawing.Color.Blue
            End If
        Next

        ' This line is reached only when the earlier steps did not jump to the handler.
        rsInvoices = Nothing
        CmdInvoices = Nothing

        Exit Sub

RetrieveInv_Err:

        If Not rsInvoices Is Nothing Then
            If Not rsInvoices.IsClosed Then
                rsInvoices.Close()
            End If
        End If

        rsInvoices = Nothing
        CmdInvoices = Nothing

    End Sub

#End Region

#Region " global variables for routines "

#End Region

End Class
