' Drives a weekly time-entry grid on a web page. fp_FillWeekView turns a table of time entries
' into grid rows. Each row has seven day slots holding an entry ID, an activity and hours, plus
' row and column totals. Clicking a day slot raises gridTE_ItemCommand. For an empty slot it
' prepares a new entry dated to that slot's day; for a filled slot it highlights the slot and
' loads the entry through FillTimeEntryDetails. Week navigation moves the day, month and year
' dropdowns by seven days and calls fp_Refresh, while session state carries the weekend flag, sort
' order and previously highlighted cell between postbacks.
Imports GALNOREX
Imports System.Data.OleDb
Imports System.Drawing

Partial Public Class TimeEntryPage
	Inherits System.Web.UI.Page

	'*******************************************************************
	'
	' Purpose			: Time Entry
	'
	'*******************************************************************


#Region " Windows Form Designer generated code "


#End Region

	''' <summary>
	''' Pivots dt into myDimView and binds the result to gridTE. li_WVViewBy picks the grouping key:
	''' 1 uses EmployeeID, while 0 and 2 use ProjectID. Rows are merged only while they are
	''' consecutive, so dt is expected to be ordered by key and then by TEDate; an unordered table
	''' gives extra grid rows rather than merged ones. fv_TempDateFrom is the first day shown, and
	''' the seven slots follow it day by day.
	''' </summary>
	Private Sub fp_FillWeekView(ByRef dt As DataTable, _
										ByVal li_WVViewBy As Int16, _
										ByVal fv_TempDateFrom As Date)

		' An empty or missing table hides the grid and shows the message control instead, without
		' rebinding the grid.
		If dt Is Nothing OrElse dt.Rows.Count = 0 Then
			gridTE.Visible = False : txtMsg.Visible = True
		Else
			gridTE.Visible = True : txtMsg.Visible = False
			Dim lv_Key As String = String.Empty
			Dim lv_OldKey As String = String.Empty
			Dim blnNewRow As Boolean = True
			Dim li_Line As Integer = 1
			Dim lo_Row As DataRow = Nothing
			Dim lv_TEDate As Date
			Dim lv_OldTEDate As Date
			Dim ldc As Decimal = 0
			Dim lneTotalT As Decimal = 0
			' For each day slot k from 1 to 7 the table holds TEIDk, ACk and HRSk; ID carries the
			' grouping key and LineTotal the sum of the row's hours.
			Dim myDimView As DataTable = New DataTable
			Dim linetotal As Decimal()
			' Indexes 1 to 7 hold the per-day column totals for the footer; index 0 stays unused.
			ReDim linetotal(7)

			Dim li_FirstDayOfWeek As Int16 = Weekday(fv_TempDateFrom, FirstDayOfWeek.Sunday)
			Dim li_FromColSunday As Int16
			Dim li_ToColSunday As Int16

			Dim i As Int16
			myDimView.Columns.Add("ID")
			myDimView.Columns.Add("TEID1")
			myDimView.Columns.Add("AC1")
			myDimView.Columns.Add("HRS1")
			myDimView.Columns.Add("TEID2")
			myDimView.Columns.Add("AC2")
			myDimView.Columns.Add("HRS2")
			myDimView.Columns.Add("TEID3")
			myDimView.Columns.Add("AC3")
			myDimView.Columns.Add("HRS3")
			myDimView.Columns.Add("TEID4")
			myDimView.Columns.Add("AC4")
			myDimView.Columns.Add("HRS4")
			myDimView.Columns.Add("TEID5")
			myDimView.Columns.Add("AC5")
			myDimView.Columns.Add("HRS5")
			myDimView.Columns.Add("TEID6")
			myDimView.Columns.Add("AC6")
			myDimView.Columns.Add("HRS6")
			myDimView.Columns.Add("TEID7")
			myDimView.Columns.Add("AC7")
			myDimView.Columns.Add("HRS7")
			myDimView.Columns.Add("LineTotal")

			'***** Change Header **** '
			gridTE.Columns(3).HeaderText = "(" & fv_TempDateFrom.DayOfWeek.ToString.Substring(0, 3) & "-" & fv_TempDateFrom.Day & ")"
			' Each day slot spans four grid columns starting at 4k-3, and the header of slot k
			' sits at column 4k-1. Columns 3, 7 and so on up to 27 are therefore titled with the
			' weekday abbreviation and day number of fv_TempDateFrom plus k-1 days.
			gridTE.Columns(7).HeaderText = "(" & fv_TempDateFrom.AddDays(1).DayOfWeek.ToString.Substring(0, 3) & "-" & fv_TempDateFrom.AddDays(1).Day & ")"
			gridTE.Columns(11).HeaderText = "(" & fv_TempDateFrom.AddDays(2).DayOfWeek.ToString.Substring(0, 3) & "-" & fv_TempDateFrom.AddDays(2).Day & ")"
			gridTE.Columns(15).HeaderText = "(" & fv_TempDateFrom.AddDays(3).DayOfWeek.ToString.Substring(0, 3) & "-" & fv_TempDateFrom.AddDays(3).Day & ")"
			gridTE.Columns(19).HeaderText = "(" & fv_TempDateFrom.AddDays(4).DayOfWeek.ToString.Substring(0, 3) & "-" & fv_TempDateFrom.AddDays(4).Day & ")"
			gridTE.Columns(23).HeaderText = "(" & fv_TempDateFrom.AddDays(5).DayOfWeek.ToString.Substring(0, 3) & "-" & fv_TempDateFrom.AddDays(5).Day & ")"
			gridTE.Columns(27).HeaderText = "(" & fv_TempDateFrom.AddDays(6).DayOfWeek.ToString.Substring(0, 3) & "-" & fv_TempDateFrom.AddDays(6).Day & ")"

			' Finds the first column of the Sunday slot (li_FromColSunday) and of the Saturday
			' slot (li_ToColSunday) for the week's starting weekday. Example: a Monday start
			' (Weekday 2) puts Sunday in slot 7 at column 25 and Saturday in slot 6 at column 21.
			Select Case Weekday(fv_TempDateFrom, FirstDayOfWeek.Sunday)
				Case 1
					li_FromColSunday = 1 : li_ToColSunday = 25
				Case 2
					li_FromColSunday = 25 : li_ToColSunday = 21
				Case 3
					li_FromColSunday = 21 : li_ToColSunday = 17
				Case 4
					li_FromColSunday = 17 : li_ToColSunday = 13
				Case 5
					li_FromColSunday = 13 : li_ToColSunday = 9
				Case 6
					li_FromColSunday = 9 : li_ToColSunday = 5
				Case 7
					li_FromColSunday = 5 : li_ToColSunday = 1
			End Select

			' Weekend slots are either shown and coloured or hidden. Only the first, third and
			' fourth columns of each slot change; the TEID column at base+1 is left as it is.
			If Session.Item("ShowWeekEnds") = True Then
				gridTe.Columns(li_ToColSunday).Visible = True
				gridTe.Columns(li_ToColSunday + 2).Visible = True
				gridTe.Columns(li_ToColSunday + 3).Visible = True
				gridTe.Columns(li_FromColSunday).Visible = True
				gridTe.Columns(li_FromColSunday + 2).Visible = True
				gridTe.Columns(li_FromColSunday + 3).Visible = True
				gridTe.Columns(li_ToColSunday).HeaderStyle.BackColor = Color.Coral
				gridTe.Columns(li_ToColSunday + 2).HeaderStyle.BackColor = Color.Coral
				gridTe.Columns(li_ToColSunday + 3).HeaderStyle.BackColor = Color.Coral
				gridTe.Columns(li_FromColSunday).HeaderStyle.BackColor = Color.Coral
				gridTe.Columns(li_FromColSunday + 2).HeaderStyle.BackColor = Color.Coral
				gridTe.Columns(li_FromColSunday + 3).HeaderStyle.BackColor = Color.Coral
				gridTe.Columns(li_ToColSunday).ItemStyle.BackColor = Color.BlanchedAlmond
				gridTe.Columns(li_ToColSunday + 2).ItemStyle.BackColor = Color.BlanchedAlmond
				gridTe.Columns(li_ToColSunday + 3).ItemStyle.BackColor = Color.BlanchedAlmond
				gridTe.Columns(li_FromColSunday).ItemStyle.BackColor = Color.BlanchedAlmond
				gridTe.Columns(li_FromColSunday + 2).ItemStyle.BackColor = Color.BlanchedAlmond
				gridTe.Columns(li_FromColSunday + 3).ItemStyle.BackColor = Color.BlanchedAlmond
			Else
				gridTe.Columns(li_ToColSunday).Visible = False
				gridTe.Columns(li_ToColSunday + 2).Visible = False
				gridTe.Columns(li_ToColSunday + 3).Visible = False
				gridTe.Columns(li_FromColSunday).Visible = False
				gridTe.Columns(li_FromColSunday + 2).Visible = False
				gridTe.Columns(li_FromColSunday + 3).Visible = False
			End If

			' Walks dt once, keeping a single open row in lo_Row while ldc sums that row's hours.
			' li_Line is 1 only on the first record, when there is no previous key or date to
			' compare against.
			For i = 0 To dt.Rows.Count - 1
				If li_Line <> 1 Then
					Select Case li_WVViewBy
						Case 0
							lv_Key = dt.Rows(i).Item("ProjectID") & ""
						Case 1
							lv_Key = dt.Rows(i).Item("EmployeeID") & ""
						Case 2
							lv_Key = dt.Rows(i).Item("ProjectID") & ""
					End Select

					lv_TEDate = CDate(dt.Rows(i).Item("TEDate"))

					' A changed key, or a second entry on the same date as the previous one,
					' closes the open row so the entry goes to a fresh row. Example: one project
					' with Mon, Tue, Tue and Wed entries becomes two rows, Mon/Tue and Tue/Wed.
					If lv_Key.Trim <> lv_OldKey.Trim Or lv_TEDate = lv_OldTEDate Then
						lo_Row.Item("LineTotal") = ldc
						ldc = 0
						myDimView.Rows.Add(lo_Row)
						lo_Row = Nothing
						blnNewRow = True
					End If
				End If

' Target of the GoTo below: the same record is placed again once a new row has been opened.
NextLine:
				If blnNewRow Then
					lo_Row = myDimView.NewRow
					lo_Row.BeginEdit()
					Select Case li_WVViewBy
						Case 0
							lo_Row.Item("ID") = dt.Rows(i).Item("ProjectID") & ""
						Case 1
							lo_Row.Item("ID") = dt.Rows(i).Item("EmployeeID") & ""
						Case 2
							lo_Row.Item("ID") = dt.Rows(i).Item("ProjectID") & ""
					End Select
					lo_Row.EndEdit()

					' Make Day Of Week Offset to First Day Of the Week
					Dim li_DayOfWeekOffset As Integer = Weekday(CDate(dt.Rows(i).Item("TEdate")), FirstDayOfWeek.Sunday)
					' CurrentSunday is the Weekday number of the day just before the week start,
					' so subtracting it maps the start day to slot 1. Example: a Wednesday start
					' (4) gives 3, so a Wednesday entry lands in 4-3=1 and a Monday entry (2)
					' wraps to 7+2-3=6.
					Dim CurrentSunday As Int16 = (Weekday(fv_TempDateFrom, FirstDayOfWeek.Sunday) - 1)
					If li_DayOfWeekOffset > CurrentSunday Then
						li_DayOfWeekOffset = li_DayOfWeekOffset - CurrentSunday ' Use Positive Offset
					Else
						li_DayOfWeekOffset = 7 + li_DayOfWeekOffset - CurrentSunday ' Use Negative Offset
					End If

					lo_Row.BeginEdit()
					' Slot columns are named by day number, so the offset must stay within 1 to 7
					' to match HRSk, ACk and TEIDk.
					lo_Row.Item("Hrs" & li_DayOfWeekOffset) = dt.Rows(i).Item("aHours") & "".ToString
					lo_Row.Item("AC" & li_DayOfWeekOffset) = dt.Rows(i).Item("ActivityID") & "".ToString
					lo_Row.Item("TEID" & li_DayOfWeekOffset) = dt.Rows(i).Item("TEID").ToString
					' The same hours feed both the open row's total and the column total of this
					' slot.
					ldc = ldc + dt.Rows(i).Item("aHours")
					linetotal(li_DayOfWeekOffset) = linetotal(li_DayOfWeekOffset) + dt.Rows(i).Item("aHours")
					blnNewRow = False
					lo_Row.EndEdit()
				Else
					' With the same key, a later date extends the open row. An earlier date closes
					' the row and jumps back to start a new one with this same record.
					If lv_TEDate > lv_OldTEDate Then
						' Make Day Of Week Offset to First Day Of the Week
						Dim li_DayOfWeekOffset As Integer = Weekday(CDate(dt.Rows(i).Item("TEdate")), FirstDayOfWeek.Sunday)
						Dim CurrentSunday As Int16 = (Weekday(fv_TempDateFrom, FirstDayOfWeek.Sunday) - 1)
						If li_DayOfWeekOffset > CurrentSunday Then
							li_DayOfWeekOffset = li_DayOfWeekOffset - CurrentSunday ' Use Positive Offset
						Else
							li_DayOfWeekOffset = 7 + li_DayOfWeekOffset - CurrentSunday ' Use Negative Offset
						End If

						lo_Row.BeginEdit()
						lo_Row.Item("Hrs" & li_DayOfWeekOffset) = dt.Rows(i).Item("aHours") & "".ToString
						lo_Row.Item("AC" & li_DayOfWeekOffset) = dt.Rows(i).Item("ActivityID") & "".ToString
						lo_Row.Item("TEID" & li_DayOfWeekOffset) = dt.Rows(i).Item("TEID").ToString
						ldc = ldc + dt.Rows(i).Item("aHours")
						linetotal(li_DayOfWeekOffset) = linetotal(li_DayOfWeekOffset) + dt.Rows(i).Item("aHours")
						blnNewRow = False
						lo_Row.EndEdit()
					Else
						' lo_Row is not cleared here; because blnNewRow is set, the jump to
						' NextLine replaces it with a new row.
						lo_Row.Item("LineTotal") = ldc
						ldc = 0
						myDimView.Rows.Add(lo_Row)
						blnNewRow = True
						GoTo NextLine
					End If
				End If

				' Remembers this record's key and date for the comparison on the next pass.
				Select Case li_WVViewBy
					Case 0
						lv_OldKey = dt.Rows(i).Item("ProjectID") & ""
					Case 1
						lv_OldKey = dt.Rows(i).Item("EmployeeID") & ""
					Case 2
						lv_OldKey = dt.Rows(i).Item("ProjectID") & ""
				End Select

				lv_OldTEDate = CDate(dt.Rows(i).Item("TEDate"))

				li_Line = li_Line + 1
			Next

			' Closes the last open row, since inside the loop a row is only added when a later
			' record forces it.
			lo_Row.Item("LineTotal") = ldc
			myDimView.Rows.Add(lo_Row)


			' Each day total goes to the footer of column 4k, the fourth column of its slot;
			' column 29 gets the grand total and column 0 the label.
			For i = 1 To 7
				gridTE.Columns(i * 4).FooterText = Format(linetotal(i), "####.##")
				lneTotalT = lneTotalT + linetotal(i)
			Next
			gridTE.Columns(29).FooterText = Format(lneTotalT, "####.00")
			gridTE.Columns(0).FooterText = "Total"
			gridTE.DataSource = myDimView
			gridTE.DataBind()
		End If

	End Sub

	''' <summary>
	''' Handles the e1 to e7 commands of a grid row, one per day slot. col is the TEID cell of slot
	''' k (column 4k-2) and DayOffset is k.
	''' </summary>
	Private Sub gridTE_ItemCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles gridTE.ItemCommand


		' Header and footer items have ItemIndex -1 and carry no entry, so they are ignored.
		If e.Item.ItemIndex = -1 Then Exit Sub

		Dim lv_TEDate As String = String.Empty
		Dim col As Int16
		Dim DayOffset As Int16
		Select Case e.CommandName
			Case "e1"
				col = 2 : DayOffset = 1
			Case "e2"
				col = 6 : DayOffset = 2
			Case "e3"
				col = 10 : DayOffset = 3
			Case "e4"
				col = 14 : DayOffset = 4
			Case "e5"
				col = 18 : DayOffset = 5
			Case "e6"
				col = 22 : DayOffset = 6
			Case "e7"
				col = 26 : DayOffset = 7
		End Select

		Dim dt As New DataTable
		Dim li_Row As Int16 = e.Item.ItemIndex
		Dim TEID As String = ""

		TEID = gridTE.Items(li_Row).Cells(col).Text

		' A bound cell with no TEID renders as "&nbsp;", so the click is on an empty slot and a
		' new entry is started for that row and day.
		If TEID = "&nbsp;" Then
			fp_NewTE()

			' From here to the Exit Sub, any runtime error, such as a date string that fails to
			' convert, lets execution continue with the next statement.
			On Error Resume Next
			' The dropdown values are joined in the order of the current culture's short date
			' pattern, so CDate reads day and month the right way round.
			If System.Globalization.DateTimeFormatInfo.CurrentInfo.ShortDatePattern.StartsWith("d") Then
				lv_TEDate = ddDay.SelectedValue & "/" & ddMonth.SelectedValue & "/" & ddYear.SelectedValue
			Else
				lv_TEDate = ddMonth.SelectedValue & "/" & ddDay.SelectedValue & "/" & ddYear.SelectedValue
			End If

			Dim li_FirstDayOfWeek As Int16 = CInt(Session("FirstDayOfWeek"))
			' Moves back to the configured first weekday by subtracting the date's Weekday and
			' adding Session FirstDayOfWeek. Example: for a Wednesday (4) with first day 2 this
			' gives the date minus 2, the Monday. With first day 5 it gives the following
			' Thursday, which the next check pulls back one week.
			Dim ld_FirstDayOfWeek As DateTime = DateAdd(DateInterval.Day, Weekday(CDate(lv_TEDate), FirstDayOfWeek.Sunday) * -1 + li_FirstDayOfWeek, CDate(lv_TEDate))

			If ld_FirstDayOfWeek > CDate(lv_TEDate) Then
				ld_FirstDayOfWeek = DateAdd(DateInterval.Day, -7, ld_FirstDayOfWeek)
			End If

			' Adds the clicked slot's offset so the second set of date dropdowns shows that slot's
			' day.
			ld_FirstDayOfWeek = DateAdd(DateInterval.Day, DayOffset - 1, ld_FirstDayOfWeek)

			ddMonth2.SelectedValue = Month(ld_FirstDayOfWeek)
			ddDay2.SelectedValue = Day(ld_FirstDayOfWeek)
			ddYear2.SelectedValue = Year(ld_FirstDayOfWeek)

			Dim li_NewRow As Int16 = e.Item.ItemIndex
			Dim lv_Proj As String = gridTE.Items(li_NewRow).Cells(0).Text
			Dim lv_ProjectName As String

			' Cell 0 holds the row key. For the project views the project name is looked up, with
			' quotes doubled inside the SQL literal; the team member view only copies the key.
			If cmbViewBy.SelectedIndex = 0 Or cmbViewBy.SelectedIndex = 2 Then ' Project/Activity - Project/Activity/Teamember - Project/Activity
				If lv_Proj <> "" Then
					lv_ProjectName = gf_ExecuteQueryScalar("SELECT ProjectName FROM Project WHERE ProjectID = '" & lv_Proj.Replace("'", "''") & "';", CType(Session("cnGlobal"), OleDbConnection))
					txtEmpProj2.Text = lv_Proj
					txtProjectName.Text = lv_ProjectName
				End If
			ElseIf cmbViewBy.SelectedIndex = 1 Then ' Team Member
				If lv_Proj <> "" Then
					txtEmpProj2.Text = lv_Proj
				End If
			End If
			Exit Sub
		Else
			ImgCover.Visible = False
		End If

		Dim li_PrevTEIDCol As Int16
		Dim li_PrevRow As Int16
		Dim lc_Green As Color

		' Restores the previously highlighted slot. A missing session value compares equal to 0,
		' so the first click skips this step. Only the colour of the cell left of the TEID cell
		' was saved, and that one colour is applied to all three cells.
		If Session("PreviousTEIDCol") <> 0 Then
			li_PrevTEIDCol = Session("PreviousTEIDCol")
			li_PrevRow = Session("PreviousRow")
			gridTe.Items(li_PrevRow).Cells(li_PrevTEIDCol - 1).BackColor = Session("PreviousCellColor")
			gridTe.Items(li_PrevRow).Cells(li_PrevTEIDCol + 1).BackColor = Session("PreviousCellColor")
			gridTe.Items(li_PrevRow).Cells(li_PrevTEIDCol + 2).BackColor = Session("PreviousCellColor")
		End If

		' Saves this slot so the next click can undo its highlight, then marks the three visible
		' cells around the TEID cell.
		Session("PreviousTEIDCol") = col
		Session("PreviousRow") = li_Row
		Session("PreviousCellColor") = gridTe.Items(li_Row).Cells(col - 1).BackColor
		gridTe.Items(li_Row).Cells(col - 1).BackColor = Color.FromArgb(CType(254, Byte), CType(230, Byte), CType(140, Byte))
		gridTe.Items(li_Row).Cells(col + 1).BackColor = Color.FromArgb(CType(254, Byte), CType(230, Byte), CType(140, Byte))
		gridTe.Items(li_Row).Cells(col + 2).BackColor = Color.FromArgb(CType(254, Byte), CType(230, Byte), CType(140, Byte))

		' Loading an existing entry disables both save controls.
		txtTEID.Text = TEID : FillTimeEntryDetails()
		cmdSave.Enabled = False : lnkSave.Enabled = False

	End Sub

	Private Sub lnkNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkNext.Click
		fp_NextWeek()
	End Sub

	Private Sub lnkPrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkPrevious.Click
		fp_PreviousWeek()
	End Sub

	Private Sub cmdNext_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdNext.Click
		fp_NextWeek()
	End Sub

	Private Sub cmdPrevious_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdPrevious.Click
		fp_PreviousWeek()
	End Sub

	''' <summary>
	''' Moves the selected date one week ahead and rebuilds the view. The selection stays unchanged
	''' when it equals the fixed boundary date checked first.
	''' </summary>
	Private Sub fp_NextWeek()
		If ddMonth.SelectedValue = "12" And ddDay.SelectedValue = "31" And ddYear.SelectedValue = "2010" Then
			Exit Sub
		End If

		Dim lv_TEDate As String
		If System.Globalization.DateTimeFormatInfo.CurrentInfo.ShortDatePattern.StartsWith("d") Then
			lv_TEDate = ddDay.SelectedValue & "/" & ddMonth.SelectedValue & "/" & ddYear.SelectedValue
		Else
			lv_TEDate = ddMonth.SelectedValue & "/" & ddDay.SelectedValue & "/" & ddYear.SelectedValue
		End If

		' DateValue parses the string in the culture order chosen above. The new day, month and
		' year are written back to the dropdowns before the refresh runs.
		Dim ldtTempDate As Date = DateValue(lv_TEDate)
		ldtTempDate = DateAdd(DateInterval.Day, 7, ldtTempDate)
		ddDay.SelectedValue = Day(ldtTempDate)
		ddMonth.SelectedValue = Month(ldtTempDate)
		ddYear.SelectedValue = Year(ldtTempDate)

		' Reuses the sort order stored in session and falls back to ascending when there is none.
		If Not Session("TCWV_TC2GridSortOrder") Is Nothing Then
			fp_Refresh(0, Session("TCWV_TC2GridSortOrder"))
		Else
			fp_Refresh(0, "ASC")
		End If
	End Sub

	''' <summary>
	''' Mirrors fp_NextWeek, moving seven days back and stopping at its own fixed lower boundary
	''' date.
	''' </summary>
	Private Sub fp_PreviousWeek()

		If ddMonth.SelectedValue = "1" And ddDay.SelectedValue = "1" And ddYear.SelectedValue = "1980" Then
			Exit Sub
		End If

		Dim lv_TEDate As String
		If System.Globalization.DateTimeFormatInfo.CurrentInfo.ShortDatePattern.StartsWith("d") Then
			lv_TEDate = ddDay.SelectedValue & "/" & ddMonth.SelectedValue & "/" & ddYear.SelectedValue
		Else
			lv_TEDate = ddMonth.SelectedValue & "/" & ddDay.SelectedValue & "/" & ddYear.SelectedValue
		End If

		Dim ldtTempDate As Date = DateValue(lv_TEDate)
		ldtTempDate = DateAdd(DateInterval.Day, -7, ldtTempDate)
		ddDay.SelectedValue = Day(ldtTempDate)
		ddMonth.SelectedValue = Month(ldtTempDate)
		ddYear.SelectedValue = Year(ldtTempDate)

		If Not Session("TCWV_TC2GridSortOrder") Is Nothing Then
			fp_Refresh(0, Session("TCWV_TC2GridSortOrder"))
		Else
			fp_Refresh(0, "ASC")
		End If
	End Sub
End Class
