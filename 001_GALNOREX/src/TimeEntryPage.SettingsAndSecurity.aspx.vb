' Sets up the time entry page's client-side behaviour, per-user permissions and display settings,
' and handles grid sorting and the cancel actions. fp_GetTimeCardUserSecurity turns packed flag
' strings into Session permission values. fp_GetOtherSettings reads user, system and web.config
' settings into Session and shows or hides tax fields to match. It reads giAllowToApproveTEs, so
' the security routine should run first for auto-approval to reflect the user's rights. The sort
' handler saves its direction under the key that fp_GetOtherSettings later loads into
' TCWV_GridSortOrder, and both cancel handlers reset the buttons the same way before calling
' setSecurity.
Imports Microsoft.VisualBasic
Imports System
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.data
Imports System.data.Oledb
Imports System.Configuration
Imports System.Web.Mail
Imports Jayrock.Json
Imports Jayrock.Json.Conversion


Partial Public Class TimeEntryPage
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Attaches JavaScript handlers to server controls so they render with them: type-ahead lookup
    ''' on the three lookup textboxes, image swaps on hover for the toolbar buttons, time
    ''' recalculation, date validation and stepping, numeric checks, and links for find, help and
    ''' print. Browser autocomplete is turned off on the lookup boxes so its popup does not cover
    ''' the 'lstMatch' list.
    ''' </summary>
    Private Sub fp_ControlAttributes()
        txtActivity.Attributes.Add("onkeyup", "javascript:GetItems(this,'cmbViewBy',event)")
        txtActivity.Attributes.Add("autocomplete", "off")
        txtActivity.Attributes.Add("onblur", "javascript:hideListbox('lstMatch')")
        txtEmpProj.Attributes.Add("onkeyup", "javascript:GetItems(this,'cmbViewBy',event)")
        txtEmpProj.Attributes.Add("autocomplete", "off")
        txtEmpProj.Attributes.Add("onblur", "javascript:hideListbox('lstMatch','txtEmpProj')")
        txtEmpProj2.Attributes.Add("onkeyup", "javascript:GetItems(this,'cmbViewBy',event)")
        txtEmpProj2.Attributes.Add("autocomplete", "off")
        txtEmpProj2.Attributes.Add("onblur", "javascript:hideListbox('lstMatch','txtEmpProj2')")

        ' Each button swaps to its glow image on mouseover and back to the plain image on
        ' mouseout, so the two paths in each pair must name matching images.
        cmdClose.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../ImagesButton2007/closeglow.gif')")
        cmdClose.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../ImagesButton2007/close.gif')")
        cmdNew.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../ImagesButton2007/newglow.gif')")
        cmdNew.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../ImagesButton2007/new.gif')")
        cmdSave.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../ImagesButton2007/saveglow.gif')")
        cmdSave.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../ImagesButton2007/save.gif')")
        cmdUpdate.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../ImagesButton2007/updateglow.gif')")
        cmdUpdate.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../ImagesButton2007/update.gif')")
        cmdDelete.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../ImagesButton2007/deleteglow.gif')")
        cmdDelete.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../ImagesButton2007/delete.gif')")
        cmdPrint.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../ImagesButton2007/printglow.gif')")
        cmdPrint.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../ImagesButton2007/print.gif')")
        cmdSubmit.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../ImagesButton2007/submitglow.gif')")
        cmdSubmit.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../ImagesButton2007/submit.gif')")
        cmdRefresh.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../ImagesButton2007/refreshglow.gif')")
        cmdRefresh.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../ImagesButton2007/refresh.gif')")
        cmdNext.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/nextglow.gif')")
        cmdNext.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/next.gif')")
        cmdPrevious.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/previousglow.gif')")
        cmdPrevious.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/previous.gif')")

        ' Changing either the start or the stop time drop-down recalculates the hours on the
        ' client.
        ddStartTime.Attributes.Add("onchange", "javascript:calculatetime()")
        ddStopTime.Attributes.Add("onchange", "javascript:calculatetime()")
        txtEmpProj.Attributes.Add("onchange", "javascript:cmbEmpProj_onchange()")

        lnkFind.Attributes.Add("href", "javascript:FindScreen()")

        txtaHours.Attributes.Add("onblur", "javascript:ChangeAHrs()")
        txtTEHours.Attributes.Add("onblur", "javascript:ChangeBHrs()")
        txtTECostRate.Attributes.Add("onblur", "javascript:validateNumbers(this)")
        txtTEBillRate.Attributes.Add("onblur", "javascript:validateNumbers(this)")
        txtTETax1.Attributes.Add("onblur", "javascript:validateNumbers(this)")
        txtTETax2.Attributes.Add("onblur", "javascript:validateNumbers(this)")
        txtTETax3.Attributes.Add("onblur", "javascript:validateNumbers(this)")

        ' Each date is split into day, month and year drop-downs, so all three in a set trigger
        ' the same validation, passing that set's control IDs.
        ddDay.Attributes.Add("onchange", "javascript:validateDates2('ddDay','ddMonth','ddYear')")
        ddMonth.Attributes.Add("onchange", "javascript:validateDates2('ddDay','ddMonth','ddYear')")
        ddYear.Attributes.Add("onchange", "javascript:validateDates2('ddDay','ddMonth','ddYear')")
        ddDay2.Attributes.Add("onchange", "javascript:validateDates2('ddDay2','ddMonth2','ddYear2')")
        ddMonth2.Attributes.Add("onchange", "javascript:validateDates2('ddDay2','ddMonth2','ddYear2')")
        ddYear2.Attributes.Add("onchange", "javascript:validateDates2('ddDay2','ddMonth2','ddYear2')")

        lnkToday.Attributes.Add("href", "javascript:ChangeDate2('ddDay','ddMonth','ddYear','today')")
        lnkNextDay.Attributes.Add("href", "javascript:ChangeDate2('ddDay','ddMonth','ddYear','next')")
        lnkPreviousDay.Attributes.Add("href", "javascript:ChangeDate2('ddDay','ddMonth','ddYear','previous')")
        lnkToday2.Attributes.Add("href", "javascript:ChangeDate2('ddDay2','ddMonth2','ddYear2','today')")
        lnkNextDay2.Attributes.Add("href", "javascript:ChangeDate2('ddDay2','ddMonth2','ddYear2','next')")
        lnkPreviousDay2.Attributes.Add("href", "javascript:ChangeDate2('ddDay2','ddMonth2','ddYear2','previous')")

        ' The description is checked on the client against a length of 50 when it loses focus.
        txtTEDescription.Attributes.Add("onblur", "javascript:checklength(this, '50')")
        lnkHelp.Attributes.Add("href", "javascript:DisplayHelp('/time_and_expense/time_entry_week_view.htm','false')")
        lnkPrint.Attributes.Add("href", "javascript:PrintTEReport('WeekView','TC1')")
        ' The print button, the print link and lnkPrintTE all open the same WeekView report,
        ' 'TC1'.
        cmdPrint.Attributes.Add("onclick", "javascript:PrintTEReport('WeekView','TC1')")
        lnkPrintTE.Attributes.Add("href", "javascript:PrintTEReport('WeekView','TC1')")
        lnkLastTen.Attributes.Add("href", "javascript:OpenPage('LastFifty.aspx','LastFifty')")

    End Sub

    ''' <summary>
    ''' Shows the first custom field's label and textbox only when the session flag is the string
    ''' "True". The label text is replaced only when a non-empty caption is stored; otherwise it
    ''' keeps the text it already has.
    ''' </summary>
    Private Sub fp_ControlStyleforMAC()

        If Session("HasCustomField1") = "True" Then

            lblOther1.Visible = True : txtTEOther1.Visible = True
            If Session("LabelCustomField1") <> "" Then
                lblOther1.Text = Session("LabelCustomField1")
            End If


        Else


            lblOther1.Visible = False : txtTEOther1.Visible = False

        End If


    End Sub

    ''' <summary>
    ''' Every permission starts as True, so if security is off or the user is SUPERVISOR, the user
    ''' keeps full rights. The flags returned for group 8 are unpacked into TCSecurity. When
    ''' gb_SecurityOn is True, each flag equal to 0 clears its Session permission. A user without
    ''' giAllowToUseTC gets a message, and the request ends.
    ''' </summary>
    Private Sub fp_GetTimeCardUserSecurity(ByVal UID As String)

        Dim s As String

        Dim nCnt As Int16, ncnt1 As Int16
        Dim TCSecurity(20) As Byte

        Session("giAllowToUseTC") = True
        Session("giTEAllowUpdate") = True
        Session("giTEAllowDelete") = True
        Session("giTEAllowAddNew") = True
        Session("giTERUDNUrTEs") = True
        Session("giAllowToApproveTEs") = True
        Session("giAllowBN_NB") = True
        Session("giTEAllowPrint") = True
        Session("giTEAdjustDateBeyondSystemSettings") = True
        Session("gi_TEAllowBilledEdit") = True
        Session("giTEAllowMemo") = True
        Session("gi_TEShowBill_CostRates") = True
        Session("gi_TEAllowPostedEdit") = True
        Session("gi_TEAllowDescriptionEdit") = True
        Session("gi_TEAllow_RUD_EmpMNGR") = True
        Session("gi_TEAllow_OT") = True
        Session("giTEAccesTopEval") = True

        ' The SUPERVISOR check is case-insensitive because the ID is upper-cased, and it returns
        ' before any stored flags are read.
        If Session("gs_UserID").ToUpper = "SUPERVISOR" Then Exit Sub

        s = gf_GetSecuritySettings(8, UID, Session("cnGlobal"), True)

        ' A value wrapped in pipes loses its first and last characters. For example, "|1|0|1|"
        ' (length 7) becomes Mid(s, 2, 5) = "1|0|1".
        If Left(s, 1) = "|" Then
            s = Mid(s, 2, s.Length - 2)
        End If

        ' Reads every second character, skipping the separators. For "1|0|1", positions 0, 2 and 4
        ' give TCSecurity = 1, 0, 1. Slots the string does not reach stay 0 and count as denied.
        ' More than 21 flags would overrun the 0 to 20 array.
        For ncnt = 0 To Len(Trim(s)) - 1 Step 2
            TCSecurity(ncnt1) = "1"
            TCSecurity(ncnt1) = s.Substring(ncnt, 1)
            ncnt1 = ncnt1 + 1
        Next ncnt


        ' Indexes 5, 8, 11 and 20 are not mapped to any permission here.
        If Session("gb_SecurityOn") = True Then

            If TCSecurity(0) = 0 Then Session("giAllowToUseTC") = False
            If TCSecurity(1) = 0 Then Session("giTEAllowUpdate") = False
            If TCSecurity(2) = 0 Then Session("giTEAllowDelete") = False
            If TCSecurity(3) = 0 Then Session("giTEAllowAddNew") = False
            If TCSecurity(4) = 0 Then Session("giTERUDNUrTEs") = False
            If TCSecurity(6) = 0 Then Session("giAllowToApproveTEs") = False
            If TCSecurity(7) = 0 Then Session("giAllowBN_NB") = False
            If TCSecurity(9) = 0 Then Session("giTEAccesTopEval") = False
            If TCSecurity(10) = 0 Then Session("giTEAllowPrint") = False
            If TCSecurity(12) = 0 Then Session("giTEAdjustDateBeyondSystemSettings") = False
            If TCSecurity(13) = 0 Then Session("gi_TEAllowBilledEdit") = False
            If TCSecurity(14) = 0 Then Session("giTEAllowMemo") = False
            If TCSecurity(15) = 0 Then Session("gi_TEShowBill_CostRates") = False
            If TCSecurity(16) = 0 Then Session("gi_TEAllowPostedEdit") = False
            If TCSecurity(17) = 0 Then Session("gi_TEAllowDescriptionEdit") = False
            If TCSecurity(18) = 0 Then Session("gi_TEAllow_RUD_EmpMNGR") = False
            If TCSecurity(19) = 0 Then Session("gi_TEAllow_OT") = False


        End If

        If Session("giAllowToUseTC") = False Then
            Response.Write("<center><font face=Arial><b>You don't have VelroVio Permissions to access this page.<br>Please contact your System Administrator.<br>Thank You!")
            ' Response.End stops the request after the message, so none of the code below runs for
            ' a user who lacks access.
            Response.End()
        End If

        ' Group 31 is unpacked the same way into five slots. A 0 in either of the first two clears
        ' gi_AllowProjectControl. This routine never sets that permission to True.
        Dim TCSecurity1(4) As Byte

        s = gf_GetSecuritySettings(31, UID, Session("cnGlobal"), True)
        If Left(s, 1) = "|" Then s = Mid(s, 2, s.Length - 2)

        ncnt1 = 0
        For ncnt = 0 To Len(Trim(s)) - 1 Step 2
            TCSecurity1(ncnt1) = "1"
            TCSecurity1(ncnt1) = s.Substring(ncnt, 1)
            ncnt1 = ncnt1 + 1
        Next ncnt
        If TCSecurity1(0) = 0 Then Session("gi_AllowProjectControl") = False
        If TCSecurity1(1) = 0 Then Session("gi_AllowProjectControl") = False

    End Sub


    ''' <summary>
    ''' Loads display and behaviour settings into Session and sets control visibility. Calls that
    ''' pass True and the upper-cased user ID read user-level keys. Calls that pass False and an
    ''' empty string read system-level keys.
    ''' </summary>
    Public Sub fp_GetOtherSettings()

        ' With On Error Resume Next, a step that fails is skipped, and the rest still runs. The
        ' affected Session value or control then keeps whatever it held before.
        On Error Resume Next

        Dim sUserID As String

        sUserID = UCase(Session("gs_UserID"))
        Dim tdelim As String() = Nothing
        Dim s As String = String.Empty

        Session("TCWV_EmployeeListSortField") = gf_GetSettings(Session("cnGlobal"), "TCWV_EMP_SORTFLD", "EmployeeID", True, sUserID)
        ' This saved value is the sort direction that gridTE_SortCommand writes, for example "
        ' DESC" with its leading space.
        s = gf_GetSettings(Session("cnGlobal"), "TCWV_GRD_SORTFLD", "ASC", True, sUserID)

        Session("TCWV_GridSortOrder") = s
        Session("TCWV_ProjectListSortField") = gf_GetSettings(Session("cnGlobal"), "TCWV_PROJ_SORTFLD", "ProjectID", True, sUserID)
        Session("TCWV_ActivityListSortField") = gf_GetSettings(Session("cnGlobal"), "TCWV_ACTIVITY_SORTFLD", "ActivityID", True, sUserID)
        Session("ShowVendors") = CBool(gf_GetSettings(Session("cnGlobal"), "TCWV_SHOW_VENDORS", "True", True, sUserID))
        Session("RBAddNewModeTE") = CBool(gf_GetSettings(Session("cnGlobal"), "RETURN_NEW_MODE_TE", "True", True, sUserID))

        'Checks setting for Tax1 field.
        If System.Configuration.ConfigurationManager.AppSettings("SHOWTIMETAX1") = -1 Then
            ' A tax field is shown only when the web.config switch is -1 and the stored setting is
            ' also True. If the switch is anything else, the field is hidden and the Session flag
            ' is forced to False.
            Session("ShowTax1FieldforTE") = CBool(gf_GetSettings(Session("cnGlobal"), "SHOW_TAX1_FLD_TE", "False", True, sUserID))
            If Session("ShowTax1FieldforTE") = True Then
                txtTETax1.Visible = True
                lblTETax1.Visible = True
            Else
                txtTETax1.Visible = False
                lblTETax1.Visible = False
            End If
        Else
            Session("ShowTax1FieldforTE") = False
            txtTETax1.Visible = False
            lblTETax1.Visible = False
        End If

        'Checks setting for Tax2 field.
        If System.Configuration.ConfigurationManager.AppSettings("SHOWTIMETAX2") = -1 Then
            Session("ShowTax2FieldforTE") = CBool(gf_GetSettings(Session("cnGlobal"), "SHOW_TAX2_FLD_TE", "False", True, sUserID))

            If Session("ShowTax2FieldforTE") = True Then
                txtTETax2.Visible = True
                lblTETax2.Visible = True
            Else
                txtTETax2.Visible = False
                lblTETax2.Visible = False
            End If

        Else
            Session("ShowTax2FieldforTE") = False
            txtTETax2.Visible = False
            lblTETax2.Visible = False
        End If

        'Checks setting for Tax3 field.
        If System.Configuration.ConfigurationManager.AppSettings("SHOWTIMETAX3") = -1 Then
            Session("ShowTax3FieldforTE") = CBool(gf_GetSettings(Session("cnGlobal"), "SHOW_TAX3_FLD_TE", "False", True, sUserID))

            If Session("ShowTax3FieldforTE") = True Then
                txtTETax3.Visible = True
                lblTETax3.Visible = True
            Else
                txtTETax3.Visible = False
                lblTETax3.Visible = False
            End If

        Else
            Session("ShowTax3FieldforTE") = False
            txtTETax3.Visible = False
            lblTETax3.Visible = False
        End If

        ' Auto-approval needs both the web.config switch and the approve permission set by
        ' fp_GetTimeCardUserSecurity. If either is missing, the Approved checkbox is disabled.
        If System.Configuration.ConfigurationManager.AppSettings("AutoApproveTE") = -1 And Session("giAllowToApproveTEs") = True Then
            chkApproved.Enabled = True
            Session("AutoApproveTE") = True
        Else
            chkApproved.Enabled = False
            Session("AutoApproveTE") = False
        End If

        'Dates

        Session("ShowAHrs") = CBool(gf_GetSettings(Session("cnGlobal"), "SHOW_A_HRS", "True", False, ""))
        Session("ShowBHrs") = CBool(gf_GetSettings(Session("cnGlobal"), "SHOW_B_HRS", "False", False, ""))
        Session("DoNotShowTotalsSys") = CBool(gf_GetSettings(Session("cnGlobal"), "SHOW_TOTALS_SYS", "False", False, ""))
        Session("DoNotShowTotalsUser") = CBool(gf_GetSettings(Session("cnGlobal"), "SHOW_TOTALS_USER", "0", True, Session("gs_UserID").ToUpper))
        ' The value already in Session("MaximumRecords") is passed along with the key.
        Session("MaximumRecords") = gf_GetSettings(Session("cnGlobal"), "MAX_RECORDS", Session("MaximumRecords"), False, "")
        If System.Configuration.ConfigurationManager.AppSettings("ProjectControl") = -1 Then


            ' Project control is considered only when the web.config switch is -1.
            ' Session("UseProjectCtrl") is set to True first so that True is the value passed in
            ' the settings call.
            Session("UseProjectCtrl") = True
            Session("UseProjectCtrl") = CBool(gf_GetSettings(Session("cnGlobal"), "USE_PROJECT_CONTROL", Session("UseProjectCtrl"), False, ""))


        Else
            Session("UseProjectCtrl") = False
        End If


        ' The first day of the week and the minimum time increment come straight from web.config,
        ' not from the stored settings.
        Session("FirstDayOfWeek") = System.Configuration.ConfigurationManager.AppSettings("FirstDay")
        Session("MinTimeIncrement") = System.Configuration.ConfigurationManager.AppSettings("TimeIncr")

        Session("SSTimeIncr") = gf_GetSettings(Session("cnGlobal"), "MODULE_FRMTIMECARD_SSTIMEINCR", "15", False, "")

        ' Both date-range settings are passed "365" alongside their keys.
        Session("DATE_ENT_OLDER") = gf_GetSettings(Session("cnGlobal"), "DATE_ENT_OLDER", "365", False, "")
        Session("DATE_ENT_GREATER") = gf_GetSettings(Session("cnGlobal"), "DATE_ENT_GREATER", "365", False, "")
        Session("ShowWeekEnds") = CBool(gf_GetSettings(Session("cnGlobal"), "SHOW_WEEKENDS", "0", True, Session("gs_UserID").ToUpper))

        Session("SHOW_START_STOP") = CBool(gf_GetSettings(Session("cnGlobal"), "SHOW_START_STOP", "0", True, sUserID))

        Session("AllowNegTE") = CBool(gf_GetSettings(Session("cnGlobal"), "ALLOW_NEG_TE", "0", False, ""))

        s = gf_GetSettings(Session("cnGlobal"), "TCWV_DisplaySettings", "0", True, sUserID)
        ' The stored display settings are a comma-separated list. Element 0 selects the view index
        ' and element 7 sets the filters checkbox. For "2,0,0,0", UBound is 3, so the view index
        ' becomes 2. Reading tdelim(7) then fails, and On Error Resume Next skips it, leaving the
        ' checkbox unchanged.
        tdelim = Split(s, ",")
        If UBound(tdelim) > 2 Then
            cmbViewBy.SelectedIndex = tdelim(0)
            chkFilters.Checked = tdelim(7)

        End If

    End Sub

    ''' <summary>
    ''' Clicking the same column again flips the direction, while a different column always starts
    ''' ascending. For example, clicking Date gives ASC, clicking Date again gives DESC, and
    ''' clicking Hours then gives ASC. Only the direction string, with a leading space, is passed to
    ''' fp_Refresh.
    ''' </summary>
    Private Sub gridTE_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles gridTE.SortCommand

        Dim i As String
        If Session("UMLastSortField") = e.SortExpression.ToString Then
            If Session("UMLastSortOrder") = "ASC" Then
                i = " DESC"
                Session("UMLastSortOrder") = "DESC"
            Else
                i = " ASC"
                Session("UMLastSortOrder") = "ASC"
            End If
        Else
            i = " ASC"
            Session("UMLastSortOrder") = "ASC"
        End If

        fp_Refresh(0, i)

        ' The clicked field is stored only after the comparison and refresh, so the next click is
        ' compared with this one.
        Session("UMLastSortField") = e.SortExpression.ToString


        ' The direction is saved per user, so fp_GetOtherSettings restores it as
        ' TCWV_GridSortOrder on a later load.
        gf_WriteSettings(Session("cnGlobal"), "TCWV_GRD_SORTFLD", i, True, Session("gs_UserID").ToUpper)

    End Sub


    ''' <summary>
    ''' Leaves edit mode: Update, Delete and Save are disabled, New is enabled, both cancel controls
    ''' are disabled, and ImgCover is shown. lnkCancelAll_Click applies the same states.
    ''' </summary>
    Private Sub cmdCancelAll_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdCancelAll.Click


        cmdUpdate.Enabled = False
        cmdDelete.Enabled = False
        cmdSave.Enabled = False

        lnkUpdate.Enabled = False
        lnkDelete.Enabled = False
        lnkSave.Enabled = False

        cmdNew.Enabled = True
        lnkNew.Enabled = True
        cmdCancelAll.Enabled = False
        lnkCancelAll.Enabled = False
        ImgCover.Visible = True

        ' setSecurity runs after the button states are set, so any state it changes overrides the
        ' defaults above.
        setSecurity()

        ' Records which control raised the cancel in _RequestingControl.
        _RequestingControl = sender

    End Sub

    ''' <summary>
    ''' Link version of cmdCancelAll_Click, applying the same states in the same order, then calling
    ''' setSecurity and recording the link as _RequestingControl.
    ''' </summary>
    Private Sub lnkCancelAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkCancelAll.Click
        cmdUpdate.Enabled = False
        cmdDelete.Enabled = False
        cmdSave.Enabled = False

        lnkUpdate.Enabled = False
        lnkDelete.Enabled = False
        lnkSave.Enabled = False

        cmdNew.Enabled = True
        lnkNew.Enabled = True
        cmdCancelAll.Enabled = False
        lnkCancelAll.Enabled = False
        ImgCover.Visible = True

        setSecurity()


        _RequestingControl = sender
    End Sub

End Class
