' Fills the budget entry fields on this page from expense groups, activity groups, employees and
' fee schedules whenever one of the related dropdowns changes. Each change handler clears the
' competing employee or employee-group choice and may load an employee bill rate. It then calls
' fp_EFSExpGrp on the expense side or fp_SFS_ActGrp on the service side; these read the group
' description and scan the chosen fee schedule's detail rows for one that fits the current
' employee or employee group. A visible gridService marks service (activity) mode, and otherwise
' the expense path is used. The handlers share the class-level sSql, dt, cmd and dreader and the
' connection in Session("cnGlobal"), so each reader is closed and nulled before another method
' reuses them. Page_PreRender attaches the client script that drives the suggestion lists and
' popup pickers.
Imports System.Data.OleDb
Partial Class Budget
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState
    ''' <summary>
    ''' Shared by every handler below and overwritten on each use. A method must close dreader
    ''' before calling another method that reassigns cmd or dreader, and each method sets them to
    ''' Nothing after closing so its Finally block does not close them again.
    ''' </summary>
    Dim sSql As String
    Dim dt As DataTable
    Dim cmd As OleDbCommand
    Dim dreader As OleDbDataReader

    ''' <summary>
    ''' Its visibility marks service (activity) mode in the handlers below; while it is hidden they
    ''' take the expense path.
    ''' </summary>
    Protected WithEvents gridService As Global.System.Web.UI.WebControls.DataGrid
    Protected WithEvents lstEmp As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents txtCreatedby As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents ddEFS As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddSFS As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents chkShowVendors As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents txtEmp As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtact As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtExp As Global.System.Web.UI.WebControls.TextBox

    ''' <summary>
    ''' Loads the selected expense group's name into txtDesc, then cost, markup and the three tax
    ''' rates from the selected expense fee schedule. Does nothing while no expense group is chosen.
    ''' </summary>
    Private Sub fp_EFSExpGrp()
        If (ddXGID.SelectedValue <> "") Then
            txtExp.Text = ""
            sSql = "Select * from ExpenseGroup where XGID = ?"
            Try
                cmd = New OleDbCommand(sSql, Session("cnGlobal"))
                cmd.Parameters.AddWithValue("@XGID", ddXGID.SelectedValue)
                dreader = cmd.ExecuteReader()
                ' Each row overwrites txtDesc, so with several rows the last one wins; with no
                ' rows txtDesc keeps its previous text.
                While dreader.Read()
                    txtDesc.Text = dreader("XGName") & ""
                End While
                dreader.Close() : dreader = Nothing
                ' Defaults are set before the fee schedule scan, so if no schedule is chosen or no
                ' row matches, cost, markup and taxes stay at 0 and units stay at 1.
                txtUnit.Text = 1
                txtCost.Text = 0
                txtMU.Text = 0
                txtTax1.Text = 0
                txtTax2.Text = 0
                txtTax3.Text = 0
                txtDone.Text = 0

                If (ddEFS.SelectedValue <> "") Then
                    ' Single quotes in the schedule id are doubled so the id stays inside the SQL
                    ' string literal.
                    sSql = "Select ExpID,ExpCost,Amount,EmployeeID,FSExpMarkup,EGID,XGID,Tax1_Rate,Tax2_Rate,Tax3_Rate from FeeScheduleDetailExp where FSExpID = '" & ddEFS.SelectedValue.Replace("'", "''") & "'"
                    dt = GlobalProcedures.gf_GetDataTable(Session("CnGlobal"), sSql, 1, 10, Session("MaximumRecords"), True)
                    Dim iCount As Integer
                    iCount = dt.Rows.Count
                    If iCount > 0 Then
                        ' An OverflowException raised anywhere in this Try is caught by the first
                        ' Catch and ends the load silently, without the alert below.
                        Dim iTemp As Int16
                        iTemp = 0
                        While iTemp < iCount
                            Dim sTExpid As String = dt.Rows(iTemp).Item(0).ToString.Trim
                            Dim sTExpcost As String = dt.Rows(iTemp).Item(1).ToString
                            Dim sTAmount As String = dt.Rows(iTemp).Item(2).ToString()
                            Dim sTEmployeeID As String = dt.Rows(iTemp).Item(3).ToString.Trim
                            Dim sTFSExpMarkup As String = dt.Rows(iTemp).Item(4).ToString
                            Dim sTEGID As String = dt.Rows(iTemp).Item(5).ToString.Trim
                            Dim sTXGID As String = dt.Rows(iTemp).Item(6).ToString.Trim
                            Dim sTTax1 As String = dt.Rows(iTemp).Item(7).ToString
                            Dim sTTax2 As String = dt.Rows(iTemp).Item(8).ToString
                            Dim sTTax3 As String = dt.Rows(iTemp).Item(9).ToString
                            iTemp = iTemp + 1
                            ' A row applies when its group id equals the selected expense group
                            ' and either its employee id equals the typed employee or its
                            ' employee-group id equals the selected group; blank ids never match.
                            ' The loop does not stop on a match, so later matching rows overwrite
                            ' earlier ones: if rows costing 10 and then 12 both match, txtCost
                            ' ends as 12.
                            If ((sTEmployeeID = txtEmp.Text.Trim And sTEmployeeID <> "" And sTXGID = ddXGID.SelectedValue And sTXGID <> "") Or (sTEGID = ddEmpGroupId.SelectedValue And sTEGID <> "" And sTXGID = ddXGID.SelectedValue And sTXGID <> "")) Then
                                txtCost.Text = sTExpcost
                                txtMU.Text = sTFSExpMarkup
                                txtTax1.Text = sTTax1
                                txtTax2.Text = sTTax2
                                txtTax3.Text = sTTax3
                            End If
                        End While
                    End If

                    txtUnit.Text = 1
                    txtDone.Text = 0
                End If
            Catch ex As OverflowException
            Catch ex As Exception
                ' The type and key are fixed, so if several handlers fail in one request only the
                ' first alert is registered.
                Page.ClientScript.RegisterClientScriptBlock(GetType(Budget), "Fee Schedule Error", "<script language=Javascript> alert('The fee schedule values could not be loaded.'); </script>")
            Finally
                ' Runs on success and on failure; on the normal path the reader is already
                ' Nothing, so only the command is disposed here.
                If Not (cmd Is Nothing) Then
                    cmd.Dispose()
                    cmd = Nothing
                End If

                If Not (dreader Is Nothing) Then
                    dreader.Close()
                    dreader = Nothing
                End If
            End Try
        End If
    End Sub
    Protected Sub ddXGID_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddXGID.SelectedIndexChanged
        'getting Cost,Markup,Tax1,Tax2 and Tax3 when select Expense group
        fp_EFSExpGrp()
    End Sub

    ''' <summary>
    ''' Choosing an employee group clears the typed employee, so later scans match by group only. In
    ''' service mode, rate and hours are zeroed before fp_ActivityCode runs.
    ''' </summary>
    Protected Sub ddEmpGroupId_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddEmpGroupId.SelectedIndexChanged
        If (ddEmpGroupId.SelectedValue <> "") Then
            txtEmp.Text = ""
            If gridService.Visible = True Then
                txtRate.Text = 0
                txtHrs.Text = 0 '247
                fp_ActivityCode()
            Else
                fp_ExpenseCode()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Service-side counterpart of fp_EFSExpGrp. It loads the activity group description and the
    ''' bill rate from the selected service fee schedule. Unlike the expense side, it sets no
    ''' defaults first, so when no row matches, txtRate and txtHrs keep their previous values.
    ''' </summary>
    Private Sub fp_SFS_ActGrp()
        If (ddAGID.SelectedValue <> "") Then
            txtact.Text = ""
            sSql = "Select * from ActivityGroup where AGID = ?"
            Try
                cmd = New OleDbCommand(sSql, Session("cnGlobal"))
                cmd.Parameters.AddWithValue("@AGID", ddAGID.SelectedValue)
                dreader = cmd.ExecuteReader()
                While dreader.Read()
                    txtDesc.Text = dreader("AGDesc") & ""
                End While
                dreader.Close()
                dreader = Nothing

                If (ddSFS.SelectedValue <> "") Then
                    sSql = "Select ActivityID,FSBillRate,EmployeeID,EGID,AGID from FeeScheduleDetail where FSID = '" & ddSFS.SelectedValue.Replace("'", "''") & "'"
                    dt = GlobalProcedures.gf_GetDataTable(Session("CnGlobal"), sSql, 1, 10, Session("MaximumRecords"), True)
                    Dim iCount As Integer
                    iCount = dt.Rows.Count
                    If iCount > 0 Then
                        Dim iTemp As Int16
                        iTemp = 0
                        While iTemp < iCount
                            Dim sTActivityId As String = dt.Rows(iTemp).Item(0).ToString.Trim
                            Dim sTFSBillRate As String = dt.Rows(iTemp).Item(1).ToString
                            Dim sTEmployeeID As String = dt.Rows(iTemp).Item(2).ToString.Trim
                            Dim sTEGID As String = dt.Rows(iTemp).Item(3).ToString.Trim
                            Dim sTAGid As String = dt.Rows(iTemp).Item(4).ToString.Trim
                            iTemp = iTemp + 1
                            ' Same match rule as the expense scan, keyed on the activity group.
                            ' The last matching row's rate is kept, and hours are reset to 0 on
                            ' each match.
                            If ((sTEmployeeID = txtEmp.Text.Trim And sTEmployeeID <> "" And sTAGid = ddAGID.SelectedValue And sTAGid <> "") Or (sTEGID = ddEmpGroupId.SelectedValue And sTEGID <> "" And sTAGid = ddAGID.SelectedValue And sTAGid <> "")) Then
                                txtHrs.Text = 0
                                txtRate.Text = sTFSBillRate
                            End If
                        End While
                    End If
                End If


            Catch ex As OverflowException
            Catch ex As Exception
                Page.ClientScript.RegisterClientScriptBlock(GetType(Budget), "Fee Schedule Error", "<script language=Javascript> alert('The fee schedule values could not be loaded.'); </script>")
            Finally
                If Not (cmd Is Nothing) Then
                    cmd.Dispose()
                    cmd = Nothing
                End If

                If Not (dreader Is Nothing) Then
                    dreader.Close()
                    dreader = Nothing
                End If
            End Try
        End If
    End Sub

    Protected Sub ddAGID_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddAGID.SelectedIndexChanged
        'getting description when select activity group
        fp_SFS_ActGrp()
    End Sub

    ''' <summary>
    ''' Clears the entry fields through fp_CancelBud first, then starts a new expense or activity
    ''' line depending on which grid is showing.
    ''' </summary>
    Protected Sub cmdNew_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdNew.Click
        fp_CancelBud()
        If GridExpense.Visible = True Then fp_AddExpense() Else fp_AddActivity()
    End Sub

    Protected Sub lnkHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkHelp.Click
    End Sub

    Protected Sub Page_LoadComplete(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Runs on every request, so the client-side attributes are applied again after each postback.
    ''' </summary>
    Protected Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Typing in these boxes calls the GetItems script to fill the lstMatch suggestion list.
        ' Browser autocomplete is turned off so its own dropdown does not compete with that list.
        txtEmp.Attributes.Add("onkeyup", "javascript:GetItems(this,'lstMatch',event)")
        txtEmp.Attributes.Add("autocomplete", "off")
        txtact.Attributes.Add("onkeyup", "javascript:GetItems(this,'lstMatch',event)")
        txtact.Attributes.Add("autocomplete", "off")
        txtExp.Attributes.Add("onkeyup", "javascript:GetItems(this,'lstMatch',event)")
        txtExp.Attributes.Add("autocomplete", "off")

        txtCreatedby.Attributes.Add("onkeyup", "javascript:GetItems(this,'lstMatch',event)")
        txtCreatedby.Attributes.Add("autocomplete", "off")
        txtCreatedby.Attributes.Add("onblur", "javascript:hideListbox('lstMatch','txtCreatedby')")

        ' The vendor checkbox changes the query string of both employee pickers together, so
        ' txtEmp and txtCreatedby always open the same kind of list.
        If (chkShowVendors.Checked = True) Then
            lnkEmpList.Attributes.Add("href", "javascript:var Nwnd= window.open('../TimeExpense/frmList.aspx?txtBx=2&ReqObj=1&reqtextbxName=txtEmp&flts=True','List_Form','status=0,top=20,left=70,toolbar=0,width=720,height=580,scrollbars=1,resizable=0');Nwnd.focus();")
            lstEmp.Attributes.Add("href", "javascript:var Nwnd= window.open('../TimeExpense/frmList.aspx?txtBx=2&ReqObj=1&reqtextbxName=txtCreatedby&flts=True','List_Form','status=0,top=20,left=70,toolbar=0,width=720,height=580,scrollbars=1,resizable=0');Nwnd.focus();")
        Else
            lnkEmpList.Attributes.Add("href", "javascript:var Nwnd= window.open('../TimeExpense/frmList.aspx?txtBx=1&ReqObj=0&reqtextbxName=txtEmp&flts=True','List_Form','status=0,top=20,left=70,toolbar=0,width=720,height=580,scrollbars=1,resizable=0');Nwnd.focus();")
            lstEmp.Attributes.Add("href", "javascript:var Nwnd= window.open('../TimeExpense/frmList.aspx?txtBx=1&ReqObj=0&reqtextbxName=txtCreatedby&flts=True','List_Form','status=0,top=20,left=70,toolbar=0,width=720,height=580,scrollbars=1,resizable=0');Nwnd.focus();")
        End If

        lnkActList.Attributes.Add("href", "javascript:var Nwnd= window.open('../TimeExpense/frmList.aspx?txtBx=3&ReqObj=&CRul=True&reqtextbxName=txtact&flts=True','List_Form','status=0,top=20,left=70,toolbar=0,width=720,height=580,scrollbars=1,resizable=0');Nwnd.focus();")
        lnkExpList.Attributes.Add("href", "javascript:var Nwnd= window.open('../TimeExpense/frmList.aspx?txtBx=4&ReqObj=&CRul=True&reqtextbxName=txtExp&flts=True','List_Form','status=0,top=20,left=70,toolbar=0,width=720,height=580,scrollbars=1,resizable=0');Nwnd.focus();")
        ' Clicking a picker link sets Hidden2 to 1. When one of the three textboxes next gains
        ' focus with that flag set, it posts back under its own name, so the server can act on
        ' that textbox after the popup closes.
        lnkEmpList.Attributes.Add("onclick", "document.getElementById('Hidden2').value=1;")
        lnkActList.Attributes.Add("onclick", "document.getElementById('Hidden2').value=1;")
        lnkExpList.Attributes.Add("onclick", "document.getElementById('Hidden2').value=1;")
        txtact.Attributes.Add("onfocus", "if( document.getElementById('Hidden2').value==1) __doPostBack('txtact','');")
        txtExp.Attributes.Add("onfocus", "if( document.getElementById('Hidden2').value==1) __doPostBack('txtExp','');")
        txtEmp.Attributes.Add("onfocus", "if( document.getElementById('Hidden2').value==1) __doPostBack('txtEmp','');")
        txtEmp.Attributes.Add("onblur", "javascript:hideListbox('lstMatch','txtEmp')")
        txtact.Attributes.Add("onblur", "javascript:hideListbox('lstMatch','txtact')")
        txtExp.Attributes.Add("onblur", "javascript:hideListbox('lstMatch','txtExp')")
    End Sub

    Protected Sub Page_PreRenderComplete(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Handles a change of expense fee schedule, and a typed employee takes precedence. The
    ''' employee group is cleared, and in service mode the employee's bill rate is loaded before the
    ''' activity codes; otherwise the expense codes are refreshed. The group fields are then
    ''' reloaded through fp_EFSExpGrp.
    ''' </summary>
    Protected Sub ddEFS_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If txtEmp.Text <> "" Then
            ddEmpGroupId.SelectedValue = ""
            Try
                If gridService.Visible = True Then
                    sSql = "Select * from Employee where EmployeeID = ?"
                    cmd = New OleDbCommand(sSql, Session("cnGlobal"))
                    cmd.Parameters.AddWithValue("@EmployeeID", txtEmp.Text.Trim)
                    dreader = cmd.ExecuteReader()
                    While dreader.Read()
                        ' The last row wins; if the employee is not found, txtRate keeps its prior
                        ' value.
                        txtRate.Text = dreader("EmpBillRate") & ""
                    End While
                    txtHrs.Text = 0
                    ' Closed and cleared here so fp_ActivityCode can reuse cmd and dreader, and
                    ' the Finally block then finds nothing to close.
                    cmd.Dispose()
                    cmd = Nothing
                    dreader.Close()
                    dreader = Nothing
                    fp_ActivityCode()
                Else
                    fp_ExpenseCode()
                End If
            Catch ex As Exception
                Page.ClientScript.RegisterClientScriptBlock(GetType(Budget), "Fee Schedule Error", "<script language=Javascript> alert('The fee schedule values could not be loaded.'); </script>")
                ' The Finally block still runs, but the group step and the fp_EFSExpGrp reload
                ' below are skipped.
                Exit Sub
            Finally
                If Not (cmd Is Nothing) Then
                    cmd.Dispose()
                    cmd = Nothing
                End If

                If Not (dreader Is Nothing) Then
                    dreader.Close()
                    dreader = Nothing
                End If
            End Try
        End If

        ' Can only be true when txtEmp was empty on entry, because a typed employee cleared the
        ' group above.
        If (ddEmpGroupId.SelectedValue <> "") Then
            txtEmp.Text = ""
            fp_ExpenseCode()
        End If

        ' Runs on both the employee path and the group path, after the codes are refreshed, so
        ' cost and taxes come from the newly chosen schedule.
        fp_EFSExpGrp()
    End Sub

    ''' <summary>
    ''' Service fee schedule counterpart of ddEFS_SelectedIndexChanged, ending in fp_SFS_ActGrp.
    ''' When an employee group is selected, it also zeroes rate and hours before loading the
    ''' activity codes.
    ''' </summary>
    Protected Sub ddSFS_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If txtEmp.Text <> "" Then
            ddEmpGroupId.SelectedValue = ""
            Try
                If gridService.Visible = True Then
                    sSql = "Select * from Employee where EmployeeID = ?"
                    cmd = New OleDbCommand(sSql, Session("cnGlobal"))
                    cmd.Parameters.AddWithValue("@EmployeeID", txtEmp.Text.Trim)
                    dreader = cmd.ExecuteReader()
                    While dreader.Read()
                        txtRate.Text = dreader("EmpBillRate") & ""
                    End While
                    txtHrs.Text = 0
                    cmd.Dispose()
                    cmd = Nothing
                    dreader.Close()
                    dreader = Nothing
                    fp_ActivityCode()
                Else
                    fp_ExpenseCode()
                End If
            Catch ex As Exception
                Page.ClientScript.RegisterClientScriptBlock(GetType(Budget), "Fee Schedule Error", "<script language=Javascript> alert('The fee schedule values could not be loaded.'); </script>")
                Exit Sub
            Finally
                If Not (cmd Is Nothing) Then
                    cmd.Dispose()
                    cmd = Nothing
                End If

                If Not (dreader Is Nothing) Then
                    dreader.Close()
                    dreader = Nothing
                End If
            End Try
        End If
        ' As in the expense handler, true only if no employee was typed, since a typed employee
        ' cleared the group above.
        If (ddEmpGroupId.SelectedValue <> "") Then
            txtEmp.Text = ""
            txtRate.Text = 0
            txtHrs.Text = 0
            fp_ActivityCode()
        End If
        fp_SFS_ActGrp()
    End Sub
End Class
