' Code-behind for an expense log page that lists expense entries for one employee, project or
' expense item over a chosen period. The view and period selections, together with the day, month
' and year drop-downs, feed GetDateFilter, whose date condition fp_Refresh combines with item and
' security conditions into a query kept in Session. fp_Refresh counts the matching rows for the
' grid's virtual paging and then binds one page of results. The update handlers, the row-count
' selector and the view selector all end in a refresh or in a reset of the edit panel, and
' fp_SaveDisplaySettings writes the current selections back as one comma-separated setting.
Imports System.Data.OleDb

Partial Public Class ExpenseLogPage2
   Inherits System.Web.UI.Page
   Implements System.Web.SessionState.IRequiresSessionState

#Region "Date Functions"

   ''' <summary>
   ''' Returns an ELDate BETWEEN clause for the period around pDate, or, when RptPrint is True,
   ''' returns an empty string and passes the two bounds out through fromDate and toDate. The period
   ''' is taken from the selected text of cmbPeriod.
   ''' </summary>
   Private Function GetDateFilter(ByVal pPeriod As String, ByVal pDate As Date, Optional ByVal RptPrint As Boolean = False, Optional ByRef fromDate As String = "", Optional ByRef toDate As String = "") As String

       Dim tmp As String
       Dim tmpStartDate, tmpEndDate As String
       Dim intAdjustDay As Int16
       Dim intAdjustWeek1 As Int16
       Dim intAdjustWeek2 As Int16
       Dim intAdjustMonth As Int16
       Dim intNumDays As Int16
       ' These defaults remain when the period text matches none of the cases below.
       tmpStartDate = "01/01/1900"
       tmpEndDate = "01/01/2099"
       tmp = cmbPeriod.SelectedItem.Text.Trim.ToUpper
       If tmp = "DAY" Then			'Daily
           tmpStartDate = pDate
           tmpEndDate = tmpStartDate
       ElseIf tmp = "WEEK" Then		'Weekly
           tmpStartDate = pDate

           ' Weekday numbers Sunday as 1, and Session("FirstDayOfWeek") uses the same scale. With
           ' pDate on a Wednesday (4) and a first day of 2, the adjustment is -2, which goes back
           ' two days to the Monday. With pDate on a Sunday (1), the adjustment is +1, which lands
           ' on the following Monday, so the extra -7 moves the start back to the Monday before.
           If Weekday(tmpStartDate) <> CInt(Session("FirstDayOfWeek")) Then
               intAdjustDay = -1 * (Weekday(tmpStartDate) - CInt(Session("FirstDayOfWeek")))
               tmpStartDate = DateAdd(DateInterval.Day, intAdjustDay, CDate(tmpStartDate))
               If intAdjustDay > 0 Then
                   tmpStartDate = DateAdd(DateInterval.Day, -7, CDate(tmpStartDate))
               End If
           End If
           tmpEndDate = DateAdd("d", 6, CDate(tmpStartDate))
       ElseIf tmp = "BI-WEEKLY" Then		'Bi-Weekly
           tmpStartDate = pDate
           If Weekday(tmpStartDate) <> CInt(Session("FirstDayOfWeek")) Then
               intAdjustWeek1 = -1 * (Weekday(tmpStartDate) - CInt(Session("FirstDayOfWeek")))
               tmpStartDate = DateAdd(DateInterval.Day, intAdjustWeek1, CDate(tmpStartDate))
               If intAdjustWeek1 > 0 Then
                   tmpStartDate = DateAdd(DateInterval.Day, -7, CDate(tmpStartDate))
               End If
           End If
           tmpEndDate = DateAdd("d", 13, CDate(tmpStartDate))
       ElseIf tmp = "MONTH" Then	'Monthly
           tmpStartDate = pDate
           tmpEndDate = pDate
           ' On the 17th, the adjustment is 16 days, which moves the start to the 1st. Adding one
           ' month and then subtracting one day gives the last day of that month, whatever its
           ' length.
           intNumDays = Val(DatePart(DateInterval.Day, CDate(tmpStartDate)))
           intAdjustMonth = intNumDays - 1
           tmpStartDate = DateAdd(DateInterval.Day, -1 * intAdjustMonth, CDate(tmpStartDate))
           tmpEndDate = DateAdd(DateInterval.Month, 1, CDate(tmpStartDate))
           tmpEndDate = DateAdd(DateInterval.Day, -1, CDate(tmpEndDate))
       ElseIf tmp = "BI-MONTHLY" Then		'Bi-Monthly
           tmpStartDate = pDate
           If Weekday(tmpStartDate) <> CInt(Session("FirstDayOfWeek")) Then
               intAdjustWeek2 = -1 * (Weekday(tmpStartDate) - CInt(Session("FirstDayOfWeek")))
               tmpStartDate = DateAdd(DateInterval.Day, intAdjustWeek2, CDate(tmpStartDate))
               If intAdjustWeek2 > 0 Then
                   tmpStartDate = DateAdd(DateInterval.Day, -7, CDate(tmpStartDate))
               End If
           End If
           tmpEndDate = DateAdd("d", 59, CDate(tmpStartDate))
       ElseIf tmp = "SEMI-MONTHLY" Then		'Semi-Monthly
           tmpStartDate = pDate
           tmpEndDate = pDate
           ' The date text is assembled in the culture's own day/month order so that the CDate
           ' calls below parse it back correctly. Days 1–15 give the first half of the month, and
           ' day 16 through DaysInMonth give the second half.
           If System.Globalization.DateTimeFormatInfo.CurrentInfo.ShortDatePattern.StartsWith("d") Then
               If pDate.Day < 16 Then
                   tmpStartDate = "1/" & pDate.Month & "/" & DateAndTime.Year(CDate(tmpStartDate))
                   tmpEndDate = "15/" & pDate.Month & "/" & DateAndTime.Year(CDate(tmpStartDate))
               Else
                   tmpStartDate = "16/" & pDate.Month & "/" & DateAndTime.Year(CDate(tmpStartDate))
                   tmpEndDate = System.DateTime.DaysInMonth(pDate.Year, pDate.Month) & "/" & pDate.Month & "/" & DateAndTime.Year(CDate(tmpStartDate))
               End If
           Else
               If pDate.Day < 16 Then
                   tmpStartDate = pDate.Month & "/1/" & DateAndTime.Year(CDate(tmpStartDate))
                   tmpEndDate = pDate.Month & "/15/" & DateAndTime.Year(CDate(tmpStartDate))
               Else
                   tmpStartDate = pDate.Month & "/16/" & DateAndTime.Year(CDate(tmpStartDate))
                   tmpEndDate = pDate.Month & "/" & System.DateTime.DaysInMonth(pDate.Year, pDate.Month) & "/" & DateAndTime.Year(CDate(tmpStartDate))
               End If
           End If
       ElseIf tmp = "YEAR" Then		'Yearly
           tmpStartDate = pDate
           tmpEndDate = pDate
           tmpStartDate = "1/1/" & DateAndTime.Year(CDate(tmpStartDate))
           tmpEndDate = "December 31 " & DateAndTime.Year(CDate(tmpStartDate))
       ElseIf tmp = "ALL" Then		'All dates
           ' The SQL provider gets month-name strings for the open range, and other providers get
           ' numeric ones.
           Select Case CStr(Session("gs_DataProvider")).ToUpper
               Case "SQL"
                   tmpStartDate = "Jan 01 1900"
                   tmpEndDate = "Jan 01 2099"
               Case Else
                   tmpStartDate = "1/1/1900"
                   tmpEndDate = "1/1/2099"
           End Select
       Else
           'do not update
       End If

       ' Each bound goes round through CDate, so the text is re-formatted in the current culture
       ' before MakeUSDATE produces the form embedded in the clause.
       tmpStartDate = CDate(tmpStartDate)
       tmpEndDate = CDate(tmpEndDate)
       tmpStartDate = MakeUSDATE(CDate(tmpStartDate))
       tmpEndDate = MakeUSDATE(CDate(tmpEndDate))

       If RptPrint = False Then
           Select Case UCase(Session("gs_DataProvider"))
               Case "SQL"
                   ' The SQL provider takes quoted string literals, while the OleDb branch uses
                   ' #-delimited date literals.
                   Return "ELDate BETWEEN '" & tmpStartDate & "' AND '" & tmpEndDate & "'"
               Case Else
                   Return "ELDate BETWEEN #" & tmpStartDate & "# AND #" & tmpEndDate & "#"
           End Select
       Else
           If RptPrint = True Then
               fromDate = tmpStartDate
               toDate = tmpEndDate
               Return ""
           Else
               Return String.Empty
           End If

       End If
   End Function
#End Region

#Region "Control Event Code"

   ''' <summary>
   ''' With no item entered, GetExpenseEntryDetails runs instead of a refresh, because fp_Refresh
   ''' would only hide the grid.
   ''' </summary>
   Private Sub cmdRefresh_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdRefresh.Click
       If txtEmpProj.Text = String.Empty Then
           GetExpenseEntryDetails()
       Else
           fp_Refresh()
       End If
   End Sub

   Private Sub lnkRefresh_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkRefresh.Click
       If txtEmpProj.Text = String.Empty Then
           GetExpenseEntryDetails()
       Else
           fp_Refresh()
       End If
   End Sub

   ''' <summary>
   ''' Index 0 views by employee, 1 by project and 2 by expense item. Because txtEmpProj is cleared
   ''' first, the fp_Refresh call at the end always takes its empty branch and hides the grid until
   ''' an item is chosen.
   ''' </summary>
   Private Sub cmbViewBy_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbViewBy.SelectedIndexChanged
       txtEmpProj.Text = String.Empty
       txtEmpProj2.Text = String.Empty
       txtExpense.Text = String.Empty
       If cmbViewBy.SelectedIndex = 0 Then     'Employee
           lblEmpProj.Text = Session("gs_Employee_CusLabels_0") & ":"
           lblEmpProj2.Text = Session("gs_Project_CusLabels_0") & ":"
           Session("ViewBy") = Session("gs_Employee_CusLabels_0")
           lnkLastTen.Visible = True
       ElseIf cmbViewBy.SelectedIndex = 1 Then 'Project
           lblEmpProj.Text = Session("gs_Project_CusLabels_0") & ":"
           lblEmpProj2.Text = Session("gs_Employee_CusLabels_0") & "/" & Session("VNDRCustonLabel") & ":"
           txtExpense.Enabled = True
           Session("ViewBy") = Session("gs_Project_CusLabels_0")
           lnkLastTen.Visible = False
       ElseIf cmbViewBy.SelectedIndex = 2 Then 'Expense
           lblEmpProj.Text = Session("VNDRCustonLabel") & ":"
           lblEmpProj2.Text = Session("gs_Project_CusLabels_0") & ":"
           Session("ViewBy") = Session("gs_Employee_CusLabels_0")
           lnkLastTen.Visible = True
       End If

       fp_Refresh()

   End Sub

   ''' <summary>
   ''' fp_updateEL(True) reports success as a Boolean. On success, add-new mode starts a fresh
   ''' entry, and otherwise the edit panel closes with Save disabled.
   ''' </summary>
   Private Sub cmdUpdate_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdUpdate.Click
       Dim RvAction As Boolean
       RvAction = fp_updateEL(True)
       If RvAction = False Then
           ' A failed update leaves the entry on the form, so that it can be corrected. Save is
           ' disabled only after a successful update.
       Else
           If Session("RBAddNewModeEE") = True Then
               fp_NewEL()
           Else
               ShowHideEditPanel(False)
               cmdSave.Enabled = False
               lnkSave.Enabled = False
           End If
       End If
   End Sub

   ''' <summary>
   ''' Link counterpart of cmdUpdate_Click, with the same success and failure handling.
   ''' </summary>
   Private Sub lnkUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkUpdate.Click
       Dim RvAction As Boolean
       RvAction = fp_updateEL(True)
       If RvAction = False Then
           ' A failed update leaves the entry on the form, so that it can be corrected.
       Else
           If Session("RBAddNewModeEE") = True Then
               fp_NewEL()
           Else
               ShowHideEditPanel(False)
               cmdSave.Enabled = False
               lnkSave.Enabled = False
           End If
       End If
   End Sub

   ''' <summary>
   ''' Rebuilds the query from the current selections and binds one page. A PageNumber of 0 selects
   ''' the first page.
   ''' </summary>
   Private Sub fp_Refresh(Optional ByVal PageNumber As Integer = 0)
       If PageNumber = 0 Then
           gridEL.CurrentPageIndex = 0
       Else
           gridEL.CurrentPageIndex = PageNumber
       End If

       ' The page size follows the rows selector on every refresh, so the count and the page fetch
       ' below agree on it.
       gridEL.PageSize = ddRows.SelectedValue

       If txtEmpProj.Text = String.Empty Then
           gridEL.Visible = False
           txtMsg.Visible = True
           Exit Sub
       Else
           Dim stmpItemID As String

           stmpItemID = txtEmpProj.Text
           Session("ItemID") = stmpItemID

           Dim sFirstDate As String
           'Use the date format sent from the server.
           If System.Globalization.DateTimeFormatInfo.CurrentInfo.ShortDatePattern.StartsWith("d") Then
               ' The day, month and year drop-downs are joined in the culture's order so that
               ' CDate reads them as intended.
               sFirstDate = ddDay.SelectedValue & "/" & ddMonth.SelectedValue & "/" & ddYear.SelectedValue
           Else
               sFirstDate = ddMonth.SelectedValue & "/" & ddDay.SelectedValue & "/" & ddYear.SelectedValue
           End If

           ' The item ID is passed as the period argument, and the period itself comes from
           ' cmbPeriod inside GetDateFilter.
           Dim retDateFilterStrSQL As String = GetDateFilter(stmpItemID, CDate(sFirstDate))
           Calendar1.VisibleDate = CDate(sFirstDate)

           Session("EL_Select") = "SELECT ELID, ELDate, ProjectID, EmployeeID, ExpID, ELUnits, ELCost, ELDescription, ELChgAmt, ELBillable, ELPosted, ELBilled, ELMemoFlag " &
                                   "FROM ExpenseLog "

           If Session("AutoApproveExpE") = True Then
               ' Column 12 is hidden when expenses are auto-approved.
               gridEL.Columns(12).Visible = False
           Else
               gridEL.Columns(12).Visible = True
           End If

           ' Views 0 and 2 both filter on EmployeeID and show column 4. View 1 filters on
           ' ProjectID and shows column 5. Doubling the quotes keeps an apostrophe in the item ID
           ' from ending the SQL literal.
           If cmbViewBy.SelectedIndex = 0 Or cmbViewBy.SelectedIndex = 2 Then
               Session("EL_Where") = " WHERE EmployeeID = '" & Replace(stmpItemID, "'", "''") & "' AND " & retDateFilterStrSQL & " "
               If chkSubmitted.Checked = True Then
                   ' The Submitted box limits rows to approved entries that are not yet posted.
                   Session("EL_Where") = Session("EL_Where") & "AND (ApprovalStatus=1 and ELPosted=0) "
               End If
               gridEL.Columns(4).Visible = True
               gridEL.Columns(5).Visible = False
               fp_GetCurrentIDs()
           Else
               Session("EL_Where") = " WHERE ProjectID = '" & Replace(stmpItemID, "'", "''") & "' AND " & retDateFilterStrSQL & " "
               If chkSubmitted.Checked = True Then
                   Session("EL_Where") = Session("EL_Where") & "AND (ApprovalStatus=1 and ELPosted=0) "
               End If

               gridEL.Columns(4).Visible = False
               gridEL.Columns(5).Visible = True
               fp_GetCurrentIDs()
               If Session("EL_ReFillDDs") = True Or (Session("EL_CurrentProjectID") <> Session("EL_LastProjectID")) Or (Session("EL_CurrentEmployeeID") <> Session("EL_LastEmployeeID")) Then
               End If
           End If

           ' Without read-all rights, rows are limited to the current user. With manager rights,
           ' they are limited to the user plus the employees whose EmpManager is that user.
           If Session("giELReadAllEmpData") = False Then
               'Add to the security qury all the employees reporting to the current user if he has the permissions to see theirs exp log.
               If Session("gi_ELAllow_RUD_EmpMNGR") = True Then
                   Session("EL_Where") = Session("EL_Where") & " AND ((EmployeeID='" & Session("gs_UserID") & "') " & _
                            "OR (EmployeeID IN(SELECT EmployeeID FROM Employee WHERE Employee.EmpManager = '" & Session("gs_UserID") & "'))) "
               Else
                   Session("EL_Where") = Session("EL_Where") & " AND  EmployeeID ='" & Session("gs_UserID") & "' "
               End If
           End If
           ' The full statement is kept in Session so that ddRows_SelectedIndexChanged can re-run
           ' it without rebuilding it.
           Session("EL_sSQL") = Session("EL_Select") & Session("EL_Where") & Session("gs_EmpFilter") & Session("EL_OrderByEL") & ";"

           Dim tmpCMD As OleDbCommand
           Dim iRows As Integer
           Dim strSQL As String
           'Add filter by access to this screen when populating the grid.
           strSQL = "Select COUNT(*) FROM ExpenseLog " & Session("EL_Where") & Session("gs_EmpFilter") & ";"
           tmpCMD = New OleDbCommand(strSQL, CType(Session("cnGlobal"), OleDbConnection))
           If Not IsDBNull(tmpCMD.ExecuteScalar) Then
               iRows = tmpCMD.ExecuteScalar
           Else
               ' A null count is treated as one row, which keeps the grid visible.
               iRows = 1
           End If
           tmpCMD.Dispose()
           gridEL.VirtualItemCount = iRows
           If iRows > 0 Then
               gridEL.Visible = True
               txtMsg.Visible = False
           Else
               gridEL.Visible = False
               txtMsg.Visible = True
           End If
           ' Only the requested page is fetched, sized by ddRows and capped by
           ' Session("MaximumRecords").
           _dataTable = gf_GetDataTable(CType(Session("cnGlobal"), OleDbConnection), Session("EL_sSQL"), PageNumber, ddRows.SelectedValue, Session("MaximumRecords"), False)
           BindGrid(gridEL, _dataTable)

           ' An empty page also clears the record display and closes the edit panel so that no
           ' stale entry stays editable.
           If _dataTable.Rows.Count <= 0 Then
               HideRecord()
               ShowHideEditPanel(False)
               cmdSave.Enabled = False
               lnkSave.Enabled = False
           End If

           fp_ColorCoding()
           ' From here on, errors raised by fp_SetSecurity or by the button resets are skipped.
           On Error Resume Next
           fp_SetSecurity()
           ' Update and Delete are left disabled after every refresh.
           cmdUpdate.Enabled = False
           lnkUpdate.Enabled = False
           cmdDelete.Enabled = False
           lnkDelete.Enabled = False

       End If
   End Sub

   ''' <summary>
   ''' Binds page 0 at the new size, then fp_Refresh rebuilds the query and binds page 0 again with
   ''' fresh counts.
   ''' </summary>
   Private Sub ddRows_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddRows.SelectedIndexChanged
       gridEL.CurrentPageIndex = 0
       gridEL.PageSize = ddRows.SelectedValue
       _dataTable = gf_GetDataTable(CType(Session("cnGlobal"), OleDbConnection), Session("EL_sSQL"), 0, ddRows.SelectedValue, Session("MaximumRecords"), False)
       BindGrid(gridEL, _dataTable)

       fp_Refresh()
   End Sub

   ''' <summary>
   ''' Stores the view, item text, period, month, day, year and row-count selections, then the
   ''' filter flag, as one comma-separated string under EL_DisplaySettings for the upper-cased user
   ''' ID. The field order forms the stored layout.
   ''' </summary>
   Private Sub fp_SaveDisplaySettings()
       Dim sUserID As String
       Dim sSettingString As String

       Try
           sUserID = Session("gs_UserID").ToUpper

           sSettingString = cmbViewBy.SelectedIndex
           sSettingString = sSettingString & "," & txtEmpProj.Text.Trim
           sSettingString = sSettingString & "," & cmbPeriod.SelectedIndex
           sSettingString = sSettingString & "," & ddMonth.SelectedIndex
           sSettingString = sSettingString & "," & ddDay.SelectedIndex
           sSettingString = sSettingString & "," & ddYear.SelectedIndex
           sSettingString = sSettingString & "," & ddRows.SelectedIndex


           ' for the new filter will add in the outstr the new filter settings that are checked
           sSettingString = sSettingString & "," & CInt(chkFilters.Checked)

           ' Any exception while building or writing the setting is swallowed, and the settings
           ' are then simply not saved.
           gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "EL_DisplaySettings", sSettingString, True, sUserID)

       Catch ex As Exception
       End Try

   End Sub
#End Region

End Class
