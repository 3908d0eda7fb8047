' Builds and inserts one new Project row from values the page has already staged in session state,
' after checking the entered code and phase. Control runs as a pipeline: it checks for a partial
' entry, applies defaults and rejects a duplicate ID, then fills in interest and tax values from
' settings and the client. It then blocks recurring contracts that have no schedule and turns flag
' values into "-1" or "0". A schema-only adapter fill then supplies an empty row whose columns are
' copied from session, and a command builder inserts it. After the insert the procedure updates
' group tables, may advance the automatic project code, and switches the page into update mode
' before calling fp_ClickNew.
Imports CrystalDecisions
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.IO

Partial Public Class Project
    Inherits System.Web.UI.Page

#Region "Save,Update,undo,Delete Record Function"
    ''' <summary>
    ''' Session state is the source for almost every column. Only the code and phase text boxes and
    ''' the two control checkboxes are read from page controls. Every helper called before the row
    ''' is built runs first, so whatever it leaves in session is what gets written. Any early Exit
    ''' Sub leaves the database untouched.
    ''' </summary>
    Private Sub fp_SaveRecord()
        Try
            Dim drProj As DataRow
            ' On a partial entry the code and phase boxes are shown again and the code box takes
            ' focus so the user can finish typing. Nothing is written and no later step runs.
            If ff_IsPartialEntry() = True Then
                IdTextBox.Visible = False
                txtCode.Visible = True
                txtPhase.Visible = True
                txtCode.Focus()
                Exit Sub
            End If
            ' Runs before the ID is composed and before any session value is copied, so defaults
            ' it applies reach the duplicate check and the new row.
            fp_defaultValues()

            Dim projID As String
            ' The ID joins code and phase with a colon. Code "1001" and phase "02" give "1001:02",
            ' and an empty phase gives "1001:".
            projID = txtCode.Text & ":" & txtPhase.Text
            ' A duplicate ID ends the save here, before any session flags are changed. Any message
            ' shown to the user comes from ff_IsDuplicateProjectID.
            If ff_IsDuplicateProjectID(projID) = True Then
                Exit Sub
            End If


            Session("ProjectID") = projID

            'IdTextBox.Text is only used on the screen and database. VB code uses SESSION("PROJECTID")
            IdTextBox.Text = Session("ProjectID")
            ' Client address copying happens only when the checkbox is ticked. Otherwise the
            ' project address already in session is kept.
            If ChkSameasClient.Checked = True Then
                fp_UseClientAddress()
            End If
            fp_SwapSessionVariables(True)



            Dim rate As Decimal

            ' The module-wide interest rate is used only when the project rate is the text "0". A
            ' setting of 0 leaves the session value as it was. For example, a stored setting of
            ' 1.5 makes ProjectIRate 1.5.
            If Session("ProjectIRate") = "0" Then
                rate = gf_GetSettings(CType(Session("cnGlobal"), OleDb.OleDbConnection), "MODULE_INTEREST_RATE", "0", False, "")
                If rate <> 0 Then
                    Session("ProjectIRate") = rate
                End If
            End If

            Dim days As Short

            ' Interest days follow the same rule as the rate, held in a Short. A setting of 30
            ' replaces a project value of "0", and a setting of 0 changes nothing.
            If Session("ProjectIRateDays") = "0" Then
                days = gf_GetSettings(CType(Session("cnGlobal"), OleDb.OleDbConnection), "MODULE_INTEREST_DAYS", "0", False, "")
                If days <> 0 Then
                    Session("ProjectIRateDays") = days
                End If
            End If
            fp_UseClientTaxExp()

            ' Each of the three recurring contract types needs both a nonzero recurring amount and
            ' a billing frequency. For example, "Recurring With Cap" with an amount of "0" shows
            ' the alert and exits before any row is built. Non-recurring types skip this check.
            If (((Session("ProjectConType") = "Recurring") Or (Session("ProjectConType") = "Recurring With Cap") Or (Session("ProjectConType") = "Recurring + Expense"))) And ((Session("ProjectBillSchedRecurrAmt") = "0") Or (Session("ProjectBillSchedFreq") = "")) Then
                Me.Page.ClientScript.RegisterClientScriptBlock(GetType(Project), "Alert Message", "<script language=Javascript> alert('The contract type selected is Recurring type. Please select the recurring amount and frequency at which you like to bill on the billing tab.' ); </script>")
                Exit Sub
            End If

            Dim msg As String = String.Empty
            ' The Main status only warns. There is no Exit Sub, so the save goes on, and the
            ' custom label text from session is placed into the alert three times.
            If Session("ProjectStatus") = "Main" Then
                msg = "If you assign the status Main to a " & Session("gs_Project_CusLabels_0") & ", you will"
                msg = msg & " not be able to record time and expenses against this " & Session("gs_Project_CusLabels_0") & " ID."
                msg = msg & " See help file for more information for phased " & Session("gs_Project_CusLabels_0") & "s."
                Me.Page.ClientScript.RegisterClientScriptBlock(GetType(Project), "Alert Message", "<script language=Javascript> alert('" & msg & "'); </script>")
            End If


            ' Exceptions raised anywhere in this normalisation block are caught and dropped. The
            ' save then continues with whatever session values were set up to the point of
            ' failure.
            Try
                IIf(CBool(Session("ProjectIsPhase")), "-1", "0")
                ' Missing interest and tax values become "0". The client lookup and the row
                ' assignments below then compare and write a defined value instead of Nothing.
                If Session("ProjectIRateDays") = Nothing Then
                    Session("ProjectIRateDays") = "0"
                End If

                If Session("ProjectIRate") = Nothing Then
                    Session("ProjectIRate") = "0"
                End If

                If Session("Proj_MainServiceTax") = Nothing Then
                    Session("Proj_MainServiceTax") = "0"
                End If
                If Session("Proj_MainExpenseTax") = Nothing Then
                    Session("Proj_MainExpenseTax") = "0"
                End If

                ' OleDb binds parameters by position, so the single "?" receives the client ID.
                ' The "@ClientID" name plays no part in the binding.
                Dim cmd As OleDb.OleDbCommand = New OleDb.OleDbCommand("SELECT MainServiceTax, MainExpenseTax FROM Client " & "WHERE ClientID = ?", CType(Session("cnGlobal"), OleDb.OleDbConnection))
                cmd.Parameters.AddWithValue("@ClientID", Session("pClientID").ToString())
                Dim reader As OleDb.OleDbDataReader = cmd.ExecuteReader
                Dim ServiceTax, ExpenseTax As String

                ' Client taxes fill in only a project tax that is still 0, so a nonzero project
                ' value wins. For example, a project tax of 0 and a client tax of "3" give "3",
                ' while a project tax of 5 stays 5. A null client column becomes "" through the &
                ' "" concatenation and then "0".
                If reader.Read Then
                    ServiceTax = reader.Item("MainServiceTax") & ""

                    If ServiceTax = "" Then ServiceTax = "0"
                    If CInt(Session("Proj_MainServiceTax")) = 0 Then
                        If CInt(ServiceTax) > 0 Then Session("Proj_MainServiceTax") = ServiceTax
                    End If
                    ExpenseTax = reader.Item("MainExpenseTax") & ""

                    If ExpenseTax = "" Then ExpenseTax = "0"
                    If CInt(Session("Proj_MainExpenseTax")) = 0 Then
                        If CInt(ExpenseTax) > 0 Then Session("Proj_MainExpenseTax") = ExpenseTax
                    End If
                End If
                reader.Close()
                reader = Nothing
                cmd.Dispose()

                ' Each flag is compared with True and rewritten as "-1" or "0", VB's numeric form
                ' of True and False. A value that is already "-1" compares as True, so running
                ' this again keeps it at "-1".
                If Session("SkipTEEval") = True Then

                    Session("SkipTEEval") = "-1"
                Else
                    Session("SkipTEEval") = "0"

                End If
                If Session("SkipELEval") = True Then

                    Session("SkipELEval") = "-1"
                Else
                    Session("SkipELEval") = "0"
                End If

                If Session("UseProjectMemoOnInvoices") = True Then

                    Session("UseProjectMemoOnInvoices") = "-1"
                Else
                    Session("UseProjectMemoOnInvoices") = "0"
                End If

                If Session("AlwaysShowinBR") = True Then

                    Session("AlwaysShowinBR") = "-1"
                Else
                    Session("AlwaysShowinBR") = "0"
                End If

                If Session("Proj_TaxExempted") = True Then

                    Session("Proj_TaxExempted") = "-1"
                Else
                    Session("Proj_TaxExempted") = "0"
                End If

                ' The app setting text is converted to an Int32. Comparing it with True turns True
                ' into -1, so only a setting that reads as -1 turns TE auto-approval on. A setting
                ' of 1 gives 0 here.
                Dim autoApproveTE As Int32
                autoApproveTE = System.Configuration.ConfigurationManager.AppSettings("AutoApproveTE")
                If autoApproveTE = True Then

                    Session("AutoApproveTE") = -1
                Else
                    Session("AutoApproveTE") = 0
                End If

                Dim autoApproveEL As Int32
                autoApproveEL = System.Configuration.ConfigurationManager.AppSettings("AutoApproveExpE")
                ' Testing against False means any nonzero setting, 1 or -1, turns expense
                ' auto-approval on.
                If autoApproveEL <> False Then

                    Session("AutoApproveEL") = -1
                Else
                    Session("AutoApproveEL") = 0
                End If


                ' The global SkipEval setting overwrites both skip flags that were normalised
                ' above. The configuration value is therefore what reaches the row, whatever the
                ' project's own flags held.
                Dim skipEval As Int32
                skipEval = System.Configuration.ConfigurationManager.AppSettings("SkipEval")
                If skipEval <> False Then

                    Session("SkipTEEval") = -1
                    Session("SkipELEval") = -1
                Else
                    Session("SkipTEEval") = 0
                    Session("SkipELEval") = 0

                End If

                If Session("StopatLimit") = True Then

                    Session("StopatLimit") = -1
                Else
                    Session("StopatLimit") = 0
                End If

                If Session("Use_EmpfromBudgetOnly") = True Then

                    Session("Use_EmpfromBudgetOnly") = -1
                Else
                    Session("Use_EmpfromBudgetOnly") = 0
                End If

                ' A missing phase percentage becomes 0, so the PhasePercent column gets a number.
                If Session("PhasePercent") = Nothing Then
                    Session("PhasePercent") = 0
                End If

                If Session("Use_ACfromBudgetOnly") = True Then

                    Session("Use_ACfromBudgetOnly") = -1
                Else
                    Session("Use_ACfromBudgetOnly") = 0
                End If

                If Session("Use_ECfromBudgetOnly") = True Then

                    Session("Use_ECfromBudgetOnly") = -1
                Else
                    Session("Use_ECfromBudgetOnly") = 0
                End If

                If Session("pJoint_Invoice") = True Then

                    Session("pJoint_Invoice") = -1
                Else
                    Session("pJoint_Invoice") = 0
                End If

                If Session("pEmail_Invoice") = True Then

                    Session("pEmail_Invoice") = -1
                Else
                    Session("pEmail_Invoice") = 0
                End If


                If Session("PreventTEEL") = True Then

                    Session("PreventTEEL") = -1
                Else
                    Session("PreventTEEL") = 0
                End If

                If Session("ACRateSwitch") = True Then

                    Session("ACRateSwitch") = -1
                Else
                    Session("ACRateSwitch") = 0
                End If

                ' The placeholder text "None" becomes an empty string before the ID columns are
                ' filled. This keeps the placeholder itself out of the row.
                If Session("CliConID") = "None" Then
                    Session("CliConID") = ""
                End If

                If Session("BudgetID") = "None" Then
                    Session("BudgetID") = ""
                End If

                If Session("FSID") = "None" Then
                    Session("FSID") = ""
                End If

                If Session("FSExpID") = "None" Then
                    Session("FSExpID") = ""
                End If

                If Session("DFSID2") = "None" Then
                    Session("DFSID2") = ""
                End If


                If Session("ProjectBillSchedFreq") = "None" Then
                    Session("ProjectBillSchedFreq") = ""
                End If

            Catch ex As Exception
            End Try

            ' The condition 1 = 2 matches no rows, so Fill loads only the Project table schema
            ' into dt. The command builder derives its INSERT from this SELECT, and that INSERT is
            ' what ad.Update runs later.
            Dim sql As String = "SELECT Project.* FROM Project WHERE 1 = 2 ;"
            Dim ad As New OleDb.OleDbDataAdapter(sql, CType(Session("CnGlobal"), OleDb.OleDbConnection))
            Dim dt As New DataTable
            Dim objCmdBuilder As New OleDb.OleDbCommandBuilder(ad)
            ad.Fill(dt)
            drProj = dt.NewRow

            ' A day-first culture pattern builds the text day first. Every other culture pattern
            ' builds it month first before CDate parses it with the current culture.
            If System.Globalization.DateTimeFormatInfo.CurrentInfo.ShortDatePattern.StartsWith("d") Then
                drProj.Item("ProjectStartDate") = CDate(Session("ProjStartDateDay") & "/" & Session("ProjStartDateMonth") & "/" & Session("ProjStartDateYear"))
            Else
                drProj.Item("ProjectStartDate") = CDate(Session("ProjStartDateMonth") & "/" & Session("ProjStartDateDay") & "/" & Session("ProjStartDateYear"))
            End If

            ' The due date stays null whenever any part still holds its placeholder. For example,
            ' month "03" with day "DD" stores DBNull. A full date goes through the same
            ' culture-dependent ordering as the start date.
            If Session("DueDateMonth") = "MM" Or Session("DueDateDay") = "DD" Or Session("DueDateYear") = "YYYY" Then
                drProj.Item("DueDate") = DBNull.Value
            Else
                If System.Globalization.DateTimeFormatInfo.CurrentInfo.ShortDatePattern.StartsWith("d") Then
                    drProj.Item("DueDate") = CDate(Session("DueDateDay") & "/" & Session("DueDateMonth") & "/" & Session("DueDateYear"))
                Else
                    drProj.Item("DueDate") = CDate(Session("DueDateMonth") & "/" & Session("DueDateDay") & "/" & Session("DueDateYear"))
                End If
            End If
            ' LastUpdated is the server's local time converted to UTC, not local time.
            drProj.Item("LastUpdated") = System.TimeZone.CurrentTimeZone.ToUniversalTime(Now)

            drProj.Item("ProjectID") = Session("ProjectID")
            drProj.Item("ProjectCode") = Session("ProjectCode")
            drProj.Item("ProjectPhase") = Session("ProjectPhase")
            drProj.Item("ProjectName") = Session("ProjectName")
            drProj.Item("ProjectStreet") = Session("ProjectStreet")
            drProj.Item("ProjectStreet2") = Session("ProjectStreet2")
            drProj.Item("ProjectCity") = Session("ProjectCity")
            drProj.Item("ProjectState") = Session("ProjectState")
            drProj.Item("ProjectZip") = Session("ProjectZip")
            drProj.Item("ProjectCountry") = Session("ProjectCountry")
            ' Client and manager IDs are trimmed, so padded values such as " C01 " are stored as
            ' "C01".
            drProj.Item("ClientID") = Trim(CStr(Session("pClientID")))
            drProj.Item("EmployeeID") = Trim(CStr(Session("PMGR")))
            drProj.Item("ProjectMemo") = Session("ProjectMemo")
            drProj.Item("ProjectConType") = Session("ProjectConType")
            drProj.Item("ProjectStatus") = Session("ProjectStatus")
            If Not IsDBNull(Session("txtProjPercentComplete")) Then
                drProj.Item("PercentComplete") = Session("txtProjPercentComplete")
            End If

            ' Both provider branches wrap the ID in braces, so "abc" is stored as "{abc}"
            ' whichever provider is set. The column is skipped only when the session value is
            ' DBNull.
            If Not IsDBNull(Session("Proj_TermID")) Then
                If UCase(Session("gs_DataProvider")) = "SQL" Then
                    drProj.Item("TermID") = "{" & Session("Proj_TermID").ToString() & "}"
                Else
                    drProj.Item("TermID") = "{" & Session("Proj_TermID").ToString() & "}"
                End If
            End If

            If Not IsDBNull(Session("Proj_CurrencyID")) Then
                If UCase(Session("gs_DataProvider")) = "SQL" Then
                    drProj.Item("CurrencyID") = "{" & Session("Proj_CurrencyID").ToString() & "}"
                Else
                    drProj.Item("CurrencyID") = "{" & Session("Proj_CurrencyID").ToString() & "}"
                End If
            End If

            ' Amounts are written only when their session text is not empty. Val reads the leading
            ' number, so "1250.50 USD" gives 1250.5. ProjectConAmt alone uses CDec on the whole
            ' text, so trailing characters there raise an error that ends in the outer catch.
            If Session("ProjectConAmt") <> "" Then
                If IsNumeric(Val(Session("ProjectConAmt"))) Then
                    drProj.Item("ProjectConAmt") = CDec(Session("ProjectConAmt"))
                End If
            End If

            If Session("ProjectSettelementAmount") <> "" Then
                If IsNumeric(Val(Session("ProjectSettelementAmount"))) Then
                    drProj.Item("ProjectConSettlementPercent") = Val(Session("ProjectSettelementAmount"))
                End If
            End If

            If Session("ProjectLabAmt") <> "" Then
                If IsNumeric(Val(Session("ProjectLabAmt"))) Then
                    drProj.Item("ContractLaborAmount") = Val(Session("ProjectLabAmt"))
                End If
            End If

            If Session("ProjectExpAmt") <> "" Then
                If IsNumeric(Val(Session("ProjectExpAmt"))) Then
                    drProj.Item("ContractExpAmount") = Val(Session("ProjectExpAmt"))
                End If
            End If

            drProj.Item("ProjectOther1") = Session("ProjectOther1")
            drProj.Item("ProjectOther2") = Session("ProjectOther2")
            drProj.Item("ProjectOther3") = Session("ProjectOther3")
            drProj.Item("ProjectOther4") = Session("ProjectOther4")
            drProj.Item("ProjectPONum") = Session("ProjectPONum")
            drProj.Item("ProfileCode") = Session("ProfileCode")
            drProj.Item("BudgetID") = Session("BudgetID")
            drProj.Item("CliConID") = Session("CliConID")
            drProj.Item("FSID") = Session("FSID")
            drProj.Item("FSExpID") = Session("FSExpID")
            drProj.Item("FSID2") = Session("DFSID2")
            drProj.Item("ProjectBillSchedFreq") = Session("ProjectBillSchedFreq")

            drProj.Item("ProjectBillSchedRecurrAmt") = Session("ProjectBillSchedRecurrAmt")
            drProj.Item("MainExpenseTax") = Session("Proj_MainExpenseTax")
            drProj.Item("MainServiceTax") = Session("Proj_MainServiceTax")
            drProj.Item("Joint_Invoice") = Session("pJoint_Invoice")
            drProj.Item("Email_Invoice") = Session("pEmail_Invoice")
            drProj.Item("ACRateSwitch") = Session("ACRateSwitch")
            drProj.Item("Use_ACfromBudgetOnly") = Session("Use_ACfromBudgetOnly")
            drProj.Item("Use_EmpfromBudgetOnly") = Session("Use_EmpfromBudgetOnly")
            drProj.Item("Use_ECfromBudgetOnly") = Session("Use_ECfromBudgetOnly")


            drProj.Item("ProjectOther5") = Session("ProjectOther5")
            drProj.Item("ProjectOther6") = Session("ProjectOther6")
            drProj.Item("ProjectOther7") = Session("ProjectOther7")

            drProj.Item("SkipTEEval") = Session("SkipTEEval")
            drProj.Item("SkipELEval") = Session("SkipELEval")
            drProj.Item("AutoApproveTE") = Session("AutoApproveTE")
            drProj.Item("AutoApproveEL") = Session("AutoApproveEL")
            drProj.Item("StopatLimit") = Session("StopatLimit")

            drProj.Item("UseProjectMemoOnInv") = Session("UseProjectMemoOnInvoices")
            drProj.Item("AlwaysInBR") = Session("AlwaysShowinBR")
            drProj.Item("NoTax") = Session("Proj_TaxExempted")

            ' A project whose parent is itself is stored as a top-level project. Its parent is
            ' cleared and its phase flag becomes "0" before both columns are written.
            If Session("ProjectID") = Session("ParentProjectID") Then
                Session("ParentProjectID") = ""
                Session("ProjectIsPhase") = "0"
            End If
            drProj.Item("ParentProjectID") = Session("ParentProjectID")
            drProj.Item("ProjectIsPhase") = Session("ProjectIsPhase")

            drProj.Item("PhasePercent") = Session("PhasePercent")
            drProj.Item("PreventTEEL") = Session("PreventTEEL")

            drProj.Item("PhaseDescription") = Session("PhaseDescription")
            ' CInt turns the session value into an integer before the write. A value that cannot
            ' be converted raises an error that ends in the outer catch.
            drProj.Item("SeparatePhaseInvoice") = CInt(Session("SeparatePhaseInvoice"))

            ' The calculated labour, expense, billing and hour totals use the same pattern as the
            ' amounts above. Blank text leaves the column at its default, and anything else is
            ' passed through Val, so "12.5h" stores 12.5.
            If Session("lblNetLaborCost") <> "" Then
                If IsNumeric(Val(Session("lblNetLaborCost"))) Then
                    drProj.Item("calc_TotLaborCostWOExtra") = Val(Session("lblNetLaborCost"))
                End If
            End If

            If Session("lblExtraLaborCost") <> "" Then
                If IsNumeric(Val(Session("lblExtraLaborCost"))) Then
                    drProj.Item("calc_TotLaborCostExtra") = Val(Session("lblExtraLaborCost"))
                End If
            End If

            If Session("lblTotLbrCostAmt") <> "" Then
                If IsNumeric(Val(Session("lblTotLbrCostAmt"))) Then
                    drProj.Item("calc_TotalLaborCostAmt") = Val(Session("lblTotLbrCostAmt"))
                End If
            End If

            If Session("lblNetLaborBillAmt") <> "" Then
                If IsNumeric(Val(Session("lblNetLaborBillAmt"))) Then
                    drProj.Item("calc_TotalLaborBillAmtWOExtra") = Val(Session("lblNetLaborBillAmt"))
                End If
            End If

            If Session("lblExtraLaborAmt") <> "" Then
                If IsNumeric(Val(Session("lblExtraLaborAmt"))) Then
                    drProj.Item("calc_TotalExtraLaborBillAmt") = Val(Session("lblExtraLaborAmt"))
                End If
            End If

            If Session("lblTotLbrBillAmt") <> "" Then
                If IsNumeric(Val(Session("lblTotLbrBillAmt"))) Then
                    drProj.Item("calc_TotalLaborBillAmt") = Val(Session("lblTotLbrBillAmt"))
                End If
            End If

            If Session("lblNonReimbExpCost") <> "" Then
                If IsNumeric(Val(Session("lblNonReimbExpCost"))) Then
                    drProj.Item("calc_TotNonReimbExpCost") = Val(Session("lblNonReimbExpCost"))
                End If
            End If

            If Session("lblReimbExpCost") <> "" Then
                If IsNumeric(Val(Session("lblReimbExpCost"))) Then
                    drProj.Item("calc_TotReimbExpCost") = Val(Session("lblReimbExpCost"))
                End If
            End If

            If Session("lblTotExpCostAmt") <> "" Then
                If IsNumeric(Val(Session("lblTotExpCostAmt"))) Then
                    drProj.Item("calc_TotalExpCostAmt") = Val(Session("lblTotExpCostAmt"))
                End If
            End If

            If Session("ProjectCost") <> "" Then
                If IsNumeric(Val(Session("ProjectCost"))) Then
                    drProj.Item("ProjectCost") = Val(Session("ProjectCost"))
                End If
            End If

            If Session("lblTotExpBillAmt") <> "" Then
                If IsNumeric(Val(Session("lblTotExpBillAmt"))) Then
                    drProj.Item("calc_TotalExpBillAmt") = Val(Session("lblTotExpBillAmt"))
                End If
            End If

            If Session("lblTotAmtBillable") <> "" Then
                If IsNumeric(Val(Session("lblTotAmtBillable"))) Then
                    drProj.Item("calc_TotalAmtBillable") = Val(Session("lblTotAmtBillable"))
                End If
            End If

            If Session("lblTotAmtBilled") <> "" Then
                If IsNumeric(Val(Session("lblTotAmtBilled"))) Then
                    drProj.Item("calc_TotalAmtBilled") = Val(Session("lblTotAmtBilled"))
                End If
            End If

            If Session("lblTotAmtPaid") <> "" Then
                If IsNumeric(Val(Session("lblTotAmtPaid"))) Then
                    drProj.Item("calc_TotalAmtPaid") = Val(Session("lblTotAmtPaid"))
                End If
            End If

            If Session("lblTotalAmtOwed") <> "" Then
                If IsNumeric(Val(Session("lblTotalAmtOwed"))) Then
                    drProj.Item("calc_TotalAmtOwed") = Val(Session("lblTotalAmtOwed"))
                End If
            End If


            If Session("lblRetainerPaid") <> "" Then
                If IsNumeric(Val(Session("lblRetainerPaid"))) Then
                    drProj.Item("calc_RetainerPaid") = Val(Session("lblRetainerPaid"))
                End If
            End If

            If Session("LblTotalBHours") <> "" Then
                If IsNumeric(Val(Session("LblTotalBHours"))) Then
                    drProj.Item("calc_Total_bHours") = Val(Session("LblTotalBHours"))
                End If
            End If

            If Session("LblTotalAHours") <> "" Then
                If IsNumeric(Val(Session("LblTotalAHours"))) Then
                    drProj.Item("calc_Total_aHours") = Val(Session("LblTotalAHours"))
                End If
            End If
            ' The contact setting is stored as a number through Val. Blank text leaves the column
            ' at its default.
            If Session("SendInvToContact") <> "" Then
                If IsNumeric(Val(Session("SendInvToContact"))) Then
                    drProj.Item("SendInvToContact") = Val(Session("SendInvToContact"))
                End If
            End If

            ' These columns get the rate and days settled earlier: the project value, else the
            ' module setting, else "0".
            drProj.Item("ProjectIRate") = Session("ProjectIRate")
            drProj.Item("ProjectIRateDays") = Session("ProjectIRateDays")

            ' CInt of a checked box is -1 and of an unchecked box is 0. This matches the "-1" and
            ' "0" form of the session flags.
            drProj.Item("StopatCtrlHrs") = CInt(chkCtrlHrs.Checked)
            drProj.Item("StopatCtrlExp") = CInt(chkCtrlUnits.Checked)

            ' The new row is added to the empty table, so Update issues a single INSERT through
            ' the builder's command. A database error here skips every step below.
            dt.Rows.Add(drProj)
            ad.Update(dt)
            dt = Nothing

            ' Group tables are updated only after the insert succeeds, keyed by the new project ID
            ' and the current data provider.
            gp_UpdateGroupTables(CType(Session("cnGlobal"), OleDb.OleDbConnection), Session("ProjectID").ToString(), "Project", CStr(Session("gs_DataProvider")), "")
            ' When auto-numbering is on, the next code is stored in braces under the "PROJ" key,
            ' for example "{1002}". AutoProjectID is then cleared so the page stops treating the
            ' ID as generated.
            If Session("chk_Auto_Inc_Proj_Code") = True Then
                Dim myWebiSettingsWS As WebiSettings
                myWebiSettingsWS = New WebiSettings
                Dim sSetValue As String = String.Empty
                sSetValue = "{" & Session("IncrProjectCode").ToString() & "}"
                myWebiSettingsWS.gp_UpdateInvoiceNum("PROJ", sSetValue)
                myWebiSettingsWS = Nothing
                AutoProjectID = False
            End If

            ' The new ID is kept in NewPCloneID for later use after this save.
            Session("NewPCloneID") = Session("ProjectID")

            ' Save is disabled and Update enabled so the same record cannot be inserted a second
            ' time. This happens only after a successful insert, so a failed save leaves Save
            ' available.
            cmdSave.Enabled = False
            lnkSave.Enabled = False
            cmdUpdate.Enabled = True
            lnkUpdate.Enabled = True

            ' The combined ID field and its label become visible, and the separate code and phase
            ' inputs are hidden, since the ID is now fixed.
            IdTextBox.Visible = True
            lblProject.Visible = True

            lblProjCode.Visible = False
            txtPhase.Visible = False
            lblProjPhase.Visible = False
            txtCode.Visible = False

            ' fp_ClickNew runs last, after the buttons and fields have been switched.
            fp_ClickNew()
        Catch ex As Exception
            ' Any failure outside the inner normalisation block shows the same generic alert and
            ' gives no details. The buttons stay as they were, because they switch only after the
            ' insert.
            Me.Page.ClientScript.RegisterClientScriptBlock(GetType(Project), "Save Error Alert", "<script language=Javascript> alert('Error! Ocurred while saving data.' ); </script>")
        End Try
    End Sub
#End Region

End Class
