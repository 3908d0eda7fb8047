' Runs the actions of the invoice review page on the invoice selected in the grid gridIR, using
' the DataTable cached in Session("dtIR") and the connection in Session("cnGlobal"). Each action
' finds its data row by the Row value shown in the grid's first cell, so the cached table must
' still match the grid that was rendered. The actions reverse an invoice, post it or give a draft
' its final number, change an invoice number, and copy the selected row into session values that
' choose an invoice report. Messages go to the browser as script blocks registered under the
' single key "Alert Message". Option Strict Off lets session objects be used directly as
' connections, tables and Booleans.
Option Strict Off
Option Explicit On

Imports System.Web.UI.WebControls

Partial Public Class InvReview
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

#Region " Functions "

    Private Shared Function ff_JsStringEncode(ByVal value As String) As String
        Dim sb As New System.Text.StringBuilder
        For Each c As Char In value
            If Char.IsLetterOrDigit(c) OrElse c = " "c Then
                sb.Append(c)
            Else
                sb.Append("\u").Append(AscW(c).ToString("x4"))
            End If
        Next
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Due date is the invoice date plus the grace days of the payment term. The term comes from
    ''' the Project row for an ordinary invoice and from the Client row for a joint one. When no
    ''' term is set, 30 days are used.
    ''' </summary>
    Private Function ff_getDueDate(ByVal isJoint As Boolean, ByVal Proj As String, ByVal client As String, ByVal invDate As Date) As Date

        Dim recExist As Boolean = True
        Dim oCmd As New OleDb.OleDbCommand
        Dim intGraceDays As Integer
        Dim strTermID As String
        Dim daDueDate As Date

        oCmd.Connection = Session("cnGlobal")

        ' recExist is always True, so the ElseIf is taken for every joint invoice and one of the
        ' two queries is always set.
        If isJoint = False Then
            oCmd.CommandText = "Select TermID from Project Where ProjectID='" & Replace(Proj, "'", "''") & "'"
        ElseIf isJoint = recExist Then
            oCmd.CommandText = "Select TermID from Client Where ClientID='" & Replace(client, "'", "''") & "'"
        End If
        ' A NULL TermID comes back as DBNull, whose text is empty, so it falls to the 30-day
        ' default below.
        strTermID = oCmd.ExecuteScalar.ToString

        If strTermID <> "" Then
            ' The term key is written in braces. It is left unquoted when the provider setting
            ' reads JET and quoted as text for any other provider.
            If Session("gs_DataProvider").ToString.ToUpper = "JET" Then
                oCmd.CommandText = "Select GraceDays from TermsTable Where TermID={" & strTermID & "}"
            Else
                oCmd.CommandText = "Select GraceDays from TermsTable Where TermID='{" & strTermID & "}'"
            End If
            intGraceDays = CInt(oCmd.ExecuteScalar)
            ' invDate is turned into text and parsed back, so only the day moves: day 1 with 15
            ' grace days gives day 16.
            daDueDate = DateAdd(DateInterval.Day, intGraceDays, Date.Parse(invDate))
        Else
            daDueDate = DateAdd(DateInterval.Day, 30, Date.Parse(invDate))
        End If

        Return daDueDate

    End Function

    '****** Navigate to Home and Reset the variables
    Private Sub fp_NavigateToHome()
        ' Errors are skipped so that session entries that were never set, or a failure while
        ' saving display settings, do not stop the logout script below from being registered.
        On Error Resume Next
        Session("dtIR") = Nothing
        Session("IR_ProjectID") = Nothing
        Session("IR_ContractType") = Nothing
        Session("IR_InvNum") = Nothing
        Session("IR_TransID") = Nothing
        Session("IR_IsJointInv") = Nothing
        Session("IR_IsManualInv") = Nothing

        Session("IR_EmployeeListSortField") = Nothing
        Session("IR_ProjectListSortField") = Nothing
        Session("IR_ClientListSortField") = Nothing
        Session("IR_LastSortField") = Nothing
        Session("IR_LastSortOrder") = Nothing

        Session("IR_ProjectInvoiceType") = Nothing
        Session("IR_ProjectInvoiceFile") = Nothing

        fp_SaveDisplaySettings()

        MaintainScrollPositionOnPostBack = False
        ' ClientScript emits only the first block registered for a given type and key, so this
        ' script is dropped if an alert was already registered in the same request.
        Page.ClientScript.RegisterClientScriptBlock(GetType(InvReview), "Alert Message", "<script language=Javascript> LogoutNavigator(); </script>")
    End Sub

    ''' <summary>
    ''' Writes each grid row's invoice number from the cached table into that row's txtInvoiceNo
    ''' text box. This relies on the first cell's text matching exactly one Row value in
    ''' Session("dtIR").
    ''' </summary>
    Private Sub fp_FillInvNoGridColumn()
        Dim dtTemp As DataTable
        Dim foundRows() As DataRow
        Dim i As Integer
        dtTemp = Session("dtIR")

        For i = 0 To gridIR.Items.Count - 1
            foundRows = dtTemp.Select("Row=" & gridIR.Items(i).Cells(0).Text)
            fp_SetTemplateCellValue(i, "txtInvoiceNo", foundRows(0).Item("Inv#"))
        Next

    End Sub
    Private Sub fp_ReverseInvoice()
        ' With Option Strict Off, an unset session entry compares equal to False, so a missing
        ' permission also blocks the reversal.
        If Session("AllowtoReverseInvs_IR") = False Then
            Page.ClientScript.RegisterClientScriptBlock(GetType(InvReview), "Alert Message", "<script language=Javascript> alert('You don\'t have VelroVio Permission to Reverse Invoice(s).'); </script>")
            Exit Sub
        End If

        Dim dtRows() As DataRow
        If gridIR.SelectedIndex < 0 Then
            Page.ClientScript.RegisterClientScriptBlock(GetType(InvReview), "Alert Message", "<script language=Javascript> alert('Nothing selected.'); </script>")
            Exit Sub
        End If

        '*************************************************************************
        '****** Reverse invoice
        Dim lRecCount As Integer = 0
        Dim strTransactionInvSendBill As String
        Dim strTransactionJointInv As String
        Dim strTransactionInvNum As String
        Dim strTransactionID As String
        Dim dtTemp As DataTable
        dtTemp = Session("dtIR")

        '*****************************************
        '****** Gather transaction information
        dtRows = dtTemp.Select("Row=" & gridIR.Items(gridIR.SelectedIndex).Cells(0).Text)
        strTransactionInvSendBill = dtRows(0).Item("TransactionInvSendBill") & ""
        strTransactionInvNum = dtRows(0).Item("Inv#") & ""
        strTransactionID = dtRows(0).Item("TransactionID") & ""
        strTransactionJointInv = dtRows(0).Item("TransactionJointInv") & ""
        ' An empty joint flag becomes "0" so that CBool below reads it as False instead of failing
        ' on an empty string.
        If strTransactionJointInv.Trim = "" Then strTransactionJointInv = "0"

        lRecCount = 0

        '****** Reverse the invoice
        lRecCount = CInt(ff_Reverse(0, strTransactionInvNum, strTransactionID, CBool(strTransactionJointInv)))

        ' On failure ff_Reverse has already shown its own alert, so nothing more is done here.
        If lRecCount = -1 Then

            '****** Refresh the screen based on the Filter
            fp_RetrieveInvoices()
            If gridIR.Items.Count > 0 Then
                gridIR.SelectedIndex = 0
            End If
            Page.ClientScript.RegisterClientScriptBlock(GetType(InvReview), "Alert Message", "<script language=Javascript> alert('Selected Invoice(s) were Reversed Successfully!'); </script>")

        End If

    End Sub
    ''' <summary>
    ''' Finds a text box in a grid row by its unique name, which numbers grid items from ctl03 and
    ''' pads single digits with a zero. Row 2 gives "gridIR$ctl05$txtInvoiceNo" and row 8 gives
    ''' "gridIR$ctl11$txtInvoiceNo". If no control matches, nothing is written.
    ''' </summary>
    Private Sub fp_SetTemplateCellValue(ByVal rowID As Integer, ByVal controlName As String, ByVal value As Object)
        Dim tmpControl As TextBox
        If rowID < 7 Then
            tmpControl = CType(FindControl("gridIR$ctl0" & CInt(rowID + 3) & "$" & controlName), TextBox)

        Else
            tmpControl = CType(FindControl("gridIR$ctl" & CInt(rowID + 3) & "$" & controlName), TextBox)
        End If

        If Not tmpControl Is Nothing Then
            tmpControl.Text = value
        End If
    End Sub
    ''' <summary>
    ''' Undoes an invoice. It first refuses if any transaction under the invoice number has a
    ''' payment. Then it deletes the invoice's transactions and sets the linked billing schedule
    ''' lines, expenses and time entries back to unbilled. The result stays False unless every step
    ''' completes.
    ''' </summary>
    Private Function ff_Reverse(ByVal CheckPayment As Integer, ByVal InvNum As String, ByVal TransactionID As String, ByVal Joint As Boolean) As Boolean

        Dim recExist As Boolean = True

        On Error GoTo ErrTag
        Dim strSelectWhereClause As String = String.Empty
        Dim strSQL As String = String.Empty
        Dim strOR As String = String.Empty
        Dim strTransactionSelect As String = String.Empty
        Dim cmdReader As OleDb.OleDbDataReader = Nothing
        Dim cmdCmd As OleDb.OleDbCommand = Nothing
        ff_Reverse = False

        'No Payments should exist for the invoice.
        strTransactionSelect = "SELECT TransactionTable.PayID FROM TRansactionTable "
        ' On the SQL provider, PayID is converted to text before it is compared with an empty
        ' string. Other providers compare it directly.
        If Session("gs_DataProvider").ToString.ToUpper = "SQL" Then
            strTransactionSelect += " WHERE ((CONVERT(VARCHAR(40),TransactionTable.PayID) <> '') AND (TransactionTable.PayID Is Not Null) "
        Else
            strTransactionSelect += " WHERE ((TransactionTable.PayID <> '') AND (TransactionTable.PayID Is Not Null) "
        End If
        strTransactionSelect += " AND (TransactionTable.TransactionInvNum = '" & Replace(InvNum.Trim, "'", "''") & "'));"
        ' This command object is reused for every later statement in the function, so it must be
        ' created here even when no payment is found.
        cmdCmd = New OleDb.OleDbCommand(strTransactionSelect, Session("cnGlobal"))
        cmdReader = cmdCmd.ExecuteReader
        ' A single row with a payment is enough to stop the reversal. The function returns False
        ' without touching any table.
        If cmdReader.Read Then
            strSQL = "Invoice #:" & InvNum.Trim & " can not be reversed until you delete the payments "
            strSQL += "associated with this invoice."
            Page.ClientScript.RegisterClientScriptBlock(GetType(InvReview), "Alert Message", "<script language=Javascript> alert('" & ff_JsStringEncode(strSQL) & "'); </script>")
            cmdReader.Close()
            cmdReader = Nothing
            cmdCmd = Nothing
            Exit Function
        End If
        cmdReader.Close()
        cmdReader = Nothing

        ' For an ordinary invoice, both the delete and the resets target its one TransactionID.
        If Joint = False Then
            strOR = " (TransactionID = '{" & Replace(TransactionID.Trim, "'", "''") & "}')"
            strSelectWhereClause = " WHERE (TransactionTable.TransactionID = '{" & Replace(TransactionID.Trim, "'", "''") & "}') "
        ElseIf Joint = recExist Then
            strTransactionSelect = "SELECT TransactionTable.TransactionID FROM TransactionTable WHERE TransactionInvNum = '" & Replace(InvNum.Trim, "'", "''") & "';"
            cmdCmd.CommandText = strTransactionSelect
            cmdReader = cmdCmd.ExecuteReader
            ' The IDs are collected before the delete below, because the delete removes the rows
            ' they are read from. Two IDs A and B give "(TransactionID = '{A}') OR (TransactionID
            ' = '{B}')".
            Do While cmdReader.Read
                If strOR <> "" Then
                    strOR = strOR & " OR "
                End If
                strOR = strOR & "(TransactionID = '{" & cmdReader("TransactionID").ToString & "}')"
            Loop
            cmdReader.Close()
            cmdReader = Nothing

            ' For a joint invoice the delete removes only rows without a PayID.
            strSelectWhereClause = " WHERE (TransactionTable.TransactionInvNum = '" & Replace(InvNum.Trim, "'", "''") & "' "
            strSelectWhereClause += " AND (TransactionTable.PayID is Null))"
        End If

        'Delete Transaction Table
        strTransactionSelect = "DELETE FROM TransactionTable "
        strTransactionSelect = strTransactionSelect & strSelectWhereClause & ";"
        cmdCmd.CommandText = strTransactionSelect
        cmdCmd.ExecuteNonQuery()

        'Reset Billing Schedule
        strTransactionSelect = "UPDATE BillingScheduleDetail "
        ' The three updates reuse the ID list built above, so they reach rows linked to
        ' transactions that the delete has already removed.
        strTransactionSelect += " SET TransactionID = Null, BSDStatus = Null "
        strTransactionSelect = strTransactionSelect & " WHERE (" & strOR & ");"
        cmdCmd.CommandText = strTransactionSelect
        cmdCmd.ExecuteNonQuery()

        'Reset Expenses
        strTransactionSelect = "UPDATE ExpenseLog "
        strTransactionSelect += " SET ELBilled = 'N', TransactionID = Null "
        strTransactionSelect = strTransactionSelect & " WHERE (" & strOR & ");"
        cmdCmd.CommandText = strTransactionSelect
        cmdCmd.ExecuteNonQuery()

        'Reset Time Entries
        strTransactionSelect = "UPDATE TimeEntry "
        strTransactionSelect += " SET TEBillStatus = 'N', TransactionID = Null "
        strTransactionSelect = strTransactionSelect & " WHERE (" & strOR & ");"
        cmdCmd.CommandText = strTransactionSelect
        cmdCmd.ExecuteNonQuery()

        ' Braces are stripped from the stored last number before a case-insensitive comparison. A
        ' stored "INV{105}" matches an invoice "inv105".
        Dim sInv As String = Replace(Replace(CStr(Session("LastInvNum")), "{", ""), "}", "")
        If UCase(sInv) = UCase(InvNum) Then
            Dim br As New BReview
            ' BReview's counter routine is called only when the reversed invoice is the last
            ' number issued.
            br.gf_AutoIncrement(Session("LastInvNum"), "LastInvNum", True, "INV", Session("cnGlobal"), UCase(Session("gs_UserID")))
            br.Dispose()
        End If


        ff_Reverse = True
        cmdCmd = Nothing
        Exit Function

' The error is shown, and the function returns False. Errors raised while closing the reader are
' ignored. Statements already run are not undone here.
ErrTag:
        strSQL = "Error! The invoice could not be reversed: " & Err.Description
        On Error Resume Next
        Page.ClientScript.RegisterClientScriptBlock(GetType(InvReview), "Alert Message", "<script language=Javascript> alert('" & ff_JsStringEncode(strSQL) & "'); </script>")
        If cmdReader.IsClosed = False Then
            cmdReader.Close()
        End If

        Exit Function
    End Function
    ''' <summary>
    ''' Handles posting for the selected row. A draft, whose number starts with "&lt;", gets the
    ''' next free invoice number and has IsDraft cleared. A non-draft has its bill flag set to 'B'
    ''' instead.
    ''' </summary>
    Private Sub fp_MarkPrinted()
        'The routine will update the Invoice Table as printed.
        'No report calls are made.

        Dim recExist As Boolean = True

        Dim strSelectWhereClause As String = String.Empty
        Dim strSQL As String = String.Empty

        Dim dtTemp As DataTable
        Dim dtRows() As DataRow
        Dim blnUpdated As Boolean

        Dim strTransactionInvSendBill As String
        Dim strTransactionInvNum As String
        Dim strTransactionID As String
        Dim blnJointInv As Boolean
        Dim objCon As OleDb.OleDbConnection

        If gridIR.SelectedIndex < 0 Then
            Page.ClientScript.RegisterClientScriptBlock(GetType(InvReview), "Alert Message", "<script language=Javascript> alert('Nothing selected.'); </script>")
            Exit Sub
        End If
        'Reaching this point means we have a selection
        blnUpdated = False
        dtTemp = Session("dtIR")

        '*************************************************
        '****** Get Invoice Number and Transaction Details
        dtRows = dtTemp.Select("Row=" & gridIR.Items(gridIR.SelectedIndex).Cells(0).Text)
        strTransactionInvSendBill = dtRows(0).Item("TransactionInvSendBill") & ""
        strTransactionInvNum = dtRows(0).Item("Inv#") & ""
        strTransactionID = dtRows(0).Item("TransactionID") & ""
        ' The joint flag is converted from text to Boolean, so the column must hold a value that
        ' converts, such as "True", "False", "0" or "1".
        blnJointInv = dtRows(0).Item("TransactionJointInv") & ""
        '**************************************************
        Dim blnInvoiceExists As Boolean
        ' Draft numbers are stored wrapped in "<" and ">" by fp_UpdateInvNo. This check also needs
        ' Inv# to be non-empty, because Substring(0, 1) fails on an empty string.
        If strTransactionInvNum.Substring(0, 1) = "<" Then
            blnInvoiceExists = True
        Else
            blnInvoiceExists = False
        End If

        ' For a joint invoice, every unpaid row with the same number is flagged, where unpaid
        ' means PayID is NULL or empty.
        If blnInvoiceExists = False Then
            '****** Prepare the where clause
            If blnJointInv = False Then
                '******** Not joint
                strSelectWhereClause = " WHERE (TransactionTable.TransactionID = '{" & Replace(strTransactionID, "'", "''") & "}') "
            ElseIf blnJointInv = recExist Then
                '******** Joint
                strSelectWhereClause = " WHERE (TransactionTable.TransactionInvNum = '" & Replace(strTransactionInvNum.Trim, "'", "''") & "' "
                strSelectWhereClause = strSelectWhereClause + " AND (TransactionTable.PayID is Null or TransactionTable.PayID =''))"
            End If
            strSQL = "UPDATE TransactionTable "
            strSQL += "SET TransactionTable.TransactionInvSendBillFlag = 'B' "
            strSQL = strSQL & strSelectWhereClause & ";"

            ' blnUpdated is set only on this branch, so the success alert appears only for
            ' non-draft posting.
            blnUpdated = True
            GlobalProcedures.gf_ExecuteQuery(CType(Session("cnGlobal"), OleDb.OleDbConnection), strSQL)
        Else
            Dim strNextInvNo As String = ff_funGetNextInvNo()
            ' An empty number means the counter could not be read; the draft keeps its number.
            If strNextInvNo = "" Then
                Page.ClientScript.RegisterClientScriptBlock(GetType(InvReview), "Alert Message", "<script language=Javascript> alert('Error! The next invoice number could not be made from the last invoice number.'); </script>")
                Exit Sub
            End If
            ' The number comes back as, for example, "INV{106}" and is stored as "INV106". Every
            ' row with the draft number is renamed, so all transactions of a joint draft move
            ' together.
            strNextInvNo = Replace(Replace(strNextInvNo, "{", ""), "}", "")
            strSQL = "UPDATE TransactionTable SET TransactionInvNum = '" & Replace(strNextInvNo, "'", "''") & "', IsDraft = 0 WHERE "
            strSQL += "TransactionInvNum = '" & Replace(strTransactionInvNum, "'", "''") & "';"

            objCon = CType(Session("cnGlobal"), OleDb.OleDbConnection)
            GlobalProcedures.gf_ExecuteQuery(objCon, strSQL)
        End If

        ' Only drafts trigger a reload of the grid, because only they change the displayed invoice
        ' number.
        If blnUpdated Then
            Page.ClientScript.RegisterClientScriptBlock(GetType(InvReview), "Alert Message", "<script language=Javascript> alert('Selected Invoice(s) were successfully Posted!'); </script>")
        End If
        If blnInvoiceExists Then
            fp_RetrieveInvoices()
        End If

    End Sub

    ''' <summary>
    ''' Copies the selected row's contract type, number, transaction, joint and manual flags and
    ''' report settings into session. When the row has no invoice file but has a contract type, it
    ''' picks a report setting. A manual invoice wins over a joint one, and both win over the
    ''' contract type.
    ''' </summary>
    Private Sub fp_FloodSessionVariables()
        '****************************************************
        '   THIS IS THE CRITICAL ROUTINE, DO NOT MODIFY
        '****************************************************
        Dim dtRows() As DataRow
        ' With Resume Next, a missing selection or missing column skips only the failing
        ' statement, so later session values can keep what they held before.
        On Error Resume Next


        '****** Go and get selected invoice
        dtRows = (CType(Session("dtIR"), DataTable)).Select("Row=" & gridIR.Items(gridIR.SelectedIndex).Cells(0).Text)
        ' These session values are read by code elsewhere on the page, so they must be written
        ' before any report for the invoice is opened.
        Session("IR_ContractType") = dtRows(0).Item("ProjectConType")
        Session("IR_InvNum") = dtRows(0).Item("Inv#")
        Session("IR_TransID") = dtRows(0).Item("TransactionID")
        Session("IR_IsJointInv") = CBool(dtRows(0).Item("TransactionJointInv"))
        Session("IR_IsManualInv") = CBool(dtRows(0).Item("TransactionManInv"))
        Session("IR_ProjectInvoiceType") = dtRows(0).Item("InvType") & ""
        Session("IR_ProjectInvoiceFile") = dtRows(0).Item("InvFile") & ""
        dtRows = Nothing

        '****************************************************
        '****** Get the report path based on the contract type
        '****************************************************
        If Session("IR_ProjectInvoiceFile") = "" Then
            ' The report type becomes "Custom" once the contract type is known, even when no case
            ' below matches.
            If Session("IR_ContractType") <> "" Then
                Session("IR_ProjectInvoiceType") = "Custom"
                If Session("IR_IsManualInv") = True Then
                    Session("IR_ProjectInvoiceFile") = GlobalProcedures.gf_GetSettings(CType(Session("cnGlobal"), OleDb.OleDbConnection), "MODULE_REPORTS_MANUALINV", "", False, "") & ""
                    Exit Sub
                End If

                If Session("IR_IsJointInv") = True Then
                    Session("IR_ProjectInvoiceFile") = GlobalProcedures.gf_GetSettings(CType(Session("cnGlobal"), OleDb.OleDbConnection), "MODULE_REPORTS_JOINTINV", "", False, "") & ""
                    Exit Sub
                End If

                ' "Recurring" has a setting of its own below. A contract type not listed leaves
                ' the file empty while the type is set to Custom.
                Select Case Session("IR_ContractType")
                    Case "Fixed", "Recurring With Cap", "Recurring + Expense"
                        Session("IR_ProjectInvoiceFile") = GlobalProcedures.gf_GetSettings(CType(Session("cnGlobal"), OleDb.OleDbConnection), "MODULE_REPORTS_FIXEDINV", "", False, "") & ""
                    Case "Hourly"
                        Session("IR_ProjectInvoiceFile") = GlobalProcedures.gf_GetSettings(CType(Session("cnGlobal"), OleDb.OleDbConnection), "MODULE_REPORTS_HOURLYINV", "", False, "") & ""
                    Case "Hourly Not to Exceed"
                        Session("IR_ProjectInvoiceFile") = GlobalProcedures.gf_GetSettings(CType(Session("cnGlobal"), OleDb.OleDbConnection), "MODULE_REPORTS_HNTEINV", "", False, "") & ""
                    Case "Marketing"
                        Session("IR_ProjectInvoiceFile") = GlobalProcedures.gf_GetSettings(CType(Session("cnGlobal"), OleDb.OleDbConnection), "MODULE_REPORTS_MARKETINGINV", "", False, "") & ""
                    Case "Overhead"
                        Session("IR_ProjectInvoiceFile") = GlobalProcedures.gf_GetSettings(CType(Session("cnGlobal"), OleDb.OleDbConnection), "MODULE_REPORTS_OVERHEADINV", "", False, "") & ""
                    Case "Percentage"
                        Session("IR_ProjectInvoiceFile") = GlobalProcedures.gf_GetSettings(CType(Session("cnGlobal"), OleDb.OleDbConnection), "MODULE_REPORTS_PERCENTAGEINV", "", False, "") & ""
                    Case "Recurring"
                        Session("IR_ProjectInvoiceFile") = GlobalProcedures.gf_GetSettings(CType(Session("cnGlobal"), OleDb.OleDbConnection), "MODULE_REPORTS_RECURRINGINV", "", False, "") & ""
                    Case "Retainer"
                        Session("IR_ProjectInvoiceFile") = GlobalProcedures.gf_GetSettings(CType(Session("cnGlobal"), OleDb.OleDbConnection), "MODULE_REPORTS_RNTEINV", "", False, "") & ""
                End Select
            End If
        End If
    End Sub
    ''' <summary>
    ''' Parses Session("LastInvNum") as prefix{number}suffix and counts up until the number is not
    ''' found in TransactionTable. The result keeps the braces. "INV{105}-A" tries "INV106-A", then
    ''' "INV107-A" if that one is taken, and returns "INV{107}-A". The session value is not changed
    ''' here.
    ''' </summary>
    Private Function ff_funGetNextInvNo() As String
        Dim strPrefix As String = String.Empty
        Dim strNumber As String = String.Empty
        Dim strSuffix As String = String.Empty
        Dim strNewInvNo As String = String.Empty
        Dim strTranNo As String = String.Empty
        Dim strNxtInvNo As String = String.Empty
        Dim strNextNo As String = String.Empty
        'Get next invoice number from the last invoice number.
        strNextNo = CStr(Session("LastInvNum"))


        Try
            ' If there is no "{", or no "}" after it, the parse is skipped and an empty string is
            ' returned. Callers treat an empty result as failure.
            Dim openBrace As Integer = strNextNo.IndexOf("{")
            If openBrace >= 0 Then
                Dim nEnd As Integer = strNextNo.IndexOf("}", openBrace)
                If nEnd > 0 And nEnd > openBrace Then
                    strPrefix = strNextNo.Substring(0, openBrace)          'Gets Prefix
                    ' The digits go through CInt, so leading zeros are lost: "{0099}" leads to
                    ' "100". Empty or non-numeric text throws, and the empty Catch then leaves the
                    ' result empty.
                    strNumber = strNextNo.Substring(openBrace + 1, nEnd - openBrace - 1)    'Gets Number
                    strSuffix = strNextNo.Substring(nEnd + 1)   'Gets Suffix

                    Dim bContinue As Boolean
                    Do
                        bContinue = False
                        strNumber = (CInt(strNumber) + 1).ToString
                        strNewInvNo = strPrefix & strNumber & strSuffix
                        ' An empty scalar result is taken to mean the number is free. The number
                        ' is looked up as stored, without braces.
                        strNxtInvNo = GlobalProcedures.gf_ExecuteQueryScalar("SELECT TransactionInvNum FROM TransactionTable WHERE TransactionInvNum ='" & Replace(strNewInvNo, "'", "''") & "';", CType(Session("cnGlobal"), OleDb.OleDbConnection))
                        If strNxtInvNo = "" Then
                            strTranNo = strPrefix & "{" & strNumber & "}" & strSuffix
                        Else
                            bContinue = True
                        End If
                    Loop While bContinue
                End If
            End If

        Catch ex As Exception
        Finally


        End Try

        strNextNo = strTranNo

        Return strTranNo
    End Function

#End Region

#Region " Update InvNo "

    ''' <summary>
    ''' Renames the selected invoice to the number typed in its grid text box. The new number must
    ''' be non-blank, different from the current one, on an invoice whose send flag is "Y", with no
    ''' payments, and not already in use. After the database update, the cached row is changed to
    ''' match.
    ''' </summary>
    Private Sub fp_UpdateInvNo()

        Dim dtTemp As DataTable = Session("dtIR")
        Dim rowsFound() As DataRow

        Try

            If gridIR.SelectedIndex < 0 Then
                Page.ClientScript.RegisterClientScriptBlock(GetType(InvReview), "Alert Message", "<script language=Javascript> alert('Nothing Selected.'); </script>")
                Exit Sub
            End If

            rowsFound = dtTemp.Select("Row=" & gridIR.Items(gridIR.SelectedIndex).Cells(0).Text)

            Dim tmpInvNo As String = ff_GetTemplateCellValue(gridIR.SelectedIndex, "txtInvoiceNo").Trim
            ' On each refusal below, the text box is reset to the stored number, so the grid does
            ' not show a number that was never saved. An unchanged number exits quietly.
            If tmpInvNo = "" Then
                Page.ClientScript.RegisterClientScriptBlock(GetType(InvReview), "Alert Message", "<script language=Javascript> alert('Invoice number cannot be blank.'); </script>")

                fp_SetTemplateCellValue(gridIR.SelectedIndex, "txtInvoiceNo", rowsFound(0).Item("Inv#"))
                Exit Sub
            ElseIf rowsFound(0).Item("Inv#") = tmpInvNo Then
                rowsFound = Nothing
                dtTemp.Dispose()
                Exit Sub
            ElseIf rowsFound(0).Item("TransactionInvSendBill").ToString <> "Y" Then
                Page.ClientScript.RegisterClientScriptBlock(GetType(InvReview), "Alert Message", "<script language=Javascript> alert('You can not change invoice number on a printed invoice.'); </script>")

                fp_SetTemplateCellValue(gridIR.SelectedIndex, "txtInvoiceNo", rowsFound(0).Item("Inv#"))
                Exit Sub
            End If

            Dim tmpTransID As String = rowsFound(0).Item("TransactionID")
            Dim strTransactionSelect As String = "SELECT TransactionTable.TransactionID FROM TransactionTable "
            Dim msg As String
            strTransactionSelect += " WHERE ((TransactionTable.PayID Is Not Null) "
            ' Any row of the invoice with a non-null PayID blocks the change. The query returns
            ' one TransactionID, and it is only checked for being non-empty.
            strTransactionSelect = strTransactionSelect & " AND (TransactionTable.TransactionInvNum = '" & Replace(rowsFound(0).Item("Inv#").ToString, "'", "''") & "'));"
            Dim rsTest As String = GlobalProcedures.gf_ExecuteQueryScalar(strTransactionSelect, Session("cnGlobal"))
            If rsTest <> "" Then
                msg = "Invoice #:" & rowsFound(0).Item("Inv#") & " can not be changed because there are payment(s) "
                msg += "associated with this invoice."
                Page.ClientScript.RegisterClientScriptBlock(GetType(InvReview), "Alert Message", "<script language=Javascript> alert('" & ff_JsStringEncode(msg) & "'); </script>")
                fp_SetTemplateCellValue(gridIR.SelectedIndex, "txtInvoiceNo", rowsFound(0).Item("Inv#"))
                Exit Sub
            End If

            ' When the draft box is checked, the number gets the draft markers: "1050" becomes
            ' "<1050>" and "<1050" becomes "<1050>".
            If chkDraftInv.Checked Then
                If Left(tmpInvNo, 1) <> "<" Then tmpInvNo = "<" & tmpInvNo
                If Right(tmpInvNo, 1) <> ">" Then tmpInvNo = tmpInvNo & ">"
            End If

            strTransactionSelect = "SELECT COUNT(*) FROM TransactionTable "
            strTransactionSelect = strTransactionSelect & " WHERE (TransactionTable.TransactionInvNum = '" & Replace(tmpInvNo, "'", "''") & "');"
            rsTest = GlobalProcedures.gf_ExecuteQueryScalar(strTransactionSelect, Session("cnGlobal"))
            ' The count is compared as text, so only an exact "0" lets the update go ahead.
            If rsTest <> "0" Then
                msg = "Invoice #:" & rowsFound(0).Item("Inv#") & " can not be changed because the new invoice number "
                msg = msg & Trim(tmpInvNo)
                msg += " you are trying to assign is already in use."
                Page.ClientScript.RegisterClientScriptBlock(GetType(InvReview), "Alert Message", "<script language=Javascript> alert('" & ff_JsStringEncode(msg) & "'); </script>")
                fp_SetTemplateCellValue(gridIR.SelectedIndex, "txtInvoiceNo", rowsFound(0).Item("Inv#"))
                Exit Sub
            Else
                strTransactionSelect = "UPDATE TransactionTable "
                strTransactionSelect = strTransactionSelect & " SET TransactionTable.TransactionInvNum = '" & Replace(Trim(tmpInvNo), "'", "''") & "' "
                strTransactionSelect = strTransactionSelect & " WHERE TransactionTable.TransactionInvNum = '" & Replace(rowsFound(0).Item("Inv#").ToString, "'", "''") & "';"
                ' Every transaction row with the old number is renamed, which keeps all rows of a
                ' joint invoice under one number.
                GlobalProcedures.gf_ExecuteQuery(CType(Session("cnGlobal"), OleDb.OleDbConnection), strTransactionSelect)
            End If

            ' The cached row is updated and the table is stored back in session, so later lookups
            ' by Row see the new number without reloading.
            rowsFound(0).BeginEdit()
            rowsFound(0).Item("Inv#") = Trim(tmpInvNo)
            rowsFound(0).EndEdit()

            Session("dtIR") = dtTemp
            Page.ClientScript.RegisterClientScriptBlock(GetType(InvReview), "Alert Message", "<script language=Javascript> alert('Invoice number was changed successfully!'); </script>")
        Catch ex As Exception
            'do nothing
        Finally
            ' Any exception in this routine is swallowed by the empty Catch, with no alert shown.
            dtTemp.Dispose()
            rowsFound = Nothing
        End Try

    End Sub

#End Region

End Class
