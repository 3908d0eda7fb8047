' Loads or clears the project editing state that the Project page keeps in Session, plus a few
' page controls. fp_ProcessSessionVariables runs in two independent stages chosen by its flags.
' pDoReset writes a default into each project key and unchecks the two stop-at-control checkboxes.
' pDoFlood with a non-empty pID then reads the matching Project row and overwrites those keys from
' its columns, resolving the term and currency IDs to display names with extra queries on the
' connection held in Session. Both stages can run in one call, and the reset then supplies the
' value for any key the flood leaves untouched, such as an empty memo.
Imports System.Data.OleDb
Imports System.Web.UI.WebControls

Partial Public Class Project
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    ' Add Check History column - 16.01.09

    Private Sub fp_ProcessSessionVariables(ByVal pDoReset As Boolean, Optional ByVal pDoFlood As Boolean = False, Optional ByVal pID As String = "")

        ' Reset stage: gives each project key a default so a new project starts blank. The types
        ' differ by key: amounts are Decimal zero, flags Integer zero and text keys empty strings.
        ' The flood stage later writes strings into many of the same keys, so code reading them
        ' must accept both forms.
        If pDoReset Then
            ' Add Check History column - 16.01.09
            chkCtrlHrs.Checked = False
            ' The two stop-at-control settings live on the page checkboxes, not in Session, so
            ' they are cleared here directly.
            chkCtrlUnits.Checked = False

            ' An empty mode marks a new project; the flood stage sets "Edit" only when a row is
            ' actually read.
            Session("ProjectMode") = ""                                 ' Change On 18/06/2003
            Session("ProjectID") = ""
            Session("ProjectCode") = ""
            Session("ProjectPhase") = ""
            Session("ProjectName") = ""
            Session("ProjectStreet") = ""
            Session("ProjectStreet2") = ""
            Session("ProjectCity") = ""
            Session("ProjectState") = ""
            Session("ProjectZip") = ""
            Session("ProjectCountry") = ""
            Session("ProjectOther1") = ""
            Session("ProjectOther2") = ""
            Session("ProjectOther3") = ""
            Session("ProjectOther4") = ""
            Session("pClientID") = ""
            ' A new project defaults to the Hourly contract type and, below, to Active status.
            Session("ProjectConType") = "Hourly"
            Session("ProjectConAmt") = 0D
            Session("ProjectLabAmt") = 0D
            Session("ProjectExpAmt") = 0D
            Session("ProjectSettelementAmount") = 0D
            Session("txtProjPercentComplete") = 0D
            Session("PMGR") = ""
            Session("ProjectStatus") = "Active"
            Session("ProjectPONum") = ""
            ' The start date defaults to today's date split into day, month and year integers. The
            ' due date gets the text placeholders DD, MM and YYYY, which are the same placeholders
            ' the flood stage uses for a null date.
            Session("ProjStartDateDay") = Today.Day
            Session("ProjStartDateMonth") = Today.Month
            Session("ProjStartDateYear") = Today.Year
            Session("DueDateDay") = "DD"
            Session("DueDateMonth") = "MM"
            Session("DueDateYear") = "YYYY"
            Session("ProjectMemo") = ""
            ' Kept as the string "0"; the flood stage writes the same value.
            Session("CheckSameAsClient") = "0"

            Session("ProjectInvoiceType") = ""
            Session("ProjectInvoiceFile") = ""
            Session("ProjectJointInvType") = ""
            Session("ProjectJointInvFile") = ""
            Session("ProjectStatementType") = ""
            Session("ProjectStatementFile") = ""
            Session("ProjectMIType") = ""
            Session("ProjectMIFile") = ""

            ' October 22, 2003 -------------------------------------------------
            fp_TermCurrencyCombo()
            ' DBNull, not an empty string, marks no term or currency. The flood stage tests these
            ' keys with IsDBNull before it runs its name lookups.
            Session("Proj_TermID") = DBNull.Value
            Session("Proj_CurrencyID") = DBNull.Value
            Session("TermName") = ""
            Session("CurrencyCountry") = ""

            ' November 8, 2003 -------------------------------------------------
            Session("ProjectBillSchedRecurrAmt") = 0D
            Session("ProjectBillSchedFreq") = ""
            Session("BudgetID") = ""        ' Change On 14/07/2004
            Session("FSID") = ""
            Session("FSExpID") = ""         ' 20040919
            Session("DFSID2") = ""          ' 9/6/2006
            Session("ProfileCode") = ""     ' 10/31/05
            Session("CliConID") = ""        ' 1/4/2007
            Session("ProjectConRetainer") = 0D

            ' The reset stores Decimal zero for the phase flag and percent, but the flood stores
            ' the column text, so ProjectIsPhase may hold either 0D or a trimmed string.
            Session("ProjectIsPhase") = 0D
            Session("ParentProjectID") = ""
            Session("PhaseDescription") = ""
            Session("PhasePercent") = 0D

            ' Evaluation, limit, approval and invoice flags start at Integer zero. After a flood
            ' they hold the column's text instead.
            Session("SkipTEEval") = 0
            Session("SkipELEval") = 0
            Session("StopatLimit") = 0
            Session("PreventTEEL") = 0
            Session("UseProjectMemoOnInvoices") = 0 ' 7/14/08

            Session("AlwaysShowinBR") = 0

            Session("ACRateSwitch") = 0
            Session("Use_ACfromBudgetOnly") = 0
            Session("Use_ECfromBudgetOnly") = 0
            Session("Use_EmpfromBudgetOnly") = 0

            Session("pEmail_Invoice") = 0   ' 05/04/2008
            Session("pJoint_Invoice") = 0

            Session("AutoApproveTE") = 0   ' 06/09/2008
            Session("AutoApproveEL") = 0

            ' The interest rate values are reset to the string "0", which matches the string form
            ' the flood writes.
            Session("ProjectIRateDays") = "0"
            Session("ProjectIRate") = "0"

            Session("Proj_MainServiceTax") = ""
            Session("Proj_MainExpenseTax") = ""
            Session("Proj_TaxExempted") = 0    ' 08/21/2008

            Session("ProjectOther5") = ""
            Session("ProjectOther6") = ""
            Session("ProjectOther7") = ""

        End If

        ' Flood stage: it runs independently of the reset and does nothing unless pID is
        ' non-empty. Calling it with pDoFlood True and no ID leaves Session as it was.
        If pDoFlood Then
            Dim xdrProject As OleDbDataReader = Nothing
            Dim xcmdProject As OleDbCommand = Nothing
            Dim xsqlProject As String = String.Empty
            Dim xMemo As String = String.Empty
            If pID <> "" Then

                ' The ? is a positional OleDb placeholder. Only the order of parameters binds it,
                ' not the name passed to AddWithValue.
                xsqlProject = "SELECT * FROM Project WHERE ProjectID = ?;"

                Dim xDate As Date
                Try
                    ' Session("CnGlobal") must already hold an open OleDbConnection, because
                    ' ExecuteReader below needs one.
                    xcmdProject = New OleDbCommand(xsqlProject, Session("CnGlobal"))
                    xcmdProject.Parameters.AddWithValue("ProjectID", pID)

                    xdrProject = xcmdProject.ExecuteReader
                    ' Each row read overwrites the same keys, so if several rows share the ID the
                    ' last one wins. If none match, nothing is written and ProjectMode keeps its
                    ' prior value.
                    While xdrProject.Read

                        Session("ProjectMode") = "Edit"                                 ' Change On 18/06/2003
                        ' Appending an empty string turns DBNull into "", so nullable text columns
                        ' end up as empty strings in Session rather than DBNull.
                        Session("ProjectID") = xdrProject.Item("ProjectID") & ""
                        Session("ProjectCode") = xdrProject.Item("ProjectCode") & ""
                        Session("ProjectPhase") = xdrProject.Item("ProjectPhase") & ""
                        Session("ProjectName") = xdrProject.Item("ProjectName") & ""
                        Session("ProjectStreet") = xdrProject.Item("ProjectStreet") & ""
                        Session("ProjectStreet2") = xdrProject.Item("ProjectStreet2") & ""
                        Session("ProjectCity") = xdrProject.Item("ProjectCity") & ""
                        Session("ProjectState") = xdrProject.Item("ProjectState") & ""
                        Session("ProjectZip") = xdrProject.Item("ProjectZip") & ""
                        Session("ProjectCountry") = xdrProject.Item("ProjectCountry") & ""
                        Session("ProjectOther1") = xdrProject.Item("ProjectOther1") & ""
                        Session("ProjectOther2") = xdrProject.Item("ProjectOther2") & ""
                        Session("ProjectOther3") = xdrProject.Item("ProjectOther3") & ""
                        Session("ProjectOther4") = xdrProject.Item("ProjectOther4") & ""
                        Session("pClientID") = xdrProject.Item("ClientID") & ""
                        Session("ProjectConType") = xdrProject.Item("ProjectConType") & ""
                        '9/29/2005
                        If xdrProject.Item("ProjectConAmt") & "" = "" Then
                            ' A null amount column becomes "" after concatenation and is stored as
                            ' the string "0"; otherwise CDec stores a Decimal. For example, a null
                            ' ContractConAmt gives "0", while 1250.5 gives the Decimal 1250.5. A
                            ' value CDec cannot convert throws and lands in the Catch.
                            Session("ProjectConAmt") = "0"
                        Else
                            Session("ProjectConAmt") = CDec(xdrProject.Item("ProjectConAmt"))
                        End If
                        If xdrProject.Item("ProjectConSettlementPercent") & "" = "" Then
                            ' ProjectConSettlementPercent is stored under the
                            ' ProjectSettelementAmount key, which the reset also clears.
                            Session("ProjectSettelementAmount") = "0"
                        Else
                            Session("ProjectSettelementAmount") = CDec(xdrProject.Item("ProjectConSettlementPercent"))
                        End If

                        If xdrProject.Item("ContractLaborAmount") & "" = "" Then
                            Session("ProjectLabAmt") = "0"
                        Else
                            Session("ProjectLabAmt") = CDec(xdrProject.Item("ContractLaborAmount"))
                        End If
                        If xdrProject.Item("ContractExpAmount") & "" = "" Then
                            Session("ProjectExpAmt") = "0"
                        Else
                            Session("ProjectExpAmt") = CDec(xdrProject.Item("ContractExpAmount"))
                        End If
                        ' Column and key names do not always match: EmployeeID feeds PMGR, and
                        ' ClientID above feeds pClientID.
                        Session("PMGR") = xdrProject.Item("EmployeeID") & ""
                        Session("ProjectStatus") = xdrProject.Item("ProjectStatus") & ""
                        ' Unlike the contract amounts, the percent complete is copied as text with
                        ' no numeric conversion, so a null becomes an empty string.
                        Session("txtProjPercentComplete") = xdrProject.Item("PercentComplete") & ""
                        Session("ProjectPONum") = xdrProject.Item("ProjectPONum") & ""
                        ' A stored date is split into integer day, month and year. A null date
                        ' stores the DD, MM and YYYY placeholders instead, so a project with no
                        ' start date does not get today's date the way a reset does.
                        If Not IsDBNull(xdrProject.Item("ProjectStartDate")) Then
                            xDate = CDate(xdrProject.Item("ProjectStartDate"))
                            Session("ProjStartDateDay") = xDate.Day
                            Session("ProjStartDateMonth") = xDate.Month
                            Session("ProjStartDateYear") = xDate.Year
                        Else
                            Session("ProjStartDateDay") = "DD"
                            Session("ProjStartDateMonth") = "MM"
                            Session("ProjStartDateYear") = "YYYY"
                        End If
                        If Not IsDBNull(xdrProject.Item("DueDate")) Then
                            xDate = CDate(xdrProject.Item("DueDate"))
                            Session("DueDateDay") = xDate.Day
                            Session("DueDateMonth") = xDate.Month
                            Session("DueDateYear") = xDate.Year
                        Else
                            Session("DueDateDay") = "DD"
                            Session("DueDateMonth") = "MM"
                            Session("DueDateYear") = "YYYY"
                        End If

                        ' The memo is converted with CRTF2Text only when it is non-empty. An empty
                        ' memo leaves the key as it was: the reset's empty string when both stages
                        ' run, but the previous project's memo when only the flood runs.
                        xMemo = xdrProject.Item("ProjectMemo") & ""
                        If xMemo.Length > 0 Then
                            Session("ProjectMemo") = CRTF2Text(xMemo)
                        End If

                        ' The invoice, joint invoice, statement and MI type and file pairs are
                        ' copied as text, empty when null.
                        Session("ProjectInvoiceType") = xdrProject.Item("ProjectInvoiceType") & ""
                        Session("ProjectInvoiceFile") = xdrProject.Item("ProjectInvoiceFile") & ""
                        Session("ProjectJointInvType") = xdrProject.Item("ProjectJointInvType") & ""
                        Session("ProjectJointInvFile") = xdrProject.Item("ProjectJointInvFile") & ""
                        Session("ProjectStatementType") = xdrProject.Item("ProjectStatementType") & ""
                        Session("ProjectStatementFile") = xdrProject.Item("ProjectStatementFile") & ""
                        Session("ProjectMIType") = xdrProject.Item("ProjectMIType") & ""
                        Session("ProjectMIFile") = xdrProject.Item("ProjectMIFile") & ""

                        ' November 8, 2003 --------------------------------------------------
                        Session("ProjectBillSchedRecurrAmt") = xdrProject.Item("ProjectBillSchedRecurrAmt") & ""
                        ' The billing schedule amount is stored as text here, unlike the Decimal
                        ' zero the reset writes.
                        Session("ProjectBillSchedFreq") = xdrProject.Item("ProjectBillSchedFreq") & ""

                        ' October 22, 2003 -------------------------------------------------
                        If Not IsDBNull(xdrProject.Item("TermID")) Then
                            ' The term ID is kept as the raw column object so that the lookups can
                            ' format it with ToString.
                            Session("Proj_TermID") = xdrProject.Item("TermID")

                            ' 1/16/2008 Performance Issue
                            If UCase(Session("gs_DataProvider")) = "SQL" Then
                                ' For the SQL provider the ID is wrapped in quotes and braces; for
                                ' any other provider it is wrapped in braces only. UCase makes the
                                ' provider test case-insensitive. The ID is joined into the
                                ' command text rather than passed as a parameter.
                                xsqlProject = "Select Name from TermsTable where TermID = '{" & Session("Proj_TermID").ToString() & "}'"
                            Else
                                xsqlProject = "Select Name from TermsTable where TermID = {" & Session("Proj_TermID").ToString() & "}"
                            End If

                            ' This lookup runs on the same connection while the reader is still
                            ' open. That connection must therefore accept a second command during
                            ' an active reader.
                            xcmdProject = New OleDbCommand(xsqlProject, Session("cnGlobal"))

                            ' ExecuteScalar returns Nothing when no term row matches. Appending ""
                            ' below turns that into an empty string for both the dropdown and
                            ' Session.
                            Dim xTermName As String = xcmdProject.ExecuteScalar
                            ' The dropdown is selected by term name, not by ID. ASP.NET rejects a
                            ' value that is absent from the list items with an exception, which
                            ' the Catch handles.
                            ddProjectTerm.SelectedValue = xTermName & ""
                            Session("TermName") = xTermName & ""
                        Else
                            ' With no term, the dropdown, name and ID are all cleared. The ID is
                            ' left as DBNull so the lookup after the loop is skipped.
                            ddProjectTerm.SelectedValue = ""
                            Session("TermName") = ""
                            Session("Proj_TermID") = DBNull.Value
                        End If
                        If Not IsDBNull(xdrProject.Item("CurrencyID")) Then
                            ' Currency mirrors the term handling: the ID is kept, the Country is
                            ' looked up with the same provider-dependent formatting, and the
                            ' result drives both the dropdown and Session.
                            Session("Proj_CurrencyID") = xdrProject.Item("CurrencyID")

                            ' 1/16/2008 Performance Issue
                            If UCase(Session("gs_DataProvider")) = "SQL" Then
                                xsqlProject = "Select Country  from CurrencyMultiplier " & _
                                            " where CurrencyID= '{" & Session("Proj_CurrencyID").ToString() & "}'"
                            Else
                                xsqlProject = "Select Country  from CurrencyMultiplier " & _
                                            " where CurrencyID = {" & Session("Proj_CurrencyID").ToString() & "}"
                            End If

                            xcmdProject = New OleDbCommand(xsqlProject, Session("cnGlobal"))

                            Dim xCurrencyCountry As String = xcmdProject.ExecuteScalar
                            ddProjectCurrency.SelectedValue = xCurrencyCountry & ""
                            Session("CurrencyCountry") = xCurrencyCountry & ""
                        Else
                            ddProjectCurrency.SelectedValue = ""
                            Session("CurrencyCountry") = ""
                            Session("Proj_CurrencyID") = DBNull.Value
                        End If

                        Session("BudgetID") = xdrProject.Item("BudgetID") & ""      ' Change On 14/07/2004
                        Session("FSID") = xdrProject.Item("FSID") & ""
                        Session("FSExpID") = xdrProject.Item("FSExpID") & ""    ' 20040919
                        ' The row's FSID2 column is stored under the DFSID2 key.
                        Session("DFSID2") = xdrProject.Item("FSID2") & "" '9/6/2006
                        Session("ProfileCode") = xdrProject.Item("ProfileCode") & "" ' 10/31/05

                        Session("CliConID") = xdrProject.Item("CliConID") & "" ' 1/4/2007
                        ' The retainer follows the amount rule, except that a null stores Integer
                        ' 0 rather than the string "0".
                        If xdrProject.Item("ProjectConRetainer") & "" = "" Then
                            Session("ProjectConRetainer") = 0
                        Else
                            Session("ProjectConRetainer") = CDec(xdrProject.Item("ProjectConRetainer"))
                        End If

                        ' Trim removes surrounding spaces from the phase flag and parent ID, so
                        ' later comparisons see the bare value.
                        Session("ProjectIsPhase") = xdrProject.Item("ProjectIsPhase") & ""
                        Session("ProjectIsPhase") = Trim(Session("ProjectIsPhase"))
                        Session("ParentProjectID") = xdrProject.Item("ParentProjectID") & ""
                        Session("ParentProjectID") = Trim(Session("ParentProjectID"))
                        Session("PhaseDescription") = xdrProject.Item("PhaseDescription") & ""
                        Session("PhasePercent") = xdrProject.Item("PhasePercent") & ""

                        'Flags
                        Session("SkipTEEval") = xdrProject.Item("SkipTEEval") & ""
                        ' After a flood these flags hold the column's text form, not the Integer 0
                        ' the reset writes.
                        Session("SkipELEval") = xdrProject.Item("SkipELEval") & ""
                        Session("StopatLimit") = xdrProject.Item("StopatLimit") & ""
                        Session("PreventTEEL") = xdrProject.Item("PreventTEEL") & ""
                        ' The column UseProjectMemoOnInv feeds the key UseProjectMemoOnInvoices,
                        ' just as AlwaysInBR feeds AlwaysShowinBR below.
                        Session("UseProjectMemoOnInvoices") = xdrProject.Item("UseProjectMemoOnInv") & ""

                        Session("AlwaysShowinBR") = xdrProject.Item("AlwaysInBR") & ""

                        Session("ACRateSwitch") = xdrProject.Item("ACRateSwitch") & ""
                        Session("Use_ACfromBudgetOnly") = xdrProject.Item("Use_ACfromBudgetOnly") & ""
                        Session("Use_ECfromBudgetOnly") = xdrProject.Item("Use_ECfromBudgetOnly") & ""
                        Session("Use_EmpfromBudgetOnly") = xdrProject.Item("Use_EmpfromBudgetOnly") & ""
                        '05/04/2008 Email Invoice
                        Session("pEmail_Invoice") = xdrProject.Item("Email_Invoice") & ""
                        '06/04/2008 Joint Invoice
                        Session("pJoint_Invoice") = xdrProject.Item("Joint_Invoice") & ""

                        'Approve and Hold
                        Session("AutoApproveTE") = xdrProject.Item("AutoApproveTE") & ""
                        Session("AutoApproveEL") = xdrProject.Item("AutoApproveEL") & ""

                        'Retainer Burn Monthly
                        Session("ProjectIRateDays") = xdrProject.Item("ProjectIRateDays") & ""
                        Session("ProjectIRate") = xdrProject.Item("ProjectIRate") & ""

                        'Tax codes
                        Session("Proj_MainServiceTax") = xdrProject.Item("MainServiceTax") & ""
                        Session("Proj_MainExpenseTax") = xdrProject.Item("MainExpenseTax") & ""

                        'New Fields
                        Session("ProjectOther5") = xdrProject.Item("ProjectOther5") & ""
                        Session("ProjectOther6") = xdrProject.Item("ProjectOther6") & ""
                        Session("ProjectOther7") = xdrProject.Item("ProjectOther7") & ""

                        ' Add Check History column - 16.01.09
                        If Not IsDBNull(xdrProject.Item("StopatCtrlHrs")) Then
                            ' A non-null stop-at-control column is converted with CBool. A null
                            ' value unchecks the box, matching the reset.
                            chkCtrlHrs.Checked = CBool(xdrProject.Item("StopatCtrlHrs"))
                        Else
                            chkCtrlHrs.Checked = False
                        End If

                        If Not IsDBNull(xdrProject.Item("StopatCtrlExp")) Then
                            chkCtrlUnits.Checked = CBool(xdrProject.Item("StopatCtrlExp"))
                        Else
                            chkCtrlUnits.Checked = False
                        End If

                        ' August 21, 2008 -----------------------------------
                        Session("Proj_TaxExempted") = xdrProject.Item("NoTax") & ""

                        ' August 27, 2003 ----------------------------------------------------
                        Session("CheckSameAsClient") = "0"

                    End While

                    ' The reader is closed before the follow-up lookups and set to Nothing, so the
                    ' Finally does not close it a second time.
                    xdrProject.Close()
                    xdrProject = Nothing

                    ' October 22, 2003 ----------------------------------------------------------
                    If Not IsDBNull(Session("Proj_TermID")) Then
                        ' 1/16/2008 Performance Issue
                        If UCase(Session("gs_DataProvider")) = "SQL" Then
                            ' After the loop the term name is looked up again from
                            ' Session("Proj_TermID"). That key holds either the row's ID or, if no
                            ' row was read, whatever it held before this call. The scalar is
                            ' stored without appending "", so a missing term row leaves Nothing in
                            ' TermName.
                            xsqlProject = "Select Name from TermsTable where TermID = '{" & Session("Proj_TermID").ToString() & "}'"
                        Else
                            xsqlProject = "Select Name from TermsTable where TermID = {" & Session("Proj_TermID").ToString() & "}"
                        End If

                        Dim xcmdTerm As New OleDbCommand(xsqlProject, Session("cnGlobal"))

                        Dim xTermName As String = xcmdTerm.ExecuteScalar
                        Session("TermName") = xTermName

                    End If

                    If Not IsDBNull(Session("Proj_CurrencyID")) Then

                        ' 1/16/2008 Performance Issue
                        If UCase(Session("gs_DataProvider")) = "SQL" Then
                            ' The currency country is refreshed the same way, with the same
                            ' provider-dependent formatting. It likewise stores Nothing when no
                            ' CurrencyMultiplier row matches.
                            xsqlProject = "Select Country from CurrencyMultiplier where CurrencyID = '{" & Session("Proj_CurrencyID").ToString() & "}'"
                        Else
                            xsqlProject = "Select Country from CurrencyMultiplier where CurrencyID = {" & Session("Proj_CurrencyID").ToString() & "}"
                        End If
                        Dim xcmdCurrency As New OleDbCommand(xsqlProject, Session("cnGlobal"))

                        Dim xCountry As String = xcmdCurrency.ExecuteScalar
                        Session("CurrencyCountry") = xCountry
                    End If

                Catch ex As Exception
                    ' Any exception in the flood is swallowed and shown to the user as a browser
                    ' alert. Causes include a failed query, a bad CDec or CBool conversion, or a
                    ' rejected dropdown value. Keys written before the failure keep their new
                    ' values, so Session can hold a mix of old and new project data.
                    Page.ClientScript.RegisterClientScriptBlock(GetType(Project), "Load Error Alert", "<script language=Javascript> alert('Error! Ocurred while loading data.' ); </script>")
                Finally
                    ' Closes a reader that an exception left open; on the normal path it is
                    ' already Nothing.
                    If xdrProject IsNot Nothing Then
                        xdrProject.Close()
                    End If
                    xcmdProject.Dispose()
                    xcmdProject = Nothing
                    xsqlProject = Nothing
                    xDate = Nothing
                    xMemo = Nothing

                End Try
            End If
        End If
    End Sub

End Class
