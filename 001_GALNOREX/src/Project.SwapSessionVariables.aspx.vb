' Moves the project form's state between its controls and ASP.NET session variables, and pulls tax
' and invoice flags from the client record into the same session. fp_SwapSessionVariables(True)
' copies controls into Session. It fills defaults for blank dates, amounts and percentages, and
' looks up term and currency GUIDs through the OleDb connection held in Session("cnGlobal").
' fp_SwapSessionVariables(False) writes the same keys back into the controls, adding list items
' where a stored selection might be missing. fp_UseClientTaxExp overwrites the Proj_TaxExempted,
' pJoint_Invoice and pEmail_Invoice keys. Its values reach the checkboxes only if the restore
' direction runs after it.
#Region "Imports statements"
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls
Imports VB = Microsoft.VisualBasic
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Web
Imports CrystalDecisions.Shared
Imports Microsoft.Win32
Imports System.Collections.Generic

#End Region

Partial Public Class Project
    Inherits System.Web.UI.Page

#Region "Private Sub fp_SwapSessionVariables"
    ''' <summary>
    ''' True copies controls into Session and False copies Session into controls. Both branches must
    ''' use identical key strings, because a key renamed on one side only leaves that field empty or
    ''' stale with no error. Checkbox flags are stored as CInt of a Boolean, so checked becomes -1
    ''' and unchecked becomes 0, and the restore side turns them back into Booleans by implicit
    ''' conversion.
    ''' </summary>
    Private Sub fp_SwapSessionVariables(ByVal pSwapFromControls As Boolean)
        If pSwapFromControls = True Then
            'From Controls To Session Variables
            Session("ProjectID") = IdTextBox.Text

            Session("ProjectCode") = txtCode.Text

            'If the phase is empty string
            If txtPhase.Text = "" Then
                Session("ProjectPhase") = ""
            Else
                Session("ProjectPhase") = txtPhase.Text
            End If

            Session("ProjectName") = txtName.Text
            Session("ProjectStreet") = txtStreet.Text
            Session("ProjectStreet2") = txtStreet2.Text
            Session("ProjectCity") = txtCity.Text
            Session("ProjectState") = txtState.Text
            Session("ProjectZip") = ZipTextBox.Text
            Session("ProjectCountry") = txtCountry.Text
            Session("ProjectOther1") = txtOther1.Text
            Session("ProjectOther2") = txtOther2.Text
            Session("ProjectOther3") = txtOther3.Text
            Session("ProjectOther4") = txtOther4.Text
            Session("pClientID") = txtClientAjax.Text
            Session("ProjectConType") = cmbContractType.SelectedValue
            Session("ProjectConAmt") = txtContractAmt.Text
            Session("ProjectSettelementAmount") = txtProjectSettelementAmt.Text
            Session("ProjectLabAmt") = txtLaborAmt.Text
            Session("ProjectExpAmt") = txtExpAmt.Text
            Session("PMGR") = txtMangr.Text 'Project Manager
            Session("ProjectStatus") = cmbStatus.SelectedValue
            Session("txtProjPercentComplete") = txtProjPercentComplete.Text
            Session("ProjectPONum") = txtPONumber.Text

            ' If any of the three start-date combos shows a placeholder or empty text, all three
            ' keys get today's day, month and year, so a partial start date is never stored. For
            ' example, month and year chosen but day left at "DD" still saves today's full date.
            ' The test reads SelectedItem.Text but the stored values come from SelectedValue.
            If cmbStartMonth.SelectedItem.Text = "MM" Or cmbStartDay.SelectedItem.Text = "DD" Or cmbStartYear.SelectedItem.Text = "YYYY" Or cmbStartMonth.SelectedItem.Text = "" Or cmbStartDay.SelectedItem.Text = "" Or cmbStartYear.SelectedItem.Text = "" Then
                Session("ProjStartDateDay") = Today.Day
                Session("ProjStartDateMonth") = Today.Month
                Session("ProjStartDateYear") = Today.Year
            Else
                Session("ProjStartDateDay") = cmbStartDay.SelectedValue
                Session("ProjStartDateMonth") = cmbStartMonth.SelectedValue
                Session("ProjStartDateYear") = cmbStartYear.SelectedValue
            End If


            ' Unlike the start date, an incomplete due date is stored as the placeholder strings
            ' "DD", "MM" and "YYYY". The restore branch selects these by value, so a blank due
            ' date comes back as the placeholders rather than as a date.
            If cmbDDMonth.SelectedItem.Text = "MM" Or cmbDDDay.SelectedItem.Text = "DD" Or cmbDDYear.SelectedItem.Text = "YYYY" Or cmbDDMonth.SelectedItem.Text = "" Or cmbDDDay.SelectedItem.Text = "" Or cmbDDYear.SelectedItem.Text = "" Then
                Session("DueDateDay") = "DD"
                Session("DueDateMonth") = "MM"
                Session("DueDateYear") = "YYYY"
            Else
                Session("DueDateDay") = cmbDDDay.SelectedValue
                Session("DueDateMonth") = cmbDDMonth.SelectedValue
                Session("DueDateYear") = cmbDDYear.SelectedValue
            End If

            Session("ProjectMemo") = txtMemo.Text
            ' CInt(True) is -1 in Visual Basic, which is the form these flags keep in Session.
            Session("CheckSameAsClient") = CInt(ChkSameasClient.Checked)
            Session("ProjectInvoiceType") = lblInvType.Text
            Session("ProjectInvoiceFile") = txtInvFile.Text
            Session("ProjectJointInvType") = lblJointType.Text
            Session("ProjectJointInvFile") = txtJointFile.Text
            Session("ProjectStatementType") = lblStatType.Text
            Session("ProjectStatementFile") = txtStatFile.Text
            Session("ProjectMIType") = lblMIType.Text
            Session("ProjectMIFile") = txtMIFile.Text
            ' A blank recurring amount is stored as the Integer 0, and any other entry as the raw
            ' text, so this key can hold either type. The retainer amount below follows the same
            ' rule.
            If mskRecurring.Text <> "" Then
                Session("ProjectBillSchedRecurrAmt") = mskRecurring.Text
            Else
                Session("ProjectBillSchedRecurrAmt") = 0
            End If
            Session("ProjectBillSchedFreq") = cmbFreq.SelectedValue
            Session("TermName") = ddProjectTerm.SelectedValue
            Session("CurrencyCountry") = ddProjectCurrency.SelectedValue
            Dim strSQL As String
            Dim RunSQL As OleDbCommand
            ' The term lookup runs only when a term name is selected, and it leaves Proj_TermID
            ' unchanged otherwise. The positional "?" parameter is bound by order, and the
            ' connection from Session("cnGlobal") must already be open for ExecuteScalar to run.
            If Session("TermName") <> "" Then
                strSQL = "Select TermID from TermsTable where Name = ?"
                RunSQL = New OleDbCommand(strSQL, Session("cnGlobal"))
                RunSQL.Parameters.AddWithValue("?", Session("TermName"))
                Dim TermIDguid As New Guid
                Dim varTermID As Object
                varTermID = RunSQL.ExecuteScalar
                ' ExecuteScalar returns Nothing when no row matches. Assigning Nothing to a Guid
                ' yields Guid.Empty, so an unknown term name still writes a value to Proj_TermID
                ' instead of removing it.
                If varTermID Is Nothing Then
                    TermIDguid = Nothing
                Else
                    TermIDguid = CType(varTermID, Guid)
                End If
                Dim TermIDID As Guid = TermIDguid
                Session("Proj_TermID") = TermIDID
            End If

            ' Same lookup pattern as the term: the selected currency country is resolved to a
            ' CurrencyID GUID in CurrencyMultiplier, and no match gives Guid.Empty.
            If Session("CurrencyCountry") <> "" Then
                strSQL = "Select CurrencyID from CurrencyMultiplier where Country = ?"
                RunSQL = New OleDbCommand(strSQL, Session("cnGlobal"))
                RunSQL.Parameters.AddWithValue("?", Session("CurrencyCountry"))
                Dim CurrencyIDguid As New Guid
                Dim varCurrencyID As Object
                varCurrencyID = RunSQL.ExecuteScalar
                If varCurrencyID Is Nothing Then
                    CurrencyIDguid = Nothing
                Else
                    CurrencyIDguid = CType(varCurrencyID, Guid)
                End If
                Dim CurrencyIDID As Guid = CurrencyIDguid
                Session("Proj_CurrencyID") = CurrencyIDID

            End If

            ' Dropdown selections are stored as their raw selected values. On restore, a key that
            ' was never set is replaced with an empty string before the list is filled.
            Session("BudgetID") = cmbBudget.SelectedValue
            Session("FSID") = FsDropDown2.SelectedValue
            Session("FSExpID") = cmbFSExp2.SelectedValue
            Session("DFSID2") = DueFsDropDown2.SelectedValue

            Session("ProfileCode") = txtProfileCode.Text
            Session("CliConID") = cmbContact2.SelectedValue
            If mskRetainerAmt.Text <> "" Then
                Session("ProjectConRetainer") = mskRetainerAmt.Text
            Else
                Session("ProjectConRetainer") = 0
            End If
            Session("ProjectIsPhase") = CInt(chkProjectIsPhase.Checked)
            Session("ParentProjectID") = txtProjPhase.Text

            Session("PhaseDescription") = txtPhaseDescription.Text
            ' Blank percentages, interest settings and taxes default to the string "0". The
            ' recurring and retainer amounts above default to the number 0 instead.
            If txtPhasePercent.Text <> "" Then
                Session("PhasePercent") = txtPhasePercent.Text
            Else
                Session("PhasePercent") = "0"
            End If
            Session("SkipTEEval") = CInt(chkSkipTEEval.Checked)
            Session("SkipELEval") = CInt(chkSkipELEval.Checked)
            Session("StopatLimit") = CInt(chkStopatLimit.Checked)
            Session("PreventTEEL") = CInt(chkUnPostTEEL.Checked)
            Session("UseProjectMemoOnInvoices") = CInt(chkProjectMemo.Checked)
            Session("AlwaysShowinBR") = CInt(chkAlwaysShowBR.Checked)
            Session("Proj_TaxExempted") = CInt(chkTaxExempted.Checked)
            Session("ACRateSwitch") = CInt(chkACRateSwitch.Checked)
            Session("Use_ACfromBudgetOnly") = CInt(chkUse_ACfromBudgetOnly.Checked)
            Session("Use_ECfromBudgetOnly") = CInt(chkUse_ECfromBudgetOnly.Checked)
            Session("Use_EmpfromBudgetOnly") = CInt(chkUseEmpfromBudg.Checked)

            Session("pEmail_Invoice") = CInt(chkEmail_Invoice.Checked)
            Session("pJoint_Invoice") = CInt(chkJoint_Invoice.Checked)

            Session("AutoApproveTE") = CInt(chkautoappTE.Checked)
            Session("AutoApproveEL") = CInt(chkautoappEL.Checked)
            If txtInterestDays.Text <> "" Then
                Session("ProjectIRateDays") = txtInterestDays.Text
            Else
                Session("ProjectIRateDays") = "0"
            End If
            If txtInterestMonthly.Text <> "" Then
                Session("ProjectIRate") = txtInterestMonthly.Text
            Else
                Session("ProjectIRate") = "0"
            End If
            If MainServiceTax.Text <> "" Then
                Session("Proj_MainServiceTax") = MainServiceTax.Text
            Else
                Session("Proj_MainServiceTax") = "0"
            End If
            If MainExpenseTax.Text <> "" Then
                Session("Proj_MainExpenseTax") = MainExpenseTax.Text
            Else
                Session("Proj_MainExpenseTax") = "0"
            End If
            Session("ProjectOther5") = txtOther5.Text
            Session("ProjectOther6") = txtOther6.Text
            Session("ProjectOther7") = txtOther7.Text
        Else
            'Session variables to Controls
            IdTextBox.Text = Session("ProjectID")
            ' Each Session value is an Object converted implicitly to the property's type, so a
            ' key that was never set gives empty text. Setting SelectedValue on a list that
            ' already has items throws if the value is absent, so the start day and month keys
            ' must hold values already in those lists.
            txtCode.Text = Session("ProjectCode")
            txtPhase.Text = Session("ProjectPhase")
            txtName.Text = Session("ProjectName")
            txtStreet.Text = Session("ProjectStreet")
            txtStreet2.Text = Session("ProjectStreet2")
            txtCity.Text = Session("ProjectCity")
            txtState.Text = Session("ProjectState")
            ZipTextBox.Text = Session("ProjectZip")
            txtCountry.Text = Session("ProjectCountry")
            txtOther1.Text = Session("ProjectOther1")
            txtOther2.Text = Session("ProjectOther2")
            txtOther3.Text = Session("ProjectOther3")
            txtOther4.Text = Session("ProjectOther4")
            txtPONumber.Text = Session("ProjectPONum")
            cmbStartDay.SelectedValue = Session("ProjStartDateDay")
            cmbStartMonth.SelectedValue = Session("ProjStartDateMonth")
            txtMangr.Text = Session("PMGR") 'Project Manager

            txtClientAjax.Text = Session("pClientID")
            Dim lstClient As ListItem
            ' The stored year is looked up by text and added when missing, so a year outside the
            ' prebuilt list can still be selected. Items.Add with a string gives an item whose
            ' text and value are equal, which lets the following SelectedValue assignment match
            ' it.
            If IsDBNull(Session("ProjStartDateYear")) = False Then
                lstClient = cmbStartYear.Items.FindByText(Session("ProjStartDateYear"))
                If lstClient Is Nothing Then
                    cmbStartYear.Items.Add(CStr(Session("ProjStartDateYear")))
                    cmbStartYear.SelectedValue = Session("ProjStartDateYear")
                Else
                    cmbStartYear.SelectedValue = Session("ProjStartDateYear")
                End If
            End If


            ' These keys hold either a real selection or the placeholders written by the save
            ' branch, and the DBNull fallbacks select the same placeholders. The due year is added
            ' to its list when absent, as the start year is.
            If IsDBNull(Session("DueDateDay")) = False Then
                cmbDDDay.SelectedValue = Session("DueDateDay")
            Else
                cmbDDDay.SelectedValue = "DD"
            End If

            If IsDBNull(Session("DueDateMonth")) = False Then
                cmbDDMonth.SelectedValue = Session("DueDateMonth")
            Else
                cmbDDMonth.SelectedValue = "MM"
            End If
            If IsDBNull(Session("DueDateYear")) = False Then
                If cmbDDYear.Items.FindByText(Session("DueDateYear")) Is Nothing Then cmbDDYear.Items.Add(CStr(Session("DueDateYear")))
                cmbDDYear.SelectedValue = Session("DueDateYear")
            Else
                cmbDDYear.SelectedValue = "YYYY"
            End If

            txtMemo.Text = Session("ProjectMemo")
            ' Checked accepts the stored -1 or 0, or the strings "-1" and "0" written by
            ' fp_UseClientTaxExp, because any nonzero value converts to True.
            ChkSameasClient.Checked = Session("CheckSameAsClient")
            'If session variables do not contain dropdown values, then the dropdown selectedvalue
            'will be empty. Call gf_HandleMissingComboItem to insert these value as a list item.
            If Session("ProjectConType") <> "" Then
                ' An empty contract type is skipped, so the list keeps whatever selection it
                ' already had. Status below follows the same rule.
                gf_HandleMissingComboItem(cmbContractType, Session("ProjectConType"))
            End If

            txtContractAmt.Text = Session("ProjectConAmt")
            txtProjectSettelementAmt.Text = Session("ProjectSettelementAmount")
            txtLaborAmt.Text = Session("ProjectLabAmt")
            txtExpAmt.Text = Session("ProjectExpAmt")
            txtProjPercentComplete.Text = Session("txtProjPercentComplete")
            If Session("ProjectStatus") <> "" Then
                gf_HandleMissingComboItem(cmbStatus, Session("ProjectStatus"))
            End If
            lblInvType.Text = Session("ProjectInvoiceType")
            txtInvFile.Text = Session("ProjectInvoiceFile")
            lblJointType.Text = Session("ProjectJointInvType")
            txtJointFile.Text = Session("ProjectJointInvFile")
            lblStatType.Text = Session("ProjectStatementType")
            txtStatFile.Text = Session("ProjectStatementFile")
            lblMIType.Text = Session("ProjectMIType")
            txtMIFile.Text = Session("ProjectMIFile")
            mskRecurring.Text = Session("ProjectBillSchedRecurrAmt")
            mskRetainerAmt.Text = Session("ProjectConRetainer")

            ' Term and currency are restored only when the GUID keys are not DBNull. The dropdowns
            ' are then selected by name and country, not by the stored GUIDs.
            If Not IsDBNull(Session("Proj_TermID")) Then
                If Session("TermName") <> "" Then
                    ddProjectTerm.SelectedValue = Session("TermName")
                End If
            End If

            If Not IsDBNull(Session("Proj_CurrencyID")) Then
                ddProjectCurrency.SelectedValue = Session("CurrencyCountry")
            End If

            txtProfileCode.Text = Session("ProfileCode")
            ' An empty billing frequency is first rewritten to "None" in Session itself, so the
            ' key changes even though only a restore was asked for.
            If Session("ProjectBillSchedFreq") = "" Then
                Session("ProjectBillSchedFreq") = "None"
            End If
            gf_HandleMissingComboItem(cmbFreq, Session("ProjectBillSchedFreq"))
            ' Nothing is replaced with an empty string so that gf_HandleMissingComboItem always
            ' receives a string for each of these dropdowns.
            If Session("BudgetID") Is Nothing Then Session("BudgetID") = ""
            gf_HandleMissingComboItem(cmbBudget, Session("BudgetID"))
            If Session("FSID") Is Nothing Then Session("FSID") = ""
            gf_HandleMissingComboItem(FsDropDown2, Session("FSID"))
            If Session("FSExpID") Is Nothing Then Session("FSExpID") = ""
            gf_HandleMissingComboItem(cmbFSExp2, Session("FSExpID"))
            If Session("DFSID2") Is Nothing Then Session("DFSID2") = ""
            gf_HandleMissingComboItem(DueFsDropDown2, Session("DFSID2"))
            If Session("CliConID") Is Nothing Then Session("CliConID") = ""
            gf_HandleMissingComboItem(cmbContact2, Session("CliConID"))
            chkProjectIsPhase.Checked = Session("ProjectIsPhase")

            txtPhaseDescription.Text = Session("PhaseDescription")
            txtPhasePercent.Text = Session("PhasePercent")
            ' Both branches give the same text for an empty value; only a non-empty parent ID is
            ' copied as stored.
            If Session("ParentProjectID") = "" Then
                txtProjPhase.Text = ""
            Else
                txtProjPhase.Text = Session("ParentProjectID")
            End If
            chkSkipTEEval.Checked = Session("SkipTEEval")
            chkSkipELEval.Checked = Session("SkipELEval")
            chkStopatLimit.Checked = Session("StopatLimit")
            chkUnPostTEEL.Checked = Session("PreventTEEL")
            chkProjectMemo.Checked = Session("UseProjectMemoOnInvoices")
            chkAlwaysShowBR.Checked = Session("AlwaysShowinBR")
            chkACRateSwitch.Checked = Session("ACRateSwitch")
            chkUse_ACfromBudgetOnly.Checked = Session("Use_ACfromBudgetOnly")
            chkUse_ECfromBudgetOnly.Checked = Session("Use_ECfromBudgetOnly")
            chkUseEmpfromBudg.Checked = Session("Use_EmpfromBudgetOnly")
            'Email and Joint Invoice added as a Session variable
            'at the time of adding a Project
            'but when Saving a Project, the values were not able to get added
            chkEmail_Invoice.Checked = Session("pEmail_Invoice")
            chkJoint_Invoice.Checked = Session("pJoint_Invoice")

            chkautoappTE.Checked = Session("AutoApproveTE")
            chkautoappEL.Checked = Session("AutoApproveEL")
            ' Interest and tax fields come back as the text saved earlier, which is "0" when the
            ' field was left blank at save time.
            txtInterestDays.Text = Session("ProjectIRateDays")
            txtInterestMonthly.Text = Session("ProjectIRate")
            MainServiceTax.Text = Session("Proj_MainServiceTax")
            MainExpenseTax.Text = Session("Proj_MainExpenseTax")
            txtOther5.Text = Session("ProjectOther5")
            txtOther6.Text = Session("ProjectOther6")
            txtOther7.Text = Session("ProjectOther7")
            ' Tax exemption is restored last. It may hold an Integer from the save branch or a
            ' "-1"/"0" string from fp_UseClientTaxExp.
            chkTaxExempted.Checked = Session("Proj_TaxExempted")
        End If
    End Sub
#End Region

#Region "Private Sub fp_UseClientTaxExp"

    ''' <summary>
    ''' Reads NoTax, Joint_Invoice and Email_Invoice for the client ID typed in txtClientAjax. It
    ''' stores them in the session keys that fp_SwapSessionVariables(False) later loads into the
    ''' tax-exempt, joint-invoice and email-invoice checkboxes.
    ''' </summary>
    Private Sub fp_UseClientTaxExp()
        'Take Care While Object Value coming NULL
        Dim strSQL As String
        strSQL = "SELECT NoTax,Joint_Invoice,Email_Invoice "
        ' The client ID is trimmed and its single quotes are doubled before it is placed inside
        ' the quoted literal of the query text.
        strSQL = strSQL & "FROM Client WHERE ClientID = '" & Replace(Trim(txtClientAjax.Text), "'", "''") & "';"

        Dim dt As New DataTable

        dt = gf_GetDataTable(CType(Session("cnGlobal"), OleDbConnection), strSQL, 1, 10, 10, True)

        ' With no matching client, only a client-side alert is registered, and all three session
        ' keys keep their earlier values.
        If dt.Rows.Count > 0 Then
            Session("Proj_TaxExempted") = dt.Rows(0)("NoTax")
            ' A DBNull column counts as False through AndAlso short-circuiting, so CBool never
            ' sees DBNull. The key briefly holds a Boolean before being rewritten as a string.
            Session("Proj_TaxExempted") = Not IsDBNull(Session("Proj_TaxExempted")) AndAlso CBool(Session("Proj_TaxExempted"))
            'If it is true then make it -1 in the project table
            If Session("Proj_TaxExempted") = True Then
                Session("Proj_TaxExempted") = "-1"
            Else
                Session("Proj_TaxExempted") = "0"
            End If

            Session("pJoint_Invoice") = dt.Rows(0)("Joint_Invoice")
            Session("pJoint_Invoice") = Not IsDBNull(Session("pJoint_Invoice")) AndAlso CBool(Session("pJoint_Invoice"))
            ' A true client value forces "-1", but a false one falls back to the current checkbox
            ' state. The client record can therefore switch joint invoicing on but never off: for
            ' example, client 0 with the box checked still stores -1.
            If Session("pJoint_Invoice") = True Then
                Session("pJoint_Invoice") = "-1"
            Else
                Session("pJoint_Invoice") = CInt(chkJoint_Invoice.Checked)
            End If

            Session("pEmail_Invoice") = dt.Rows(0)("Email_Invoice")
            Session("pEmail_Invoice") = Not IsDBNull(Session("pEmail_Invoice")) AndAlso CBool(Session("pEmail_Invoice"))
            ' Same rule as joint invoicing: a true client value stores "-1", and otherwise
            ' chkEmail_Invoice decides, giving -1 or 0.
            If Session("pEmail_Invoice") = True Then
                Session("pEmail_Invoice") = "-1"
            Else
                Session("pEmail_Invoice") = CInt(chkEmail_Invoice.Checked)
            End If

        Else
            'Message '13'
            Me.Page.ClientScript.RegisterClientScriptBlock(GetType(Project), "Alert Message", _
           "<script language=Javascript> alert('Client ID does not Exist in database.' ); </script>")
        End If
    End Sub

#End Region
End Class
