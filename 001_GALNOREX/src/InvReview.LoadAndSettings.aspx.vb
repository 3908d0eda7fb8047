' Drives the invoice review page: the first load sets up the whole screen, and a postback only
' keeps the type-ahead list boxes alive. On first load it checks that the session matches, loads
' permissions and stored settings, and attaches client-side script to the date dropdowns, image
' buttons and list popups. It then sizes the controls, builds the grid, restores the user's last
' state and retrieves the invoices. Filter state is written to one comma-separated string by
' fp_SaveDisplaySettings, with one ff_GetSettingsPattern result per filter. Saved pipe-separated
' item indexes are put back into list boxes by gp_SetFilterSettings through
' fp_GridSelectSavedRows. Permissions, sort choices and the OleDb connection are all shared
' through Session.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports CrystalDecisions.shared
Imports CrystalDecisions.CrystalReports.Engine
Imports Jayrock.Json.Conversion
Imports System.Drawing.Graphics
Imports System.Drawing.Drawing2D
Imports System.Data.OleDb
Imports System.Web.HttpServerUtility
Partial Public Class InvReview
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    'Form feature Invoice Review(InvReview)
    'Features:
    '----------------------------------------------------------------------------------------------------------------------------------
    'Form use to review the invoice

    Private Sub fp_ImplementSecurity()

        '******************* Security Settings **********************
        cmdUpdateInvNo.Enabled = Session("AllowUpdate_IR")
        ' Each image button is paired with its text link, so both ways of starting an action
        ' follow the same session flag.
        lnkUpdateInvNo.Enabled = Session("AllowUpdate_IR")
        cmdReverse.Enabled = Session("AllowtoReverseInvs_IR")
        lnkReverse.Enabled = Session("AllowtoReverseInvs_IR")
        cmdPrint.Enabled = Session("AllowtoPrintPrevInvs_IR")
        lnkPrint.Enabled = Session("AllowtoPrintPrevInvs_IR")
        cmdMemo.Enabled = Session("AllowEditMemo_IR")
        lnkMemo.Enabled = Session("AllowEditMemo_IR")

        'changes for security purpose
        If Session("AllowChangeInvNum_IR") = False Then
            ' Runs only when changing invoice numbers is denied, so this flag can switch the
            ' update controls off even after AllowUpdate_IR enabled them, but it never switches
            ' them on.
            cmdUpdateInvNo.Enabled = Session("AllowChangeInvNum_IR")
            lnkUpdateInvNo.Enabled = Session("AllowChangeInvNum_IR")
        End If
        '************************************************************

    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Runs on every request, postbacks included, so the taxes panel always starts hidden
        ' whatever the client last showed.
        pnlShowTaxes.Style("visibility") = "hidden"
        ' A session whose stored ID differs from the current session ID gets a plain expiry
        ' message instead of the page.
        If Session("ID") <> Session.SessionID Then 'Redirect the user to the login screen if their session information doesn't match this one
            Me.MaintainScrollPositionOnPostBack = False
            Response.Write("<center><font face=Arial><b>Session has been expired<br>Please login again.")
            ' Response.End stops the request here, so nothing below runs for an expired session.
            Response.End()
        End If

        ' Everything in this branch is one-time setup, and the controls keep their state across
        ' postbacks after it.
        If Not Page.IsPostBack Then
            fp_GetIRSecurity(Session("gs_UserID").ToString())
            lblCompany.Text = Session("gs_CoName")
            Session("ReturnURL") = "Billing\InvReview.aspx"
            Session("IsDraft") = False
            ' Each day/month/year trio (From, To and LF) gets its own today/next/previous links,
            ' and each link names its own three dropdowns for the ChangeDate2 script.
            lnkFromToday.Attributes.Add("href", "javascript:ChangeDate2('ddFromDay','ddFromMonth','ddFromYear','today')")
            lnkFromNextDay.Attributes.Add("href", "javascript:ChangeDate2('ddFromDay','ddFromMonth','ddFromYear','next')")
            lnkFromPrevDay.Attributes.Add("href", "javascript:ChangeDate2('ddFromDay','ddFromMonth','ddFromYear','previous')")
            lnkToToday.Attributes.Add("href", "javascript:ChangeDate2('ddToDay','ddToMonth','ddToYear','today')")
            lnkToNextDay.Attributes.Add("href", "javascript:ChangeDate2('ddToDay','ddToMonth','ddToYear','next')")
            lnkToPrevDay.Attributes.Add("href", "javascript:ChangeDate2('ddToDay','ddToMonth','ddToYear','previous')")
            lnkLFToday.Attributes.Add("href", "javascript:ChangeDate2('ddLFDay','ddLFMonth','ddLFYear','today')")
            lnkLFNextDay.Attributes.Add("href", "javascript:ChangeDate2('ddLFDay','ddLFMonth','ddLFYear','next')")
            lnkLFPrevDay.Attributes.Add("href", "javascript:ChangeDate2('ddLFDay','ddLFMonth','ddLFYear','previous')")

            lnkHelp.Attributes.Add("href", "javascript:DisplayHelp('/billing_and_reports/invoice_review.htm',false)")

            'Add javascript functions to validate the date selections
            ddFromDay.Attributes.Add("onchange", "javascript:validateDates2('ddFromDay','ddFromMonth','ddFromYear')")
            ' Every dropdown in a trio passes the same three control names, so a change to any
            ' part of a date checks the whole date.
            ddFromMonth.Attributes.Add("onchange", "javascript:validateDates2('ddFromDay','ddFromMonth','ddFromYear')")
            ddFromYear.Attributes.Add("onchange", "javascript:validateDates2('ddFromDay','ddFromMonth','ddFromYear')")
            ddToDay.Attributes.Add("onchange", "javascript:validateDates2('ddToDay','ddToMonth','ddToYear')")
            ddToMonth.Attributes.Add("onchange", "javascript:validateDates2('ddToDay','ddToMonth','ddToYear')")
            ddToYear.Attributes.Add("onchange", "javascript:validateDates2('ddToDay','ddToMonth','ddToYear')")
            ddLFDay.Attributes.Add("onchange", "javascript:validateDates2('ddLFDay','ddLFMonth','ddLFYear')")
            ddLFMonth.Attributes.Add("onchange", "javascript:validateDates2('ddLFDay','ddLFMonth','ddLFYear')")
            ddLFYear.Attributes.Add("onchange", "javascript:validateDates2('ddLFDay','ddLFMonth','ddLFYear')")

            'Add javascript functions to Imagebuttons
            cmdClose.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../ImagesButton2007/closeglow.gif')")
            cmdClose.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../ImagesButton2007/close.gif')")
            cmdPrint.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../ImagesButton2007/printglow.gif')")
            cmdPrint.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../ImagesButton2007/print.gif')")

            cmdRefresh.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../ImagesButton2007/refreshglow.gif')")
            cmdRefresh.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../ImagesButton2007/refresh.gif')")
            cmdReverse.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../ImagesButton2007/ReverseGlow.gif')")
            cmdReverse.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../ImagesButton2007/Reverse.gif')")
            cmdMarkPrinted.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../ImagesButton2007/PostGlow.gif')")
            cmdMarkPrinted.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../ImagesButton2007/Post.gif')")
            cmdUpdateInvNo.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../ImagesButton2007/UpdateInvoiceGlow.gif')")
            cmdUpdateInvNo.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../ImagesButton2007/UpdateInvoice.gif')")
            cmdMemo.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../ImagesButton2007/MemoGlow.gif')")
            cmdMemo.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../ImagesButton2007/Memo.gif')")

            ' The value of chkFilters is fixed into these popup URLs only on first load, so
            ' ticking the box later does not change the links until the page is loaded fresh.
            lstemp.Attributes.Add("href", "javascript:var Nwnd= window.open('" & "../TimeExpense/frmList.aspx?txtBx=1&ReqObj=0&CRul=True&reqtextbxName=txtPM&flts=" & chkFilters.Checked & "','List_Form','status=0,top=20,left=70,toolbar=0,width=720,height=580,scrollbars=1,resizable=0')")
            lstproj.Attributes.Add("href", "javascript:var Nwnd= window.open('" & "../TimeExpense/frmList.aspx?txtBx=1&ReqObj=1&CRul=True&reqtextbxName=txtProj&flts=" & chkFilters.Checked & "','List_Form','status=0,top=20,left=70,toolbar=0,width=720,height=580,scrollbars=1,resizable=0')")
            lstclient.Attributes.Add("href", "javascript:var Nwnd= window.open('" & "../TimeExpense/frmList.aspx?txtBx=5&ReqObj=&CRul=True&reqtextbxName=txtClient&flts=" & chkFilters.Checked & "','List_Form','status=0,top=20,left=70,toolbar=0,width=720,height=580,scrollbars=1,resizable=0')")

            ' Sorting starts with no field and descending order, and these session values are
            ' reset only on first load.
            Session("IR_LastSortField") = ""
            Session("IR_LastSortOrder") = "DESC"

            'sets various control sizes
            fp_SetControlSizes()

            ' The grid table and the other settings are set up before the last user info is
            ' restored, and the security, retrieval and label calls come after it.
            fp_CreateGridTable()
            fp_GetOtherSettings()

            fp_GetLastUserInfo()

            fp_ToggleDraftInv()
            ' The page size is read from ddRows only after the settings calls above have run, so
            ' the grid uses whatever row count the dropdown holds at that point.
            gridIR.PageSize = CInt(ddRows.SelectedValue)
            fp_ImplementSecurity()
            fp_RetrieveInvoices()
            fp_ImplementCustomLabels()

            ' Runs after the invoices are retrieved, so the invoice number column is filled from
            ' rows that are already in the grid.
            fp_FillInvNoGridColumn()
            'Add javascript functions to text boxes
            txtProj.Attributes.Add("onkeyup", "javascript:GetItems(this,'lstMatch')")

            txtPM.Attributes.Add("onkeyup", "javascript:GetItems(this,'lbPM')")

            txtClient.Attributes.Add("onkeyup", "javascript:GetItems(this,'lbClient')")


            txtInvNo.Attributes.Add("onkeyup", "javascript:GetItems(this,'lbInvNo')")
            ' The late-fee date is set to today after the settings were restored, which overwrites
            ' any earlier value in these three dropdowns.
            ddLFMonth.SelectedValue = Today.Month
            ddLFDay.SelectedValue = Today.Day
            ddLFYear.SelectedValue = Today.Year

            ' The suggestion lists start hidden, and the onkeyup handlers above pass their names
            ' to GetItems.
            lbPM.Style("visibility") = "hidden"
            lbCG.Style("visibility") = "hidden"
            lbPG.Style("visibility") = "hidden"
            lbInvNo.Style("visibility") = "hidden"
            lstMatch.Style("visibility") = "hidden"
            lbClient.Style("visibility") = "hidden"
            pnlShowTaxes.Style("visibility") = "hidden"

            lnkShowHideCols.Attributes.Add("href", "javascript:ShowPan('True')")
            lnkcan.Attributes.Add("href", "javascript:ShowPan('False')")

            'Remove the columns that are selectively removable through the panel pgCols. 
            gridIR.Columns(11).Visible = False
            ' Optional columns 11 to 16 start hidden. Their visibility then carries over postbacks
            ' with the grid's state until the column panel changes it.
            gridIR.Columns(12).Visible = False
            gridIR.Columns(13).Visible = False
            gridIR.Columns(14).Visible = False
            gridIR.Columns(15).Visible = False
            gridIR.Columns(16).Visible = False

        Else
            'Check to see if the PM lstbox is still alive
            fp_keepListsAlive("lstMatch")
            ' Each type-ahead list is passed by its control name.
            fp_keepListsAlive("lbPM")
            fp_keepListsAlive("lbClient")
            fp_keepListsAlive("lbInvNo")
        End If

        ' Runs after both branches, so each visible optional column ticks its checkbox in the
        ' column panel. Hidden columns leave their checkbox as it is rather than clearing it.
        If gridIR.Columns(11).Visible Then chkamount.Checked = True
        If gridIR.Columns(12).Visible Then chkmst.Checked = True
        If gridIR.Columns(13).Visible Then chkmet.Checked = True
        If gridIR.Columns(14).Visible Then chktax.Checked = True
        If gridIR.Columns(15).Visible Then chkduedate.Checked = True
        If gridIR.Columns(16).Visible Then chkoverdue.Checked = True

    End Sub
    ''' <summary>
    ''' Finds a TextBox in a grid row by building its UniqueID, gridIR$ctlNN$name, where NN is rowID
    ''' + 3. It returns an empty string when no such control exists.
    ''' </summary>
    Private Function ff_GetTemplateCellValue(ByVal rowID As Integer, ByVal controlName As String) As String
        Dim objTextBox As TextBox
        ' IDs below ctl10 are padded to two digits: rowID 2 gives gridIR$ctl05$name, and rowID 7
        ' gives gridIR$ctl10$name.
        If rowID < 7 Then
            objTextBox = CType(FindControl("gridIR$ctl0" & CStr(rowID + 3) & "$" & controlName), TextBox)
        Else
            objTextBox = CType(FindControl("gridIR$ctl" & CStr(rowID + 3) & "$" & controlName), TextBox)
        End If
        If Not objTextBox Is Nothing Then
            Return objTextBox.Text.Trim
        Else : Return String.Empty
        End If
    End Function

    ''' <summary>
    ''' Restores one filter: it sets the checkbox, selects the saved rows, counts the selected items
    ''' and writes a summary into the text box. intJ ends up holding the index of the last selected
    ''' item.
    ''' </summary>
    Sub gp_SetFilterSettings(ByRef chk As CheckBox, ByRef lstBox As ListBox, ByRef txtBox As TextBox, ByVal chkVal As Boolean, ByVal lBoxSel As String, Optional ByVal SingleCol As Boolean = False)
        Dim intI As Integer = 0
        Dim intC As Short  'Counter variable
        Dim intJ As Integer  'Saves the selected index during iterations
        chk.Checked = chkVal
        fp_GridSelectSavedRows(lstBox, lBoxSel)
        For intC = 0 To lstBox.Items.Count - 1
            If lstBox.Items(intC).Selected Then
                intI = intI + 1
                intJ = intC
            End If
        Next

        ' With three items selected the text box shows "3 Items Selected", and with none it is
        ' cleared.
        If intI > 1 Then
            txtBox.Text = intI & " Items Selected"
        ElseIf intI = 1 And Not SingleCol Then
            ' In multi-column lists only the text before the first ";. " marker is shown, and
            ' SingleCol shows the whole item text.
            txtBox.Text = lstBox.Items(intJ).Text.Substring(0, lstBox.Items(intJ).Text.IndexOf(";. "))
        ElseIf intI = 1 And SingleCol Then
            txtBox.Text = lstBox.Items(intJ).Text
        Else
            txtBox.Text = ""
    End If
    End Sub

    ''' <summary>
    ''' Takes a pipe-separated list of item indexes. For example, "0|4|7" selects items 0, 4 and 7.
    ''' It only adds selections and never clears ones already made.
    ''' </summary>
    Friend Sub fp_GridSelectSavedRows(ByRef lstBox As ListBox, ByVal MyList As String)
        'Sets item to selected or unselected based on MyList
        If MyList = "" Then Exit Sub

        ' A bad entry, such as text or an index past the end of the list, is skipped and the loop
        ' goes on with the next one.
        On Error Resume Next
        Dim arMyList() As String

        Dim intC As Short
        arMyList = Split(MyList, "|")
        For intC = 0 To arMyList.Length - 1
            lstBox.Items(CInt(arMyList(intC))).Selected = True
        Next
    End Sub
    ''' <summary>
    ''' Builds one comma-separated record of all filter, date and option settings and stores it
    ''' under IR_DisplaySettings for the upper-case login ID. Any code that reads it must parse the
    ''' fields in this same order.
    ''' </summary>
    Private Sub fp_SaveDisplaySettings()
        Dim loginID As String = Session("gs_UserID").ToUpper
        Dim sSettings As String

        Try

            ' Each of the six filters adds exactly two fields: its active flag and its selected
            ' indexes, or "0,N" when nothing is selected.
            sSettings = ff_GetSettingsPattern(chkInv, lbInvNo)
            sSettings = sSettings & "," & ff_GetSettingsPattern(chkProj, lstMatch)
            sSettings = sSettings & "," & ff_GetSettingsPattern(chkClient, lbClient)
            sSettings = sSettings & "," & ff_GetSettingsPattern(chkCG, lbCG)
            sSettings = sSettings & "," & ff_GetSettingsPattern(chkPG, lbPG)
            sSettings = sSettings & "," & ff_GetSettingsPattern(chkPM, lbPM)

            ' Dropdowns are saved by selected index, not by value, so the saved record only
            ' matches as long as the dropdown items keep their order.
            sSettings = sSettings & "," & ddFromDay.SelectedIndex
            sSettings = sSettings & "," & ddFromMonth.SelectedIndex
            sSettings = sSettings & "," & ddFromYear.SelectedIndex
            sSettings = sSettings & "," & ddToDay.SelectedIndex
            sSettings = sSettings & "," & ddToMonth.SelectedIndex
            sSettings = sSettings & "," & ddToYear.SelectedIndex
            ' CInt turns True into -1 and False into 0.
            sSettings = sSettings & "," & CInt(chkISC.Checked)
            sSettings = sSettings & "," & CInt(chkISO.Checked)
            sSettings = sSettings & "," & CInt(chkUnprinted.Checked)
            sSettings = sSettings & "," & CInt(chkPrinted.Checked)
            sSettings = sSettings & "," & CInt(chkDraftInv.Checked)
            sSettings = sSettings & "," & ddRows.SelectedIndex
            sSettings = sSettings & "," & CInt(chkFilters.Checked)
            sSettings = sSettings & "," & ddLFDay.SelectedIndex
            sSettings = sSettings & "," & ddLFMonth.SelectedIndex
            sSettings = sSettings & "," & ddLFYear.SelectedIndex
            sSettings = sSettings & "," & CInt(chkLateFee.Checked)

            ' Any failure while saving is swallowed by the Catch below, so the page goes on
            ' without the settings being stored.
            GlobalProcedures.gf_WriteSettings(CType(Session("cnGlobal"), OleDbConnection), "IR_DisplaySettings", sSettings, True, loginID)
        Catch
            'Don't stop the app because this didn't work.
        End Try
    End Sub
    ''' <summary>
    ''' Gives one filter's pattern. For example, with chkInv ticked and items 2 and 5 selected, the
    ''' string grows from "-1" to "-1," to "-1,2|" to "-1,2|5|" and is returned as "-1,2|5".
    ''' </summary>
    Private Function ff_GetSettingsPattern(ByRef chk As CheckBox, ByRef lstBox As ListBox) As String
        Dim sSetting As String
        Dim boolSelected As Boolean = False
        Dim intI As Short

        'Starts with a 0 or -1 denoting whether or not filter is active
        sSetting = CInt(chk.Checked)

        'Next we place the sequence of selected items
        For intI = 0 To lstBox.Items.Count - 1
            If lstBox.Items(intI).Selected Then
                If Not boolSelected Then
                    ' The comma is added only before the first selected item, so the indexes form
                    ' one field separated by pipes.
                    sSetting = sSetting & ","
                End If
                sSetting = sSetting & intI.ToString & "|"
                boolSelected = True
            End If
        Next
        If boolSelected Then
            ' Drops the trailing pipe left after the last index.
            Return sSetting.Substring(0, sSetting.Length - 1)
        Else
            ' When nothing is selected the result is "0,N" even if the checkbox is ticked, so a
            ' filter with no selection is saved as inactive.
            Return "0,N"
        End If

    End Function

    Private Sub fp_GetOtherSettings()
        Dim loginID As String = UCase(Session("gs_UserID"))
        ' Each list sort field is read per login ID and defaults to the ID column, EmployeeID,
        ' ProjectID or ClientID, when no setting is stored.
        Session("IR_EmployeeListSortField") = gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "IR_EMP_SORTFLD", "EmployeeID", True, loginID)
        Session("IR_ProjectListSortField") = gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "IR_PROJ_SORTFLD", "ProjectID", True, loginID)
        Session("IR_ClientListSortField") = gf_GetSettings(CType(Session("cnGlobal"), OleDbConnection), "IR_CLIENT_SORTFLD", "ClientID", True, loginID)
    End Sub
End Class
