Imports System.Resources
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Data.SqlClient

Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared

Imports System.Drawing


Imports System.Convert

Imports System.Globalization.CultureInfo
Imports System.Web.HttpServerUtility
Imports System.Configuration

Partial Public Class ExpenseLogPage2
    Inherits System.Web.UI.Page


    'called from accounting when time entry is checked for billing
    Private Function ff_GetRatesFromExpenseTable(ByVal pExpenseID As String) As Double
        ' Reads one expense's cost by its ID, returns it as a Double and also writes it into
        ' txtCost, so calling it changes what the edit panel shows.
        Dim lsSQL As String
        Dim result As String
        Dim ldblCost As Double

        ' The ID is trimmed and its single quotes doubled so it stays inside the SQL literal; for
        ' example " A'B " is sent as 'A''B'.
        lsSQL = "SELECT ExpCost FROM Expense WHERE ExpID = " & _
            "'" & pExpenseID.Trim.Replace("'", "''") & "';"
        result = gf_ExecuteQueryScalar(lsSQL, Session("cnGlobal"))
        ' An empty scalar result falls back to "0", so the conversion below yields 0 instead of
        ' failing on empty text.
        If result = "" Then
            result = "0"
        End If
        ' The text passes through Decimal and then Double; for example "12.50" becomes 12.5, and
        ' txtCost then shows "12.5" in the current culture's format.
        ldblCost = Convert.ToDouble(CDec(result))
        txtCost.Text = CType(ldblCost, String)
        Return ldblCost

    End Function

    ''' <summary>
    ''' True reveals the date dropdowns, entry fields, labels and day links and hides the cover
    ''' image. False only makes the cover image visible and leaves every other control's visibility
    ''' as it was.
    ''' </summary>
    Private Sub ShowHideEditPanel(ByVal bln_Show As Boolean)
        If bln_Show = True Then
            ImgCover.Visible = False 'hide the image control
            ddDay2.Visible = True
            ddMonth2.Visible = True
            ddYear2.Visible = True
            txtExpense.Visible = True
            txtEmpProj2.Visible = True
            txtProjectName.Visible = True
            txtELDescription.Visible = True
            lnkExpenseFilters.Visible = True
            lblExpenseID.Visible = True
            lblEmpProj2.Visible = True
            lblProjectName.Visible = True
            lnkNextDay2.Visible = True
            lnkPreviousDay2.Visible = True
            lnkToday2.Visible = True
            lblTEDate.Visible = True
        Else
            ImgCover.Visible = True 'show the image control
        End If
    End Sub

    'Clears the record shown in the edit panel, so no stale record stays loaded
    Private Sub HideRecord()
        ' Only text boxes are emptied here; checkboxes, the date dropdowns and the employee,
        ' project and name boxes keep their values.
        txtELID.Text = ""
        txtExpense.Text = ""
        txtELDescription.Text = ""
        txtUnits.Text = ""
        txtCost.Text = ""
        txtMU.Text = ""
        txtchgAmt.Text = ""
        txtELTax1.Text = ""
        txtELTax2.Text = ""
        txtELTax3.Text = ""
        txtELMemo.Text = ""
    End Sub

    ''' <summary>
    ''' Prepares a blank entry: it loads the grid if it has no rows, clears the fields, sets the
    ''' buttons for a new record, fills the project name when viewing by project, shows or hides the
    ''' tax fields, and forgets any previously loaded entry.
    ''' </summary>
    Private Sub fp_NewEL()
        Dim lib_CalledFromSave As Boolean = False

        'If no rows in EL1 data then Call fp_Refresh.
        If gridEL.VirtualItemCount = 0 Then fp_Refresh(0)

        ShowHideEditPanel(True)
        'make textboxes blank
        txtEmpProj2.Text = String.Empty
        txtProjectName.Text = String.Empty
        txtExpense.Text = String.Empty
        txtELDescription.Text = ""
        ' A new entry starts at one unit, with the cost, markup and charge left empty.
        txtUnits.Text = "1"
        txtCost.Text = ""
        txtMU.Text = ""
        txtchgAmt.Text = ""

        txtELTax1.Text = "0"
        txtELTax2.Text = "0"
        txtELTax3.Text = "0"

        chkSubmit.Checked = False
        chkApproved.Checked = False
        txtELMemo.Text = ""
        txtELID.Text = ""

        'Enabled/Disabled buttons and controls
        cmdSave.Enabled = True
        lnkSave.Enabled = True
        chkBillable.Checked = True
        ' fp_SetSecurity runs before the lines below, so Update, Delete, Print and New end up
        ' disabled even when security would allow them; only the controls it sets and these lines
        ' leave alone keep its result.
        fp_SetSecurity()
        cmdUpdate.Enabled = False
        lnkUpdate.Enabled = False
        cmdDelete.Enabled = False
        lnkDelete.Enabled = False
        cmdPrint.Enabled = False
        lnkPrint.Enabled = False
        cmdCancelAll.Enabled = True
        lnkCancelAll.Enabled = True
        cmdNew.Enabled = False
        lnkNew.Enabled = False

        ' Index 0 (employee) and 2 (vendor) put the project in the second box, which was just
        ' emptied, so there is no name to show. When viewing by project, txtEmpProj holds the
        ' project ID and its name is looked up.
        If cmbViewBy.SelectedIndex = 0 Or cmbViewBy.SelectedIndex = 2 Then
            txtProjectName.Text = ""
        Else
            ' txtProjectName was emptied above, so only txtEmpProj decides whether the lookup
            ' runs.
            If txtEmpProj.Text.Trim <> "" And txtProjectName.Text.Trim = "" Then 'update projectname variable
                Dim lsSQL As String
                Dim result As String
                ' Single quotes in the project ID are doubled so the value stays one SQL literal.
                lsSQL = "SELECT ProjectName FROM Project WHERE ProjectID = " & _
                    "'" & txtEmpProj.Text.Trim.Replace("'", "''") & "';"
                result = gf_ExecuteQueryScalar(lsSQL, Session("cnGlobal"))
                txtProjectName.Text = result
            End If
        End If

        'Tax Field Display
        If Session("ShowTax1FieldforEE") = True Then
            txtELTax1.Text = "0"
            txtELTax1.Visible = True
            lblELTax1.Visible = True
        Else
            txtELTax1.Visible = False
            lblELTax1.Visible = False
        End If
        If Session("ShowTax2FieldforEE") = True Then
            txtELTax2.Text = "0"
            txtELTax2.Visible = True
            lblELTax2.Visible = True
        Else
            txtELTax2.Visible = False
            lblELTax2.Visible = False
        End If
        If Session("ShowTax3FieldforEE") = True Then
            txtELTax3.Text = "0"
            txtELTax3.Visible = True
            lblELTax3.Visible = True
        Else
            txtELTax3.Visible = False
            lblELTax3.Visible = False
        End If

        ' clearing variables set when updating a EL
        Session.Remove("PreviousEmpID")
        Session.Remove("PreviousEID")
        Session.Remove("PreviousELUnits")
        Session.Remove("PreviousELCost")
        Session.Remove("PreviousMarkUP")

    End Sub

    Private Sub lnkNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkNew.Click
        fp_NewEL()
    End Sub

    Private Sub cmdNew_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdNew.Click
        fp_NewEL()
    End Sub

    Private Sub lnkSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkSave.Click
        Dim SaveStatus As Boolean
        ' fp_updateEL(False) returns False when validation or the save fails. True leads either to
        ' a fresh blank entry, when the user's return-to-new-mode setting is on, or to the cover
        ' image with only New enabled.
        SaveStatus = fp_updateEL(False)
        If SaveStatus = False Then
            ' validation error or error updating EL record: the entry stays on the form, with Save
            ' on, so that it can be corrected
            cmdSave.Enabled = True
            lnkSave.Enabled = True
        Else
            If Session("RBAddNewModeEE") = True Then
                fp_NewEL()
            Else
                ImgCover.Visible = True
                cmdCancelAll.Enabled = False
                lnkCancelAll.Enabled = False
                cmdDelete.Enabled = False
                lnkDelete.Enabled = False
                lnkUpdate.Enabled = False
                cmdUpdate.Enabled = False
                cmdSave.Enabled = False
                lnkSave.Enabled = False
                cmdNew.Enabled = True
                lnkNew.Enabled = True
            End If
        End If

    End Sub

    Private Sub cmdSave_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdSave.Click
        Dim SaveStatus As Boolean
        ' Same handling as lnkSave_Click, for the image button.
        SaveStatus = fp_updateEL(False)
        If SaveStatus = False Then
            ' validation error or error updating EL record: the entry stays on the form, with Save
            ' on, so that it can be corrected
            cmdSave.Enabled = True
            lnkSave.Enabled = True
        Else
            If Session("RBAddNewModeEE") = True Then
                fp_NewEL()
            Else
                ImgCover.Visible = True
                cmdCancelAll.Enabled = False
                lnkCancelAll.Enabled = False
                cmdDelete.Enabled = False
                lnkDelete.Enabled = False
                lnkUpdate.Enabled = False
                cmdUpdate.Enabled = False
                cmdSave.Enabled = False
                lnkSave.Enabled = False
                cmdNew.Enabled = True
                lnkNew.Enabled = True
            End If
        End If

    End Sub

    Private Sub lnkEmpProj2Filters_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkEmpProj2Filters.Click
        ' ReturnURL is set before leaving so the filter page can send the user back here.
        Session("ReturnURL") = "TimeExpense/EL1.aspx"
        ' The second box holds the project when viewing by employee or vendor, so this link opens
        ' the project filter; LnkEmpProjFilters does the reverse for the first box.
        If cmbViewBy.SelectedIndex = 0 Or cmbViewBy.SelectedIndex = 2 Then
            ' Display settings are saved first because Response.Redirect ends this request.
            fp_SaveDisplaySettings()
            Response.Redirect("../FilterPageProjectBI.aspx")
        Else
            fp_SaveDisplaySettings()
            Response.Redirect("../FilterPageEmployee.aspx")
        End If
    End Sub

    Private Sub LnkEmpProjFilters_Click(ByVal sender As Object, ByVal e As EventArgs) Handles LnkEmpProjFilters.Click
        Session("ReturnURL") = "TimeExpense/EL1.aspx"
        If cmbViewBy.SelectedIndex = 0 Or cmbViewBy.SelectedIndex = 2 Then
            fp_SaveDisplaySettings()
            Response.Redirect("../FilterPageEmployee.aspx")
        Else
            fp_SaveDisplaySettings()
            Response.Redirect("../FilterPageProjectBI.aspx")
        End If
    End Sub

    Private Sub lnkExpenseFilters_Click(ByVal sender As Object, ByVal e As EventArgs) Handles lnkExpenseFilters.Click
        Session("ReturnURL") = "TimeExpense/EL1.aspx"
        fp_SaveDisplaySettings()
        Response.Redirect("../FilterPageExpense.aspx")
    End Sub

    'Refresh grid based on filters
    Private Sub chkFilters_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkFilters.CheckedChanged
        ' Any error in this handler is skipped. Its only effect is copying the current IDs into
        ' the "last" session keys.
        On Error Resume Next

        Dim bln_filterStatus As Boolean
        bln_filterStatus = chkFilters.Checked

        'GetCurrent Project and Employee IDs
        fp_GetCurrentIDs()

    End Sub

    Private Sub fp_GetCurrentIDs()

        ' Page_Load sets both the current and last keys to empty on the first load; this copies
        ' whatever the current values are at the time.
        Session("EL_LastProjectID") = Session("EL_CurrentProjectID")
        Session("EL_LastEmployeeID") = Session("EL_CurrentEmployeeID")
        Session("EL_LastExpenseID") = Session("EL_CurrentExpenseID")

    End Sub

    Private Sub Calendar1_SelectionChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Calendar1.SelectionChanged
        Dim selectedDate As Date
        selectedDate = Calendar1.SelectedDate

        ' A selected date whose year is not in the relevant year dropdown is ignored; assigning it
        ' would fail. Otherwise rViewBy2 decides whether the second or first set of date dropdowns
        ' receives the month, day and year.
        If (rViewBy2.Checked = True AndAlso ddYear2.Items.FindByValue(CStr(Year(selectedDate))) Is Nothing) OrElse (rViewBy2.Checked = False AndAlso ddYear.Items.FindByValue(CStr(Year(selectedDate))) Is Nothing) Then  ' code added to prevent this error
        Else
            If rViewBy2.Checked = True Then
                ddMonth2.SelectedValue = Month(selectedDate)
                ddDay2.SelectedValue = Microsoft.VisualBasic.DateAndTime.Day(selectedDate)
                ddYear2.SelectedValue = Microsoft.VisualBasic.DateAndTime.Year(selectedDate)
            Else
                ddMonth.SelectedValue = Month(selectedDate)
                ddDay.SelectedValue = Microsoft.VisualBasic.DateAndTime.Day(selectedDate)
                ddYear.SelectedValue = Microsoft.VisualBasic.DateAndTime.Year(selectedDate)

            End If
        End If

    End Sub

    Private Sub lnkDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkDelete.Click
        ' fp_DeleteTE calls ShowHideEditPanel(True); the False call afterwards brings the cover
        ' image back while the fields stay visible beneath it.
        fp_DeleteTE()
        ShowHideEditPanel(False)
    End Sub

    ' **********************************************
    'PURPOSE: Deletes current timesheet row
    ' **********************************************
    Private Sub fp_DeleteTE()

        ' The record is deleted by its GUID in ELID, taken from txtELID.
        Dim iResult As Short
        iResult = gf_DeleteRecord(txtELID.Text, "GUID", "ELID", "ExpenseLog", Session("gs_DataProvider"), Session("cnGlobal"))
        ' A result of 0 is treated as success; only then is the current grid page reread and the
        ' selection cleared. On any other result the grid is left unchanged.
        If iResult = 0 Then
            ' successful delete so refresh grid
            fp_Refresh(gridEL.CurrentPageIndex)
            gridEL.SelectedIndex = -1

        End If
        ShowHideEditPanel(True)

    End Sub

    Private Sub cmdDelete_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdDelete.Click
        fp_DeleteTE()
        ShowHideEditPanel(False)
    End Sub

    ''' <summary>
    ''' With security on, each stored right enables or disables its link and image pair, or its
    ''' checkbox or text box. With security off, only Print, Submit and Approved are enabled, and
    ''' every other control keeps its earlier state.
    ''' </summary>
    Private Sub fp_SetSecurity()

        If Session("gb_SecurityOn") = True Then 'Session is set in the Main webform

            'Controls for updating EL row
            If Session("giELAllowUpdate") = False Then
                lnkUpdate.Enabled = False
                cmdUpdate.Enabled = False
                lnkSubmit.Enabled = False
                cmdSubmit.Enabled = False
            Else
                lnkUpdate.Enabled = True
                cmdUpdate.Enabled = True
                lnkSubmit.Enabled = True
                cmdSubmit.Enabled = True
            End If

            'Controls for deleting EL row
            If Session("giELAllowDelete") = False Then
                lnkDelete.Enabled = False
                cmdDelete.Enabled = False
            Else
                lnkDelete.Enabled = True
                cmdDelete.Enabled = True
            End If

            'Control for approving (posting) EL row
            If Session("giELAllowPost") = False Then
                chkApproved.Enabled = False
            Else
                chkApproved.Enabled = True
            End If

            'Control for Billable column in flexgrid
            If Session("giELAccesBillCol") = False Then
                chkBillable.Enabled = False 'Defined under "Other controls" in form Acct.aspx
            Else
                chkBillable.Enabled = True
            End If

            'Print EL 
            If Session("giELAllowPrint") = False Then
                lnkPrint.Enabled = False
                cmdPrint.Enabled = False
                lnkPrintEL.Enabled = False
            Else
                lnkPrint.Enabled = True
                cmdPrint.Enabled = True
                lnkPrintEL.Enabled = True
            End If

            'Memo
            If Session("giELAllowMemo") = False Then
                txtELMemo.Enabled = False
            Else
                txtELMemo.Enabled = True
            End If

            'Add New 
            If Session("giELAllowAddNew") = False Then
                lnkNew.Enabled = False
                cmdNew.Enabled = False
            Else
                lnkNew.Enabled = True
                cmdNew.Enabled = True
            End If

            'Reimbursable
            If Session("giELAllowRemb") = False Then
                chkReimb.Enabled = False
            Else
                chkReimb.Enabled = True
            End If

            ' Mark Paid
            If Session("giELAllowMarkPaid") = False Then
                chkPaid.Enabled = False
            Else
                chkPaid.Enabled = True
            End If
            'Description
            If Session("gi_ELAllowDescriptionEdit") = False Then
                txtELDescription.ReadOnly = True
            Else
                txtELDescription.ReadOnly = False
            End If

        Else 'Security is turned off

            ' Update, Delete, New, Memo, Reimbursable, Paid, Billable and Description are not
            ' touched in this branch.
            cmdPrint.Enabled = True 'Print EL
            lnkPrint.Enabled = True 'Print EL

            cmdSubmit.Enabled = True
            lnkSubmit.Enabled = True
            chkApproved.Enabled = True

        End If 'Security check block ends

    End Sub

    'Purpose: Submit all EL rows in the grid that have been checked
    Private Sub fp_SubmitAll()
        Me.MaintainScrollPositionOnPostBack = False
        Dim index As Integer
        Dim ReportIDs() As String
        Dim iCount As Integer
        Dim dgItem As DataGridItem
        Dim chk As CheckBox

        ' A grid with no rows on the current page leaves the session keys and page unchanged.
        iCount = gridEL.Items.Count
        If iCount = 0 Then
            Exit Sub
        End If

        Session("SubmitELIDs") = Nothing
        Session("SubmitFilterOn") = Nothing
        index = 0

        ' The array is sized for every row, filled from the front with the checked rows only, then
        ' cut to the count found; for example, 5 rows with 2 checked give ReDim(4) and then ReDim
        ' Preserve(1), leaving 2 IDs.
        ReDim ReportIDs(gridEL.Items.Count - 1)
        For Each dgItem In gridEL.Items
            ' Cell 1 of each row holds the selection checkbox at control index 1, and cell 2 holds
            ' the row's ELID text.
            chk = dgItem.Cells(1).Controls(1)
            If chk.Checked = True Then
                ReportIDs(index) = dgItem.Cells(2).Text
                index = index + 1
            End If
        Next
        ' With nothing checked, index is 0, so the array shrinks to bounds -1 and Length 0, which
        ' triggers the alert below.
        ReDim Preserve ReportIDs(index - 1)

        If ReportIDs.Length < 1 Then
            Page.ClientScript.RegisterClientScriptBlock(GetType(ExpenseLogPage2), "Alert Message", "<script language=Javascript> alert('None of the expense records have been selected.'); </script>")
        Else
            Session.Add("SubmitELIDs", ReportIDs)
            Session.Add("SubmitFilterOn", chkFilters.Checked)
            ' Of the nine page flags, only FROM_EL3 is set True before going to SubmitForm.aspx.
            Session("FROM_TCSV1") = False ' flag used to indicated that script is coming from a particular page
            Session("FROM_EL1") = False ' flag used to indicated that script is coming from a particular page
            Session("FROM_TCWV1") = False
            Session("FROM_TCSV2") = False ' flag used to indicated that script is coming from a particular page
            Session("FROM_EL2") = False ' flag used to indicated that script is coming from a particular page
            Session("FROM_TCWV2") = False
            Session("FROM_TCSV3") = False ' flag used to indicated that script is coming from a particular page
            Session("FROM_EL3") = True   ' flag used to indicated that script is coming from a particular page
            Session("FROM_TCWV3") = False

            ' The chosen IDs and the filter state are stored in session before the redirect, since
            ' this request ends there.
            fp_SaveDisplaySettings()
            Response.Redirect("SubmitForm.aspx")
        End If

    End Sub

    Private Sub lnkSubmit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkSubmit.Click
        fp_SubmitAll()
    End Sub

    Private Sub cmdSubmit_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdSubmit.Click
        fp_SubmitAll()
    End Sub

    Private Sub fp_GetOtherSettings()
        ' Every failing step below is skipped, so a missing or unconvertible setting leaves that
        ' session value or control as it was.
        On Error Resume Next

        Dim sKey As String

        ' The grid sort is stored per user under the upper-cased user ID, with ELDate as the
        ' default. gridEL_SortCommand writes "field ASC" or "field DESC" to the same key, so the
        ' stored direction comes back in this ORDER BY.
        sKey = gf_GetSettings(Session("cnGlobal"), "ELGRID_SORTFLD", "ELDate", True, CStr(UCase(Session("gs_UserID"))))
        Session("EL_OrderByEL") = "ORDER BY " & sKey & " "

        Session("EL_EmployeeListSortField") = gf_GetSettings(Session("cnGlobal"), "EL_EMP_SORTFLD", "EmployeeID", True, CStr(UCase(Session("gs_UserID"))))
        Session("EL_ProjectListSortField") = gf_GetSettings(Session("cnGlobal"), "EL_PROJ_SORTFLD", "ProjectID", True, CStr(UCase(Session("gs_UserID"))))
        Session("EL_ExpenseListSortField") = gf_GetSettings(Session("cnGlobal"), "EXPENSE_SORTFLD", "ExpID", True, CStr(UCase(Session("gs_UserID"))))

        ' Stored settings come back as text and are converted with CBool, so "True" and "False"
        ' become Booleans.
        Session("ShowVendors") = CBool(gf_GetSettings(Session("cnGlobal"), "SHOW_VENDORS", "True", True, CStr(UCase(Session("gs_UserID")))))

        Session("RBAddNewModeEE") = CBool(gf_GetSettings(Session("cnGlobal"), "RETURN_NEW_MODE_EE", "False", True, CStr(UCase(Session("gs_UserID")))))

        ' A tax field is shown only when its application setting equals -1 and the user's stored
        ' setting is True; any other application value hides it and forces the session flag to
        ' False.
        If ConfigurationManager.AppSettings("SHOWEXPTAX1") = -1 Then

            Session("ShowTax1FieldforEE") = CBool(gf_GetSettings(Session("cnGlobal"), "SHOW_TAX1_FLD_EE", "False", True, CStr(UCase(Session("gs_UserID")))))
            If Session("ShowTax1FieldforEE") = True Then
                txtELTax1.Visible = True
                lblELTax1.Visible = True
            Else
                txtELTax1.Visible = False
                lblELTax1.Visible = False
            End If
        Else
            Session("ShowTax1FieldforEE") = False
            txtELTax1.Visible = False
            lblELTax1.Visible = False
        End If

        If ConfigurationManager.AppSettings("SHOWEXPTAX2") = -1 Then

            Session("ShowTax2FieldforEE") = CBool(gf_GetSettings(Session("cnGlobal"), "SHOW_TAX2_FLD_EE", "False", True, CStr(UCase(Session("gs_UserID")))))
            If Session("ShowTax2FieldforEE") = True Then
                txtELTax2.Visible = True
                lblELTax2.Visible = True
            Else
                txtELTax2.Visible = False
                lblELTax2.Visible = False
            End If
        Else
            Session("ShowTax2FieldforEE") = False
            txtELTax2.Visible = False
            lblELTax2.Visible = False
        End If

        If ConfigurationManager.AppSettings("SHOWEXPTAX3") = -1 Then

            Session("ShowTax3FieldforEE") = CBool(gf_GetSettings(Session("cnGlobal"), "SHOW_TAX3_FLD_EE", "False", True, CStr(UCase(Session("gs_UserID")))))
            If Session("ShowTax3FieldforEE") = True Then
                txtELTax3.Visible = True
                lblELTax3.Visible = True
            Else
                txtELTax3.Visible = False
                lblELTax3.Visible = False
            End If
        Else
            Session("ShowTax3FieldforEE") = False
            txtELTax3.Visible = False
            lblELTax3.Visible = False
        End If


        ' Approval is enabled only when both the application setting is -1 and the user holds the
        ' post right; the result is also kept in session.
        If ConfigurationManager.AppSettings("AutoApproveExpE") = -1 And Session("giELAllowPost") = True Then
            chkApproved.Enabled = True
            Session("AutoApproveExpE") = True
        Else
            chkApproved.Enabled = False
            Session("AutoApproveExpE") = False
        End If
        Dim sDisplaySettings As String
        ' The display settings are one comma-separated string; the default "0" splits into a
        ' single element, so nothing below is applied.
        sDisplaySettings = gf_GetSettings(Session("cnGlobal"), "EL_DisplaySettings", "0", True, CStr(UCase(Session("gs_UserID"))))

        Dim sTempArray() As String
        sTempArray = Split(sDisplaySettings, ",")
        ' When the application enables project control, True is only the default, and the stored
        ' setting can still turn it off; otherwise it is always False.
        If ConfigurationManager.AppSettings("ProjectControl") = -1 Then
            Session("UseProjectCtrl") = True
            Session("UseProjectCtrl") = CBool(gf_GetSettings(Session("cnGlobal"), "USE_PROJECT_CONTROL", CStr(Session("UseProjectCtrl")), False, ""))
        Else
            Session("UseProjectCtrl") = False
        End If
        ' Both date-range limits default to "365" when no setting is stored.
        Session("DATE_ENT_OLDER_EXP") = gf_GetSettings(Session("cnGlobal"), "DATE_ENT_OLDER_EXP", "365", False, "")
        Session("DATE_ENT_GREATER_EXP") = gf_GetSettings(Session("cnGlobal"), "DATE_ENT_GREATER_EXP", "365", False, "")
        'Setting of first day of week in EL and TC will be taken from first day setting
        Session("FirstDayOfWeek") = ConfigurationManager.AppSettings("FirstDay")
        'These are used to set Dropdown list selections when activity log is refreshed 

        If UBound(sTempArray) > 2 Then
            ' this potion of string is used to show the last settings used in TE
            cmbViewBy.SelectedIndex = CInt(sTempArray(0)) ' viewby

            ' Element 7 needs at least eight entries; with fewer, the On Error Resume Next above
            ' skips this line and the filter box keeps its state.
            chkFilters.Checked = CBool(sTempArray(7)) ' filters used yes/no
        End If

    End Sub

    ''' <summary>
    ''' Colours each grid row on the current page from its displayed cell text, so it must run again
    ''' after every rebind, as the sort and paging handlers do.
    ''' </summary>
    Private Sub fp_ColorCoding()


        Dim iCount As Integer
        Dim iRowCount As Short
        Dim bilablestatus As String

        iCount = gridEL.Items.Count
        For iRowCount = 0 To iCount - 1

            ' shows un-approved rows in tran date column in red, regardless of other settings
            bilablestatus = gridEL.Items(iRowCount).Cells(11).Text


            ' A "No" in cell 11 turns the row red, and cell 13 is not checked.
            If bilablestatus = "No" Then
                gridEL.Items(iRowCount).ForeColor = Color.Red
            Else
                bilablestatus = gridEL.Items(iRowCount).Cells(13).Text
                ' "&nbsp;" is the text a DataGrid cell holds for an empty value, so an empty cell
                ' 13 counts like "N" or "L" and stays black; any other value turns the row blue.
                If bilablestatus = "N" Or bilablestatus = "L" Or bilablestatus = "&nbsp;" Then
                    gridEL.Items(iRowCount).ForeColor = Color.Black
                Else
                    gridEL.Items(iRowCount).ForeColor = Color.Blue
                End If
            End If

        Next

    End Sub


End Class
