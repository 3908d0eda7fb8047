' Code-behind for the project page's new-record, print, help, save and validation steps.
' fp_ClickNew puts the form into "New" mode. It sets Session("ProjectMode") and enables buttons
' from the session's permission flags. Page_PreRender then reattaches the browser-side picker and
' autocomplete handlers on every request. On save, ff_IsPartialEntry and ff_IsDuplicateProjectID
' each return True to block the record. fp_defaultValues and fp_UseClientAddress fill in blanks:
' missing session totals become "0", and empty address fields are copied from the chosen client
' row.
Imports System
Imports System.IO
Imports System.Math
Imports System.Web.UI.WebControls.Image
Imports System.Data
Imports System.Data.OleDb
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports CrystalDecisions.Web
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine
Imports System.Web.Mail
Imports Microsoft.VisualBasic


Partial Public Class Project
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Switches the form into new-record mode after fp_CancelCP has run. The fields shaded yellow
    ''' are the ones a new record needs; ff_IsPartialEntry later checks code, name, client and
    ''' manager among them.
    ''' </summary>
    Private Sub fp_ClickNew()

        fp_CancelCP()
        txtCode.BackColor = System.Drawing.Color.LightYellow
        txtPhase.BackColor = System.Drawing.Color.LightYellow
        txtClientAjax.BackColor = System.Drawing.Color.LightYellow
        txtMangr.BackColor = System.Drawing.Color.LightYellow
        txtName.BackColor = System.Drawing.Color.LightYellow

        IdTextBox.Visible = False
        lblProject.Visible = False
        lblProjCode.Visible = True
        txtPhase.Visible = True
        lblProjPhase.Visible = True
        txtCode.Visible = True
        cmdCancel.Enabled = True
        lnkCancel.Enabled = True

        ' Save and its link are enabled only when the session grants add-new rights for projects.
        cmdSave.Enabled = Session("AllowAddNew_Proj")
        lnkSave.Enabled = Session("AllowAddNew_Proj")

        ' Removing the onclick attribute as well as disabling the button drops any client-side
        ' handler attached to Update for the new-record state.
        cmdUpdate.Enabled = False                                   '  Disable Update button.
        lnkUpdate.Enabled = False
        cmdUpdate.Attributes.Remove("onclick")
        lnkUpdate.Attributes.Remove("onclick")

        ' The Group button is set twice: in the browser by a startup script, and on the server
        ' through Enabled, both from the same session flag. Both branches use the key "Group
        ' Button", so only one script is emitted per request.
        If Session("AllowGroupToUse_Proj") = True Then
            Page.ClientScript.RegisterStartupScript(GetType(Project), "Group Button", "<script language=Javascript> var g = document.getElementById('cmdGroup'); if (g) g.disabled = false; </script>")
        Else
            Page.ClientScript.RegisterStartupScript(GetType(Project), "Group Button", "<script language=Javascript> var g = document.getElementById('cmdGroup'); if (g) g.disabled = true; </script>")
        End If
        cmdGroup.Enabled = Session("AllowGroupToUse_Proj")
        lnkGroup.Enabled = Session("AllowGroupToUse_Proj")

        ' The session variables are processed and swapped before "New" is stored as the mode, so
        ' the mode is the last session change before focus moves to the code box.
        fp_ProcessSessionVariables(True, False, "")
        fp_SwapSessionVariables(False)
        Session("ProjectMode") = "New"
        txtCode.Focus()

        lnkProjHistory.Enabled = Session("Show_Proj_History")

        ' The on-the-fly client link is enabled only when the add-new-client permission is exactly
        ' True; any other value leaves it disabled.
        If Session("AllowAddNew_ClientProjScreen") = True Then
            lnk_onflyClient.Enabled = Session("AllowAddNew_ClientProjScreen")
        Else
            lnk_onflyClient.Enabled = False
        End If
        Chk_Auto_Inc()
    End Sub

    ''' <summary>
    ''' Clears the project mode before opening the detail report for this page's session.
    ''' </summary>
    Private Sub cmdPrint_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdPrint.Click
        Session("ProjectMode") = ""
        gp_OpenReport("Project Master File (Details)", Session, Page, True, False)
    End Sub

    Private Sub lnkPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkPrint.Click
        gp_OpenReport("Project Master File (Details)", Session, Page, True, False)
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdHelp.Click
        Session("ProjectMode") = ""
    End Sub

    Private Sub lnkHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkHelp.Click
        Session("ProjectMode") = ""
    End Sub
    Protected Sub cmdUpdate_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdUpdate.Click
        fp_Update()
    End Sub
    ''' <summary>
    ''' Runs on every request just before rendering, so the picker links and autocomplete handlers
    ''' are rebuilt after each postback.
    ''' </summary>
    Protected Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreRender
        ' Opens the list form with reqtextbxName=txtMangr so the chosen manager is written back
        ' into that text box.
        listlinkMgr.Attributes.Add("href", "javascript:var Nwnd= window.open('../TimeExpense/frmList.aspx?txtBx=2&ReqObj=1&reqtextbxName=txtMangr&flts=True','List_Form','status=0,top=20,left=70,toolbar=0,width=720,height=580,scrollbars=1,resizable=0');Nwnd.focus();")
        ' Typing clears the box if it holds a '[' character and then asks GetItems for matching
        ' managers. Browser autocomplete is turned off so its suggestions do not cover the
        ' lstMatch list.
        txtMangr.Attributes.Add("onkeyup", "javascript:if(this.value.indexOf('[')>=0)this.value='';GetItems(this,event)")

        txtMangr.Attributes.Add("autocomplete", "off")
        txtMangr.Attributes.Add("onblur", "javascript:gf_HideListBox('lstMatch',this,'Project.aspx','||')")

        ' Same picker pattern as the manager box, but with txtBx=5, targeting txtClientAjax and
        ' GetItemsClient.
        lnklistClient.Attributes.Add("href", "javascript:var Nwnd= window.open('../TimeExpense/frmList.aspx?txtBx=5&ReqObj=&reqtextbxName=txtClientAjax&flts=True','List_Form','status=0,top=20,left=70,toolbar=0,width=720,height=580,scrollbars=1,resizable=0');Nwnd.focus();")
        txtClientAjax.Attributes.Add("onkeyup", "javascript:if(this.value.indexOf('[')>=0)this.value='';GetItemsClient(this,event)")
        txtClientAjax.Attributes.Add("autocomplete", "off")
        txtClientAjax.Attributes.Add("onblur", "javascript:gf_HideListBox('lstMatch',this,'Project.aspx','||');")
        ' The phase picker passes flts=False, unlike the manager and client pickers. Its onkeyup
        ' has no '[' check, and its onblur passes ' || ' with spaces.
        lstProject.Attributes.Add("href", "javascript:var Nwnd= window.open('../TimeExpense/frmList.aspx?txtBx=12&ReqObj=&reqtextbxName=txtProjPhase&flts=False','List_Form','status=0,top=20,left=70,toolbar=0,width=720,height=580,scrollbars=1,resizable=0');Nwnd.focus();")

        txtProjPhase.Attributes.Add("onkeyup", "javascript:GetProjectItems(this,event)")
        txtProjPhase.Attributes.Add("autocomplete", "off")
        txtProjPhase.Attributes.Add("onblur", "javascript:gf_HideListBox('lstMatch',this,'Project.aspx',' || ')")

        lnk_onflyClient.Attributes.Add("href", "JavaScript:var Nwnd= window.open('../Project/ProjectAddNewClient.aspx','ProjectAddNewClient','status=0,top=300,left=200,toolbar=0,height=240,scrollbars=0,resizable=0, width=310');Nwnd.focus();")
        ' The history popup is wired only when the session allows it. Its handler returns false,
        ' so the link does not also post back.
        If Session("Show_Proj_History") = True Then

            lnkProjHistory.Attributes.Add("onclick", "JavaScript:var Nwnd= window.open('../Project/ProjectHistory.aspx','ProjectHistory','status=0,top=70,left=20,toolbar=0,scrollbars=1,resizable=1, width=804'); Nwnd.focus();return false;")

        Else
            lnkProjHistory.Attributes.Remove("onclick")
        End If
        If Session("AccessToAccTab_Proj") = True Then
            btnAccount.Attributes.Add("onclick", "javascript:return showAccountPanel()")
        Else
            btnAccount.Attributes.Remove("onclick")
        End If
        ' When the client text still equals the client ID stored in the session, any onclick
        ' handler on Update and its link is removed.
        If Session("pClientID") = txtClientAjax.Text Then
            cmdUpdate.Attributes.Remove("onclick")
            lnkUpdate.Attributes.Remove("onclick")
        End If
    End Sub

    Protected Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdSave.Click
        fp_SaveRecord()
    End Sub
    ''' <summary>
    ''' Returns True when the entry must not be saved, after registering one alert. If no check
    ''' fails, the function ends without a Return and yields False, the default for Boolean. The
    ''' checks run in order and the first failure wins. For example, a contract amount of -5 is
    ''' rejected before the required fields are looked at.
    ''' </summary>
    Private Function ff_IsPartialEntry() As Boolean
        ' Blank amounts are replaced with a formatted zero, so the CDbl and CDec conversions below
        ' receive a number and not empty text.
        If Trim(txtContractAmt.Text) = "" Then
            txtContractAmt.Text = Format("0", "Currency")
        End If

        If CDbl(txtContractAmt.Text) < 0 Then
            Page.ClientScript.RegisterClientScriptBlock(GetType(Project), "Alert Message", "<script language=Javascript> alert('You need to specify a contract amount greater than zero.'); </script>")
            Return True

        Else
            If Trim(txtProjectSettelementAmt.Text) = "" Then
                txtProjectSettelementAmt.Text = Format("0", "Currency")
            End If

            If Trim(txtLaborAmt.Text) = "" Then
                txtLaborAmt.Text = Format("0", "Currency")
            End If

            If Trim(txtExpAmt.Text) = "" Then
                txtExpAmt.Text = Format("0", "Currency")
            End If

            ' A blank rate-days value in the session is normalised to "0" as a side effect of
            ' validation.
            If Trim(Session("ProjectIRateDays")) = "" Then
                Session("ProjectIRateDays") = "0"
            End If

            ' Code, name, client and manager must all be non-blank. If any one is missing, the
            ' whole entry is rejected with a single alert.
            If (Trim(txtCode.Text) = "" Or Trim(txtName.Text) = "" Or Trim(txtClientAjax.Text) = "" Or Trim(txtMangr.Text).ToString = "") Then
                Page.ClientScript.RegisterClientScriptBlock(GetType(Project), "Alert Message", "<script language=Javascript> alert('The following fields are required when entering or modifying a " & Session("gs_Project_CusLabels_0") & ":  " & Session("gs_Project_CusLabels_0") & " Code, " & Session("gs_Project_CusLabels_0") & " Name, Client, Contract Type, " & Session("gs_Project_CusLabels_0") & " Manager, and " & Session("gs_Project_CusLabels_0") & " Status'); </script>")
                Return True

            ElseIf Trim(cmbContractType.SelectedItem.Text) <> "Recurring" And Trim(cmbContractType.SelectedItem.Text) <> "Hourly" And Trim(cmbContractType.SelectedItem.Text) <> "Marketing" And Trim(cmbContractType.SelectedItem.Text) <> "Overhead" And _
                       ((Trim(cmbContractType.SelectedItem.Text) = "") Or (Trim(cmbContractType.SelectedItem.Text) = "0")) Then
                Page.ClientScript.RegisterClientScriptBlock(GetType(Project), "Alert Message", "<script language=Javascript> alert('You need to specify a contract amount greater than zero.'); </script>")
                Return True

            ElseIf Trim(cmbContractType.SelectedItem.Text) = "Fixed" And (CDec(txtContractAmt.Text) <= 0) Then
                Page.ClientScript.RegisterClientScriptBlock(GetType(Project), "Alert Message", "<script language=Javascript> alert('You need to specify a contract amount greater than zero.'); </script>")
                Return True

            ElseIf Trim(cmbStatus.SelectedItem.Text) = "Archived" Then
                Page.ClientScript.RegisterClientScriptBlock(GetType(Project), "Alert Message", "<script language=Javascript> alert('You cannot assign the Archive status to a " & Session("gs_Project_CusLabels_0") & ". In order to archive project, run Archive Restore in VelroVio application.'); </script>")
                Return True

            ElseIf (Trim(cmbContractType.SelectedItem.Text) = "Percentage" Or Trim(cmbContractType.SelectedItem.Text) = "Recurring With Cap" Or Trim(cmbContractType.SelectedItem.Text) = "Hourly Not to Exceed") Then

                ' CDec reads the amount, including currency formatting, so any positive amount
                ' such as "0.4" is accepted.
                If CDec(txtContractAmt.Text) <= 0 Then
                    Page.ClientScript.RegisterClientScriptBlock(GetType(Project), "Alert Message", "<script language=Javascript> alert('You need to specify a contract amount greater than zero.'); </script>")
                    Return True
                End If
            End If
        End If

    End Function

    ''' <summary>
    ''' Gives each listed session key the value "0" when it holds Nothing, leaving existing values
    ''' untouched. Code that reads these keys later therefore finds a value and not Nothing.
    ''' </summary>
    Private Sub fp_defaultValues()
        If Session("ProjectIsPhase") = Nothing Then
            Session("ProjectIsPhase") = "0"
        End If

        If Session("lblNetLaborCost") = Nothing Then
            Session("lblNetLaborCost") = "0"
        End If

        If Session("lblExtraLaborCost") = Nothing Then
            Session("lblExtraLaborCost") = "0"
        End If

        If Session("lblTotLbrCostAmt") = Nothing Then
            Session("lblTotLbrCostAmt") = "0"
        End If

        If Session("lblNetLaborBillAmt") = Nothing Then
            Session("lblNetLaborBillAmt") = "0"
        End If

        If Session("lblExtraLaborAmt") = Nothing Then
            Session("lblExtraLaborAmt") = "0"
        End If

        If Session("lblTotLbrBillAmt") = Nothing Then
            Session("lblTotLbrBillAmt") = "0"
        End If

        If Session("lblNonReimbExpCost") = Nothing Then
            Session("lblNonReimbExpCost") = "0"
        End If

        If Session("lblReimbExpCost") = Nothing Then
            Session("lblReimbExpCost") = "0"
        End If

        If Session("lblTotExpCostAmt") = Nothing Then
            Session("lblTotExpCostAmt") = "0"
        End If

        If Session("lblTotExpBillAmt") = Nothing Then
            Session("lblTotExpBillAmt") = "0"
        End If

        If Session("lblTotAmtBillable") = Nothing Then
            Session("lblTotAmtBillable") = "0"
        End If

        If Session("lblTotAmtBilled") = Nothing Then
            Session("lblTotAmtBilled") = "0"
        End If
        If Session("LblTotalAHours") = Nothing Then
            Session("LblTotalAHours") = "0"
        End If
        If Session("LblTotalBHours") = Nothing Then
            Session("LblTotalBHours") = "0"
        End If
        If Session("lblTotAmtPaid") = Nothing Then
            Session("lblTotAmtPaid") = "0"
        End If

        If Session("lblRetainerPaid") = Nothing Then
            Session("lblRetainerPaid") = "0"
        End If

        If Session("lblTotalAmtOwed") = Nothing Then
            Session("lblTotalAmtOwed") = "0"
        End If

        If Session("SendInvToContact") = Nothing Then
            Session("SendInvToContact") = "0"
        End If
        If Session("SeparatePhaseInvoice") = Nothing Then
            Session("SeparatePhaseInvoice") = "0"
        End If

        If Session("ProjectCost") = Nothing Then
            Session("ProjectCost") = "0"
        End If
    End Sub

    ''' <summary>
    ''' Returns True when the project ID already exists, or when the count query throws. Either way
    ''' the caller gets the same answer as for a duplicate, and the save does not go ahead.
    ''' </summary>
    Private Function ff_IsDuplicateProjectID(ByVal ProjID As String) As Boolean
        Dim cmd As OleDbCommand
        ' OleDb binds "?" placeholders by position, so the parameter name added below is only a
        ' label. The ID is trimmed before binding, so " P1 " is counted as "P1".
        cmd = New OleDbCommand("SELECT Count(*) FROM Project WHERE ProjectID=?", Session("cnGlobal"))
        cmd.Parameters.AddWithValue("@ProjectID", Trim(ProjID))
        Try
            ' Any count above zero means the ID is taken. For example, a count of 1 returns True
            ' and registers the duplicate alert.
            If cmd.ExecuteScalar > 0 Then
                Page.ClientScript.RegisterClientScriptBlock(GetType(Project), "Alert Message", "<script language=Javascript> alert('You have entered a duplicate " & Session("gs_Project_CusLabels_0") & " ID. Code and phase combination must be unique.'); </script>")
                Return True       '  duplicate key
            Else
                Return False
            End If

        Catch ex As Exception
            '  the check could not run, so the entry is not saved
            Page.ClientScript.RegisterClientScriptBlock(GetType(Project), "Alert Message", "<script language=Javascript> alert('The " & Session("gs_Project_CusLabels_0") & " ID could not be checked. Please try again.'); </script>")
            Return True
        Finally
            ' The command is disposed whichever branch returned, including after an exception.
            cmd.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Copies the selected client's address into the project form. It reads the Client row whose ID
    ''' matches the trimmed client text, and uses only the first row returned.
    ''' </summary>
    Private Sub fp_UseClientAddress()
        Dim strSQLint As String
        Dim dtrAddress As DataTable

        strSQLint = "SELECT ClientStreet, ClientStreet2, ClientCity, ClientState, ClientZip, ClientCountry, TermID, CurrencyID "
        ' Single quotes in the client ID are doubled so they stay inside the SQL string literal.
        ' For example, O'Neil becomes O''Neil.
        strSQLint = strSQLint & "FROM Client WHERE ClientID = '" & Replace(Trim(txtClientAjax.Text), "'", "''") & "';"

        dtrAddress = New DataTable
        dtrAddress = gf_GetDataTable(CType(Session("cnGlobal"), OleDbConnection), strSQLint, 1, 10, 10, True)
        ' If no client matches, nothing on the form or in the session changes.
        If dtrAddress.Rows.Count > 0 Then
            ' Each address field is filled only when it is blank and the client value is not null,
            ' so text the user already typed is never overwritten.
            If Trim(txtStreet.Text) = "" And Not IsDBNull(dtrAddress.Rows(0).Item("ClientStreet")) Then
                txtStreet.Text = CStr(dtrAddress.Rows(0).Item("ClientStreet"))
            End If
            If Trim(txtStreet2.Text) = "" And Not IsDBNull(dtrAddress.Rows(0).Item("ClientStreet2")) Then
                txtStreet2.Text = CStr(dtrAddress.Rows(0).Item("ClientStreet2"))
            End If
            If Trim(txtCity.Text) = "" And Not IsDBNull(dtrAddress.Rows(0).Item("ClientCity")) Then
                txtCity.Text = CStr(dtrAddress.Rows(0).Item("ClientCity"))
            End If

            If Trim(txtState.Text) = "" And Not IsDBNull(dtrAddress.Rows(0).Item("ClientState")) Then
                txtState.Text = CStr(dtrAddress.Rows(0).Item("ClientState"))
            End If

            If Trim(ZipTextBox.Text) = "" And Not IsDBNull(dtrAddress.Rows(0).Item("ClientZip")) Then
                ZipTextBox.Text = CStr(dtrAddress.Rows(0).Item("ClientZip"))
            End If

            If Trim(txtCountry.Text) = "" And Not IsDBNull(dtrAddress.Rows(0).Item("ClientCountry")) Then
                txtCountry.Text = CStr(dtrAddress.Rows(0).Item("ClientCountry"))
            End If
            ' Term and currency go to the session, not to form fields, and replace any earlier
            ' values whenever the client row has them.
            If Not IsDBNull(dtrAddress.Rows(0).Item("TermID")) Then
                Session("Proj_TermID") = dtrAddress.Rows(0).Item("TermID")
            End If

            If Not IsDBNull(dtrAddress.Rows(0).Item("CurrencyID")) Then
                Session("Proj_CurrencyID") = dtrAddress.Rows(0).Item("CurrencyID")
            End If
        End If

    End Sub
End Class
