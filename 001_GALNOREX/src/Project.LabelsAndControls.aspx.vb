' Fills in the Project page's screen captions and client-side behaviour. fp_GetProjectCustomLabel
' seeds fourteen session caption slots with defaults. It then overwrites them from CustomLabel
' rows for the Project table, read through the connection held in session, and copies them into
' labels, prefixing several with the session value gs_Project_CusLabels_0. fp_HideShowControls
' enables or disables toolbar commands from session permission flags. fp_ControlAttributes
' attaches JavaScript handlers for popups, panels, input filtering and button hover images; it
' wires the billing and options buttons only when they are already enabled, so their Enabled state
' has to be settled before it runs.
Imports System.Web.Configuration
Imports System.Data.OleDb
Imports System.Web.Mail
Imports System.Security.Cryptography
Imports System
Imports System.Web.UI.WebControls
Partial Public Class Project
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Reads caption overrides for Project fields and pushes them into the page's labels. Slots 1
    ''' to 14 are reset to the defaults below on every call, so a caption removed from CustomLabel
    ''' falls back to its default instead of lingering from an earlier load in the same session.
    ''' </summary>
    Private Sub fp_GetProjectCustomLabel()

        Dim l_OleDB_rsLabel As System.Data.OleDb.OleDbDataReader = Nothing
        Dim l_OleDB_cmd As System.Data.OleDb.OleDbCommand = Nothing
        Dim l_String_Sql As String = String.Empty

        ' The defaults cover fields with no CustomLabel row or a null caption; slots 1-7 pair with
        ' the Other1-Other7 fields and slots 8-14 with the named fields matched in the Select
        ' below.
        Session("gs_Project_CusLabels_1") = "Custom 1"
        Session("gs_Project_CusLabels_2") = "Custom 2"
        Session("gs_Project_CusLabels_3") = "Custom 3"
        Session("gs_Project_CusLabels_4") = "Custom 4"
        Session("gs_Project_CusLabels_5") = "Custom 5"
        Session("gs_Project_CusLabels_6") = "Custom 6"
        Session("gs_Project_CusLabels_7") = "Custom 7"
        Session("gs_Project_CusLabels_8") = "State"
        Session("gs_Project_CusLabels_9") = "Zip"
        Session("gs_Project_CusLabels_10") = "Main Service Tax"
        Session("gs_Project_CusLabels_11") = "Main Expense Tax"
        Session("gs_Project_CusLabels_12") = "Code"
        Session("gs_Project_CusLabels_13") = "Phase"
        Session("gs_Project_CusLabels_14") = "Due Date"

        ' Only rows for the Project table are read, and cFieldCaption is the only column used
        ' below.
        l_String_Sql = "SELECT cFieldName,cFieldCaption,cFieldMask,cFieldType" & _
                       " FROM CustomLabel" & _
                       " WHERE cTableName = 'Project'"

        ' The command runs on the connection stored in session under cnGlobal, which has to be
        ' open already; otherwise ExecuteReader throws, the Catch below absorbs it, and every slot
        ' keeps its default.
        l_OleDB_cmd = New OleDbCommand(l_String_Sql, Session("cnGlobal"))
        Try
            l_OleDB_rsLabel = l_OleDB_cmd.ExecuteReader()
            While l_OleDB_rsLabel.Read
                ' Field names are upper-cased before matching, so 'Other1' and 'OTHER1' both hit
                ' the first case, and names with no case are ignored. If two rows share a field
                ' name, the later row's caption wins. A null caption leaves the slot alone, e.g.
                ' an OTHER3 row with a null caption keeps 'Custom 3'.
                Select Case CStr(l_OleDB_rsLabel("cFieldName")).ToUpper()

                    Case "OTHER1"
                        If Not IsDBNull(l_OleDB_rsLabel("cFieldCaption")) Then Session("gs_Project_CusLabels_1") = l_OleDB_rsLabel("cFieldCaption")
                    Case "OTHER2"
                        If Not IsDBNull(l_OleDB_rsLabel("cFieldCaption")) Then Session("gs_Project_CusLabels_2") = l_OleDB_rsLabel("cFieldCaption")
                    Case "OTHER3"
                        If Not IsDBNull(l_OleDB_rsLabel("cFieldCaption")) Then Session("gs_Project_CusLabels_3") = l_OleDB_rsLabel("cFieldCaption")
                    Case "OTHER4"
                        If Not IsDBNull(l_OleDB_rsLabel("cFieldCaption")) Then Session("gs_Project_CusLabels_4") = l_OleDB_rsLabel("cFieldCaption")
                    Case "OTHER5"
                        If Not IsDBNull(l_OleDB_rsLabel("cFieldCaption")) Then Session("gs_Project_CusLabels_5") = l_OleDB_rsLabel("cFieldCaption")
                    Case "OTHER6"
                        If Not IsDBNull(l_OleDB_rsLabel("cFieldCaption")) Then Session("gs_Project_CusLabels_6") = l_OleDB_rsLabel("cFieldCaption")
                    Case "OTHER7"
                        If Not IsDBNull(l_OleDB_rsLabel("cFieldCaption")) Then Session("gs_Project_CusLabels_7") = l_OleDB_rsLabel("cFieldCaption")

                    Case "STATE LABEL"
                        If Not IsDBNull(l_OleDB_rsLabel("cFieldCaption")) Then Session("gs_Project_CusLabels_8") = l_OleDB_rsLabel("cFieldCaption")

                    Case "ZIP LABEL"
                        If Not IsDBNull(l_OleDB_rsLabel("cFieldCaption")) Then Session("gs_Project_CusLabels_9") = l_OleDB_rsLabel("cFieldCaption")

                    Case "MAIN SERVICE TAX (MST)"
                        If Not IsDBNull(l_OleDB_rsLabel("cFieldCaption")) Then Session("gs_Project_CusLabels_10") = l_OleDB_rsLabel("cFieldCaption")

                    Case "MAIN EXPENSE TAX (MET)"
                        If Not IsDBNull(l_OleDB_rsLabel("cFieldCaption")) Then Session("gs_Project_CusLabels_11") = l_OleDB_rsLabel("cFieldCaption")

                    Case "CODE"
                        If Not IsDBNull(l_OleDB_rsLabel("cFieldCaption")) Then Session("gs_Project_CusLabels_12") = l_OleDB_rsLabel("cFieldCaption")

                    Case "PHASE"
                        If Not IsDBNull(l_OleDB_rsLabel("cFieldCaption")) Then Session("gs_Project_CusLabels_13") = l_OleDB_rsLabel("cFieldCaption")

                    Case "DUE DATE"
                        If Not IsDBNull(l_OleDB_rsLabel("cFieldCaption")) Then Session("gs_Project_CusLabels_14") = l_OleDB_rsLabel("cFieldCaption")


                End Select
            End While
            ' These two retainer captions are set only when the loop finishes without an
            ' exception; a failure while reading skips them, keeping captions already copied and
            ' leaving the rest at their defaults.
            Label71.Text = Session("gs_Project_CusLabels_0") & " Retainer Paid:"
            Label64.Text = Session("gs_Project_CusLabels_0") & " Retainer Avail:"

        Catch ex As System.Exception
        Finally
            ' Cleanup runs on both paths; the reader is still Nothing if ExecuteReader failed,
            ' hence the check, while the command was created before the Try and can be disposed
            ' directly.
            If l_OleDB_rsLabel IsNot Nothing Then l_OleDB_rsLabel.Close()
            l_OleDB_rsLabel = Nothing
            l_OleDB_cmd.Dispose()
            l_OleDB_cmd = Nothing
            l_String_Sql = Nothing
        End Try

        ' The slot-0 prefix is read here but not set in this method, so it must already be in
        ' session; when it is empty, the Id, Code and Phase labels keep their markup text.
        If Session("gs_Project_CusLabels_0") <> "" Then
            lblProject.Text = Session("gs_Project_CusLabels_0") & " Id"
            lblProjCode.Text = Session("gs_Project_CusLabels_0") & " Code"
            lblProjPhase.Text = Session("gs_Project_CusLabels_0") & " Phase"
        End If
        ' A non-empty Code or Phase caption replaces the text set just above by joining prefix and
        ' caption as they stand, e.g. prefix 'Job' and caption 'No.' give 'JobNo.'.
        If Session("gs_Project_CusLabels_12") <> "" And Session("gs_Project_CusLabels_0") <> "" Then
            lblProjCode.Text = Session("gs_Project_CusLabels_0") & Session("gs_Project_CusLabels_12")
        End If

        If Session("gs_Project_CusLabels_13") <> "" And Session("gs_Project_CusLabels_0") <> "" Then
            lblProjPhase.Text = Session("gs_Project_CusLabels_0") & Session("gs_Project_CusLabels_13")
        End If
        ' Zip is trimmed before the check, so a whitespace-only caption leaves the label
        ' unchanged; State is checked untrimmed.
        If Trim(Session("gs_Project_CusLabels_9")) <> "" Then
            lblProjZip.Text = Session("gs_Project_CusLabels_9")
        End If
        If Session("gs_Project_CusLabels_8") <> "" Then
            lblProjState.Text = Session("gs_Project_CusLabels_8")
        End If
        ' Client_CustomLabel comes from session and is not set here. The captions from here on use
        ' the slot-0 prefix without an emptiness check, so an empty prefix yields text such as
        ' 'Set this  as Phase of:'.
        lnklistClient.Text = Session("Client_CustomLabel") & " List..."
        lblProjSettelement.Text = Session("gs_Project_CusLabels_0") & "  Settlement % "

        chkProjectIsPhase.Text = "Set this " & Session("gs_Project_CusLabels_0") & " as Phase of:"
        Label77.Text = "% of Total " & Session("gs_Project_CusLabels_0") & ":"
        chkProjectMemo.Text = "Use " & Session("gs_Project_CusLabels_0") & " Memo on Invoices"

        'fill other control
        If Trim(Session("gs_Project_CusLabels_1") & "") <> "" Then lblProjOther1.Text = Session("gs_Project_CusLabels_1") & ":"
        If Trim(Session("gs_Project_CusLabels_2") & "") <> "" Then lblProjOther2.Text = Session("gs_Project_CusLabels_2") & ":"
        If Trim(Session("gs_Project_CusLabels_3") & "") <> "" Then lblProjOther3.Text = Session("gs_Project_CusLabels_3") & ":"
        If Trim(Session("gs_Project_CusLabels_4") & "") <> "" Then lblProjOther4.Text = Session("gs_Project_CusLabels_4") & ":"
        If Trim(Session("gs_Project_CusLabels_5") & "") <> "" Then lblProjOther5.Text = Session("gs_Project_CusLabels_5") & ":"
        If Trim(Session("gs_Project_CusLabels_6") & "") <> "" Then lblProjOther6.Text = Session("gs_Project_CusLabels_6") & ":"
        If Trim(Session("gs_Project_CusLabels_7") & "") <> "" Then lblProjOther7.Text = Session("gs_Project_CusLabels_7") & ":"

        ' Here and in the Other1-Other7 lines above, appending "" before Trim turns a Nothing
        ' session value into an empty string, so a missing slot is skipped just like a blank one;
        ' non-blank captions get a trailing colon.
        If Trim(Session("gs_Project_CusLabels_10") & "") <> "" Then lblProjMST.Text = Session("gs_Project_CusLabels_10") & ":"
        If Trim(Session("gs_Project_CusLabels_11") & "") <> "" Then lblProjMET.Text = Session("gs_Project_CusLabels_11") & ":"
        If Trim(Session("gs_Project_CusLabels_14") & "") <> "" Then lblProjDueDate.Text = Session("gs_Project_CusLabels_14") & ":"


    End Sub
    ''' <summary>
    ''' Sets command availability from session permission flags. Delete and Save are switched off on
    ''' every call whatever the permissions, Update follows AllowUpdate_Proj, Group follows
    ''' AllowGroupToUse_Proj and Clone follows AllowAddNew_Proj. Each server button and its matching
    ''' link always get the same state.
    ''' </summary>
    Private Sub fp_HideShowControls()
        cmdDelete.Enabled = False
        lnkDelete.Enabled = False
        cmdSave.Enabled = False
        lnkSave.Enabled = False
        cmdUpdate.Enabled = Session("AllowUpdate_Proj")
        lnkUpdate.Enabled = Session("AllowUpdate_Proj")
        ' Both branches register under the same type and key, so a single block is emitted per
        ' request; ClientScriptManager ignores a later registration with that type and key in the
        ' same request.
        If Session("AllowGroupToUse_Proj") = True Then
            Page.ClientScript.RegisterClientScriptBlock(GetType(Project), "Alert Message", "<script language=Javascript document.getElementById('cmdGroup').disabled = false> </script>")

        Else
            Page.ClientScript.RegisterClientScriptBlock(GetType(Project), "Alert Message", "<script language=Javascript document.getElementById('cmdGroup').disabled = true> </script>")

        End If
        cmdGroup.Enabled = Session("AllowGroupToUse_Proj")
        lnkGroup.Enabled = Session("AllowGroupToUse_Proj")
        cmdClone.Enabled = Session("AllowAddNew_Proj")
        lnkClone.Enabled = Session("AllowAddNew_Proj")

    End Sub
    ''' <summary>
    ''' Attaches client-side handlers. Most text inputs strip invalid characters on blur, amount and
    ''' rate fields call Focused on focus and a recalculation or validation routine on blur, and
    ''' toolbar images swap to a glow version on hover. Every JavaScript function named here must be
    ''' defined by the page's scripts.
    ''' </summary>
    Private Sub fp_ControlAttributes()

        ' The group editor opens in a named window, so repeated clicks reuse the 'ProjectGroup'
        ' window and bring it forward; return false stops the button's own postback.
        cmdGroup.Attributes.Add("onclick", "JavaScript:var Nwnd= window.open('ProjectGroup.aspx','ProjectGroup','status=0,top=100,left=250,toolbar=0,scrollbars=1,resizable=0,width=470, Height=580'); Nwnd.focus();return false;")
        lnkGroup.Attributes.Add("onclick", "JavaScript:var Nwnd= window.open('ProjectGroup.aspx','ProjectGroup','status=0,top=100,left=250,toolbar=0,scrollbars=1,resizable=0,width=470, Height=580'); Nwnd.focus();return false;")
        ' Billing and Options get their panel handler only if enabled at this point, so their
        ' Enabled state must be set before this method runs; General is always wired.
        If btnBilling.Enabled Then
            btnBilling.Attributes.Add("onclick", "javascript:return showBillingPanel()")
        End If
        If btnOptions.Enabled Then
            btnOptions.Attributes.Add("onclick", "javascript:return showOptionsPanel()")
        End If
        btnGeneral.Attributes.Add("onclick", "javascript:return showGeneralPanel()")
        ' The button cancels its postback with return false, while the link puts the call in its
        ' href so following the link runs the help script.
        cmdHelp.Attributes.Add("onclick", "javascript:DisplayHelp('/master_information/project.htm',false);return false;")
        lnkHelp.Attributes.Add("href", "javascript:DisplayHelp('/master_information/project.htm',false)")
        txtFind.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtFind.Attributes.Add("onkeypress", "javascript:return checkSpecialChar(this,event)")

        ' Clone uses the same split: the link's href opens the popup, and the button's onclick
        ' opens it and returns false.
        lnkClone.Attributes.Add("href", "JavaScript:var Nwnd= window.open('../Project/ProjectClone.aspx','ProjectClone','status=0,top=300,left=200,toolbar=0,height=200,scrollbars=0,resizable=0, width=358');Nwnd.focus();")
        cmdClone.Attributes.Add("onclick", "JavaScript:var Nwnd= window.open('../Project/ProjectClone.aspx','ProjectClone','status=0,top=300,left=200,toolbar=0,height=200,scrollbars=0,resizable=0, width=358');Nwnd.focus();return false;")

        ' Zip accepts only keystrokes that checkPhoneFax lets through.
        ZipTextBox.Attributes.Add("onkeypress", "javascript:return checkPhoneFax(event)")
        txtProjectSettelementAmt.Attributes.Add("onfocus", "javascript:Focused(this)")
        txtProjectSettelementAmt.Attributes.Add("onblur", "javascript:SettelementAmt();")
        cmbContractType.Attributes.Add("onchange", "javascript:settlementVis();")
        txtContractAmt.Attributes.Add("onfocus", "javascript:Focused(this)")
        txtLaborAmt.Attributes.Add("onfocus", "javascript:Focused(this)")
        txtExpAmt.Attributes.Add("onfocus", "javascript:Focused(this)")
        txtContractAmt.Attributes.Add("onblur", "javascript:contractAmt();")
        txtLaborAmt.Attributes.Add("onblur", "javascript:laborAmt();")
        txtExpAmt.Attributes.Add("onblur", "javascript:expenseAmt();")
        ' Code is filtered twice: AlphaNumericOnly limits keystrokes while typing, and
        ' RemoveInvalidChrs cleans whatever arrives by other means, such as pasting, on blur.
        txtCode.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtCode.Attributes.Add("onkeypress", "javascript:return AlphaNumericOnly(event)")
        txtPhase.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtName.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtStreet.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtStreet2.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtCity.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtState.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtCountry.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtOther1.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtOther2.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtOther3.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtOther4.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")

        txtMemo.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        cmbStatus.Attributes.Add("onchange", "javascript:StatusMain();")

        txtProfileCode.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        ' The retainer amount is validated on blur, while the recurring, interest, tax and
        ' phase-percent fields pass their own id to RatesEdited so one routine handles all of
        ' them.
        mskRetainerAmt.Attributes.Add("onfocus", "javascript:Focused(this)")
        mskRetainerAmt.Attributes.Add("onblur", "javascript:ValidRetainer(this)")
        mskRecurring.Attributes.Add("onfocus", "javascript:Focused(this)")
        mskRecurring.Attributes.Add("onblur", "javascript:RatesEdited('mskRecurring')")
        txtInterestDays.Attributes.Add("onfocus", "javascript:Focused(this)")
        txtInterestDays.Attributes.Add("onblur", "javascript:RatesEdited('txtInterestDays')")
        txtInterestMonthly.Attributes.Add("onfocus", "javascript:Focused(this)")
        txtInterestMonthly.Attributes.Add("onblur", "javascript:RatesEdited('txtInterestMonthly')")
        MainServiceTax.Attributes.Add("onfocus", "javascript:Focused(this)")
        MainServiceTax.Attributes.Add("onblur", "javascript:RatesEdited('MainServiceTax')")
        MainExpenseTax.Attributes.Add("onfocus", "javascript:Focused(this)")
        MainExpenseTax.Attributes.Add("onblur", "javascript:RatesEdited('MainExpenseTax')")

        txtPhasePercent.Attributes.Add("onfocus", "javascript:Focused(this)")
        txtPhasePercent.Attributes.Add("onblur", "javascript:RatesEdited('txtPhasePercent')")

        txtPhaseDescription.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")

        txtOther5.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtOther6.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")
        txtOther7.Attributes.Add("onblur", "javascript:RemoveInvalidChrs(this)")

        ' Each toolbar button gets a hover pair naming its glow image and its normal image under
        ' imagesButton2007; a button added here needs both attributes so mouse-out restores its
        ' image.
        cmdClose.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/closeglow.gif')")
        cmdClose.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/close.gif')")
        cmdNew.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/newglow.gif')")
        cmdNew.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/new.gif')")
        cmdSave.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/saveglow.gif')")
        cmdSave.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/save.gif')")
        cmdUpdate.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/updateglow.gif')")
        cmdUpdate.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/update.gif')")
        cmdDelete.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/deleteglow.gif')")
        cmdDelete.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/delete.gif')")
        cmdPrint.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/printglow.gif')")
        cmdPrint.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/print.gif')")
        cmdGroup.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/groupsglow.gif')")
        cmdGroup.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/groups.gif')")
        cmdCancel.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/cancelglow.gif')")
        cmdCancel.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/cancel.gif')")
        cmdClone.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/cloneglow.gif')")
        cmdClone.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/clone.gif')")
        cmdHelp.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/helpglow.gif')")
        cmdHelp.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/help.gif')")
        ' Changing the phase selection runs setphase on the client without a postback.
        txtProjPhase.Attributes.Add("onchange", "javascript:setphase();")

    End Sub

End Class
