' Server-side code for an expense log page: it wires the page's controls to client-side script,
' turns a stored permission string into per-session flags, puts the toolbar back to idle when
' editing is cancelled, and, just before render, locks the employee field for restricted users and
' rebuilds the popup-list links. The permission flags live in Session and are read again in
' Page_PreRender, so they only take effect there once fp_GetExpenseLogUserSecurity has filled
' them. Throughout, the cmbViewBy index decides which of the two text boxes holds the employee and
' which the project. Every list link passes both values to frmList.aspx after encoding them with
' fp_ScriptQueryValue.
Imports System.Web
Imports System.Web.UI.WebControls
Imports System.Data.OleDb
Partial Public Class ExpenseLogPage2
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Attaches browser-side handlers only; none of these attributes changes server state, so each
    ''' script function named here must exist in the page's client script.
    ''' </summary>
    Private Sub fp_ControlAttributes()
#Region "Attributes "

        ' The three lookup boxes share one suggestion list; autocomplete is turned off so the
        ' browser's own history does not cover it, and onblur hides the list, passing the owning
        ' box where one is given.
        txtExpense.Attributes.Add("onkeyup", "javascript:GetItems(this,'cmbViewBy',event)")
        txtExpense.Attributes.Add("autocomplete", "off")
        txtExpense.Attributes.Add("onblur", "javascript:hideListbox('lstMatch')")

        txtEmpProj.Attributes.Add("onkeyup", "javascript:GetItems(this,'cmbViewBy',event)")
        txtEmpProj.Attributes.Add("autocomplete", "off")
        txtEmpProj.Attributes.Add("onblur", "javascript:hideListbox('lstMatch','txtEmpProj')")

        txtEmpProj2.Attributes.Add("onkeyup", "javascript:GetItems(this,'cmbViewBy',event)")
        txtEmpProj2.Attributes.Add("autocomplete", "off")
        txtEmpProj2.Attributes.Add("onblur", "javascript:hideListbox('lstMatch','txtEmpProj2')")

        ' These links open other pages in named windows through the client script, so repeated
        ' clicks reuse the same window name.
        lnkTE.Attributes.Add("onclick", "javascript:OpenPage('TC1_AJAX.aspx','TC1_AJAX')")

        ' Each button swaps between a normal and a glow image on hover; the paths are relative to
        ' the page's folder.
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

        chkPaid.Attributes.Add("onclick", "javascript:isPaid()")
        chkReimb.Attributes.Add("onclick", "javascript:isReimb()")

        cmdSubmit.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../ImagesButton2007/submitglow.gif')")
        cmdSubmit.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../ImagesButton2007/submit.gif')")
        cmdRefresh.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../ImagesButton2007/refreshglow.gif')")
        cmdRefresh.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../ImagesButton2007/refresh.gif')")

        lnkFind.Attributes.Add("href", "javascript:FindScreen()")

        ' Units and cost first pass through the overflow check and then recalculate the amount, so
        ' the total is refreshed whenever either field loses focus.
        txtUnits.Attributes.Add("onblur", "javascript:CheckOverFlow(this);javascript:calcAmount();")
        txtCost.Attributes.Add("onblur", "javascript:CheckOverFlow(this);javascript:calcAmount();")

        ' The markup box passes its own name to calcAmount, unlike the tax boxes, and traps the
        ' Tab key on keydown.
        txtMU.Attributes.Add("onblur", "javascript:calcAmount('txtMU');")
        txtMU.Attributes.Add("onkeydown", "javascript:catchTab(event)")
        txtELTax1.Attributes.Add("onblur", "javascript:calcAmount()")
        txtELTax2.Attributes.Add("onblur", "javascript:calcAmount()")
        txtELTax3.Attributes.Add("onblur", "javascript:calcAmount()")

        '*** FromDate Related Attribute
        ddDay.Attributes.Add("onchange", "javascript:validateDates2('ddDay','ddMonth','ddYear')")
        ' Both date triples run the same validator, each naming its own day, month and year
        ' drop-downs, so either date can be changed independently.
        ddMonth.Attributes.Add("onchange", "javascript:validateDates2('ddDay','ddMonth','ddYear')")
        ddYear.Attributes.Add("onchange", "javascript:validateDates2('ddDay','ddMonth','ddYear')")

        '*** ToDate Related Attribute
        ddDay2.Attributes.Add("onchange", "javascript:validateDates2('ddDay2','ddMonth2','ddYear2')")
        ddMonth2.Attributes.Add("onchange", "javascript:validateDates2('ddDay2','ddMonth2','ddYear2')")
        ddYear2.Attributes.Add("onchange", "javascript:validateDates2('ddDay2','ddMonth2','ddYear2')")

        ' Today, next-day and previous-day links shift the date held in the named drop-downs on
        ' the client without a postback.
        lnkToday.Attributes.Add("href", "javascript:ChangeDate2('ddDay','ddMonth','ddYear','today')")
        lnkNextDay.Attributes.Add("href", "javascript:ChangeDate2('ddDay','ddMonth','ddYear','next')")
        lnkPreviousDay.Attributes.Add("href", "javascript:ChangeDate2('ddDay','ddMonth','ddYear','previous')")

        lnkToday2.Attributes.Add("href", "javascript:ChangeDate2('ddDay2','ddMonth2','ddYear2','today')")
        lnkNextDay2.Attributes.Add("href", "javascript:ChangeDate2('ddDay2','ddMonth2','ddYear2','next')")
        lnkPreviousDay2.Attributes.Add("href", "javascript:ChangeDate2('ddDay2','ddMonth2','ddYear2','previous')")

        lnkHelp.Attributes.Add("href", "javascript:DisplayHelp('/time_and_expense/expense_log.htm','false')")
        ' The handlers return the script's result, so a false result from PrintELReport cancels
        ' the click and any postback it would start.
        lnkPrint.Attributes.Add("onclick", "javascript:return PrintELReport()")
        cmdPrint.Attributes.Add("onclick", "javascript:return PrintELReport()")
        lnkPrintEL.Attributes.Add("onclick", "javascript:return  PrintELReport()")

        lnkLastTen.Attributes.Add("onclick", "javascript:OpenPage('LastFifty.aspx','Last_Fifty')")

        ' The limit of 50 is checked on the client when the description loses focus.
        txtELDescription.Attributes.Add("onblur", "javascript:checklength(this, '50')")
#End Region
    End Sub

    Private Sub fp_ControlStyleforMAC()

    End Sub

    ''' <summary>
    ''' Makes a value fit inside a single-quoted string in a javascript: URL. EscapeDataString
    ''' percent-encodes it, each % is then doubled to %25 because the browser decodes a javascript:
    ''' URL once before running it, and JavaScriptStringEncode escapes quotes and backslashes.
    ''' Example: A&amp;B becomes A%26B, then A%2526B; once the browser has decoded the URL, the
    ''' script sees A%26B. Null returns an empty string.
    ''' </summary>
    Private Shared Function fp_ScriptQueryValue(ByVal value As String) As String
        If value Is Nothing Then Return String.Empty
        '*** Query-string encode, keep the percent signs through the javascript: URL, then quote for a script string
        Return HttpUtility.JavaScriptStringEncode(Uri.EscapeDataString(value).Replace("%", "%25"))
    End Function

    ''' <summary>
    ''' Fills the Session permission flags for the expense log. It starts from permissive defaults
    ''' and clears or sets them from the user's stored security string, then ends the response if
    ''' the page may not be used.
    ''' </summary>
    Private Function fp_GetExpenseLogUserSecurity(ByVal UID As String) As Boolean
        Dim s As String
        Dim iStoredPer As Short
        Dim iCount As Short
        Dim b(20) As Byte     '**** Byte Array
        Dim iPermCnt As Short

        ' These defaults stand for the supervisor account and whenever security is off.
        ' Adjust-date and post-when-manager start False, and each of them has its own explicit
        ' True branch below.
        Session("giAllowToUseEL") = True
        Session("giELAllowUpdate") = True
        Session("giELAllowDelete") = True
        Session("giELReadAllEmpData") = True
        Session("giELAccesTopEval") = True
        Session("giELAllowPrint") = True
        Session("giELAccesBillCol") = True
        Session("giELAllowRemb") = True
        Session("giELAllowMarkPaid") = True
        Session("giELAllowPost") = True
        Session("giELAllowMemo") = True
        Session("gi_ELAllowBilledEdit") = True
        Session("gi_ELAllowPostedEdit") = True
        Session("giELAllowAddNew") = True
        Session("giELAllowAdjustDate") = False
        Session("giELPostWhenEmpIsMgr") = False
        Session("gi_ELAllowDescriptionEdit") = True
        Session("gi_ELAllow_RUD_EmpMNGR") = True

        ' The supervisor keeps every default and skips the stored settings.
        If Session("gs_UserID").ToUpper = "SUPERVISOR" Then
            Exit Function
        End If

        ' Only the characters at even positions (0, 2, 4 and so on) are used. Each one is
        ' converted to a byte, so for example 1x0x1 gives b(0)=1, b(1)=0 and b(2)=1. Slots the
        ' string does not reach stay 0. A character that is not a digit fails the conversion.
        s = gf_GetSecuritySettings(10, UID, CType(Session("cnGlobal"), OleDbConnection), True)
        iCount = 0
        '**** Convert Permissions String to Byte Array
        For iStoredPer = 0 To Len(Trim(s)) - 1 Step 2
            ' The second assignment replaces the first; assigning the one-character string relies
            ' on implicit string-to-Byte conversion.
            b(iPermCnt) = CByte("1")
            b(iPermCnt) = s.Substring(iStoredPer, 1)
            iPermCnt = iPermCnt + 1
        Next iStoredPer
        '**** Check Permissions Array, All Bytes correspond
        '**** to the Permissions above
        If Session("gb_SecurityOn") = True Then
            ' A 0 in a slot clears the matching flag, and any other value leaves the default.
            ' Because unfilled slots are 0, a short settings string denies the later permissions.
            If b(0) = 0 Then Session("giAllowToUseEL") = False
            If b(1) = 0 Then Session("giELAllowUpdate") = False
            If b(2) = 0 Then Session("giELAllowDelete") = False
            If b(3) = 0 Then Session("giELAllowAddNew") = False
            If b(4) = 0 Then Session("giELReadAllEmpData") = False
            ' This slot and the adjust-date slot set their flag either way, since their defaults
            ' are False.
            If b(5) = 0 Then Session("giELPostWhenEmpIsMgr") = False Else Session("giELPostWhenEmpIsMgr") = True
            If b(6) = 0 Then Session("giELAllowPost") = False
            If b(7) = 0 Then Session("giELAccesBillCol") = False
            If b(9) = 0 Then Session("giELAllowRemb") = False
            If b(10) = 0 Then Session("giELAllowMarkPaid") = False
            If b(12) = 0 Then Session("giELAccesTopEval") = False
            If b(13) = 0 Then Session("giELAllowAdjustDate") = False Else Session("giELAllowAdjustDate") = True
            If b(14) = 0 Then Session("gi_ELAllowBilledEdit") = False
            If b(15) = 0 Then Session("gi_ELAllowPostedEdit") = False
            If b(16) = 0 Then Session("giELAllowMemo") = False
            If b(17) = 0 Then Session("giELAllowPrint") = False
            If b(18) = 0 Then Session("gi_ELAllowDescriptionEdit") = False
            If b(19) = 0 Then Session("gi_ELAllow_RUD_EmpMNGR") = False

            ' Without use permission the user gets only the message, and Response.End stops the
            ' rest of the page from being processed.
            If Session("giAllowToUseEL") = False Then
                '***** Display a message and quit the application
                Response.Write("<center><font face=Arial><b>You don't have VelroVio Permissions to access this page.<br>Please contact your System Administrator.<br>Thank You!")
                Response.End()
            End If
        End If
    End Function

    ''' <summary>
    ''' Only the header row is handled, which is where the select-all checkbox lives.
    ''' </summary>
    Private Sub gridEL_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles gridEL.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Header
                '*** Add Client-Side Method Call to Header's CheckBox
                If Not e.Item.FindControl("chkSelectHeader") Is Nothing Then
                    ' The header checkbox's rendered ClientID is passed with the row checkbox id
                    ' and grid id so the script can tick or clear every row checkbox.
                    CType(e.Item.FindControl("chkSelectHeader"), CheckBox).Attributes.Add("onclick", "javascript:selectAllChk('" & _
                                                CType(e.Item.FindControl("chkSelectHeader"), CheckBox).ClientID & "','chkSelected','gridEL',3)")
                End If

        End Select
    End Sub

    ''' <summary>
    ''' Returns the page to its idle state: the edit panel is hidden, only New stays enabled, and
    ''' the cover image is shown again.
    ''' </summary>
    Private Sub cmdCancelAll_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdCancelAll.Click

        '*** Hide Edit Panel
        ShowHideEditPanel(False)

        ' Each action exists as both an image button and a link, so both are disabled together.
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

    End Sub

    ''' <summary>
    ''' Does the same as the image-button handler; the two must be kept in step when either changes.
    ''' </summary>
    Private Sub lnkCancelAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkCancelAll.Click

        '*** Hide Edit Panel
        ShowHideEditPanel(False)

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

    End Sub

    ''' <summary>
    ''' Runs after postback events, so restrictions and links reflect the final state of cmbViewBy
    ''' and the text boxes.
    ''' </summary>
    Protected Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreRender
        ' An empty or missing user ID skips the restrictions, because a late-bound comparison
        ' treats Nothing as an empty string.
        If (Session("gs_UserID") <> "") AndAlso (Session("gs_UserID").ToString.ToUpper <> "SUPERVISOR") Then
            ' Users who cannot read all employees' data and lack the manager permission are tied
            ' to their own ID. With the manager permission they can still choose another employee.
            If Session("giELReadAllEmpData") = False Then
                If Session("gi_ELAllow_RUD_EmpMNGR") = True Then
                Else
                    ' Views 0 and 2 keep the employee in the first box and view 1 keeps it in the
                    ' second, so the user ID goes into whichever box that is and the other box
                    ' stays editable.
                    If cmbViewBy.SelectedIndex = 0 Or cmbViewBy.SelectedIndex = 2 Then
                        txtEmpProj.Text = Session("gs_UserID")
                        txtEmpProj.ReadOnly = True
                        txtEmpProj2.ReadOnly = False
                    Else
                        txtEmpProj2.Text = Session("gs_UserID")
                        txtEmpProj2.ReadOnly = True
                        txtEmpProj.ReadOnly = False
                    End If
                End If
            End If
            '' If UseProjectControl Option is selected.
            If Not Session.Item("UseProjectCtrl") Is Nothing Then
                ' With project control on, the text-changed handler is replayed on every render,
                ' so its effects follow the current first-box value.
                If Session.Item("UseProjectCtrl") = "True" Then
                    Call txtEmpProj_TextChanged(txtEmpProj, Nothing)
                End If
            End If
        End If
        ' Holds the employee and project values for the list links, so the second box can be read
        ' as the employee where the view requires it.
        Dim vOpenGSTxtEmp As String
        Dim vOpenGSTxtPro As String
        vOpenGSTxtEmp = String.Empty
        vOpenGSTxtPro = String.Empty
        ' This uses the same view-index rule as the locking above; views 0 and 2 read the employee
        ' from the first box.
        If cmbViewBy.SelectedIndex = 0 Or cmbViewBy.SelectedIndex = 2 Then
            vOpenGSTxtEmp = txtEmpProj.Text
            vOpenGSTxtPro = txtEmpProj2.Text
        Else
            vOpenGSTxtEmp = txtEmpProj2.Text
            vOpenGSTxtPro = txtEmpProj.Text
        End If
        ' Encoding here keeps user-typed text from ending the quoted script string or breaking the
        ' query string in the links below.
        vOpenGSTxtEmp = fp_ScriptQueryValue(vOpenGSTxtEmp)
        vOpenGSTxtPro = fp_ScriptQueryValue(vOpenGSTxtPro)
        ' The final statement of this method sets this href again with the project-control,
        ' box-name and filter parameters added.
        lstExpense.Attributes.Add("href", "javascript:OpenCustomizedPage('frmList.aspx?frm=el&txtBx=4&ReqObj=" & cmbViewBy.SelectedIndex & "&EmpMNGR=" & Session("gi_ELAllow_RUD_EmpMNGR") & "&TERUDNUrTEs=" & Session("giELReadAllEmpData") & "&cEID=" & vOpenGSTxtEmp & "&cPID=" & vOpenGSTxtPro & "','List_Form','status=1,top=20,left=70,toolbar=0,width=580,height=600,scrollbars=1,resizable=0')")
        ' Each view relabels both boxes from the custom labels in Session and points each select
        ' link at its own box via reqtextbxName and txtBx.
        If cmbViewBy.SelectedIndex = 0 Then
            lblEmpProj.Text = Session("gs_Employee_CusLabels_0") & ":"
            lblEmpProj2.Text = Session("gs_Project_CusLabels_0") & ":"
            EmployeeSelectLink.Attributes.Add("href", "javascript:OpenCustomizedPage('frmList.aspx?frm=el&txtBx=1&ReqObj=" & cmbViewBy.SelectedIndex & "&EmpMNGR=" & Session("gi_ELAllow_RUD_EmpMNGR") & "&TERUDNUrTEs=" & Session("giELReadAllEmpData") & "&cEID=" & vOpenGSTxtEmp & "&CRul=True" & "&cPID=" & vOpenGSTxtPro & "&PC=" & Session("UseProjectCtrl") & "&reqtextbxName=txtEmpProj&flts=" & chkFilters.Checked & "','List_Form','status=1,top=20,left=70,toolbar=0,width=580,height=600,scrollbars=1,resizable=0')")
            lstcmbEmp2.Attributes.Add("href", "javascript:OpenCustomizedPage('frmList.aspx?frm=el&txtBx=2&ReqObj=" & cmbViewBy.SelectedIndex & "&EmpMNGR=" & Session("gi_ELAllow_RUD_EmpMNGR") & "&TERUDNUrTEs=" & Session("giELReadAllEmpData") & "&cEID=" & vOpenGSTxtEmp & "&CRul=True" & "&cPID=" & vOpenGSTxtPro & "&PC=" & Session("UseProjectCtrl") & "&reqtextbxName=txtEmpProj2&flts=" & chkFilters.Checked & "','List_Form','status=1,top=20,left=70,toolbar=0,width=580,height=600,scrollbars=1,resizable=0')")
        ElseIf cmbViewBy.SelectedIndex = 1 Then
            ' In view 1 the first box holds the project, and the second box accepts either an
            ' employee or a vendor, as its label shows.
            lblEmpProj.Text = Session("gs_Project_CusLabels_0") & ":"
            lblEmpProj2.Text = Session("gs_Employee_CusLabels_0") & "/" & Session("VNDRCustonLabel") & ":"
            EmployeeSelectLink.Attributes.Add("href", "javascript:OpenCustomizedPage('frmList.aspx?frm=el&txtBx=1&ReqObj=" & cmbViewBy.SelectedIndex & "&EmpMNGR=" & Session("gi_ELAllow_RUD_EmpMNGR") & "&TERUDNUrTEs=" & Session("giELReadAllEmpData") & "&cEID=" & vOpenGSTxtEmp & "&CRul=True" & "&cPID=" & vOpenGSTxtPro & "&PC=" & Session("UseProjectCtrl") & "&reqtextbxName=txtEmpProj&flts=" & chkFilters.Checked & "','List_Form','status=1,top=20,left=70,toolbar=0,width=580,height=600,scrollbars=1,resizable=0')")
            lstcmbEmp2.Attributes.Add("href", "javascript:OpenCustomizedPage('frmList.aspx?frm=el&txtBx=2&ReqObj=" & cmbViewBy.SelectedIndex & "&EmpMNGR=" & Session("gi_ELAllow_RUD_EmpMNGR") & "&TERUDNUrTEs=" & Session("giELReadAllEmpData") & "&cEID=" & vOpenGSTxtEmp & "&CRul=True" & "&cPID=" & vOpenGSTxtPro & "&PC=" & Session("UseProjectCtrl") & "&reqtextbxName=txtEmpProj2&flts=" & chkFilters.Checked & "','List_Form','status=1,top=20,left=70,toolbar=0,width=580,height=600,scrollbars=1,resizable=0')")
        ElseIf cmbViewBy.SelectedIndex = 2 Then
            ' In view 2 the first box is labelled with the vendor label but still supplies the
            ' cEID value.
            lblEmpProj.Text = Session("VNDRCustonLabel") & ":"
            lblEmpProj2.Text = Session("gs_Project_CusLabels_0") & ":"
            EmployeeSelectLink.Attributes.Add("href", "javascript:OpenCustomizedPage('frmList.aspx?frm=el&txtBx=1&ReqObj=" & cmbViewBy.SelectedIndex & "&EmpMNGR=" & Session("gi_ELAllow_RUD_EmpMNGR") & "&TERUDNUrTEs=" & Session("giELReadAllEmpData") & "&cEID=" & vOpenGSTxtEmp & "&CRul=True" & "&cPID=" & vOpenGSTxtPro & "&PC=" & Session("UseProjectCtrl") & "&reqtextbxName=txtEmpProj&flts=" & chkFilters.Checked & "','List_Form','status=1,top=20,left=70,toolbar=0,width=580,height=600,scrollbars=1,resizable=0')")
            lstcmbEmp2.Attributes.Add("href", "javascript:OpenCustomizedPage('frmList.aspx?frm=el&txtBx=2&ReqObj=" & cmbViewBy.SelectedIndex & "&EmpMNGR=" & Session("gi_ELAllow_RUD_EmpMNGR") & "&TERUDNUrTEs=" & Session("giELReadAllEmpData") & "&cEID=" & vOpenGSTxtEmp & "&CRul=True" & "&cPID=" & vOpenGSTxtPro & "&PC=" & Session("UseProjectCtrl") & "&reqtextbxName=txtEmpProj2&flts=" & chkFilters.Checked & "','List_Form','status=1,top=20,left=70,toolbar=0,width=580,height=600,scrollbars=1,resizable=0')")
        End If
        ' This runs for every view, so the expense list link always carries the current employee,
        ' project, project-control and filter values.
        lstExpense.Attributes.Add("href", "javascript:OpenCustomizedPage('frmList.aspx?frm=el&txtBx=4&ReqObj=" & cmbViewBy.SelectedIndex & "&EmpMNGR=" & Session("gi_ELAllow_RUD_EmpMNGR") & "&TERUDNUrTEs=" & Session("giELReadAllEmpData") & "&cEID=" & vOpenGSTxtEmp & "&cPID=" & vOpenGSTxtPro & "&PC=" & Session("UseProjectCtrl") & "&reqtextbxName=txtExpense&flts=" & chkFilters.Checked & "','List_Form','status=1,top=20,left=70,toolbar=0,width=580,height=600,scrollbars=1,resizable=0')")
    End Sub
End Class
