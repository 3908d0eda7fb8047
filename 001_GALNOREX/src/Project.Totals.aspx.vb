' Works out a project's money totals and shows them on the page: labor cost and billing, expense
' cost and billing, amounts invoiced and paid, and project and client retainer balances.
' fp_RefreshProjectTotals first stores the decimal-places setting in the session. It then has
' fp_PopulateProjectDataTable load the project's row into f_dtProject and runs a chain of
' aggregate OleDb queries on the session connection "cnGlobal". Each result goes into a calc_
' column of that row and into a formatted label, and the later sums are built from the earlier
' query results. The row must be loaded before the Select that finds it, and every label depends
' on Session("Decimal_Places") being set first.
Imports System.Data.OleDb
Imports CrystalDecisions.CrystalReports.Engine
Imports System.Web.UI.WebControls
Imports Jayrock.Json

Partial Public Class Project
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Recomputes every total for the project whose ID is in IdTextBox, writing each one both into
    ''' the cached project row and onto the form; it ends early, without error, when the ID is blank
    ''' or no cached row matches.
    ''' </summary>
    Private Sub fp_RefreshProjectTotals()
        Dim strProjectID As String
        ' The cached row is loaded with Session("ProjectID"), but the lookup below uses this text
        ' box value, so the two must name the same project or the refresh ends at the Select.
        strProjectID = IdTextBox.Text

        '* Decimal Places
        Dim DecimalPlaces As Short
        Dim strSetting As String = "MODULE_MISC_DECIMAL_PLACES"
        ' A result of 0 falls back to 2 places. The setting is stored even when the project ID is
        ' blank, so other code reading Session("Decimal_Places") gets a value either way.
        DecimalPlaces = GlobalProcedures.gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), strSetting, "2", False, "")
        If DecimalPlaces <> 0 Then
            Session("Decimal_Places") = DecimalPlaces
        Else
            Session("Decimal_Places") = 2
        End If

        ' Refresh the project total labels on the form.
        If strProjectID = "" Then
            ' Do nothing because you don't have a valid project id.
        Else
            Dim strSQL As String
            Dim myReader As OleDbDataReader = Nothing
            Dim qTotLaborCost As Double
            Dim qTotalLaborBillAmt As Double
            Dim qTotExtraLaborCost As Double
            Dim qTotalExtraLaborBillAmt As Double
            Dim qTotNonReimburseableExpCost As Double
            Dim qTotReimburseableExpCost As Double
            Dim qTotalExpBillAmt As Double
            Dim qTotalServiceAmt As Double
            Dim qTotalExpAmt As Double
            Dim RetAvl As String = ""
            Dim strTemp As String
            ' These two hour totals add up across both the normal and the extra-work queries:
            ' LabelTE sums TEHours and LabelTA sums aHours.
            Dim LabelTE As Double
            Dim LabelTA As Double
            Dim LabelAmountBilledNet As Double
            Dim LabelServiceAmtBilledToDt As Double

            ' GET sum of total cost costs
            Dim sumLaborCost As Double
            Dim sumExpCost As Double
            Dim sumProjectCost As Double
            Dim sumLaborBill As Double
            Dim sumAmtBillable As Double

            ' GET sum of total amount paid, amount billed, and amount unbilled
            Dim qTotalAmtPaid As Double
            Dim qTotalAmtBilled As Double
            Dim qTotalAmtUnBilled As Double

            Dim qRetainerPaid As Double
            Dim qRetainerUsed As Double
            Dim dblProjRetainer As Double

            ' Only drs(0) is ever written to, so the method relies on at most one cached row per
            ' ProjectID.
            Dim drs() As DataRow

            Try

                ' The literal text stays in this label when an exception or a missing row ends the
                ' method before the label is set again near the end.
                lblNetLaborCost.Text = String.Format("Currency")

                fp_PopulateProjectDataTable()
                ' Doubling single quotes keeps an ID such as O'Neil a literal inside the DataTable
                ' filter expression instead of ending the string early.
                drs = f_dtProject.Select("ProjectID = '" & strProjectID.Replace("'", "''") & "'")
                If drs.Length < 1 Then
                    ' Because this is inside Try, the Finally block still runs on this exit.
                    Exit Sub
                End If
                '* Total Labor Cost
                strSQL = "SELECT Sum(TimeEntry.TECostRate*TimeEntry.aHours) AS qResult, "
                strSQL = strSQL & "Sum(TimeEntry.TEHours) as qTEHours, Sum(TimeEntry.aHours) as qaHours "
                strSQL = strSQL & "FROM timeentry "
                strSQL = strSQL & "WHERE (((TimeEntry.ProjectID)=?) "
                strSQL = strSQL & "AND ((TimeEntry.TEXtraWork)=0));"

                Dim command1 As OleDbCommand = New OleDbCommand((strSQL), Session("cnGlobal"))
                command1.Parameters.AddWithValue("ProjectID", strProjectID)
                myReader = command1.ExecuteReader
                ' An aggregate with no GROUP BY always returns exactly one row, so Read succeeds
                ' even for a project with no time entries; the sums in that row are then NULL,
                ' which the checks below leave as 0.
                myReader.Read()

                If Not IsDBNull(myReader("qResult")) Then
                    qTotLaborCost = CType(myReader("qResult"), Double)
                End If
                If Not IsDBNull(myReader("qTEHours")) Then
                    LabelTE = CType(myReader("qTEHours"), Double)
                End If
                If Not IsDBNull(myReader("qaHours")) Then
                    LabelTA = CType(myReader("qaHours"), Double)
                End If

                myReader.Close()
                ' Each calc_ column written here must exist in f_dtProject; a missing column makes
                ' the DataRow indexer throw, and the Catch then ends the whole refresh silently.
                drs(0)("calc_TotLaborCostWOExtra") = CType(qTotLaborCost, Decimal)

                '* Total Extra Labor Cost
                strSQL = "SELECT Sum(TimeEntry.TECostRate*TimeEntry.aHours) AS qResult, "
                strSQL = strSQL & "Sum(TimeEntry.TEHours) as qTEHours, Sum(TimeEntry.aHours) as qaHours "
                strSQL = strSQL & "From timeentry "
                strSQL = strSQL & "WHERE (((TimeEntry.ProjectID)=?) "
                ' The extra-work flag is filtered on -1 here and on 0 in the query above, so a row
                ' holding any other value is counted by neither.
                strSQL = strSQL & "AND ((TimeEntry.TEXtraWork)=-1));"

                command1 = New OleDbCommand((strSQL), Session("cnGlobal"))
                command1.Parameters.AddWithValue("ProjectID", strProjectID)
                myReader = command1.ExecuteReader
                myReader.Read()

                If Not IsDBNull(myReader("qResult")) Then
                    qTotExtraLaborCost = CType(myReader("qResult"), Double)
                End If
                If Not IsDBNull(myReader("qTEHours")) Then
                    LabelTE = LabelTE + CType(myReader("qTEHours"), Double)
                End If
                If Not IsDBNull(myReader("qaHours")) Then
                    LabelTA = LabelTA + CType(myReader("qaHours"), Double)
                End If
                myReader.Close()
                drs(0)("calc_TotLaborCostExtra") = CType(qTotExtraLaborCost, Decimal)
                ' The hour totals are stored only now, after the extra-work hours have been added
                ' to the normal ones.
                drs(0)("Calc_Total_BHours") = CType(LabelTE, Decimal)
                drs(0)("Calc_Total_AHours") = CType(LabelTA, Decimal)

                '* Total Labor Bill Amount
                strSQL = "SELECT Sum(([TEBillRate]*(1+((TETax1+TETax2+TETax3)/100)))*[TEHours]) AS qResult "
                strSQL = strSQL & "From timeentry "
                strSQL = strSQL & "WHERE (((TimeEntry.ProjectID)=?) "
                strSQL = strSQL & "AND ((TimeEntry.TEXtraWork)=0));"
                command1 = New OleDbCommand((strSQL), Session("cnGlobal"))
                command1.Parameters.AddWithValue("ProjectID", strProjectID)
                myReader = command1.ExecuteReader
                myReader.Read()

                If Not IsDBNull(myReader("qResult")) Then
                    qTotalLaborBillAmt = CType(myReader("qResult"), Double)
                End If

                myReader.Close()
                drs(0)("calc_TotalLaborBillAmtWOExtra") = CType(qTotalLaborBillAmt, Decimal)

                '* Total Extra Labor Bill Amount
                strSQL = "SELECT Sum(([TEBillRate]*(1+((TETax1+TETax2+TETax3)/100)))*[TEHours]) AS qResult "
                strSQL = strSQL & "From timeentry "
                strSQL = strSQL & "WHERE (((TimeEntry.ProjectID)=?) "
                strSQL = strSQL & "AND ((TimeEntry.TEXtraWork)=-1));"
                command1 = New OleDbCommand((strSQL), Session("cnGlobal"))
                command1.Parameters.AddWithValue("ProjectID", strProjectID)
                ' ExecuteScalar returns the first column of the single aggregate row; it is DBNull
                ' when no rows match, which leaves the amount at 0.
                If Not IsDBNull(command1.ExecuteScalar) Then
                    qTotalExtraLaborBillAmt = CType(command1.ExecuteScalar, Double)
                End If
                drs(0)("calc_TotalExtraLaborBillAmt") = CType(qTotalExtraLaborBillAmt, Decimal)

                ' Resetting the three expense totals to 0 means a DBNull result below gives a 0
                ' total.
                qTotNonReimburseableExpCost = 0
                qTotReimburseableExpCost = 0
                qTotalExpBillAmt = 0
                '* Total Nonreimburseable Expense Costs
                strSQL = "SELECT Sum(ELCost*ELUnits) AS qResult "
                strSQL = strSQL & "From ExpenseLog "
                strSQL = strSQL & "WHERE (((ExpenseLog.ProjectID)=?) "
                strSQL = strSQL & "AND ((ExpenseLog.ELBillable)=0));"
                command1 = New OleDbCommand((strSQL), Session("cnGlobal"))
                command1.Parameters.AddWithValue("ProjectID", strProjectID)
                If Not IsDBNull(command1.ExecuteScalar) Then
                    qTotNonReimburseableExpCost = CType(command1.ExecuteScalar, Double)
                End If
                drs(0)("calc_TotNonReimbExpCost") = CType(qTotNonReimburseableExpCost, Decimal)

                '* Total Reimburseable Expense Costs
                strSQL = "SELECT Sum(ELCost*ELUnits) AS qResult "
                strSQL = strSQL & "From ExpenseLog "
                strSQL = strSQL & "WHERE (((ExpenseLog.ProjectID)=?) "
                strSQL = strSQL & "AND ((ExpenseLog.ELBillable)=-1));"
                command1 = New OleDbCommand((strSQL), Session("cnGlobal"))
                command1.Parameters.AddWithValue("ProjectID", strProjectID)
                If Not IsDBNull(command1.ExecuteScalar) Then
                    qTotReimburseableExpCost = CType(command1.ExecuteScalar, Double)
                End If
                drs(0)("calc_TotReimbExpCost") = CType(qTotReimburseableExpCost, Decimal)

                '* Total Expense Billing Amount
                strSQL = "SELECT Sum(ExpenseLog.ELChgAmt) AS qResult "
                strSQL = strSQL & "From ExpenseLog "
                strSQL = strSQL & "WHERE (((ExpenseLog.ProjectID)=?) "
                strSQL = strSQL & "AND ((ExpenseLog.ELBillable)=-1));"
                command1 = New OleDbCommand((strSQL), Session("cnGlobal"))
                command1.Parameters.AddWithValue("ProjectID", strProjectID)
                If Not IsDBNull(command1.ExecuteScalar) Then
                    qTotalExpBillAmt = CType(command1.ExecuteScalar, Double)
                End If
                drs(0)("calc_TotalExpBillAmt") = CType(qTotalExpBillAmt, Decimal)

                strTemp = ""
                qTotalAmtUnBilled = 0
                qTotalAmtBilled = 0
                qTotalAmtPaid = 0
                '* Total Amount Paid
                strSQL = "SELECT Sum(TransactionTable.TransactionPayAmtApplied) AS amtPaid, "
                strSQL = strSQL & "Sum(TransactionTable.TransactionInvBillAmt) AS amtBilled, Sum(TransactionInvBillAmt) -(Sum(MainServiceTaxAmt) + Sum(MainExpenseTaxAmt)) AS NetBillAmt, "
                strSQL = strSQL & "Sum(TransactionTable.ServiceAmt) AS ServiceAmtBilledtoDate, Sum(TransactionTable.ExpAmt) AS ExpAmtBilledtoDate "
                strSQL = strSQL & "From TransactionTable "
                strSQL = strSQL & "WHERE (((TransactionTable.ProjectID) = ?) "
                strSQL = strSQL & "AND ((TransactionTable.TransactionInvNum)<>'0' "
                strSQL = strSQL & "And (TransactionTable.TransactionInvNum)<>''));"
                command1 = New OleDbCommand((strSQL), Session("cnGlobal"))
                command1.Parameters.AddWithValue("ProjectID", strProjectID)
                myReader = command1.ExecuteReader
                myReader.Read()

                If Not IsDBNull(myReader("amtBilled")) Then
                    ' The Object value is converted to Double implicitly on assignment.
                    qTotalAmtBilled = myReader("amtBilled")
                End If
                If Not IsDBNull(myReader("amtPaid")) Then
                    qTotalAmtPaid = myReader("amtPaid")
                End If

                If Not IsDBNull(myReader("NetBillAmt")) Then
                    LabelAmountBilledNet = Convert.ToDouble(myReader("NetBillAmt"))
                End If

                If Not IsDBNull(myReader("ServiceAmtBilledtoDate")) Then
                    LabelServiceAmtBilledToDt = Convert.ToDouble(myReader("ServiceAmtBilledtoDate"))
                End If
                If Not IsDBNull(myReader("ExpAmtBilledtoDate")) Then
                    qTotalExpAmt = Convert.ToDouble(myReader("ExpAmtBilledtoDate"))
                End If
                myReader.Close()
                lblExpenseAmtBilledToDt.Text = FormatCurrency(CDec(qTotalExpAmt), Session("Decimal_Places"))
                lblServiceAmtBilledToDt.Text = FormatCurrency(CDec(LabelServiceAmtBilledToDt), Session("Decimal_Places"))
                lblBillAmt.Text = FormatCurrency(CDec(LabelAmountBilledNet), Session("Decimal_Places"))

                drs(0)("calc_TotalAmtBilled") = CType(qTotalAmtBilled, Decimal)
                drs(0)("calc_TotalAmtPaid") = CType(qTotalAmtPaid, Decimal)

                '* Total Amount Retainer Paid
                strSQL = "SELECT Sum(Payment.PayAmt) AS SumOfPayAmt "
                strSQL = strSQL & "FROM [TransactionTable] INNER JOIN Payment ON TransactionTable.PayID = Payment.PayID "
                strSQL = strSQL & "WHERE (((TransactionTable.ProjectID)=?) "
                strSQL = strSQL & "AND ((Payment.PayRetainer)=-1));"
                command1 = New OleDbCommand((strSQL), Session("cnGlobal"))
                command1.Parameters.AddWithValue("ProjectID", strProjectID)
                If Not IsDBNull(command1.ExecuteScalar) Then
                    qRetainerPaid = CType(command1.ExecuteScalar, Double)
                End If
                drs(0)("calc_RetainerPaid") = CType(qRetainerPaid, Decimal)

                strSQL = "SELECT Sum(TransactionTable.InvRetainerAmtApplied) AS RetAmtApplied "
                strSQL = strSQL & "From TransactionTable "
                strSQL = strSQL & "Where (TransactionTable.InvRetainerAmtApplied <> 0) "
                strSQL = strSQL & "AND (TransactionTable.ProjectID = ?) "
                ' With GROUP BY and no matching rows, the query returns no row at all.
                ' ExecuteScalar then gives Nothing rather than DBNull, so the check passes and
                ' CType(Nothing, Double) sets the value to 0.
                strSQL = strSQL & "GROUP BY TransactionTable.ProjectID;"
                command1 = New OleDbCommand((strSQL), Session("cnGlobal"))
                command1.Parameters.AddWithValue("ProjectID", strProjectID)
                If Not IsDBNull(command1.ExecuteScalar) Then
                    qRetainerUsed = CType(command1.ExecuteScalar, Double)
                End If
                lblRetUsed.Text = FormatCurrency(CDec(qRetainerUsed), Session("Decimal_Places"))
                ' The available project retainer is what was paid less what was applied. For
                ' example, 500 − 200 shows 300.
                lblProjRetainerAvl.Text = FormatCurrency(CDec(qRetainerPaid) - CDec(qRetainerUsed), Session("Decimal_Places"))

                ' Refresh available client retainer.
                dblProjRetainer = 0
                Dim dblCliRetainerAvl As Double

                ' This is the retainer applied only through payments whose PayMethod is 'A'. It is
                ' used only to reduce the gross billed figure further down, and the same no-row
                ' case as above gives 0.
                strSQL = "SELECT Sum(TransactionTable.InvRetainerAmtApplied) AS RetAmtApplied "
                strSQL = strSQL & "FROM Payment INNER JOIN TransactionTable ON Payment.PayID = TransactionTable.PayID "
                strSQL = strSQL & "WHERE (((TransactionTable.ProjectID)= ?) "
                strSQL = strSQL & "AND ((Payment.PayMethod)='A') "
                strSQL = strSQL & "AND ((TransactionTable.InvRetainerAmtApplied)<>0)) "
                strSQL = strSQL & "GROUP BY TransactionTable.ProjectID;"
                command1.CommandText = strSQL
                ' OleDb binds "?" placeholders by position, so the old ProjectID parameter must be
                ' cleared; otherwise the new value would become a second parameter.
                command1.Parameters.Clear()
                command1.Parameters.AddWithValue("ProjectID", strProjectID)
                If Not IsDBNull(command1.ExecuteScalar) Then
                    dblProjRetainer = CType(command1.ExecuteScalar, Double)
                End If

                strSQL = "SELECT SUM(Payment.PayAmt) as qResult "
                strSQL = strSQL & "FROM TransactionTable INNER JOIN Payment ON TransactionTable.PayID = Payment.PayID "
                ' Client-level retainer payments are stored under the literal project ID '{CLIENT
                ' RETAINER}' and matched by the trimmed client text box value, not by this
                ' project.
                strSQL = strSQL & "WHERE (TransactionTable.ClientID = ? AND TransactionTable.ProjectID = '{CLIENT RETAINER}') "
                strSQL = strSQL & "AND (Payment.PayRetainer=-1);"
                command1 = New OleDbCommand((strSQL), Session("cnGlobal"))
                command1.Parameters.AddWithValue("ClientID", txtClientAjax.Text.Trim)
                myReader = command1.ExecuteReader

                Dim dblCliRetainer As Double = 0
                ' The aggregate yields a single row, so this loop keeps the one non-NULL sum, or
                ' 0.
                Do While myReader.Read
                    If Not IsDBNull(myReader("qResult")) Then
                        dblCliRetainer = CType(myReader("qResult"), Double)
                    End If
                Loop
                myReader.Close()

                strSQL = "SELECT SUM(TransactionTable.CRA) as qResult "
                strSQL = strSQL & "From TransactionTable "
                strSQL = strSQL & "WHERE (TransactionTable.ClientID = ?) "
                ' The client retainer liability sums CRA over every transaction of the client that
                ' has a retainer applied, across all of the client's projects.
                strSQL = strSQL & "AND (TransactionTable.InvRetainerAmtApplied <> 0);"
                command1.CommandText = strSQL
                command1.Parameters.Clear()
                command1.Parameters.AddWithValue("ClientID", txtClientAjax.Text.Trim)
                ' This reader is not closed before the command is disposed; the Finally block
                ' closes it through myReader.
                myReader = command1.ExecuteReader

                Dim dblClientRetLiability As Double = 0
                Do While myReader.Read
                    If Not IsDBNull(myReader("qResult")) Then
                        dblClientRetLiability = CType(myReader("qResult"), Double)
                    End If
                Loop
                command1.Dispose()
                command1 = Nothing

                ' For example, 1000 paid in as client retainer less 250 liability shows 750
                ' available.
                dblCliRetainerAvl = dblCliRetainer - dblClientRetLiability
                lblCliRetainerAvl.Text = FormatCurrency(CDec(dblCliRetainerAvl), Session("Decimal_Places"))

                ' Refresh labor and overhead cost totals on form.

                sumLaborCost = qTotLaborCost + qTotExtraLaborCost

                ' Total labor cost is normal plus extra labor cost. Total expense cost is
                ' non-reimbursable plus reimbursable, and project cost is the two added together.
                drs(0)("calc_TotalLaborCostAmt") = CType(sumLaborCost, Decimal)

                sumExpCost = qTotNonReimburseableExpCost + qTotReimburseableExpCost

                drs(0)("calc_TotalExpCostAmt") = CType(sumExpCost, Decimal)

                sumProjectCost = sumLaborCost + sumExpCost

                drs(0)("ProjectCost") = CType(sumProjectCost, Decimal)
                ' refresh labor and service charge totals on form.
                sumLaborBill = qTotalExtraLaborBillAmt + qTotalLaborBillAmt
                drs(0)("calc_TotalLaborBillAmt") = CType(sumLaborBill, Decimal)

                sumAmtBillable = sumLaborBill + qTotalExpBillAmt

                drs(0)("calc_TotalAmtBillable") = CType(sumAmtBillable, Decimal)

                lblEarnedValue.Text = FormatCurrency(CDec(sumAmtBillable), Session("Decimal_Places"))
                ' When ProjectConAmt is NULL the percent label is left as it was. Otherwise 2500
                ' billable against a 10000 contract amount shows 25.00% at two places, and a
                ' contract amount of 0 or less shows 0%.
                If Not IsDBNull(drs(0)("ProjectConAmt")) Then
                    If drs(0)("ProjectConAmt") > 0 Then
                        lblEarnedValuePercent.Text = FormatNumber(CDec(sumAmtBillable * 100) / drs(0)("ProjectConAmt"), Session("Decimal_Places")) & "%"
                    Else
                        lblEarnedValuePercent.Text = FormatNumber(0D, Session("Decimal_Places")) & "%"
                    End If
                End If
                ' Gross billed adds back the retainer applied to invoices and removes the
                ' 'A'-method retainer. For example, 1000 + 200 − 50 gives 1150.
                lblGrossBilled.Text = FormatCurrency(CDec(qTotalAmtBilled + qRetainerUsed - dblProjRetainer), Session("Decimal_Places"))
                lblNetLaborCost.Text = FormatCurrency(CDec(qTotLaborCost), Session("Decimal_Places"))
                lblExtraLaborCost.Text = FormatCurrency(CDec(qTotExtraLaborCost), Session("Decimal_Places"))
                lblTotLbrCostAmt.Text = FormatCurrency(CDec(sumLaborCost), Session("Decimal_Places"))

                lblNetLaborBillAmt.Text = FormatCurrency(CDec(qTotalLaborBillAmt), Session("Decimal_Places"))
                lblExtraLaborAmt.Text = FormatCurrency(CDec(qTotalExtraLaborBillAmt), Session("Decimal_Places"))
                lblTotLbrBillAmt.Text = FormatCurrency(CDec(sumLaborBill), Session("Decimal_Places"))
                lblNonReimbExpCost.Text = FormatCurrency(CDec(qTotNonReimburseableExpCost), Session("Decimal_Places"))
                lblReimbExpCost.Text = FormatCurrency(CDec(qTotReimburseableExpCost), Session("Decimal_Places"))
                lblTotExpCostAmt.Text = FormatCurrency(CDec(sumExpCost), Session("Decimal_Places"))
                lblTotalCost.Text = FormatCurrency(CDec(sumProjectCost), Session("Decimal_Places"))
                lblTotExpBillAmt.Text = FormatCurrency(CDec(qTotalExpBillAmt), Session("Decimal_Places"))
                lblTotAmtBillable.Text = FormatCurrency(CDec(sumAmtBillable), Session("Decimal_Places"))
                lblTotAmtBilled.Text = FormatCurrency(CDec(qTotalAmtBilled), Session("Decimal_Places"))
                LblTotalAHours.Text = FormatNumber(CDec(LabelTA), Session("Decimal_Places"))
                LblTotalBHours.Text = FormatNumber(CDec(LabelTE), Session("Decimal_Places"))
                lblTotAmtPaid.Text = FormatCurrency(CDec(qTotalAmtPaid), Session("Decimal_Places"))
                lblRetainerPaid.Text = FormatCurrency(CDec(qRetainerPaid), Session("Decimal_Places"))
                ' The amount owed is invoiced less paid, so overpayment shows as a negative
                ' amount.
                lblTotalAmtOwed.Text = FormatCurrency(CDec(qTotalAmtBilled) - CDec(qTotalAmtPaid), Session("Decimal_Places"))

                ' This runs only after every column and label has been set; an earlier exception
                ' skips it.
                fp_CopySessionVariables()
            Catch exp As Exception
                ' Any failure ends the refresh without a message. Labels set before the failure
                ' keep their new values, and the rest keep their previous text.
                Exit Sub
            Finally
                strProjectID = Nothing
                strSQL = Nothing
                RetAvl = Nothing
                qTotalAmtUnBilled = Nothing
                qTotalServiceAmt = Nothing
                strTemp = Nothing
                ' Assigning Nothing to a Double local sets it to 0.
                qTotLaborCost = Nothing
                qTotExtraLaborCost = Nothing
                sumLaborCost = Nothing
                qTotalLaborBillAmt = Nothing
                qTotalExtraLaborBillAmt = Nothing
                sumLaborBill = Nothing
                qTotNonReimburseableExpCost = Nothing
                qTotReimburseableExpCost = Nothing
                sumExpCost = Nothing
                sumProjectCost = Nothing
                qTotalExpBillAmt = Nothing
                sumAmtBillable = Nothing
                qTotalAmtPaid = Nothing
                qRetainerPaid = Nothing
                qTotalAmtBilled = Nothing
                LabelTE = Nothing
                LabelTA = Nothing
                qRetainerUsed = Nothing
                LabelAmountBilledNet = Nothing
                LabelServiceAmtBilledToDt = Nothing
                qTotalExpAmt = Nothing
                dblProjRetainer = Nothing
                ' myReader holds only the last reader opened; each earlier one was closed right
                ' after it was read.
                If Not myReader Is Nothing Then
                    myReader.Close()
                    myReader = Nothing
                End If
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Loads the Project row into f_dtProject when the table is empty or FillTable is True, using a
    ''' new adapter built from the session connection string rather than the shared "cnGlobal"
    ''' connection. The table is not cleared before Fill runs.
    ''' </summary>
    Private Sub fp_PopulateProjectDataTable(Optional ByVal FillTable As Boolean = False)
        Dim strSQL As String

        If f_dtProject.Rows.Count < 1 Or FillTable Then
            strSQL = "SELECT Project.* FROM Project WHERE ProjectID=?"
            dAdapterDest = New OleDbDataAdapter(strSQL, CStr(Session("gs_ConnectString")))
            ' Appending "" turns a missing Session("ProjectID") into an empty string, so the query
            ' then matches no project rather than passing Nothing.
            dAdapterDest.SelectCommand.Parameters.AddWithValue("ProjectID", CStr(Session("ProjectID")) & "")
            dAdapterDest.Fill(f_dtProject)
        End If
    End Sub

End Class
