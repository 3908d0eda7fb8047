Imports System.Drawing.Color
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data.OleDb
Imports System
Imports System.Globalization
Imports System.Web.Mail
Imports System.Configuration
Imports System.Math
Imports CrystalDecisions.Web
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared


Partial Public Class ExpenseLogPage2
    Inherits System.Web.UI.Page


#Region "   Update   "
    ''' <summary>
    ''' Validates the expense-log form, works out cost, markup, three tax percentages and the charge
    ''' amount, then builds and runs either an UPDATE of the row keyed by txtELID (pIsExisting True)
    ''' or an INSERT with a new GUID (pIsExisting False). It returns True only when ExecuteNonQuery
    ''' succeeds. Every early exit registers an alert script or fills txtMsg and returns False
    ''' without refreshing the grid. After the statement runs, whether it succeeded or not, the grid
    ''' is refreshed through fp_Refresh.
    ''' </summary>
    Private Function fp_updateEL(ByVal pIsExisting As Boolean) As Boolean
        ' Collects non-fatal problems such as a lost key or bad tax or overflow values; when
        ' bSaveError is set, this text is shown in txtMsg and the save stops just before any SQL
        ' is built.
        Dim iMsgLine As String
        Dim lblEl As String

        Dim tsText As String
        Dim tsEmp As String
        Dim tsActivity As String
        Dim tsProj As String
        Dim tsDesc As String
        ' tsBTX, tsApvr, tsReur and tsPaid are Boolean flags held as Short, so assigning True
        ' stores -1; the SQL writes them through CInt, giving -1 or 0, and the billable test
        ' further down compares tsBTX against -1.
        Dim tsBTX As Short
        Dim tsApvr As Short
        Dim tsReur As Short
        Dim tsPaid As Short
        ' Stays empty unless the entry ends up approved; the ApprovedBy column is added to the SQL
        ' only when this is non-empty.
        Dim tsApvrlBy As String = String.Empty
        Dim tsQuery As String
        Dim tsTempCost As String
        Dim tsChgAmt As String
        Dim tmpChgAmt As Decimal
        Dim strConType As String

        'variables for Units check
        Dim bVar As Boolean
        Dim strStopAtCtrl As String
        Dim strUnitsMsg As String

        Dim myOledbData As OleDbCommand
        Dim myReader As OleDbDataReader

        Dim mySQL As String
        Dim tsMsg As String
        ' Becomes the ApprovalStatus column: 1 when the submit box is ticked, otherwise 0.
        Dim iRst As Short
        Dim tmpTax1 As Decimal
        Dim tmpTax2 As Decimal
        Dim tmpTax3 As Decimal

        Dim strNoTax As String
        ' Fallback values: tempCost is filled from the expense table when a fee-schedule row has
        ' no ExpCost, and tempMU from the markup step; both stand in for null fee-schedule columns
        ' when the expense code or employee changed.
        Dim tempMU, tempCost As Decimal
        Dim strTempt As String = String.Empty
        Dim tsTempTaxFlag, tsTempMU As String
        ' oTemptax1 to oTemptax3 keep the last rate string read in each tax block (expense-table
        ' rate or stored row tax); the fee-schedule loop uses them as fallbacks and as a test for
        ' whether a typed tax is kept.
        Dim oTemptax1, oTemptax2, oTemptax3, otempMU, otempCost As Decimal
        Dim strTemp As String
        Dim tsMemo As String
        Dim bSaveError As Boolean
        Dim bRecordMemo As Boolean

        iMsgLine = ""
        bSaveError = False

        'Don't get any values if data entered is invalid
        If txtExpense.Text = String.Empty Or txtEmpProj.Text = String.Empty Or txtEmpProj2.Text = String.Empty Then
            ' Both save controls are disabled before returning, so the user cannot resubmit until
            ' the page enables them again.
            cmdSave.Enabled = False
            lnkSave.Enabled = False
            fp_updateEL = False
            Page.ClientScript.RegisterClientScriptBlock(GetType(ExpenseLogPage2), "Alert Message", "<script language=Javascript> alert('Please enter required fields.'); </script>")
            Exit Function
        End If


        ''VALIDATE THE DATE HERE***************
        tsText = String.Empty
        iRst = 0
        ' lblEl carries the record key of the row being edited. A blank key in edit mode does not
        ' exit here; it only sets bSaveError, which blocks the save at the error check before the
        ' SQL is built.
        lblEl = txtELID.Text
        If lblEl.Trim = "" And pIsExisting = True Then
            bSaveError = True
            iMsgLine += "Lost pointer to record. Select data again from grid." & vbCrLf
        End If


        Dim strDateFormat As String = String.Empty
        ' In cultures whose short date pattern is not M/d/yyyy, the dropdown values are turned
        ' into a Date and formatted in the current culture, so the later CDate calls parse the
        ' string back under the same culture; otherwise the parts are joined as month/day/year
        ' text directly.
        If CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern <> "M/d/yyyy" Then
            strDateFormat = New Date(CInt(ddYear2.SelectedValue), CInt(ddMonth2.SelectedValue), CInt(ddDay2.SelectedValue)).ToShortDateString()
        Else
            strDateFormat = ddMonth2.SelectedValue & "/" & ddDay2.SelectedValue & "/" & ddYear2.SelectedValue
        End If


        '#Checking1: Is entry date older than what the system setting for expense entry says?
        'Do not load record if it is older than permitted.

        Dim iDateFlag As Integer = DateInterval.Day
        ' Whole days from the entry date to today: positive means the entry is in the past,
        ' negative means the future. For example, an entry two days back gives 2, and one three
        ' days ahead gives -3.
        Dim iAge As Integer = DateDiff(CType(iDateFlag, DateInterval), CDate(strDateFormat), CDate(Now().ToShortDateString))

        ' The age limits apply only when the session does not allow date adjustment; otherwise any
        ' date is accepted.
        If Session("giELAllowAdjustDate") = False Then

            ' Both limits are session values converted implicitly to Integer. For example, with
            ' the past limit at 1, an entry with age 2 is rejected because 2 > 1.
            Dim strOlderThanXDays As Integer = Session("DATE_ENT_OLDER_EXP")
            Dim strGreaterThanXDays As Integer = Session("DATE_ENT_GREATER_EXP")

            Select iAge
                ' Age zero means today's date, which is always allowed.
                Case 0  ' it is today, no problem. 
                Case Is > 0 ' meaning entry date is less than today's date
                    If iAge > strOlderThanXDays Then
                        'older than permitted
                        Dim tmpMsg As String = "Your securtiy settings restrict you from recording a expense entry \n"
                        tmpMsg = tmpMsg & "that is more than " & strOlderThanXDays & " days old."
                        ' The \n in the message is a JavaScript escape inside the alert string, so
                        ' the alert shows two lines.
                        Page.ClientScript.RegisterStartupScript(GetType(ExpenseLogPage2), "Alert1Message", "<script language=Javascript>alert('" & tmpMsg & "') </script>")
                        fp_updateEL = False
                        Exit Function
                    End If
                Case Is < 0 ' meaning entry date is greater than today's date (future)
                    ' The negative age is flipped to a positive day count first; for example, age
                    ' -3 becomes 3 and is compared to the advance limit.
                    If iAge * -1 > strGreaterThanXDays Then
                        'greater than permitted days in advance
                        Dim tmpMsg As String = "Your securtiy settings restrict you from recording a expense entry \n"
                        tmpMsg = tmpMsg & "that is more than " & strGreaterThanXDays & " days in advance."
                        Page.ClientScript.RegisterStartupScript(GetType(ExpenseLogPage2), "Alert1Message", "<script language=Javascript>alert('" & tmpMsg & "') </script>")
                        fp_updateEL = False
                        Exit Function
                    End If
            End Select
        End If

        tsEmp = ""
        tsProj = ""

        ' Figure out employee/project
        If cmbViewBy.SelectedIndex = 0 Or cmbViewBy.SelectedIndex = 2 Then
            ' With view index 0 or 2, the first textbox holds the employee and the second the
            ' project; index 1 swaps them. Any other index leaves both blank, and the check below
            ' then exits.
            tsEmp = txtEmpProj.Text
            tsProj = txtEmpProj2.Text
        ElseIf cmbViewBy.SelectedIndex = 1 Then
            tsEmp = txtEmpProj2.Text
            tsProj = txtEmpProj.Text

        End If

        ' The expense code comes from txtExpense and is used as ExpID in every lookup below.
        tsActivity = txtExpense.Text

        ' Values are received from the drop down lists here.
        ' Another check is included that prevents the entry to be saved if the values are not selected

        If tsEmp = "" Or tsProj = "" Or tsActivity = "" Then fp_updateEL = False : Exit Function

        ' Single quotes are doubled so the values can sit inside SQL string literals; every later
        ' query uses these copies rather than the raw text.
        Dim sqlEmp As String = tsEmp.Replace("'", "''")
        Dim sqlProj As String = tsProj.Replace("'", "''")
        Dim sqlActivity As String = tsActivity.Replace("'", "''")
        Dim sqlELID As String = lblEl.Replace("'", "''")
        Dim jetELID As String = String.Empty
        ' The key is parsed into a Guid for the Jet form of the ELID filter ({guid {...}}). Text
        ' that is not a valid Guid leaves jetELID empty instead of throwing.
        If lblEl.Trim <> "" Then
            Try
                jetELID = New Guid(lblEl.Trim).ToString()
            Catch exGuid As FormatException
                jetELID = String.Empty
            End Try
        End If

        ' Without access to the billable column, billable comes from the expense code's
        ' ExpBillable, and a failed lookup defaults to billable (-1); the checkbox is then synced.
        ' With access, only a ticked box sets it, and otherwise it stays 0.
        If Session("giELAccesBillCol") = False Then
            Try
                tsBTX = GlobalProcedures.gf_ExecuteQueryScalar("SELECT ExpBillable FROM Expense WHERE ExpID = '" & sqlActivity & "';", Session("CnGlobal"))
            Catch exSQL As Exception
                tsBTX = True
            End Try
            chkBillable.Checked = CBool(tsBTX)
        Else
            If chkBillable.Checked Then
                tsBTX = True
            End If
        End If


        ' An editable description is trimmed, cut to 50 characters and passed through
        ' gf_CleanString. Otherwise the expense code's stored ExpDescription is used, with single
        ' quotes doubled here for the SQL literal.
        If Session("gi_ELAllowDescriptionEdit") = True Then
            tsDesc = txtELDescription.Text.Trim()
            If tsDesc.Length > 50 Then
                tsDesc = tsDesc.Substring(0, 50)
            End If
            tsDesc = GlobalProcedures.gf_CleanString(tsDesc)
        Else
            tsText = "SELECT ExpDescription FROM Expense WHERE ExpID = '" & sqlActivity & "';"
            tsDesc = GlobalProcedures.gf_ExecuteQueryScalar(tsText, Session("CnGlobal"))
            tsDesc = Replace(tsDesc, "'", "''")
        End If

        ' <<<<<<<<<<<<<<<  Validation for Units Assigned / Used >>>>>>>>>>>>>>>>>
        Dim tsUnits As String = txtUnits.Text.Trim()
        ' A blank units field counts as one unit.
        If tsUnits = "" Then tsUnits = "1"
        Dim tsHoursUnits As Decimal = CDec(tsUnits)
        Dim currentUsedHours As Double = 0.0
        Dim tsUnits_InUnits As Double = CDbl(tsHoursUnits)
        Dim assignedUnits As Double = 0.0
        ' The code reads bVar, currentUsedHours and assignedUnits after this call, so the helper
        ' supplies them; lblEl is passed so the record being edited can be told apart from the
        ' rest.
        GlobalProcedures.gp_CheckControlHoursUnits(Session, tsProj, tsEmp, tsActivity, -1, currentUsedHours, assignedUnits, bVar, lblEl)

        If bVar = True Then
            ' An information alert appears only when units were assigned and the units differ from
            ' the value saved in the session. For example, assigned 10, used 6 and 3 entered shows
            ' Used = 9 and Left = 1.
            If assignedUnits > 0 And Session("PreviousELUnits") <> tsHoursUnits Then
                strUnitsMsg = "Assigned Units = " & assignedUnits & ",   Used = " & currentUsedHours + tsUnits_InUnits & ",   Left = " & assignedUnits - (currentUsedHours + tsUnits_InUnits)
                Page.ClientScript.RegisterClientScriptBlock(GetType(ExpenseLogPage2), "Alert Message", "<script language=Javascript> alert('" & strUnitsMsg & "'); </script>")
            End If
            If assignedUnits > 0 Then
                ' Over-allocation check. For example, assigned 10, used 8 and 3 entered leaves -1,
                ' so the project's StopatCtrlExp is read; "-1" blocks the save with an "exceeded
                ' by 1 units" message, and any other value lets the save continue.
                If (assignedUnits - (currentUsedHours + tsUnits_InUnits)) < 0 Then
                    strStopAtCtrl = GlobalProcedures.gf_ExecuteQueryScalar("SELECT StopatCtrlExp FROM Project WHERE ProjectID = '" & sqlProj & "';", Session("cnGlobal"))
                    If strStopAtCtrl = "-1" Then
                        strUnitsMsg = "By recording this expense you have exceeded the assigned " & assignedUnits.ToString & " units "
                        strUnitsMsg = strUnitsMsg & "by " & currentUsedHours + tsUnits_InUnits - assignedUnits & " units.\n\n"
                        strUnitsMsg += "The settings for this " & Session("gs_Project_CusLabels_0") & " prevent you from recording expenses beyond the" & " \n"
                        strUnitsMsg += "assigned units. Please contact your supervisor." & "\n"
                        Page.ClientScript.RegisterClientScriptBlock(GetType(ExpenseLogPage2), "Alert Message", "<script language=Javascript> alert('" & strUnitsMsg & "'); </script>")
                        fp_updateEL = False
                        Exit Function
                    End If
                End If
            End If
        End If

        If chkSubmit.Checked = True Then
            ' A ticked submit box sets ApprovalStatus to 1.
            iRst = 1
        End If

        'Store autoapprove setting in tsApvr
        If pIsExisting = False Then

            ' Only new entries take the project's AutoApproveEL value; in edit mode tsApvr stays 0
            ' here, so the approved checkbox decides.
            tsText = "SELECT AutoApproveEL FROM Project WHERE ProjectID = '" & sqlProj & "';"
            tsApvr = GlobalProcedures.gf_ExecuteQueryScalar(tsText, Session("CnGlobal"))
        End If

        ' When auto-approve gave 0, or in edit mode, the approved checkbox sets the flag to -1 or
        ' 0. A nonzero AutoApproveEL value is kept whatever the checkbox says.
        If tsApvr = 0 Then
            If chkApproved.Checked = True Then
                tsApvr = True
            Else
                tsApvr = False
            End If
        End If

        'Reimbursable
        If chkReimb.Checked = True Then
            ' Reimbursable is set from its checkbox; a ticked paid box below also forces
            ' reimbursable.
            tsReur = True
        End If

        If chkPaid.Checked = True Then
            tsPaid = True
            tsReur = True
        End If

        If tsApvr = True Then
            ' ApprovedBy is filled only when tsApvr equals -1 (True stored as Short), using the
            ' signed-in user ID in upper case.
            tsApvrlBy = UCase(Session("gs_UserID"))
        End If

        ' Taxes start at zero. strNoTax holds the project's NoTax flag, and "-1" marks a no-tax
        ' project.
        tmpTax1 = 0 : tmpTax2 = 0 : tmpTax3 = 0
        strNoTax = "SELECT NoTax FROM Project WHERE ProjectID='" & sqlProj & "'"
        strNoTax = GlobalProcedures.gf_ExecuteQueryScalar(strNoTax, Session("cnGlobal"))

        ' ---------------     <<<<<<<<<<   Start 1  >>>>>>>>>>     ---------------    
        Try
            ' The rate-based tax logic runs unless the project is no-tax and this is a new entry;
            ' existing entries always take this branch. In the no-tax add case, the else branch
            ' takes the three typed tax values as given, with blank counting as 0.
            If strNoTax <> "-1" OrElse pIsExisting = True Then
                ' Taxes are applicable
                If Session("ShowTax1FieldforEE") = True Then
                    ' Tax 1 is displayed on the screen.

                    ' If tax 1 value is entered on screen, then retrieve and apply it.

                    If txtELTax1.Text.Trim <> "" Then
                        ' A typed tax 1 is taken first; the rules below may then replace it with
                        ' the expense rate or zero.
                        tmpTax1 = CDec(txtELTax1.Text)
                    End If

                    ' Retrieve the Tax 1 rate from the Expense table for the given expense code.

                    strTempt = GlobalProcedures.gf_ExecuteQueryScalar("SELECT Tax1_Rate FROM Expense WHERE ExpID = '" & sqlActivity & "';", Session("cnGlobal"))
                    ' A blank rate result is treated as "0" so CDec cannot fail on it.
                    If strTempt = "" Then strTempt = "0"

                    ' Blank or zero typed tax: a new entry takes the expense rate and an edit
                    ' keeps zero. For example, with rate 5 and a blank field, add gives 5 and edit
                    ' gives 0; a nonzero typed value keeps the value taken above.
                    If txtELTax1.Text.Trim = "" OrElse CDec(txtELTax1.Text) = 0 Then
                        If pIsExisting = False Then ' Add Record has no Tax 1 on screen
                            tmpTax1 = CDec(strTempt)
                        Else ' Update record has no Tax 1 on screen
                            tmpTax1 = 0
                        End If
                    Else ' Tax 1 amount is present on screen
                        If strTempt <> "" And strTempt <> "0" Then
                            tmpTax1 = CDec(txtELTax1.Text)
                        End If
                    End If

                    ' ********** Validate for Expense Code Change
                    If Session("PreviousEID") <> tsActivity Then
                        ' Expense code was changed

                        tmpTax1 = IIf(strNoTax = "-1", 0, strTempt) ' Although expense code was changed, and no-tax is "-1", we will have a zero tax

                        ' End Activity Code Validation
                    End If ' Expense code Change Validation ends here


                    ' ********* Validate for Employee Change
                    If Session("PreviousEmpID") <> tsEmp Then
                        ' Employee Code was changed
                        tmpTax1 = IIf(strNoTax = "-1", 0, strTempt)
                    End If

                ElseIf Not pIsExisting Then ' Tax1 screen is not visible and it is add mode
                    ' Tax 1 field hidden on a new entry: the expense code's Tax1_Rate is used only
                    ' when it is non-blank and nonzero; otherwise tax 1 stays 0.
                    strTempt = GlobalProcedures.gf_ExecuteQueryScalar("SELECT Tax1_Rate FROM Expense WHERE ExpID = '" & sqlActivity & "';", Session("cnGlobal"))
                    If strTempt <> "" And strTempt <> "0" Then
                        tmpTax1 = CDec(strTempt)
                    End If
                Else ' Modify mode without tax 1 on screen
                    ' Tax 1 field hidden on an edit: the stored ELTax1 of the existing row is
                    ' kept. The SQL provider gets a quoted braced key, and other providers get the
                    ' Jet guid literal built from jetELID.
                    tsText = "SELECT ELTax1 FROM ExpenseLog WHERE "
                    If Session("gs_DataProvider") = "SQL" Then
                        tsText = tsText & " ELID = '{" & sqlELID & "}';"
                    Else
                        tsText = tsText & " ELID = {guid {" & jetELID & "}};"
                    End If
                    strTempt = GlobalProcedures.gf_ExecuteQueryScalar(tsText, Session("cnGlobal"))
                    If strTempt <> "" And strTempt <> "0" Then
                        tmpTax1 = CDec(strTempt)
                    End If
                End If

                ' Keeps the last rate text read above (expense rate or stored tax) as a Decimal
                ' for the fee-schedule stage.
                oTemptax1 = CDec(IIf(strTempt = "", 0, strTempt))

            Else ' If Notax <> "-1" ... No Tax is "-1"

                tmpTax1 = CDec(IIf(txtELTax1.Text.Trim = "", "0", txtELTax1.Text))
                tmpTax2 = CDec(IIf(txtELTax2.Text.Trim = "", "0", txtELTax2.Text))
                tmpTax3 = CDec(IIf(txtELTax3.Text.Trim = "", "0", txtELTax3.Text))
            End If
        Catch ex As Exception
            ' Any failed conversion in the tax 1 block marks a save error and adds a message
            ' instead of aborting; the save stops later at the error check.
            bSaveError = True
            iMsgLine += "Invalid tax value." & vbCrLf
        End Try


        '>>>>>>>>>-------------<<<<<<<<<< End 1 (Tax 1) >>>>>>>>>-------------<<<<<<<<<<<<<

        Try
            ' --------------    <<<<<<<<<<  Start 2 (Tax 2) >>>>>>>>>>   ----------------
            If strNoTax <> "-1" OrElse pIsExisting = True Then
                ' Taxes are applicable
                If Session("ShowTax2FieldforEE") = True Then
                    ' If tax 2 value is entered on screen, then retrieve and apply it.

                    If txtELTax2.Text.Trim <> "" Then
                        ' Tax 2 follows the same rules as tax 1: typed value first, then the
                        ' expense Tax2_Rate, then an override when the expense code or employee
                        ' changed from the session values.
                        tmpTax2 = CDec(txtELTax2.Text)
                    End If

                    ' Retrieve the Tax 2 rate from the Expense table for the given expense code.

                    strTempt = GlobalProcedures.gf_ExecuteQueryScalar("SELECT Tax2_Rate FROM Expense WHERE ExpID = '" & sqlActivity & "';", Session("cnGlobal"))
                    If strTempt = "" Then strTempt = "0"

                    ' For example, with a Tax2_Rate of 8 and a blank field, a new entry gets 8 and
                    ' an edit gets 0.
                    If txtELTax2.Text.Trim = "" OrElse CDec(txtELTax2.Text) = 0 Then
                        If pIsExisting = False Then ' Add Record has no Tax 2 on screen
                            tmpTax2 = CDec(strTempt)
                        Else ' Update record has no Tax 2 on screen
                            tmpTax2 = 0
                        End If
                    Else ' Tax 2 amount is present on screen
                        If strTempt <> "" And strTempt <> "0" Then
                            tmpTax2 = CDec(txtELTax2.Text)
                        End If
                    End If

                    ' ********** Validate for Expense Code Change
                    If Session("PreviousEID") <> tsActivity Then
                        ' Expense code was changed

                        tmpTax2 = IIf(strNoTax = "-1", 0, strTempt)

                        ' End Activity Code Validation
                    End If


                    ' ********* Validate for Employee Change
                    If Session("PreviousEmpID") <> tsEmp Then
                        ' Employee Code was changed
                        tmpTax2 = IIf(strNoTax = "-1", 0, strTempt)
                    End If

                ElseIf Not pIsExisting Then ' Tax2 screen is not visible and it is add mode
                    ' Hidden tax 2 field on a new entry: a nonzero expense Tax2_Rate is used,
                    ' otherwise 0.
                    strTempt = GlobalProcedures.gf_ExecuteQueryScalar("SELECT Tax2_Rate FROM Expense WHERE ExpID = '" & sqlActivity & "';", Session("cnGlobal"))
                    If strTempt <> "" And strTempt <> "0" Then
                        tmpTax2 = CDec(strTempt)
                    End If
                Else ' Modify mode without tax 2 on screen
                    ' Hidden tax 2 field on an edit: the existing row's stored ELTax2 is reused,
                    ' with the key written in the provider's own form.
                    tsText = "SELECT ELTax2 FROM ExpenseLog WHERE "
                    If Session("gs_DataProvider") = "SQL" Then
                        tsText = tsText & " ELID = '{" & sqlELID & "}';"
                    Else
                        tsText = tsText & " ELID = {guid {" & jetELID & "}};"
                    End If
                    strTempt = GlobalProcedures.gf_ExecuteQueryScalar(tsText, Session("cnGlobal"))
                    If strTempt <> "" And strTempt <> "0" Then
                        tmpTax2 = CDec(strTempt)
                    End If
                End If

                ' Holds the tax 2 rate text for the fee-schedule stage. This block has no no-tax
                ' else branch because the tax 1 block already took all three typed values in that
                ' case.
                oTemptax2 = CDec(IIf(strTempt = "", 0, strTempt))

            End If
        Catch ex As Exception
            ' Tax 2 conversion failures are collected the same way as tax 1 failures.
            bSaveError = True
            iMsgLine += "Invalid tax value." & vbCrLf
        End Try
        '>>>>>>>>>-------------<<<<<<<<<< End 2 (Tax 2) >>>>>>>>>-------------<<<<<<<<<<<<<
        Try
            ' --------------    <<<<<<<<<<  Start 3 (Tax 3) >>>>>>>>>>   ----------------
            If strNoTax <> "-1" OrElse pIsExisting = True Then
                ' Taxes are applicable
                If Session("ShowTax3FieldforEE") = True Then
                    ' If tax 3 value is entered on screen, then retrieve and apply it.

                    If txtELTax3.Text.Trim <> "" Then
                        ' Tax 3 repeats the tax 1 and tax 2 rules against Tax3_Rate and the stored
                        ' ELTax3.
                        tmpTax3 = CDec(txtELTax3.Text)
                    End If

                    ' Retrieve the Tax 3 rate from the Expense table for the given expense code.

                    strTempt = GlobalProcedures.gf_ExecuteQueryScalar("SELECT Tax3_Rate FROM Expense WHERE ExpID = '" & sqlActivity & "';", Session("cnGlobal"))
                    If strTempt = "" Then strTempt = "0"

                    ' Blank or zero typed tax 3: a new entry takes the rate and an edit keeps
                    ' zero.
                    If txtELTax3.Text.Trim = "" OrElse CDec(txtELTax3.Text) = 0 Then
                        If pIsExisting = False Then ' Add Record has no Tax 3 on screen
                            tmpTax3 = CDec(strTempt)
                        Else ' Update record has no Tax 3 on screen
                            tmpTax3 = 0
                        End If
                    Else ' Tax 3 amount is present on screen
                        If strTempt <> "" And strTempt <> "0" Then
                            tmpTax3 = CDec(txtELTax3.Text)
                        End If
                    End If

                    ' ********** Validate for Expense Code Change
                    If Session("PreviousEID") <> tsActivity Then
                        ' Expense code was changed

                        tmpTax3 = IIf(strNoTax = "-1", 0, strTempt)

                        ' End Activity Code Validation
                    End If


                    ' ********* Validate for Employee Change
                    If Session("PreviousEmpID") <> tsEmp Then
                        ' Employee Code was changed
                        tmpTax3 = IIf(strNoTax = "-1", 0, strTempt)
                    End If


                ElseIf Not pIsExisting Then ' Tax3 screen is not visible and it is add mode
                    ' Hidden tax 3 field on a new entry: a nonzero Tax3_Rate is used.
                    strTempt = GlobalProcedures.gf_ExecuteQueryScalar("SELECT Tax3_Rate FROM Expense WHERE ExpID = '" & sqlActivity & "';", Session("cnGlobal"))
                    If strTempt <> "" And strTempt <> "0" Then
                        tmpTax3 = CDec(strTempt)
                    End If
                Else ' Modify mode without tax 3 on screen
                    ' Hidden tax 3 field on an edit: the existing row's ELTax3 is reused.
                    tsText = "SELECT ELTax3 FROM ExpenseLog WHERE "
                    If Session("gs_DataProvider") = "SQL" Then
                        tsText = tsText & " ELID = '{" & sqlELID & "}';"
                    Else
                        tsText = tsText & " ELID = {guid {" & jetELID & "}};"
                    End If
                    strTempt = GlobalProcedures.gf_ExecuteQueryScalar(tsText, Session("cnGlobal"))
                    If strTempt <> "" And strTempt <> "0" Then
                        tmpTax3 = CDec(strTempt)
                    End If
                End If

                ' Holds the tax 3 rate text for the fee-schedule stage; strTempt also keeps this
                ' same text, and the tax 3 edit check in the fee-schedule loop reads it.
                oTemptax3 = CDec(IIf(strTempt = "", 0, strTempt))

            End If
        Catch ex As Exception
            bSaveError = True
            iMsgLine += "Invalid tax value." & vbCrLf
        End Try
        ' -----------------      <<<<<<<<<<   End 3 (Tax 3) >>>>>>>>>>    -----------------


        ' ############ Validate if the expense is taxable #################

        If tmpTax1 = 0 And tmpTax2 = 0 And tmpTax3 = 0 Then
            ' ELTaxFlag is 0 only when all three taxes are zero; for example, taxes 0, 0 and 2
            ' give -1.
            tsTempTaxFlag = "0"
        Else
            tsTempTaxFlag = "-1"
        End If


        ' ####################################################################################
        ' '############### Check if Markup is present in the text box #####################
        ' ####################################################################################

        tsTempMU = txtMU.Text.Trim

        ' Only OverflowException is caught here. A markup changed from the session's
        ' PreviousMarkUP is taken as typed; an unchanged field is reloaded from the expense code's
        ' ExpMarkup, so it follows the current expense setting.
        Try

            If tsTempMU = "" Then
                tsTempMU = "0"
                ' A blank markup is also written back as "0", so later checks that read txtMU see
                ' a number.
                txtMU.Text = "0"
            End If

            ' Map previous markup (for non-FS given expense code)
            If Session("PreviousMarkUP") <> tsTempMU Then
                ' Markup text box is changed from the original
                otempMU = CDec(Me.txtMU.Text.Trim)
                ' tempMU copies the chosen markup so the fee-schedule loop can fall back to it
                ' when FSExpMarkup is null.
                tempMU = otempMU

            Else ' Restore original
                tsText = "SELECT ExpMarkup FROM Expense WHERE ExpID = '" & sqlActivity & "';"
                strTemp = GlobalProcedures.gf_ExecuteQueryScalar(tsText, Session("cnGlobal"))
                If strTemp = "" Then
                    strTemp = "0"
                End If
                tsTempMU = strTemp
                ' An empty ExpMarkup result counts as zero markup.
                otempMU = CDec(tsTempMU)
                tempMU = otempMU
            End If

        Catch exoe As System.OverflowException
            ' An overflowing markup adds a message and sets the error flag instead of throwing.
            bSaveError = True
            iMsgLine += "Value is too large for Mark Up field." & vbCrLf
        End Try


        ' ########################################################################
        ' ###### Check for Exceed Billing Limits ##################################

        ' ## Return: tsBTX (boolean) = Whether or not the data should be billed

        Dim lockDate As String = String.Empty
        ' After the call, tsDate holds the alert text and lockDate the ID used as FSExpID in the
        ' fee-schedule query; an empty lockDate means no fee-schedule lookup is made.
        Dim tsDate As String = String.Empty


        ' A True result means the limit message must be shown. With ELStopAtLimit set, the entry
        ' is marked billable, the alert is shown, the flag is reset and the save continues; so the
        ' next save that hits the limit aborts with the alert.
        If GlobalProcedures.gp_CheckLockContractAmount(Session, tsProj, CType(Session("CnGlobal"), OleDbConnection), tsBTX, tsDate, lockDate) Then
            If Session("ELStopAtLimit") = True Then
                tsBTX = True
                Page.ClientScript.RegisterClientScriptBlock(GetType(ExpenseLogPage2), "Alert Message", "<script language=Javascript> alert('" & tsDate & "'); </script>")
                Session("ELStopAtLimit") = False ' Reset
            Else
                Page.ClientScript.RegisterClientScriptBlock(GetType(ExpenseLogPage2), "Alert Message", "<script language=Javascript> alert('" & tsDate & "'); </script>")
                fp_updateEL = False
                Exit Function
            End If
        End If


        ' ####################################################################################
        ' ####################################################################################

        tsTempCost = txtCost.Text.Trim

        ' If record exist in the Fee Schedule then verify if the record contains the expense rate
        If lockDate <> "" Then

            ' The query matches fee-schedule rows for this schedule ID where the expense code
            ' matches directly or through its expense group, and the employee matches directly or
            ' through an employee group.
            mySQL = "SELECT fsd.FSExpID, fsd.ExpID, fsd.ExpCost, fsd.Amount, fsd.FSExpMarkup, fsd.Reimbursable, "
            mySQL = mySQL & "fsd.EmployeeID, fsd.Tax1_Rate, fsd.Tax2_Rate, fsd.Tax3_Rate, fsd.EGID, fsd.XGID, "
            mySQL = mySQL & "ExpenseGroupDetail.ExpID , EmployeeGroupDetail.EmployeeID "
            mySQL = mySQL & " FROM Employee RIGHT JOIN (((FeeScheduleDetailExp AS fsd LEFT JOIN ExpenseGroupDetail "
            mySQL = mySQL & "ON fsd.XGID = ExpenseGroupDetail.XGID) LEFT JOIN EmployeeGroupDetail ON "
            mySQL = mySQL & "fsd.EGID = EmployeeGroupDetail.EGID) LEFT JOIN Employee AS Employee_1 ON "
            mySQL = mySQL & "fsd.EmployeeID = Employee_1.EmployeeID) ON "
            mySQL = mySQL & "Employee.EmployeeID = EmployeeGroupDetail.EmployeeID "
            mySQL = mySQL & " WHERE ((FSExpID = '" & lockDate.Replace("'", "''") & "') "
            mySQL = mySQL & " AND ((fsd.ExpID = '" & Trim(sqlActivity) & "' OR "
            mySQL = mySQL & "ExpenseGroupDetail.ExpID = '" & Trim(sqlActivity) & "') AND "
            mySQL = mySQL & "(fsd.EmployeeID = '" & Trim(sqlEmp) & "' OR "
            mySQL = mySQL & "EmployeeGroupDetail.EmployeeID = '" & Trim(sqlEmp) & "')));"

            myOledbData = New OleDbCommand(mySQL, Session("CnGlobal"))
            ' The reader runs on the shared session connection; the Finally below closes it even
            ' when reading throws.
            myReader = myOledbData.ExecuteReader()
            Try

            If myReader.HasRows Then
                ' Each matching row is processed in turn and overwrites the same cost, markup, tax
                ' and flag variables, so the last row read decides the values.
                While myReader.Read()

                    If pIsExisting Then

                        ' In edit mode the typed cost is used, and a blank or "0" field means zero
                        ' cost. In add mode the schedule's ExpCost is used, or the expense-table
                        ' rate when ExpCost is null, which is also kept in tempCost.
                        If txtCost.Text.Trim = "" Or txtCost.Text = "0" Then
                            otempCost = CDec(0.0)
                            txtCost.Text = "0"
                        ElseIf tsTempCost.Trim <> "" And tsTempCost.Trim <> "0" Then
                            otempCost = CDec(txtCost.Text.Trim)
                        End If

                    Else
                        'Cost Rate
                        If Not IsDBNull(myReader("ExpCost")) Then
                            If myReader("ExpCost") & "" <> "" Then
                                otempCost = CDec(myReader("ExpCost") & "")
                            End If
                        Else
                            otempCost = CDec(ff_GetRatesFromExpenseTable(tsActivity))
                            tempCost = otempCost
                        End If

                    End If
                    ' ********** Validate for Expense Code Change
                    If Session("PreviousEID") <> tsActivity Then
                        ' Expense code was changed
                        otempCost = (IIf(IsDBNull(myReader("ExpCost")), tempCost, myReader("ExpCost"))) ' Change the value such that in script, amount changes according to expense code selection
                    End If


                    ' ********* Validate for Employee Change
                    If Session("PreviousEmpID") <> tsEmp Then
                        ' Employee Code was changed
                        otempCost = (IIf(IsDBNull(myReader("ExpCost")), tempCost, myReader("ExpCost"))) ' Change the value such that in script, amount changes according to expense code selection
                    End If
                    ' ##### Following is to check for 0 or "" = 0

                    If txtCost.Text.Trim = "" Then
                        ' A blank cost is set to "0" so the CDbl test below cannot fail.
                        txtCost.Text = CStr(0)
                    End If

                    ' If it's a new entry (not modify mode) and cost field has some value other
                    ' than zero, then... (301399)

                    If Not pIsExisting And CDbl(txtCost.Text) > 0 Then
                        ' On a new entry, a positive typed cost overrides the fee-schedule or
                        ' expense rate.
                        otempCost = CDec(txtCost.Text.Trim)
                    End If

                    '#######################################################################
                    ' ########### Validate the changes made to commands
                    '#######################################################################

                    ' Validate for Markup value change
                    If pIsExisting Then

                        ' Markup

                        If txtMU.Text.Trim = "" Or txtMU.Text = "0" Then
                            ' In edit mode the typed markup wins, and blank or "0" means zero. In
                            ' add mode a non-null FSExpMarkup from the schedule is used.
                            otempMU = CDec(0.0)
                            txtMU.Text = "0"
                        ElseIf tsTempMU <> "" And tsTempMU <> "0" Then
                            otempMU = CDec(txtMU.Text.Trim)
                        End If

                    ElseIf Not IsDBNull(myReader("FSExpMarkup")) AndAlso myReader("FSExpMarkup") & "" <> "" Then

                        ' Map fee schedule markup
                        otempMU = CDec(myReader("FSExpMarkup") & "")
                    End If

                    ' ********** Validate for Expense Code Change
                    If Session("PreviousEID") <> tsActivity Then
                        ' Expense code was changed
                        otempMU = (IIf(IsDBNull(myReader("FSExpMarkup")), tempMU, myReader("FSExpMarkup")))
                    End If


                    ' ********* Validate for Employee Change
                    If Session("PreviousEmpID") <> tsEmp Then
                        ' Employee Code was changed
                        otempMU = (IIf(IsDBNull(myReader("FSExpMarkup")), tempMU, myReader("FSExpMarkup")))
                    End If

                    ' ##### Following is to check for 0 or "" = 0

                    If txtMU.Text.Trim = "" Then
                        ' A blank markup is set to "0" before the positive-value test.
                        txtMU.Text = CStr(0)
                    End If

                    ' If it's a new entry (not modify mode) and markup field has some value other
                    ' than zero, then... (301399)

                    If Not pIsExisting And CDbl(txtMU.Text) > 0 Then
                        ' On a new entry, a positive typed markup overrides the schedule markup.
                        otempMU = CDec(txtMU.Text.Trim)
                    End If

                    ' ##### End zero or "" check for Markup

                    '#######################################################################################
                    '############### check if Tax 1 2 3 are present in the text box #####################
                    '#######################################################################################

                    '#Checking2:  Do tax validations
                    If strNoTax <> "-1" Then

                        ' Tax 1
                        If pIsExisting Then
                            ' In edit mode a blank or "0" tax 1 becomes 0, and a typed value is
                            ' kept only when the earlier tax 1 rate was nonzero. In add mode the
                            ' schedule's Tax1_Rate is used when present.
                            If txtELTax1.Text.Trim = "" Or txtELTax1.Text = "0" Then
                                tmpTax1 = 0
                            ElseIf oTemptax1 <> 0 Then
                                tmpTax1 = CDec(txtELTax1.Text)
                            End If
                        ElseIf Not IsDBNull(myReader("Tax1_Rate")) AndAlso myReader("Tax1_Rate") & "" <> "" Then
                            tmpTax1 = CDec(myReader("Tax1_Rate") & "")
                        End If

                        If Session("PreviousEID") <> tsActivity Then
                            ' A changed expense code or employee replaces tax 1 with the schedule
                            ' rate, or with oTemptax1 when that column is null.
                            tmpTax1 = IIf(IsDBNull(myReader("Tax1_Rate")), oTemptax1, myReader("Tax1_Rate"))
                        End If

                        If Session("PreviousEmpID") <> tsEmp Then
                            tmpTax1 = IIf(IsDBNull(myReader("Tax1_Rate")), oTemptax1, myReader("Tax1_Rate"))
                        End If

                        If txtELTax1.Text.Trim = "" Then
                            ' A blank tax 1 is set to "0" so CDbl below cannot fail; on a new
                            ' entry a positive typed tax then overrides.
                            txtELTax1.Text = CStr(0)
                        End If

                        If Not pIsExisting And CDbl(txtELTax1.Text) > 0 Then
                            tmpTax1 = CDec(txtELTax1.Text.Trim)
                        End If

                        ' Tax 2
                        If pIsExisting Then
                            ' Tax 2 uses the same edit, add, change and typed-value order as tax
                            ' 1, with oTemptax2 as the fallback.
                            If txtELTax2.Text.Trim = "" Or txtELTax2.Text = "0" Then
                                tmpTax2 = 0
                            ElseIf oTemptax2 <> 0 Then
                                tmpTax2 = CDec(txtELTax2.Text)
                            End If
                        ElseIf Not IsDBNull(myReader("Tax2_Rate")) AndAlso myReader("Tax2_Rate") & "" <> "" Then
                            tmpTax2 = CDec(myReader("Tax2_Rate") & "")
                        End If

                        If Session("PreviousEID") <> tsActivity Then
                            ' A changed expense code or employee replaces tax 2 with the schedule
                            ' rate, or with the earlier tax 2 rate when that column is null.
                            tmpTax2 = IIf(IsDBNull(myReader("Tax2_Rate")), oTemptax2, myReader("Tax2_Rate"))
                        End If

                        If Session("PreviousEmpID") <> tsEmp Then
                            tmpTax2 = IIf(IsDBNull(myReader("Tax2_Rate")), oTemptax2, myReader("Tax2_Rate"))
                        End If

                        If txtELTax2.Text.Trim = "" Then
                            txtELTax2.Text = CStr(0)
                        End If

                        If Not pIsExisting And CDbl(txtELTax2.Text) > 0 Then
                            ' On a new entry, a positive typed tax 2 wins over the schedule rate.
                            tmpTax2 = CDec(txtELTax2.Text.Trim)
                        End If

                        ' Tax 3
                        If pIsExisting Then
                            ' For tax 3 in edit mode, the typed value is kept when the last rate
                            ' text held in strTempt is non-blank and nonzero.
                            If txtELTax3.Text.Trim = "" Or txtELTax3.Text = "0" Then
                                tmpTax3 = 0
                            ElseIf strTempt <> "" And strTempt <> "0" Then
                                tmpTax3 = CDec(txtELTax3.Text)
                            End If
                        ElseIf Not IsDBNull(myReader("Tax3_Rate")) AndAlso myReader("Tax3_Rate") & "" <> "" Then
                            tmpTax3 = CDec(myReader("Tax3_Rate") & "")
                        End If

                        If Session("PreviousEID") <> tsActivity Then
                            ' A changed expense code or employee takes the schedule Tax3_Rate, or
                            ' oTemptax3 when that column is null.
                            tmpTax3 = IIf(IsDBNull(myReader("Tax3_Rate")), oTemptax3, myReader("Tax3_Rate"))
                        End If

                        If Session("PreviousEmpID") <> tsEmp Then
                            tmpTax3 = IIf(IsDBNull(myReader("Tax3_Rate")), oTemptax3, myReader("Tax3_Rate"))
                        End If

                        If txtELTax3.Text.Trim = "" Then
                            txtELTax3.Text = CStr(0)
                        End If

                        If Not pIsExisting And CDbl(txtELTax3.Text) > 0 Then
                            ' On a new entry, a positive typed tax 3 wins over the schedule rate.
                            tmpTax3 = CDec(txtELTax3.Text.Trim)
                        End If
                    End If

                    ' A non-null schedule Reimbursable value replaces tsReur. -1 ticks the
                    ' reimbursable box; any other value clears the paid flag and box but leaves
                    ' the reimbursable box as it was.
                    If Not IsDBNull(myReader("Reimbursable")) AndAlso myReader("Reimbursable") & "" <> "" Then

                        tsReur = CShort(myReader("Reimbursable") & "")

                        If tsReur = -1 Then

                            chkReimb.Checked = True
                        Else
                            tsPaid = 0
                            chkPaid.Checked = False
                        End If

                    End If

                    ' Billable is set again from the checkbox on every row, overriding the value
                    ' set by the contract-limit step.
                    If chkBillable.Checked = True Then

                        tsBTX = True
                    Else
                        tsBTX = 0
                    End If

                End While

                If Not myReader Is Nothing Then
                    myReader.Close()
                End If

            Else
                ' No schedule row: a blank or "0" cost becomes zero on an edit, or the
                ' expense-table rate on a new entry; any other typed cost is used as is.
                myReader.Close()

                If tsTempCost = "" Or tsTempCost = "0" Then
                    tsTempCost = "0"
                    If pIsExisting = True Then
                        otempCost = CDec(0.0)
                        tsTempCost = "0"
                    Else
                        otempCost = CDec(ff_GetRatesFromExpenseTable(tsActivity))
                    End If
                Else
                    otempCost = CDec(tsTempCost)
                End If

                If pIsExisting Then
                    ' On an edit, a cost that differs from the session's PreviousELCost is taken
                    ' as typed. An unchanged cost is reloaded from the expense table and shown
                    ' when the expense code or employee changed.
                    If Session("PreviousELCost") <> otempCost Then
                        Try
                            otempCost = CDec(tsTempCost)
                        Catch exoe As System.OverflowException
                            bSaveError = True
                            iMsgLine += "Value is too large for Cost Rate field." & vbCrLf
                        End Try
                    Else
                        ' markup validation for EE_ScreenBehavior false
                        If Session("PreviousEID") <> tsActivity OrElse Session("PreviousEmpID") <> tsEmp Then
                            ' Expense code or employee changed
                            otempCost = CDec(ff_GetRatesFromExpenseTable(tsActivity))

                            txtCost.Text = CStr(otempCost)

                        End If
                    End If
                End If
            End If
            Finally
                ' Closes the reader on every path, including exceptions thrown while reading rows.
                If Not myReader Is Nothing Then
                    myReader.Close()
                End If
            End Try

        Else

            ' Without a fee schedule, a blank cost counts as "0".
            If tsTempCost = "" Then
                tsTempCost = "0"
            End If

            ' A zero cost is replaced by the expense code's ExpCost and shown in the field; a
            ' nonzero cost is used as typed, with overflow reported as a save error.
            If CDec(tsTempCost.Trim) = 0 Or tsTempCost = "" Then
                tsText = "SELECT ExpCost FROM Expense WHERE ExpID = '" & sqlActivity & "';"
                strTemp = GlobalProcedures.gf_ExecuteQueryScalar(tsText, Session("cnGlobal"))
                If strTemp = "" Then
                    strTemp = "0"
                End If
                otempCost = CDec(strTemp)
                txtCost.Text = CStr(otempCost)
            Else
                Try
                    otempCost = CDec(tsTempCost)
                Catch exoe As System.OverflowException
                    bSaveError = True
                    iMsgLine += "Value is too large for Cost Rate field." & vbCrLf
                End Try
            End If
        End If

        ' Charge = cost × units × (1 + markup/100) × (1 + sum of taxes/100), in Decimal. For
        ' example, cost 20, units 3, markup 10 and taxes 5+0+0 give 60, then 66, then 69.3. The
        ' taxes are added together, not compounded.
        tsChgAmt = CStr(otempCost * tsHoursUnits * (1 + (otempMU / 100)) * (1 + ((tmpTax1 + tmpTax2 + tmpTax3) / 100)))
        tmpChgAmt = CDec(tsChgAmt)


        ' The computed charge and final taxes are written back so the form shows the values being
        ' stored.
        txtchgAmt.Text = CStr(tmpChgAmt)
        txtELTax1.Text = CStr(tmpTax1)
        txtELTax2.Text = CStr(tmpTax2)
        txtELTax3.Text = CStr(tmpTax3)

        If tsBTX = -1 Then
            ' A billable entry on a project whose contract type is marketing or overhead
            ' (case-insensitive) is forced to non-billable, and the checkbox is cleared.
            tsText = "SELECT ProjectConType FROM PROJECT WHERE ProjectID = '" & sqlProj & "';"
            strConType = GlobalProcedures.gf_ExecuteQueryScalar(tsText, Session("cnGlobal"))

            If ((strConType.ToLower = "marketing") OrElse (strConType.ToLower = "overhead")) Then
                tsBTX = 0
                chkBillable.Checked = False

            End If
        End If

        tsMsg = String.Empty

        ' A typed memo is cleaned and stored with flag -1. A blank memo falls back to the expense
        ' code's Exp_Memo; when that is also blank, bRecordMemo stays True and only ELMemoFlag 0
        ' is written, leaving ELMemo untouched on update.
        tsMemo = txtELMemo.Text.Trim
        If tsMemo = "" Then
            bRecordMemo = True
            tsText = "SELECT Exp_Memo FROM Expense WHERE ExpID = '" & sqlActivity & "';"
            tsMemo = GlobalProcedures.gf_ExecuteQueryScalar(tsText, Session("cnGlobal"))
            If tsMemo <> "" Then
                tsMsg = GlobalProcedures.gf_CleanString(tsMemo)
                bRecordMemo = False

            End If
        Else ' if Memo text box is not empty
            bRecordMemo = False
            tsMsg = GlobalProcedures.gf_CleanString(tsMemo)
        End If

        ' All collected errors are shown together, and the function returns before any SQL is
        ' built or the grid is refreshed.
        If bSaveError = True Then
            txtMsg.Text = iMsgLine
            txtMsg.Visible = True
            fp_updateEL = False
            Exit Function
        Else
            txtMsg.Visible = False
        End If

        'tsApvrlBy variable is used to populate approved by for Auto approve scenario

        If pIsExisting Then
            ' The UPDATE rewrites every editable column of the row. Jet dates go inside #
            ' delimiters and other providers' dates inside quotes, both through MakeUSDATE;
            ' LastUpdated is the current time converted to UTC.
            tsText = "UPDATE ExpenseLog SET "

            If UCase(Session("gs_DataProvider")) = "JET" Then
                tsText = tsText & "ELDate = #" & GlobalProcedures.MakeUSDATE(strDateFormat) & "#, "
                tsText = tsText & "LastUpdated = #" & GlobalProcedures.MakeUSDATE(TimeZone.CurrentTimeZone.ToUniversalTime(Now)) & "#, "
            Else
                tsText = tsText & "ELDate = '" & GlobalProcedures.MakeUSDATE(strDateFormat) & "', "
                tsText = tsText & "LastUpdated = '" & GlobalProcedures.MakeUSDATE(TimeZone.CurrentTimeZone.ToUniversalTime(Now)) & "', "
            End If

            tsText = tsText & "EmployeeID = '" & sqlEmp & "', "
            tsText = tsText & "ProjectID = '" & sqlProj & "', "
            tsText = tsText & "ExpID = '" & sqlActivity & "', "
            tsText = tsText & "ELDescription = '" & tsDesc & "', "
            ' ApprovedBy is written only for approved entries; otherwise the column is left as it
            ' is.
            If tsApvrlBy <> "" Then
                tsText = tsText & "ApprovedBy = '" & tsApvrlBy.Replace("'", "''") & "', "
            End If

            'added Memo Flag
            If bRecordMemo = False Then
                ' The memo column is set only when there is memo text; the flag tells -1 (memo
                ' present) from 0.
                tsText = tsText & "ELMemo = '" & tsMsg & "', "
                tsText = tsText & "ELMemoFlag = -1, "
            Else
                tsText = tsText & "ELMemoFlag = 0, "

            End If

            ' Units, cost, markup, charge and taxes are the final values computed above, written
            ' as unquoted numeric literals.
            tsText = tsText & "ELUnits = " & CStr(tsHoursUnits) & ", "
            tsText = tsText & "ELCost = " & CStr(otempCost) & ", "
            tsText = tsText & "ELMarkUP = " & CStr(otempMU) & ", "
            tsText = tsText & "ElchgAmt = " & CStr(tmpChgAmt) & ", "

            tsText = tsText & "ELTax1 = " & CStr(tmpTax1) & ", "
            tsText = tsText & "ELTax2 = " & CStr(tmpTax2) & ", "
            tsText = tsText & "ELTax3 = " & CStr(tmpTax3) & ", "

            tsText = tsText & "ELTaxFlag = " & tsTempTaxFlag & ", "
            ' The Short flags become -1 or 0 through CInt; tsReur can also carry another value
            ' taken from the fee schedule's Reimbursable column.
            tsText = tsText & "ELBillable = " & CInt(tsBTX) & ", "
            tsText = tsText & "ELPosted = " & CInt(tsApvr) & ", "
            tsText = tsText & "Reimbursable = " & CInt(tsReur) & ", "
            tsText = tsText & "ELPaid = " & CInt(tsPaid) & ", "

            tsText = tsText & "ApprovalStatus = " & CInt(iRst) & " "

            ' The key filter must match the provider: a Jet guid literal from the parsed key, or a
            ' quoted braced string for the others.
            If UCase(Session("gs_DataProvider")) = "JET" Then
                tsText = tsText & "WHERE ELID = {guid {" & jetELID & "}};"
            Else
                tsText = tsText & "WHERE ELID = '{" & sqlELID & "}';"
            End If


        Else
            ' The new row gets a fresh GUID. Column names go into tsText and values into tsQuery
            ' in the same order, so any added column needs its value appended at the same point.
            Dim gid As Guid = Guid.NewGuid
            tsText = "INSERT INTO ExpenseLog("

            If UCase(Session("gs_DataProvider")) = "JET" Then
                tsText = tsText & "ELID,"
                tsQuery = "{guid {" & gid.ToString() & "}},"
                tsText = tsText & "LastUpdated,"
                tsQuery &= "#" & GlobalProcedures.MakeUSDATE(TimeZone.CurrentTimeZone.ToUniversalTime(Now)) & "#,"
                tsText = tsText & "ELDate,"
                tsQuery = tsQuery & "#" & GlobalProcedures.MakeUSDATE(strDateFormat) & "#,"
            Else
                tsText = tsText & "ELID,"
                tsQuery = "'{" & gid.ToString() & "}',"
                tsText = tsText & "LastUpdated,"
                tsQuery &= "'" & GlobalProcedures.MakeUSDATE(TimeZone.CurrentTimeZone.ToUniversalTime(Now)) & "',"
                tsText = tsText & "ELDate,"
                tsQuery = tsQuery & "'" & GlobalProcedures.MakeUSDATE(strDateFormat) & "',"
            End If

            tsText = tsText & "EmployeeID,"
            tsQuery = tsQuery & "'" & sqlEmp & "',"
            tsText = tsText & "ProjectID,"
            tsQuery = tsQuery & "'" & sqlProj & "',"
            tsText = tsText & "ExpID,"
            tsQuery = tsQuery & "'" & sqlActivity & "',"
            tsText = tsText & "ELDescription,"
            tsQuery = tsQuery & "'" & tsDesc & "',"
            If tsApvrlBy <> "" Then
                tsText = tsText & "ApprovedBy,"
                tsQuery = tsQuery & "'" & tsApvrlBy.Replace("'", "''") & "',"
            End If
            ' New entries always start with ELBilled 'N'.
            tsText = tsText & "ELBilled,"
            tsQuery = tsQuery & "'N',"

            'Added Memo Field
            If bRecordMemo = False Then
                ' The memo column is included only when memo text exists; otherwise only the flag
                ' 0 is inserted.
                tsText = tsText & "ELMemo,"
                tsQuery = tsQuery & "'" & tsMsg & "',"
                tsText = tsText & "ELMemoFlag,"
                tsQuery = tsQuery & "-1,"
            Else
                tsText = tsText & "ELMemoFlag,"
                tsQuery = tsQuery & "0,"

            End If


            tsText = tsText & "ELUnits,"
            tsQuery = tsQuery & CStr(tsHoursUnits) & ","
            tsText = tsText & "ELCost,"
            tsQuery = tsQuery & CStr(otempCost) & ","
            tsText = tsText & "ELMarkup,"
            tsQuery = tsQuery & CStr(otempMU) & ","
            tsText = tsText & "ELchgAmt,"
            tsQuery = tsQuery & CStr(tmpChgAmt) & ","
            tsText = tsText & "ELTax1,"
            tsQuery = tsQuery & CStr(tmpTax1) & ","
            tsText = tsText & "ELTax2,"
            tsQuery = tsQuery & CStr(tmpTax2) & ","
            tsText = tsText & "ELTax3,"
            tsQuery = tsQuery & CStr(tmpTax3) & ","
            tsText = tsText & "ELTaxFlag,"
            tsQuery = tsQuery & tsTempTaxFlag & ","
            tsText = tsText & "ELBillable,"
            tsQuery = tsQuery & CInt(tsBTX) & ","
            tsText = tsText & "ApprovalStatus,"
            tsQuery = tsQuery & CInt(iRst) & ","
            tsText = tsText & "Reimbursable,"
            tsQuery = tsQuery & CInt(tsReur) & ","

            tsText = tsText & "ELPaid,"
            tsQuery = tsQuery & CInt(tsPaid) & ","


            ' The last pair has no trailing comma so the column and value lists close cleanly.
            tsText = tsText & "ELPosted"
            tsQuery = tsQuery & CInt(tsApvr) & ""

            tsText = tsText & ") VALUES(" & tsQuery & ");"

        End If

        ' The statement runs on the session connection; a failure returns False with an alert, but
        ' the grid refresh below still runs.
        myOledbData = New OleDbCommand(tsText, Session("cnGlobal"))

        Try

            myOledbData.ExecuteNonQuery()

            fp_updateEL = True

        Catch resExcept As Exception

            fp_updateEL = False
            Page.ClientScript.RegisterStartupScript(GetType(ExpenseLogPage2), "SaveErrorMessage", "<script language=Javascript>alert('The expense entry could not be saved.') </script>")

        End Try ' End Try on Execute SQL

        ' The grid is refreshed on its current page and the selection cleared. After an insert,
        ' the entry date is stored in the session, the upper date dropdowns are set to it, and the
        ' grid is reloaded from page 0; after an update, the current page is refreshed again.
        fp_Refresh(gridEL.CurrentPageIndex)
        gridEL.SelectedIndex = -1
        If pIsExisting = False Then
            Session("EL_LastELDate") = strDateFormat
            ddMonth.SelectedValue = CStr(Month(CDate(strDateFormat)))
            ddDay.SelectedValue = CStr(Day(CDate(strDateFormat)))
            ddYear.SelectedValue = CStr(Year(CDate(strDateFormat)))
            fp_Refresh(0)
        Else
            fp_Refresh(gridEL.CurrentPageIndex)
        End If

    End Function

#End Region


End Class
