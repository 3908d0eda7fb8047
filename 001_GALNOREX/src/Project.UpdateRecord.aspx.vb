Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Data.OleDb

Partial Public Class Project
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Saves the edited project in one pass. After fp_SwapSessionVariables(True), the Session keys
    ''' are read as the values to save. Several checks can show a browser alert and stop early. Term
    ''' and currency names are resolved to IDs. One UPDATE statement is then built, mixing inlined
    ''' values with OleDb "?" placeholders, and executed before fp_SwapSessionVariables(False) runs.
    ''' </summary>
    Private Sub fp_Update()

        'if user update the project data again need
        'to remove the client id validations

        If Session("pClientID") = Me.txtClientAjax.Text Then
            ' Both the button and the link lose their onclick attribute, because either can start
            ' the save. The test reads Session("pClientID") as it stands before this call's later
            ' fp_SwapSessionVariables(True).
            cmdUpdate.Attributes.Remove("onclick")
            lnkUpdate.Attributes.Remove("onclick")

        End If

        ' <Snippet3>

        Try

            ' <Snippet2>
            If ff_IsPartialEntry() Then
                ' A partial entry ends the save here, before any session swap, lookup or database
                ' write.
                Exit Sub
            End If
            ' </Snippet2>

            Dim lvOldClientID As String
            ' These three values are captured before fp_SwapSessionVariables(True) so that later
            ' checks can compare the state before the swap with the state after it. They drive the
            ' client ID change test, the alert for a newly Main status, and the change away from
            ' Marketing or Overhead that marks time entries billable.
            Dim lvOldContractType As String
            Dim lvProjectStatus As String
            'current client id
            lvOldClientID = Session("pClientID")
            'current type
            lvOldContractType = Session("ProjectConType")

            lvProjectStatus = Session("ProjectStatus")

            ' Returns client address based on selected client id.
            If ChkSameasClient.Checked Then
                ' Called before the swap, so whatever it changes is already in place when
                ' fp_SwapSessionVariables(True) runs.
                fp_UseClientAddress()
            End If

            'Update the ws_sessions variables
            fp_SwapSessionVariables(True)

            ' The client follow-up calls run only when the client ID differs from its value before
            ' the swap and HiddenField1 holds "1". The flag is then cleared, so it must be set to
            ' "1" again before these calls can run on another save.
            If lvOldClientID <> Session("pClientID") Then
                If HiddenField1.Text = "1" Then
                    Call fp_UpdatedClientID()
                    fp_UseClientTaxExp()
                    HiddenField1.Text = ""
                End If
            End If

            ' Shared by both status alerts below; the text embeds
            ' Session("gs_Project_CusLabels_0") as the display word for a project.
            Dim lvAlertMessage As String

            If (Session("ProjectStatus") = "Main") And (Session("ProjectConType") = "Recurring") Then

                lvAlertMessage = "If you assign the status Main to a " & Session("gs_Project_CusLabels_0") & ", you will"
                lvAlertMessage = lvAlertMessage & " not be able to record time and expenses against this " & Session("gs_Project_CusLabels_0") & " ID."
                lvAlertMessage = lvAlertMessage & " When the contract type is specified recurring, you will need to specify the frequency at which you like to bill on the billing tab."
                lvAlertMessage = lvAlertMessage & " See help file for more information for phased " & Session("gs_Project_CusLabels_0") & "s and "

                ' Registered under the key "Alert Message", which the second status alert and the
                ' Marketing/Overhead alert also use. ClientScriptManager keeps only the first
                ' block registered for a given type and key, so when this alert fires, those later
                ' ones are not emitted in the same response.
                Page.ClientScript.RegisterClientScriptBlock(GetType(Project), "Alert Message", "<script language=Javascript> alert('" & lvAlertMessage & "'); </script>")

            End If

            ' Nothing is shown when the status was already Main before the swap, so this alert
            ' appears only when a save moves the status from another value to Main.
            If lvProjectStatus = "Main" Then

            ElseIf (Session("ProjectStatus") = "Main") Then

                lvAlertMessage = "If you assign the status Main to a " & Session("gs_Project_CusLabels_0") & ", you will"
                lvAlertMessage = lvAlertMessage & " not be able to record time and expenses against this " & Session("gs_Project_CusLabels_0") & " ID."
                lvAlertMessage = lvAlertMessage & " See help file for more information for phased " & Session("gs_Project_CusLabels_0") & "s."
                Page.ClientScript.RegisterClientScriptBlock(GetType(Project), "Alert Message", "<script language=Javascript> alert('" & lvAlertMessage & "'); </script>")

            End If

            If (Session("ProjectConType") = "Recurring" Or Session("ProjectConType") = "Recurring With Cap") Or Session("ProjectConType") = "Recurring + Expense" Then
                ' CDec throws on a blank or non-numeric amount, which lands in the outer Catch and
                ' shows the generic save error instead of this message. A value of 0 or below
                ' shows the contract amount alert and stops before anything is written.
                If CDec(txtContractAmt.Text) > 0 Then

                Else
                    Page.ClientScript.RegisterClientScriptBlock(GetType(Project), "Contract Amount Alert", "<script language=Javascript> alert('You need to specify a contract amount greater than  zero.' ); </script>")

                    ' Exiting here, after fp_SwapSessionVariables(True), leaves Session as that
                    ' swap set it; fp_SwapSessionVariables(False) runs only once the update step
                    ' is reached.
                    Exit Sub
                End If
            End If

            If (Session("ProjectConType") = "Recurring" Or Session("ProjectConType") = "Recurring With Cap" Or Session("ProjectConType") = "Recurring + Expense") Then
                ' Val reads a leading number and returns 0 for text without one. A blank or
                ' non-numeric recurring entry, or a frequency of "None", therefore fails this
                ' check for all three recurring contract types and stops the save.
                If Val(mskRecurring.Text) > 0 And cmbFreq.SelectedValue <> "None" Then

                Else
                    Page.ClientScript.RegisterClientScriptBlock(GetType(Project), "Recurring Frequency Alert", "<script language=Javascript> alert('Please specify recurring  frequency at which you like to bill on the billing tab.' ); </script>")

                    Exit Sub
                End If
            End If


            Dim lsSQL As String


            ' The term name is turned into its TermID through a parameterized lookup on the
            ' connection in Session("cnGlobal"). The result replaces Session("Proj_TermID"), which
            ' decides below whether a TermID assignment is added. When the name is empty, the
            ' existing Session("Proj_TermID") is kept unchanged.
            If Session("TermName") <> "" Then
                lsSQL = "Select TermID from TermsTable where Name = ?"
                Dim mrsUpdate As OleDbCommand = New OleDbCommand(lsSQL, Session("cnGlobal"))
                mrsUpdate.Parameters.AddWithValue("@Name", CStr(Session("TermName")))
                Dim Pid As Guid

                ' ExecuteScalar returns the first column of the first row as Object, which is
                ' converted to Guid on assignment.
                Pid = mrsUpdate.ExecuteScalar

                Session("Proj_TermID") = Pid

            End If

            ' Same lookup pattern for currency: the country name selects a CurrencyID, which is
            ' stored in Session("Proj_CurrencyID") and later decides whether the CurrencyID
            ' assignment is added.
            If Session("CurrencyCountry") <> "" Then
                lsSQL = "Select CurrencyID from CurrencyMultiplier where Country = ?"
                Dim mrsUpdate As OleDbCommand = New OleDbCommand(lsSQL, Session("cnGlobal"))
                mrsUpdate.Parameters.AddWithValue("@Country", CStr(Session("CurrencyCountry")))
                Dim Pid As Guid

                Pid = mrsUpdate.ExecuteScalar

                Session("Proj_CurrencyID") = Pid

            End If

            ' For a phase with a name and a percent, the contract amount in session is replaced by
            ' that share of itself. For example, 20000 with 25 in the phase percent box becomes 25
            ' * 20000 / 100 = 5000. The result is written back to Session("ProjectConAmt"), which
            ' feeds the ProjectConAmt assignment below.
            If chkProjectIsPhase.Checked = True Then
                If txtProjPhase.Text <> "" Then
                    If txtPhasePercent.Text.Trim <> "" Then
                        Session("ProjectConAmt") = (Val(txtPhasePercent.Text.Trim) * Session("ProjectConAmt")) / 100

                    End If
                End If
            End If

            ' Start building SQL statement
            ' <Snippet4>
            lsSQL = "UPDATE Project SET "
            ' </Snippet4>

            ' <Snippet5>
            Dim pdStartDate As Date
            ' The date is built as text and converted implicitly, which parses with the current
            ' culture, so the parts are ordered to match it. With day 5, month 3 and year 2024, a
            ' culture whose short date pattern starts with "d" gets "5/3/2024" and any other gets
            ' "3/5/2024"; both parse to 5 March 2024.
            If System.Globalization.DateTimeFormatInfo.CurrentInfo.ShortDatePattern.StartsWith("d") Then
                pdStartDate = Session("ProjStartDateDay") & "/" & Session("ProjStartDateMonth") & "/" & Session("ProjStartDateYear")
            Else
                pdStartDate = Session("ProjStartDateMonth") & "/" & Session("ProjStartDateDay") & "/" & Session("ProjStartDateYear")
            End If

            ' For the JET provider, dates go between # marks, the Access date literal form; every
            ' other provider gets quoted strings. LastUpdated is the current time converted to
            ' UTC.
            If UCase(Session("gs_DataProvider")) = "JET" Then
                lsSQL &= "ProjectStartDate = #" & GlobalProcedures.MakeUSDATE(pdStartDate) & "#, "
                lsSQL &= "LastUpdated = #" & GlobalProcedures.MakeUSDATE(TimeZone.CurrentTimeZone.ToUniversalTime(Now())) & "#, "
            Else
                lsSQL &= "ProjectStartDate = '" & GlobalProcedures.MakeUSDATE(pdStartDate) & "',"
                lsSQL &= "LastUpdated = '" & GlobalProcedures.MakeUSDATE(TimeZone.CurrentTimeZone.ToUniversalTime(Now())) & "',"
            End If
            ' </Snippet5>

            ' <Snippet6>
            If Session("DueDateMonth") = "MM" Or Session("DueDateDay") = "DD" Or Session("DueDateYear") = "YYYY" Then
                lsSQL &= "DueDate = NULL,"
            Else
                Dim pdDueDate As Date
                ' Uses the same culture-ordered parse and provider-specific delimiters as the
                ' start date.
                If System.Globalization.DateTimeFormatInfo.CurrentInfo.ShortDatePattern.StartsWith("d") Then
                    pdDueDate = Session("DueDateDay") & "/" & Session("DueDateMonth") & "/" & Session("DueDateYear")
                Else
                    pdDueDate = Session("DueDateMonth") & "/" & Session("DueDateDay") & "/" & Session("DueDateYear")
                End If

                If UCase(Session("gs_DataProvider")) = "JET" Then
                    lsSQL &= "DueDate = #" & GlobalProcedures.MakeUSDATE(pdDueDate) & "#, "
                Else
                    lsSQL &= "DueDate = '" & GlobalProcedures.MakeUSDATE(pdDueDate) & "',"
                End If
            End If
            ' </Snippet6>

            lsSQL &= "ProjectCode = '" & gf_CleanString(Session("ProjectCode")) & "', "
            ' The text columns from ProjectCode to ProjectOther4 are inlined as quoted literals
            ' after passing through gf_CleanString. The memo, IDs and flags further down go
            ' through "?" parameters instead.
            lsSQL &= "ProjectPhase = '" & gf_CleanString(Session("ProjectPhase")) & "', "
            lsSQL &= "ProjectName = '" & gf_CleanString(Session("ProjectName")) & "', "
            lsSQL &= "ProjectPONum = '" & gf_CleanString(Session("ProjectPONum")) & "', "
            lsSQL &= "ProjectStreet = '" & gf_CleanString(Session("ProjectStreet")) & "', "
            lsSQL &= "ProjectStreet2 = '" & gf_CleanString(Session("ProjectStreet2")) & "', "
            lsSQL &= "ProjectCity = '" & gf_CleanString(Session("ProjectCity")) & "', "
            lsSQL &= "ProjectState = '" & gf_CleanString(Session("ProjectState")) & "', "
            lsSQL &= "ProjectZip = '" & gf_CleanString(Session("ProjectZip")) & "', "

            lsSQL &= "ProjectCountry = '" & gf_CleanString(Session("ProjectCountry")) & "', "
            lsSQL &= "ProjectOther1 = '" & gf_CleanString(Session("ProjectOther1")) & "', "
            lsSQL &= "ProjectOther2 = '" & gf_CleanString(Session("ProjectOther2")) & "', "
            lsSQL &= "ProjectOther3 = '" & gf_CleanString(Session("ProjectOther3")) & "', "
            lsSQL &= "ProjectOther4 = '" & gf_CleanString(Session("ProjectOther4")) & "', "

            ' Each "?" is bound by position, not by name. OleDb ignores the "@..." names given to
            ' AddWithValue, so the parameters added before ExecuteNonQuery must follow the exact
            ' order of the "?" marks in this string.
            lsSQL &= "ProjectMemo = ?, "
            lsSQL &= "ClientID = ?, "
            lsSQL &= "EmployeeID = ?, "

            ' PercentComplete is a placeholder only when a value was entered; otherwise 0 is
            ' inlined. The parameter list repeats the same test so the count stays aligned: 38
            ' placeholders with a value, 37 without.
            If Session("txtProjPercentComplete") <> "" Then
                lsSQL &= "PercentComplete = ?, "
            Else
                lsSQL &= "PercentComplete = 0 , "
            End If

            lsSQL &= "ProjectConType = ?, "
            ' Each amount column is added only when its session value is nonzero, so a zero leaves
            ' that column out of the SET list and its stored value untouched. The amount is
            ' concatenated as text, so its form follows the current culture's number format.
            If Session("ProjectConAmt") <> 0 Then
                If IsNumeric(CDec(Session("ProjectConAmt"))) Then
                    lsSQL &= "ProjectConAmt = " & CDec(Session("ProjectConAmt")) & ", "
                End If
            End If

            ' Session("ProjectSettelementAmount") feeds the ProjectConSettlementPercent column
            ' under the same nonzero rule.
            If Session("ProjectSettelementAmount") <> 0 Then
                If IsNumeric(CDec(Session("ProjectSettelementAmount"))) Then
                    lsSQL &= "ProjectConSettlementPercent = " & CDec(Session("ProjectSettelementAmount")) & ", "
                End If
            End If

            If Session("ProjectLabAmt") <> 0 Then
                If IsNumeric(CDec(Session("ProjectLabAmt"))) Then
                    lsSQL &= "ContractLaborAmount = " & CDec(Session("ProjectLabAmt")) & ","
                End If
            End If
            If Session("ProjectExpAmt") <> 0 Then
                If IsNumeric(CDec(Session("ProjectExpAmt"))) Then
                    lsSQL &= "ContractExpAmount = " & CDec(Session("ProjectExpAmt")) & ","
                End If
            End If
            lsSQL &= "ProjectStatus = ?, "

            lsSQL &= "ProjectInvoiceType = '" & gf_CleanString(Session("ProjectInvoiceType")) & "', "
            lsSQL &= "ProjectInvoiceFile = '" & gf_CleanString(Session("ProjectInvoiceFile")) & "', "
            lsSQL &= "ProjectJointInvType = '" & gf_CleanString(Session("ProjectJointInvType")) & "', "
            lsSQL &= "ProjectJointInvFile = '" & gf_CleanString(Session("ProjectJointInvFile")) & "', "
            lsSQL &= "ProjectStatementType = '" & gf_CleanString(Session("ProjectStatementType")) & "', "
            lsSQL &= "ProjectStatementFile = '" & gf_CleanString(Session("ProjectStatementFile")) & "', "
            lsSQL &= "ProjectMIType = '" & gf_CleanString(Session("ProjectMIType")) & "', "
            lsSQL &= "ProjectMIFile = '" & gf_CleanString(Session("ProjectMIFile")) & "', "

            ' Same nonzero rule as the other amount columns.
            If Session("ProjectBillSchedRecurrAmt") <> 0 Then
                If IsNumeric(CDec(Session("ProjectBillSchedRecurrAmt"))) Then
                    lsSQL &= "ProjectBillSchedRecurrAmt = " & CDec(Session("ProjectBillSchedRecurrAmt")) & ","
                End If
            End If

            lsSQL &= "ProjectBillSchedFreq = ?, "


            ' TermID is added only when Session("Proj_TermID") is not DBNull. For the SQL provider
            ' the GUID goes in as a quoted, braced string; for any other provider it goes in as a
            ' bare braced GUID.
            If IsDBNull(Session("Proj_TermID")) Then


            Else
                If UCase(Session("gs_DataProvider")) = "SQL" Then
                    lsSQL &= "TermID = '{" & Session("Proj_TermID").ToString & "}', "
                Else
                    lsSQL &= "TermID = {" & Session("Proj_TermID").ToString & "}, "
                End If

            End If

            ' CurrencyID follows the same DBNull test and provider-specific GUID format as TermID.
            If IsDBNull(Session("Proj_CurrencyID")) Then


            Else
                If UCase(Session("gs_DataProvider")) = "SQL" Then
                    lsSQL &= "CurrencyID = '{" & Session("Proj_CurrencyID").ToString & "}', "
                Else
                    lsSQL &= "CurrencyID = {" & Session("Proj_CurrencyID").ToString & "}, "
                End If

            End If

            lsSQL &= "BudgetID = ?, "
            lsSQL &= "FSID = ?, "
            lsSQL &= "FSExpID = ?, "
            lsSQL &= "FSID2 = ?, "
            lsSQL &= "ProfileCode = '" & gf_CleanString(Session("ProfileCode")) & "', "
            lsSQL &= "CliConID = ?, "

            If Session("ProjectConRetainer") <> 0 Then
                If IsNumeric(CDec(Session("ProjectConRetainer"))) Then
                    lsSQL &= "ProjectConRetainer = " & CDec(Session("ProjectConRetainer")) & ","
                End If
            End If

            lsSQL &= "ProjectIsPhase = ?, "

            lsSQL &= "ParentProjectID = ?, "

            lsSQL &= "PhaseDescription = '" & gf_CleanString(Session("PhaseDescription")) & "', "
            lsSQL &= "PhasePercent = ?, "

            'REV: 7.0 variables
            lsSQL &= "SkipTEEval = ?, "
            lsSQL &= "SkipELEval = ?, "
            lsSQL &= "StopatLimit = ?, "
            lsSQL &= "PreventTEEL = ?, "
            lsSQL &= "ACRateSwitch = ?, "
            lsSQL &= "Use_ACfromBudgetOnly = ?, "
            lsSQL &= "Use_ECfromBudgetOnly = ?, "
            lsSQL &= "Use_EmpfromBudgetOnly = ?, "
            lsSQL &= "Email_Invoice = ?, "
            lsSQL &= "Joint_Invoice = ?, "

            lsSQL &= "AutoApproveTE = ?, "
            lsSQL &= "AutoApproveEL = ?, "

            lsSQL &= "UseProjectMemoOnInv = ?, "
            lsSQL &= "AlwaysInBR = ?, "
            ' CInt of a Boolean gives -1 for True and 0 for False, so a checked box writes the
            ' text '-1' and an unchecked one '0'.
            lsSQL &= "StopatCtrlHrs = '" & CInt(chkCtrlHrs.Checked) & "', "
            lsSQL &= "StopatCtrlExp = '" & CInt(chkCtrlUnits.Checked) & "', "

            lsSQL &= "NoTax = ?, "

            lsSQL &= "ProjectIRateDays = ?, "
            lsSQL &= "ProjectIRate = ?, "

            lsSQL &= "MainServiceTax = ?, "
            lsSQL &= "MainExpenseTax = ?, "

            'revision 5.2.1.2
            lsSQL &= "ProjectOther5 = ?, "
            lsSQL &= "ProjectOther6 = ?, "
            ' ProjectOther7 is the last SET item and carries no trailing comma, while every
            ' fragment above ends with one. A new column must therefore go above this line, or the
            ' comma must move with it.
            lsSQL &= "ProjectOther7 = ? "

            ' <Snippet8>
            lsSQL &= " WHERE ProjectID = ?;"
            ' </Snippet8>

            ' marking billable depends on whether the billing type is being changed
            If lvOldContractType <> Session("ProjectConType") And (lvOldContractType = "Marketing" Or lvOldContractType = "Overhead") Then

                Dim lvAlertMsg As String

                lvAlertMsg = "Change detected to a marketing / overhead type " & Session("gs_Project_CusLabels_0") & ". "

                'the time entries already have been marked as billable when
                'changing to a marketing time entry
                ' Then checked again when changing from marketing to another type
                lvAlertMsg = lvAlertMsg & " Time entries will automatically marked as Billable for this " & Session("gs_Project_CusLabels_0") & ""
                Page.ClientScript.RegisterClientScriptBlock(GetType(Project), "Alert Message", "<script language=Javascript>alert('" & lvAlertMsg & "' ); </script>")

                Call fp_MarkTEasBillable(True)
            End If

            '--- Runs the SQL statement.
            ' <Snippet9>
            Try
                ' The command runs on the connection in Session("cnGlobal"), which must already be
                ' open for ExecuteNonQuery.
                Dim mrsUpdate As OleDbCommand = New OleDbCommand(lsSQL, Session("cnGlobal"))
                mrsUpdate.Parameters.AddWithValue("@ProjectMemo", Convert.ToString(Session("ProjectMemo")))
                mrsUpdate.Parameters.AddWithValue("@ClientID", Convert.ToString(Session("pClientID")))
                mrsUpdate.Parameters.AddWithValue("@EmployeeID", Convert.ToString(Session("PMGR")))
                ' Mirrors the PercentComplete test used when building the SQL; the two must stay
                ' identical, or every later value shifts one position.
                If Session("txtProjPercentComplete") <> "" Then
                    mrsUpdate.Parameters.AddWithValue("@PercentComplete", Session("txtProjPercentComplete"))
                End If
                mrsUpdate.Parameters.AddWithValue("@ProjectConType", Convert.ToString(Session("ProjectConType")))
                mrsUpdate.Parameters.AddWithValue("@ProjectStatus", Convert.ToString(Session("ProjectStatus")))
                mrsUpdate.Parameters.AddWithValue("@ProjectBillSchedFreq", Convert.ToString(Session("ProjectBillSchedFreq")))
                mrsUpdate.Parameters.AddWithValue("@BudgetID", Convert.ToString(Session("BudgetID")))
                mrsUpdate.Parameters.AddWithValue("@FSID", Convert.ToString(Session("FSID")))
                mrsUpdate.Parameters.AddWithValue("@FSExpID", Convert.ToString(Session("FSExpID")))
                ' The FSID2 placeholder is filled from Session("DFSID2").
                mrsUpdate.Parameters.AddWithValue("@FSID2", Convert.ToString(Session("DFSID2")))
                mrsUpdate.Parameters.AddWithValue("@CliConID", Convert.ToString(Session("CliConID")))
                mrsUpdate.Parameters.AddWithValue("@ProjectIsPhase", Session("ProjectIsPhase"))
                mrsUpdate.Parameters.AddWithValue("@ParentProjectID", Convert.ToString(Session("ParentProjectID")))
                mrsUpdate.Parameters.AddWithValue("@PhasePercent", Session("PhasePercent"))
                mrsUpdate.Parameters.AddWithValue("@SkipTEEval", Session("SkipTEEval"))
                mrsUpdate.Parameters.AddWithValue("@SkipELEval", Session("SkipELEval"))
                mrsUpdate.Parameters.AddWithValue("@StopatLimit", Session("StopatLimit"))
                mrsUpdate.Parameters.AddWithValue("@PreventTEEL", Session("PreventTEEL"))
                mrsUpdate.Parameters.AddWithValue("@ACRateSwitch", Session("ACRateSwitch"))
                mrsUpdate.Parameters.AddWithValue("@Use_ACfromBudgetOnly", Session("Use_ACfromBudgetOnly"))
                mrsUpdate.Parameters.AddWithValue("@Use_ECfromBudgetOnly", Session("Use_ECfromBudgetOnly"))
                mrsUpdate.Parameters.AddWithValue("@Use_EmpfromBudgetOnly", Session("Use_EmpfromBudgetOnly"))
                mrsUpdate.Parameters.AddWithValue("@Email_Invoice", Session("pEmail_Invoice"))
                mrsUpdate.Parameters.AddWithValue("@Joint_Invoice", Session("pJoint_Invoice"))
                mrsUpdate.Parameters.AddWithValue("@AutoApproveTE", Session("AutoApproveTE"))
                mrsUpdate.Parameters.AddWithValue("@AutoApproveEL", Session("AutoApproveEL"))
                mrsUpdate.Parameters.AddWithValue("@UseProjectMemoOnInv", Session("UseProjectMemoOnInvoices"))
                mrsUpdate.Parameters.AddWithValue("@AlwaysInBR", Convert.ToString(Session("AlwaysShowinBR")))
                mrsUpdate.Parameters.AddWithValue("@NoTax", Session("Proj_TaxExempted"))
                mrsUpdate.Parameters.AddWithValue("@ProjectIRateDays", Session("ProjectIRateDays"))
                mrsUpdate.Parameters.AddWithValue("@ProjectIRate", Session("ProjectIRate"))
                mrsUpdate.Parameters.AddWithValue("@MainServiceTax", Session("Proj_MainServiceTax"))
                mrsUpdate.Parameters.AddWithValue("@MainExpenseTax", Session("Proj_MainExpenseTax"))
                mrsUpdate.Parameters.AddWithValue("@ProjectOther5", Convert.ToString(Session("ProjectOther5")))
                mrsUpdate.Parameters.AddWithValue("@ProjectOther6", Convert.ToString(Session("ProjectOther6")))
                mrsUpdate.Parameters.AddWithValue("@ProjectOther7", Convert.ToString(Session("ProjectOther7")))
                mrsUpdate.Parameters.AddWithValue("@ProjectID", Convert.ToString(Session("ProjectID")))
                mrsUpdate.ExecuteNonQuery()
            Catch Excep As Exception
                ' This inner handler only alerts, so control still reaches
                ' fp_SwapSessionVariables(False) after a failed update.
                Page.ClientScript.RegisterClientScriptBlock(GetType(Project), "Save Error Alert", "<script language=Javascript> alert('Error! Ocurred while saving data.' ); </script>")
            End Try
            ' </Snippet9>

            ' Switch the session variables back to db values.
            ' <Snippet10>
            fp_SwapSessionVariables(False)

            ' </Snippet10>

        Catch Excep As Exception
            ' Errors raised before the inner Try, such as a failed CDec or lookup, land here and
            ' skip fp_SwapSessionVariables(False).
            Page.ClientScript.RegisterClientScriptBlock(GetType(Project), "Save Error Alert", "<script language=Javascript> alert('Error! Ocurred while saving data.' ); </script>")
        End Try
        ' </Snippet3>

    End Sub

End Class
