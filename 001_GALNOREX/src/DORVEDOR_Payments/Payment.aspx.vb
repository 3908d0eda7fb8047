Imports System.Data.OleDb
Imports GALNOREX.BQENUMS
Imports System.Web.UI
Imports System.Web.UI.WebControls
Namespace DORVEDOR_Payments
''' <summary>
''' Payment entry page. The user picks a client, project or invoice through ddViewBy, which are
''' indexes 0, 1 and 2. The page lists open invoices in grdApplyPayments and past payments in
''' gridPreviousPayments. Saving writes the checked invoice applications and any unapplied remainder
''' through Obj_DL_Payment. A per-user flag string in Session("PaymentSecurity") decides access and
''' which buttons are enabled.
''' </summary>
Public Class Payment
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState
    Protected da_applypayments As OleDbDataAdapter
    Protected da_Transaction As OleDbDataAdapter
    Protected cb_Transaction As OleDbCommandBuilder

    ''' <summary>
    ''' Business-layer object rebuilt on every request in Page_Load. One call sets its filter
    ''' properties (ViewBy, ClientID, ProjectID, ShowActiveOnly and so on) and the next call reads
    ''' them, so the order of assignments before each Get or Retrieve call decides what comes back.
    ''' </summary>
    Protected Obj_BL_Payment As BQENUMS.BL_Payments
    ''' <summary>
    ''' Only SavePayment sets this, when a retainer amount is too large. The page object is new for
    ''' each request, so it only tells Page_PreRender of the same request to keep the adjusted
    ''' txtAmount instead of blanking it.
    ''' </summary>
    Protected obj_PM As Boolean = False
    ''' <summary>
    ''' Set when a previous payment is picked. Page_PreRender reads it in the same request to zero
    ''' txtrem and txtBalance and lock auto-apply, then resets it.
    ''' </summary>
    Protected obj_PreviousPayment As Boolean = False
    ''' <summary>
    ''' Data-layer object, also rebuilt per request. It carries the payment being saved or deleted,
    ''' and its PayAmtApplied and TotalPaid are set across calls in SavePayment and
    ''' SavePmntTransactionTable.
    ''' </summary>
    Protected Obj_DL_Payment As DL_Payments
#Region "Web Form Designer Generated Code"

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Runs on every request before any control event handler. It builds both payment objects, so
    ''' every handler below depends on this having run first.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        If Session("ID") <> Session.SessionID Then
            Me.MaintainScrollPositionOnPostBack = False
            Response.Write("<center><font face=Arial><b>Session has been expired<br>Please login again.")
            Response.End()
        End If

        Obj_BL_Payment = New BQENUMS.BL_Payments(CType(Session("gs_ConnectString"), String))

        Obj_DL_Payment = New DL_Payments(CType(Session("gs_ConnectString"), String))
        ' "JET" in any letter case selects the Access database type; every other provider string
        ' falls through to SQL.
        If Session("gs_DataProvider").ToUpper = "JET" Then
            Obj_BL_Payment.DatabaseType = BQENUMS.DORVEDOR_DataBaseType.MSAccess
        Else
            Obj_BL_Payment.DatabaseType = BQENUMS.DORVEDOR_DataBaseType.SQL
        End If
        'Data Preservation
        If Not Request.Form("lblprojname") Is Nothing Then
            lblprojname.Text = Server.HtmlEncode(Request.Form("lblprojname"))
        End If
        If Not Request.Form("txtrem") Is Nothing Then
            txtrem.Text = Request.Form("txtrem")
        End If

        ' First load only: list sources and the security string are filled once, and later
        ' requests use what was kept in session and view state.
        If Not Page.IsPostBack Then
            AddAttributesToControls()
            lstbxReference.DataSource = Obj_BL_Payment.GetReferences()
            lstbxReference.DataBind()
            lstbxmemo.DataSource = Obj_BL_Payment.GetMemo()
            lstbxmemo.DataBind()

            ' ShowActiveOnly serves both the client and project lookups. It is set from the client
            ' checkbox before GetClients, then reset from the project checkbox before the project
            ' lookup further down.
            If chkShowActiveClientOnly.Checked Then
                Obj_BL_Payment.ShowActiveOnly = True
            Else
                Obj_BL_Payment.ShowActiveOnly = False
            End If
            Session("PayClients") = Obj_BL_Payment.GetClients
            If chkShowActiveProjectIDonly.Checked Then
                Obj_BL_Payment.ShowActiveOnly = True
            Else
                Obj_BL_Payment.ShowActiveOnly = False
            End If
            ' Client view is the default on first load, so the project-only filter starts
            ' disabled.
            chkShowActiveProjectIDonly.Enabled = False
            GridPLoad(BQENUMS.DORVEDOR_ViewBY.Client)
            GridPreviousPaymentsLoad(BQENUMS.DORVEDOR_ViewBY.Client)
            ' GetPaymentSecurity must run before the Substring(4, 1) test below, because it fills
            ' Session("PaymentSecurity"). For a user whose flag 0 is "0" it ends the response
            ' here.
            GetPaymentSecurity(Session("gs_UserID").ToUpper)
            UIChange(False)
            ' Flag 4 set to "0" limits the project list to the current user's projects. For
            ' example, "11111" lists all projects, while "11110" passes the upper-cased user ID as
            ' EmployeeID.
            If DirectCast(Session("PaymentSecurity"), String).Substring(4, 1) = "0" Then
                Obj_BL_Payment.RetrieveEmployeeProjectsOnly = True
                Obj_BL_Payment.EmployeeID = Session("gs_UserID").ToUpper
                Session("PayProjects") = Obj_BL_Payment.GetProjects
            Else
                Session("PayProjects") = Obj_BL_Payment.GetProjects
            End If
        End If

    End Sub
    ''' <summary>
    ''' Headers are rewritten on every bind so the client column shows the custom client label held
    ''' in session.
    ''' </summary>
    Private Sub gridPreviousPayments_DataBinding(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles gridPreviousPayments.DataBinding
        InitializeLayoutGridPayment()
    End Sub

    ''' <summary>
    ''' Rebinds the grid at the new page. Clearing the selection stops a row index from the old page
    ''' staying selected on the new one.
    ''' </summary>
    Private Sub grdApplyPayments_PageIndexChanged(ByVal source As System.Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles grdApplyPayments.PageIndexChanged
        grdApplyPayments.CurrentPageIndex = e.NewPageIndex
        RefreshGridP()
        grdApplyPayments.SelectedIndex = -1
    End Sub

    ''' <summary>
    ''' Runs on each request when the dropdown loads. The first two item captions always follow the
    ''' session's custom labels, and the lookups usable in the current view are set before the
    ''' postback events fire.
    ''' </summary>
    Protected Sub ddViewBy_Load(ByVal sender As Object, ByVal e As EventArgs) Handles ddViewBy.Load
        Me.ddViewBy.Items(0).Text = Session("Client_CustomLabel")
        Me.ddViewBy.Items(1).Text = Session("gs_Project_CusLabels_0")
        If ddViewBy.SelectedIndex = 0 Then
            Me.lblClient_Inv_ID.Text = Session("Client_CustomLabel") & " ID"
            txtProjectID.Enabled = True
            lstproject.Enabled = True
            lstclient.Enabled = True
        ElseIf ddViewBy.SelectedIndex = 1 Then
            txtProjectID.Enabled = True
            lstproject.Enabled = True
            lstclient.Enabled = False
            txtInv_ClientID.Enabled = False
        ElseIf ddViewBy.SelectedIndex = 2 Then
            Me.lblClient_Inv_ID.Text = "Invoice #"
            txtProjectID.Enabled = False
            lstproject.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Switching view clears both ID boxes, so a client ID is never carried over as an invoice
    ''' number or the reverse. It then reloads the lookups and grids for the new view.
    ''' </summary>
    Private Sub ddViewBy_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddViewBy.SelectedIndexChanged
        txtProjectID.Text = String.Empty
        txtInv_ClientID.Text = String.Empty
        If ddViewBy.SelectedIndex = 0 Then
            chkShowActiveClientOnly.Enabled = True
            chkShowActiveProjectIDonly.Enabled = False
            txtInv_ClientID.Enabled = True
            txtProjectID.Enabled = True
            If chkShowActiveClientOnly.Checked Then
                Obj_BL_Payment.ShowActiveOnly = True
            Else
                Obj_BL_Payment.ShowActiveOnly = False
            End If

            Session("PayClients") = Obj_BL_Payment.GetClients
            Me.lblClient_Inv_ID.Text = Session("Client_CustomLabel") & " ID"
            GridPLoad(BQENUMS.DORVEDOR_ViewBY.Client)
            GridPreviousPaymentsLoad(BQENUMS.DORVEDOR_ViewBY.Client)
        ElseIf ddViewBy.SelectedIndex = 1 Then
            chkShowActiveClientOnly.Enabled = False
            chkShowActiveProjectIDonly.Enabled = True
            txtInv_ClientID.Enabled = False
            lstclient.Enabled = False
            If chkShowActiveProjectIDonly.Checked Then
                Obj_BL_Payment.ShowActiveOnly = True
            Else
                Obj_BL_Payment.ShowActiveOnly = False
            End If
            ' Same employee restriction as on first load: flag 4 "0" means only the current user's
            ' projects are listed.
            If DirectCast(Session("PaymentSecurity"), String).Substring(4, 1) = "0" Then
                Obj_BL_Payment.RetrieveEmployeeProjectsOnly = True
                Obj_BL_Payment.EmployeeID = Session("gs_UserID").ToUpper
                Session("PayProjects") = Obj_BL_Payment.GetProjects
            Else
                Session("PayProjects") = Obj_BL_Payment.GetProjects
            End If
            GridPLoad(BQENUMS.DORVEDOR_ViewBY.Project)
            GridPreviousPaymentsLoad(BQENUMS.DORVEDOR_ViewBY.Project)
            ' The label can still read "Invoice #" after coming from invoice view; in that case
            ' the project box stays disabled.
            If Me.lblClient_Inv_ID.Text = "Invoice #" Then
                txtProjectID.Enabled = False
            Else
                txtProjectID.Enabled = True
            End If
        ElseIf ddViewBy.SelectedIndex = 2 Then
            chkShowActiveClientOnly.Enabled = False
            chkShowActiveProjectIDonly.Enabled = False
            txtInv_ClientID.Enabled = True
            lstclient.Enabled = True
            ' Invoice view loads only the apply grid; the previous-payments grid is not reloaded
            ' here.
            Session("PayInvoices") = Obj_BL_Payment.GetInvoiceNumbers
            Me.lblClient_Inv_ID.Text = "Invoice #"
            GridPLoad(BQENUMS.DORVEDOR_ViewBY.Invoice)
        End If
    End Sub

    ''' <summary>
    ''' Only refreshes the cached client list used by the lookup; neither grid is reloaded.
    ''' </summary>
    Private Sub chkShowActiveClientOnly_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkShowActiveClientOnly.CheckedChanged
        If chkShowActiveClientOnly.Checked Then
            Obj_BL_Payment.ShowActiveOnly = True
        Else
            Obj_BL_Payment.ShowActiveOnly = False
        End If
        Session("PayClients") = Obj_BL_Payment.GetClients
        Me.lblClient_Inv_ID.Text = Session("Client_CustomLabel") & " ID"
    End Sub

    ''' <summary>
    ''' Rebuilds the cached project list under the new active filter, keeping the employee
    ''' restriction from security flag 4.
    ''' </summary>
    Private Sub chkShowActiveProjectIDonly_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkShowActiveProjectIDonly.CheckedChanged
        If chkShowActiveProjectIDonly.Checked Then
            Obj_BL_Payment.ShowActiveOnly = True
        Else
            Obj_BL_Payment.ShowActiveOnly = False
        End If
        If DirectCast(Session("PaymentSecurity"), String).Substring(4, 1) = "0" Then
            Obj_BL_Payment.RetrieveEmployeeProjectsOnly = True
            Obj_BL_Payment.EmployeeID = Session("gs_UserID").ToUpper
            Session("PayProjects") = Obj_BL_Payment.GetProjects
        Else
            Session("PayProjects") = Obj_BL_Payment.GetProjects
        End If
    End Sub
    ''' <summary>
    ''' Previous payments are reloaded only in client and project view; in invoice view the page
    ''' index changes but nothing is rebound.
    ''' </summary>
    Private Sub gridPreviousPayments_PageIndexChanged(ByVal source As System.Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles gridPreviousPayments.PageIndexChanged
        gridPreviousPayments.CurrentPageIndex = e.NewPageIndex
        If ddViewBy.SelectedIndex = 0 Then
            GridPreviousPaymentsLoad(BQENUMS.DORVEDOR_ViewBY.Client)
        ElseIf ddViewBy.SelectedIndex = 1 Then
            GridPreviousPaymentsLoad(BQENUMS.DORVEDOR_ViewBY.Project)
        End If
        gridPreviousPayments.SelectedIndex = -1
        ' Other handlers hide this grid with the CSS visibility style, so paging sets it visible
        ' again explicitly.
        gridPreviousPayments.Style("visibility") = "visible"
    End Sub

    ''' <summary>
    ''' On Error Resume Next skips any failing statement, such as CDbl on a Balance cell that is not
    ''' numeric, and carries on with the next one for that row.
    ''' </summary>
    Private Sub grdApplyPayments_ItemDataBound(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles grdApplyPayments.ItemDataBound
        On Error Resume Next
        Select Case e.Item.ItemType
            Case ListItemType.AlternatingItem, ListItemType.EditItem, ListItemType.Item
                If e.Item.FindControl("chkSelInv") IsNot Nothing Then
                    ' Cells(8) is the Balance column. The client function gets the checkbox, the
                    ' invoice balance, the current unapplied amount from txtrem, and the two input
                    ' boxes it fills.
                    CType(e.Item.FindControl("chkSelInv"), CheckBox).Attributes.Add("onclick", "javascript:CheckApplyPayment('" & CType(e.Item.FindControl("chkSelInv"), CheckBox).ClientID & "','" & CDbl(e.Item.Cells(8).Text) & "', document.getElementById('txtrem').value,'" & CType(e.Item.FindControl("txtAmntApp"), TextBox).ClientID & "','" & CType(e.Item.FindControl("txtLateFeeApp"), TextBox).ClientID & "');")
                End If
                If e.Item.FindControl("txtAmntApp") IsNot Nothing Then
                    ' Both change and keyup call calculate, so totals update while typing as well
                    ' as on leaving the box.
                    CType(e.Item.FindControl("txtAmntApp"), TextBox).Attributes.Add("onchange", "javascript:calculate()")
                    CType(e.Item.FindControl("txtAmntApp"), TextBox).Attributes.Add("onkeyup", "javascript:calculate()")
                End If
                If e.Item.FindControl("txtLateFeeApp") IsNot Nothing Then
                    CType(e.Item.FindControl("txtLateFeeApp"), TextBox).Attributes.Add("onchange", "javascript:calculate()")
                    CType(e.Item.FindControl("txtLateFeeApp"), TextBox).Attributes.Add("onkeyup", "javascript:calculate()")
                End If
        End Select
    End Sub


    ''' <summary>
    ''' btnSave and lnkSave run the same steps. New is re-enabled whatever the outcome, but the
    ''' inputs are cleared and Save disabled only when SavePayment returns True.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnSave.Click
        btnNew.Enabled = True
        lnkNew.Enabled = True
        If SavePayment() Then
            txtAmount.Text = String.Empty
            btnSave.Enabled = False
            lnkSave.Enabled = False
            txtReference.Text = String.Empty
            txtrem.Text = String.Empty
            txtPreviousPayment.Text = String.Empty
            txtMemo.Text = String.Empty
        End If
    End Sub
    ''' <summary>
    ''' Link version of the save handler; its steps match the image-button one above, so a change to
    ''' one needs the same change in the other.
    ''' </summary>
    Protected Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkSave.Click
        btnNew.Enabled = True
        lnkNew.Enabled = True
        If SavePayment() Then
            txtAmount.Text = String.Empty
            btnSave.Enabled = False
            lnkSave.Enabled = False
            txtReference.Text = String.Empty
            txtrem.Text = String.Empty
            txtPreviousPayment.Text = String.Empty
            txtMemo.Text = String.Empty
        End If
    End Sub
    ''' <summary>
    ''' Delete works on the payment id kept in session when a previous payment was selected; see
    ''' DeletePayment.
    ''' </summary>
    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnDelete.Click
        DeletePayment()
    End Sub
    Protected Sub lnkDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkDelete.Click
        DeletePayment()
    End Sub
    ''' <summary>
    ''' Loads the picked previous payment into the form read-only. The cell values fill the inputs,
    ''' and the id goes into both the data object and Session("PrevPayID") so a later Delete request
    ''' can find it.
    ''' </summary>
    Private Sub gridPreviousPayments_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles gridPreviousPayments.SelectedIndexChanged
        obj_PreviousPayment = True
        Obj_DL_Payment.PreviousPayId = gridPreviousPayments.SelectedItem.Cells(7).Text
        Session("PrevPayID") = gridPreviousPayments.SelectedItem.Cells(7).Text
        txtPreviousPayment.Text = gridPreviousPayments.SelectedItem.Cells(2).Text
        Payment_DateControl.PDate = CDate(gridPreviousPayments.SelectedItem.Cells(4).Text)
        ' A blank DataGrid cell renders as "&nbsp;", so that text means no value and the box is
        ' left as it is.
        If gridPreviousPayments.SelectedItem.Cells(8).Text <> "&nbsp;" Then
            txtReference.Text = gridPreviousPayments.SelectedItem.Cells(8).Text
        End If
        If gridPreviousPayments.SelectedItem.Cells(10).Text <> "&nbsp;" Then
            txtMemo.Text = gridPreviousPayments.SelectedItem.Cells(10).Text
        End If
        If gridPreviousPayments.SelectedItem.Cells(6).Text <> "&nbsp;" Then
            txtAmount.Text = gridPreviousPayments.SelectedItem.Cells(6).Text
        End If
        ' The stored method code "A" selects the item at index 9. Any other code is taken as a
        ' one-based number, so "3" selects index 2; a code that is not a number makes CInt throw
        ' here.
        Select Case gridPreviousPayments.SelectedItem.Cells(9).Text
            Case "A"
                ddPayMethod.SelectedIndex = 9
            Case Else
                ddPayMethod.SelectedIndex = CInt(gridPreviousPayments.SelectedItem.Cells(9).Text) - 1
        End Select

        Obj_DL_Payment.ViewBy = BQENUMS.DORVEDOR_ViewBY.Client
        If txtInv_ClientID.Text <> String.Empty Then
            Obj_DL_Payment.ClientID = txtInv_ClientID.Text.Trim
        End If
        If txtProjectID.Text <> String.Empty Then
            Obj_DL_Payment.ProjectID = txtProjectID.Text.Trim
        End If
        ' Asks the data layer for the retainer amount applied, filtered by client and project when
        ' the boxes hold values, and puts it in a label for client script.
        Dim pp As Double = Obj_DL_Payment.GetRetainerPaymentApplied
        lblJsRtn.Text = pp
        ' Flag 2 "1" allows delete. When security is on, Page_PreRender applies the same flag
        ' again later in the request.
        If DirectCast(Session("PaymentSecurity"), String).Substring(2, 1) = "0" Then
            lnkDelete.Enabled = False
            btnDelete.Enabled = False
        Else
            lnkDelete.Enabled = True
            btnDelete.Enabled = True
        End If
        ' Every input that would change the payment is disabled, leaving Cancel and, if allowed,
        ' Delete as the ways out of this state.
        chkApplyRet.Enabled = False
        txtMemo.Enabled = False
        lstbxmemo.Enabled = False
        txtAmount.Enabled = False
        ddPayMethod.Enabled = False
        txtReference.Enabled = False
        lstbxReference.Enabled = False
        btnNew.Enabled = False
        lnkNew.Enabled = False
        btnSave.Enabled = False
        lnkSave.Enabled = False
        btnCancel.Enabled = True
        lnkCancel.Enabled = True
        chkAutoApply.Checked = False
        chkAutoApply.Enabled = False
        ' The list is hidden again so the selected payment shows only in the form.
        gridPreviousPayments.Style("visibility") = "hidden"
    End Sub
    Private Sub chkHidePaidInvoices_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkHidePaidInvoices.CheckedChanged
        RefreshGridP()
    End Sub

    ''' <summary>
    ''' Headers are set just before render so they follow the session labels even when the grid was
    ''' bound in an earlier handler.
    ''' </summary>
    Private Sub grdApplyPayments_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdApplyPayments.PreRender
        InitializeLayoutGridInvoices()
    End Sub

    ''' <summary>
    ''' Drops the security string so a return to the page must fetch it again, then asks the browser
    ''' to run LogoutNavigator.
    ''' </summary>
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnClose.Click
        Me.Page.Dispose()
        Session("PaymentSecurity") = Nothing
        Me.Page.ClientScript.RegisterStartupScript(GetType(Payment), "Alert Message", "<script language=Javascript> LogoutNavigator(); </script>")
    End Sub

    Private Sub lnkclose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkClose.Click
        Me.Page.Dispose()
        Session("PaymentSecurity") = Nothing
        Me.Page.ClientScript.RegisterStartupScript(GetType(Payment), "Alert Message", "<script language=Javascript> LogoutNavigator(); </script>")
    End Sub
    ''' <summary>
    ''' Unlike btnNew_Click, this does not reset the apply-retainer checkbox.
    ''' </summary>
    Private Sub lnkNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkNew.Click
        UIChange(True)
        btnSave.Enabled = True
        lnkSave.Enabled = True
        btnCancel.Enabled = True
        lnkCancel.Enabled = True
    End Sub

    Private Sub btnNew_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnNew.Click
        UIChange(True)
        btnSave.Enabled = True
        lnkSave.Enabled = True
        btnCancel.Enabled = True
        lnkCancel.Enabled = True
        chkApplyRet.Checked = False
        chkApplyRet.Enabled = True
    End Sub

    ''' <summary>
    ''' Save is re-enabled only if security flag 1 is "1". When security is on, Page_PreRender
    ''' recomputes it from flags 1 and 3 afterward.
    ''' </summary>
    Private Sub lnkcancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkCancel.Click
        If DirectCast(Session("PaymentSecurity"), String).Substring(1, 1) = "1" Then

            btnSave.Enabled = True
            lnkSave.Enabled = True
        Else
            btnSave.Enabled = False
            lnkSave.Enabled = False
        End If

        ' Resets the form to a new-payment state: today's date, hidden apply grid, inputs enabled,
        ' and both ID boxes cleared.
        Payment_DateControl.PDate = Now.ToShortDateString
        grdApplyPayments.Visible = False
        txtMemo.Enabled = True
        lstbxmemo.Enabled = True
        txtAmount.Enabled = True
        ddPayMethod.Enabled = True
        txtReference.Enabled = True
        lstbxReference.Enabled = True
        txtProjectID.Text = String.Empty
        txtInv_ClientID.Text = String.Empty
        chkApplyRet.Checked = False
        chkApplyRet.Enabled = True

        txtPreviousPayment.Text = ""
        btnNew.Enabled = True
        lnkNew.Enabled = True
        btnCancel.Enabled = False
        lnkCancel.Enabled = False
        UIChange(False)
    End Sub

    ''' <summary>
    ''' Same as lnkcancel_Click except that it also resets the auto-apply checkbox. DeletePayment
    ''' calls this with Nothing arguments, which the body never reads.
    ''' </summary>
    Private Sub btncancel_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnCancel.Click
        If DirectCast(Session("PaymentSecurity"), String).Substring(1, 1) = "1" Then

            btnSave.Enabled = True
            lnkSave.Enabled = True
        Else
            btnSave.Enabled = False
            lnkSave.Enabled = False
        End If

        Payment_DateControl.PDate = Now.ToShortDateString
        grdApplyPayments.Visible = False
        txtMemo.Enabled = True
        lstbxmemo.Enabled = True
        txtAmount.Enabled = True
        ddPayMethod.Enabled = True
        txtReference.Enabled = True
        lstbxReference.Enabled = True
        txtProjectID.Text = String.Empty
        txtInv_ClientID.Text = String.Empty
        chkApplyRet.Checked = False
        chkApplyRet.Enabled = True
        chkAutoApply.Checked = False
        chkAutoApply.Enabled = True
        txtPreviousPayment.Text = ""
        btnNew.Enabled = True
        lnkNew.Enabled = True
        btnCancel.Enabled = False
        lnkCancel.Enabled = False
        UIChange(False)
    End Sub

    ''' <summary>
    ''' Both print controls open the same report through GlobalProcedures, passing the current
    ''' session and page.
    ''' </summary>
    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnPrint.Click
        GlobalProcedures.gp_OpenReport("Account Transaction Details", Session, Me.Page, True, False)
    End Sub

    Private Sub lnkPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkPrint.Click
        GlobalProcedures.gp_OpenReport("Account Transaction Details", Session, Me.Page, True, False)
    End Sub

    ''' <summary>
    ''' Runs after all control events, so what it sets wins over the handlers: security flags
    ''' re-enable or disable buttons, and labels are re-read from session.
    ''' </summary>
    Private Sub Page_PreRender(ByVal sender As Object, ByVal e As EventArgs) Handles Me.PreRender
        SetPaymentSecurity()
        lblProjectID.Text = Session("gs_Project_CusLabels_0") & " ID"
        Me.lblClient_Inv_ID.Text = Session("Client_CustomLabel") & " ID"
        lblClientRetainerAvailable.Text = Session("Client_CustomLabel") & " Retainer Available"
        lblProjectRetainerAvailable.Text = Session("gs_Project_CusLabels_0") & " Retainer Available"
        ' txtAmount is blanked unless a retainer adjustment or a previous-payment pick in this
        ' request needs its value shown.
        If obj_PM = False And obj_PreviousPayment = False Then
            txtAmount.Text = String.Empty
        End If

        chkAutoApply.Checked = False
        chkAutoApply.Enabled = True
        ' Normally txtrem copies txtAmount as it stands after the check above, so it is empty
        ' unless obj_PM kept the adjusted amount. After a previous-payment pick, remainder and
        ' balance show 0 and the flag is reset.
        If obj_PreviousPayment = False Then
            txtrem.Text = txtAmount.Text
        Else
            txtrem.Text = "0"
            txtBalance.Text = "0"
            chkAutoApply.Checked = False
            chkAutoApply.Enabled = False
            obj_PreviousPayment = False
        End If
        chkShowActiveClientOnly.ToolTip = "Choose the " & Session("Client_CustomLabel") & "Status."
        chkShowActiveProjectIDonly.ToolTip = "Choose the " & Session("gs_Project_CusLabels_0") & "Status."
        Me.ddViewBy.Items(0).Text = Session("Client_CustomLabel")
        Me.ddViewBy.Items(1).Text = Session("gs_Project_CusLabels_0")
        If ddViewBy.SelectedIndex = 0 Then
            Me.lblClient_Inv_ID.Text = Session("Client_CustomLabel") & " ID"
            ' With a client ID, the project lookup is filtered to that client. The ID goes through
            ' JsStringContent so a quote or other symbol in it cannot end the script string it
            ' sits in.
            If txtInv_ClientID.Text <> "" Then
                lstproject.Attributes.Add("href", "javascript:var Nwnd= window.open('../TimeExpense/frmList.aspx?txtBx=1&ReqObj=1&reqtextbxName=txtProjectID&CRul=True&flts=False&CLPS=True&ClntID='+escape('" & JsStringContent(txtInv_ClientID.Text) & "'),'List_Form','status=1,top=20,left=70,toolbar=0,width=720,height=580,scrollbars=1,resizable=0');Nwnd.focus();")
            Else
                lstproject.Attributes.Add("href", "javascript:var Nwnd= window.open('../TimeExpense/frmList.aspx?txtBx=1&ReqObj=1&reqtextbxName=txtProjectID&CRul=True&flts=False','List_Form','status=1,top=20,left=70,toolbar=0,width=720,height=580,scrollbars=1,resizable=0');Nwnd.focus();")
            End If
            lstclient.Attributes.Add("href", "javascript:var Nwnd= window.open('../TimeExpense/frmList.aspx?txtBx=5&ReqObj=&reqtextbxName=txtInv_ClientID&CRul=True&flts=True','List_Form','status=1,top=20,left=70,toolbar=0,width=720,height=580,scrollbars=1,resizable=0')")
        ElseIf ddViewBy.SelectedIndex = 2 Then
            Me.lblClient_Inv_ID.Text = "Invoice #"
            lstclient.Attributes.Add("href", "javascript:var Nwnd= window.open('../TimeExpense/frmList.aspx?txtBx=11&ReqObj=&reqtextbxName=txtInv_ClientID&CRul=True&flts=True','List_Form','status=1,top=20,left=70,toolbar=0,width=720,height=580,scrollbars=1,resizable=0')")
        Else
            ' Project view passes security flag 4 to the lookup as EmpMNGR.
            lstproject.Attributes.Add("href", "javascript:var Nwnd= window.open('../TimeExpense/frmList.aspx?txtBx=1&ReqObj=1&reqtextbxName=txtProjectID&CRul=True&flts=False&EmpMNGR='+escape('" + Session("PaymentSecurity").Substring(4, 1) + "'),'List_Form','status=1,top=20,left=70,toolbar=0,width=720,height=580,scrollbars=1,resizable=0');Nwnd.focus();")
        End If
    End Sub
    Private Shared Function JsStringContent(ByVal value As String) As String
        Dim sb As New System.Text.StringBuilder()
        If value Is Nothing Then
            Return String.Empty
        End If
        For Each c As Char In value
            If Char.IsLetterOrDigit(c) Then
                sb.Append(c)
            Else
                sb.Append("\u").Append(Convert.ToInt32(c).ToString("x4"))
            End If
        Next
        Return sb.ToString()
    End Function
    ''' <summary>
    ''' Page index goes back to 0 because the old index may be past the last page at the new size.
    ''' </summary>
    Private Sub ddRows_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddRows.SelectedIndexChanged
        grdApplyPayments.CurrentPageIndex = 0
        RefreshGridP()
        InitializeLayoutGridInvoices()
    End Sub
    ''' <summary>
    ''' In invoice view, a change to the client box loads both grids by invoice. In client view it
    ''' refreshes the client list, then lists that client's projects under the project filter and
    ''' loads both grids.
    ''' </summary>
    Protected Sub txtInv_ClientID_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtInv_ClientID.TextChanged
        grdApplyPayments.Visible = True
        If ddViewBy.SelectedIndex = 2 Then
            GridPLoad(BQENUMS.DORVEDOR_ViewBY.Invoice)
            GridPreviousPaymentsLoad(BQENUMS.DORVEDOR_ViewBY.Invoice)
        ElseIf ddViewBy.SelectedIndex = 0 Then
            ' ShowActiveOnly is set from the client checkbox for GetClients and then from the
            ' project checkbox for GetProjects, because the same property serves both.
            Obj_BL_Payment.ShowActiveOnly = chkShowActiveClientOnly.Checked
            Session("PayClients") = Obj_BL_Payment.GetClients
            Obj_BL_Payment.ClientID = txtInv_ClientID.Text
            Obj_BL_Payment.RetrieveClientProjects = True
            Obj_BL_Payment.ShowActiveOnly = chkShowActiveProjectIDonly.Checked
            If DirectCast(Session("PaymentSecurity"), String).Substring(4, 1) = "0" Then
                Obj_BL_Payment.RetrieveEmployeeProjectsOnly = True
                Obj_BL_Payment.EmployeeID = Session("gs_UserID").ToUpper
                Session("PayProjects") = Obj_BL_Payment.GetProjects
            Else
                Session("PayProjects") = Obj_BL_Payment.GetProjects
            End If
            GridPLoad(BQENUMS.DORVEDOR_ViewBY.Client)
            GridPreviousPaymentsLoad(BQENUMS.DORVEDOR_ViewBY.Client)
        End If
        txtPreviousPayment.Text = String.Empty
    End Sub

    ''' <summary>
    ''' In client view, a change to the project box loads nothing unless a client ID is present. In
    ''' project view the project's client is looked up and written into the client box.
    ''' </summary>
    Protected Sub txtProjectID_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtProjectID.TextChanged
        grdApplyPayments.Visible = True
        If ddViewBy.SelectedIndex = 0 Then
            If txtInv_ClientID.Text <> String.Empty Then
                Obj_BL_Payment.ClientID = txtInv_ClientID.Text.Trim
                Obj_BL_Payment.ProjectID = txtProjectID.Text.Trim
            Else
                ' The apply grid has already been made visible, so it stays shown with its
                ' previous contents.
                Exit Sub
            End If
        ElseIf ddViewBy.SelectedIndex = 1 Then
            Obj_BL_Payment.ProjectID = txtProjectID.Text

            txtInv_ClientID.Text = Obj_BL_Payment.GetProjectClient
            If txtInv_ClientID.Text <> String.Empty Then
                Obj_BL_Payment.ClientID = txtInv_ClientID.Text.Trim
            End If
        End If
        GridPLoad(BQENUMS.DORVEDOR_ViewBY.Project)
        GridPreviousPaymentsLoad(BQENUMS.DORVEDOR_ViewBY.Project)
        txtPreviousPayment.Text = String.Empty
    End Sub
    Protected Sub cmdRefresh_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdRefresh.Click
        RefreshGridP()
    End Sub
    Protected Sub lnkRefresh_Click(ByVal sender As Object, ByVal e As EventArgs) Handles lnkRefresh.Click
        RefreshGridP()
    End Sub

    ''' <summary>
    ''' Reloads only the apply grid for the selected view; the previous-payments grid needs its own
    ''' call.
    ''' </summary>
    Private Sub RefreshGridP()
        If ddViewBy.SelectedIndex = 0 Then
            GridPLoad(BQENUMS.DORVEDOR_ViewBY.Client)
        ElseIf ddViewBy.SelectedIndex = 1 Then
            GridPLoad(BQENUMS.DORVEDOR_ViewBY.Project)
        ElseIf ddViewBy.SelectedIndex = 2 Then
            GridPLoad(BQENUMS.DORVEDOR_ViewBY.Invoice)
        End If
    End Sub
    ''' <summary>
    ''' Hides the previous-payments list with the CSS visibility style, which keeps it in the markup
    ''' so client script and later handlers can show it again.
    ''' </summary>
    Private Sub UIChange(ByVal Visible As Boolean)
        gridPreviousPayments.Style("visibility") = "hidden"
    End Sub

    ''' <summary>
    ''' Maps the dropdown's visible text, trimmed and upper-cased, to the method enum; any text not
    ''' listed falls back to Chk.
    ''' </summary>
    Private Function PaymentMethod() As Integer
        Select Case Me.ddPayMethod.SelectedItem.Text.Trim.ToUpper
            Case "CASH"
                Return BQENUMS.DORVEDOR_PayMethod.CASH
            Case "CHECK"
                Return BQENUMS.DORVEDOR_PayMethod.Chk
            Case "CREDIT"
                Return BQENUMS.DORVEDOR_PayMethod.Credit
            Case "CREDIT CARD"
                Return BQENUMS.DORVEDOR_PayMethod.CreditCard
            Case "DEBIT"
                Return BQENUMS.DORVEDOR_PayMethod.Debit
            Case "EFT"
                Return BQENUMS.DORVEDOR_PayMethod.eft
            Case "MONEY ORDER"
                Return BQENUMS.DORVEDOR_PayMethod.MoneyOrder
            Case "WRITEOFF"
                Return BQENUMS.DORVEDOR_PayMethod.WriteOff
            Case "OTHER"
                Return BQENUMS.DORVEDOR_PayMethod.Other
            Case "USE RETAINER"
                Return BQENUMS.DORVEDOR_PayMethod.UseRetainer
            Case Else
                Return BQENUMS.DORVEDOR_PayMethod.Chk
        End Select
    End Function
    ''' <summary>
    ''' Deletes the payment whose id gridPreviousPayments_SelectedIndexChanged stored in an earlier
    ''' request. It shows any message the data layer returns, reloads the grids and resets the form
    ''' through btncancel_Click.
    ''' </summary>
    Private Sub DeletePayment()
        Obj_DL_Payment.PreviousPayId = Session("PrevPayID")
        Obj_DL_Payment.DeleteP()
        If Not Obj_DL_Payment.ReturnMessage.Equals(String.Empty) Then
            Me.Page.ClientScript.RegisterStartupScript(GetType(Payment), "Alert Message", "<script language=Javascript> alert('" & Obj_DL_Payment.ReturnMessage & "'); </script>")
        End If
        txtPreviousPayment.Text = String.Empty
        btnDelete.Enabled = False
        lnkDelete.Enabled = False

        ' Grids reload after the delete so the removed payment no longer shows; in invoice view
        ' only the apply grid reloads.
        RefreshGridP()
        If ddViewBy.SelectedIndex = 0 Then
            GridPreviousPaymentsLoad(BQENUMS.DORVEDOR_ViewBY.Client)
        ElseIf ddViewBy.SelectedIndex = 1 Then
            GridPreviousPaymentsLoad(BQENUMS.DORVEDOR_ViewBY.Project)
        End If
        btncancel_Click(Nothing, Nothing)
    End Sub
    ''' <summary>
    ''' Builds Session("PaymentSecurity"), a string of "0" and "1" flags read by position elsewhere.
    ''' Position 0 is page access, 1 is save, 2 is delete, 3 is amount entry, 4 is "0" for own
    ''' projects only, 5 is previous payments and 6 is print.
    ''' </summary>
    Private Sub GetPaymentSecurity(ByVal UID As String)
        Dim Security() As Byte = New Byte(10) {}
        Session("PaymentSecurity") = String.Empty
        Dim strSecurity As String = String.Empty
        ' SUPERVISOR, or security turned off, gets ten "1" flags, which passes every check on this
        ' page.
        If Session("gs_UserID").ToUpper = "SUPERVISOR" OrElse Session("gb_SecurityOn") = False Then
            Session("PaymentSecurity") = "1111111111"
            Exit Sub
        Else
            Dim RetrievedSecurity As String = GlobalProcedures.gf_GetSecuritySettings(DORVEDOR_SubAPP.Payment, UID, CType(Session("cnGlobal"), OleDbConnection), True)
            ' A leading "|" means the value is wrapped in separators. Mid drops the first and last
            ' character, so "|1|0|1|" becomes "1|0|1".
            If Left(RetrievedSecurity, 1) = "|" Then
                RetrievedSecurity = Mid(RetrievedSecurity, 2, RetrievedSecurity.Length - 2)
            End If
            Dim idx As Short
            Dim intTemp As Integer = 0 'Increments for Security() Array.
            ' Reads every second character, skipping the separators, so "1|0|1" yields "101". The
            ' Security array has eleven slots, indices 0 to 10.
            For idx = 0 To Len(Trim(RetrievedSecurity)) - 1 Step 2
                Security(intTemp) = "1"
                Security(intTemp) = RetrievedSecurity.Substring(idx, 1)
                strSecurity += CType(Security(intTemp), String)
                intTemp += 1
            Next
            Session("PaymentSecurity") = strSecurity
            ' Flag 0 "0" denies the page outright and ends the response.
            If strSecurity.Substring(0, 1) = "0" Then
                Response.Write("<center><font face=Arial><b>You don't have VelroVio Permissions to access this page.<br>Please contact your System Administrator.<br>Thank You!")
                Response.End()
            End If
        End If

    End Sub
    ''' <summary>
    ''' Applies the flags to the controls on every request from Page_PreRender. It does nothing when
    ''' security is off, for SUPERVISOR, or when no string has been stored yet.
    ''' </summary>
    Private Sub SetPaymentSecurity()
        Dim ReturnSec As String
        If Session("gb_SecurityOn") = False OrElse Session("gs_UserID").ToUpper = "SUPERVISOR" Then
            Exit Sub
        Else
            ReturnSec = DirectCast(Session("PaymentSecurity"), String)
            If ReturnSec Is Nothing Then
                Exit Sub
            End If
            If ReturnSec.Substring(0, 1) = "0" Then
                Response.Write("<left><font face=Arial><b>You don't have VelroVio Permissions to access this page.<br>Please contact your System Administrator.<br>Thank You!")
                Response.End()
            End If
            If ReturnSec.Substring(1, 1) = "1" Then
                btnSave.Enabled = True
                lnkSave.Enabled = True
            Else
                btnSave.Enabled = False
                lnkSave.Enabled = False
            End If

            If ReturnSec.Substring(2, 1) = "1" Then
                btnDelete.Enabled = True
                lnkDelete.Enabled = True
            Else
                btnDelete.Enabled = False
                lnkDelete.Enabled = False

            End If
            ' Flag 3 is checked after flag 1 and sets Save again, so flag 3 decides the final
            ' state. For example, "1101" ends with Save disabled although flag 1 is "1".
            If ReturnSec.Substring(3, 1) = "1" Then
                txtAmount.Enabled = True
                btnSave.Enabled = True
                lnkSave.Enabled = True
            Else
                txtAmount.Enabled = False
                btnSave.Enabled = False
                lnkSave.Enabled = False
            End If

            ' Flag 4 "0" pins the view to project (index 1) and disables the client inputs,
            ' matching the employee-only project lists built elsewhere.
            If ReturnSec.Substring(4, 1) = "0" Then
                ddViewBy.SelectedIndex = 1
                ddViewBy.Enabled = False
                txtInv_ClientID.Enabled = False
                chkShowActiveClientOnly.Enabled = False
                chkShowActiveProjectIDonly.Enabled = True
                txtProjectID.Enabled = True
                lstclient.Enabled = False

            Else
                ddViewBy.Enabled = True
                txtInv_ClientID.Enabled = True
                chkShowActiveClientOnly.Enabled = True
                chkShowActiveProjectIDonly.Enabled = True
                txtProjectID.Enabled = True
                lstclient.Enabled = True

            End If

            If ReturnSec.Substring(5, 1) = "1" Then
                gridPreviousPayments.Enabled = True
            Else
                gridPreviousPayments.Enabled = False
            End If


            If ReturnSec.Substring(6, 1) = "1" Then
                btnPrint.Enabled = True
                lnkPrint.Enabled = True
            Else
                btnPrint.Enabled = False
                lnkPrint.Enabled = False
            End If
        End If
    End Sub
    ''' <summary>
    ''' Called once on first load; the styles and attributes added to these web controls are carried
    ''' in view state on later postbacks.
    ''' </summary>
    Private Sub AddAttributesToControls()
        ' The memo and reference pick lists start hidden and take no space. Their onclick below
        ' passes each list and its target box to ListBoxSelect.
        Me.lstbxmemo.Style("visibility") = "hidden"
        Me.lstbxmemo.Style("display") = "none"
        Me.lstbxmemo.Style("overflow") = "hidden"
        Me.lstbxReference.Style("visibility") = "hidden"
        Me.lstbxReference.Style("display") = "none"
        Me.lstbxReference.Style("overflow") = "hidden"
        Me.gridPreviousPayments.Style("visibility") = "hidden"

        Me.lstbxmemo.Attributes.Add("onclick", "javascript:ListBoxSelect('lstbxmemo','txtMemo')")
        Me.lstbxReference.Attributes.Add("onclick", "javascript:ListBoxSelect('lstbxReference','txtReference')")
        ' If these client functions return false the postback is cancelled, so Delete and Save
        ' first run the page's script checks.
        Me.btnDelete.Attributes.Add("onclick", "javascript:return DeletePayment()")
        Me.lnkDelete.Attributes.Add("onclick", "javascript:return DeletePayment()")
        Me.txtAmount.Attributes.Add("onchange", "javascript:fillRemainder()")
        Me.txtAmount.Attributes.Add("onkeyup", "javascript:return ValidateForNumerical('txtAmount')")
        Me.lnkSave.Attributes.Add("onclick", "javascript:return SavePayment()")
        Me.btnSave.Attributes.Add("onclick", "javascript:return SavePayment()")
        Me.chkAutoApply.Attributes.Add("onclick", "javascript:AutoApply()")
        Me.chkApplyRet.Attributes.Add("onclick", "javascript:UseRetainer()")
        Me.ddPayMethod.Attributes.Add("onchange", "javascript:UseRetainer()")
        Me.lnkHelp.Attributes.Add("href", "javascript:DisplayHelp('/billing_and_reports/payment.htm','false')")
        ' Typing in either ID box calls GetItems with the view dropdown's id, and browser
        ' autocomplete is switched off for both.
        Me.txtProjectID.Attributes.Add("onkeyup", "javascript:GetItems(this,'ddViewBy',event)")
        Me.txtProjectID.Attributes.Add("autocomplete", "off")
        Me.txtProjectID.Attributes.Add("onblur", "javascript:onclicklist2()")
        Me.txtInv_ClientID.Attributes.Add("onkeyup", "javascript:GetItems(this,'ddViewBy',event)")
        Me.txtInv_ClientID.Attributes.Add("autocomplete", "off")
        Me.txtInv_ClientID.Attributes.Add("onblur", "javascript:onclicklist2()")
        Me.btnClose.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/closeglow.gif')")
        Me.btnClose.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/close.gif')")
        Me.btnNew.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/newglow.gif')")
        Me.btnNew.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/new.gif')")
        Me.btnSave.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/saveglow.gif')")
        Me.btnSave.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/save.gif')")
        Me.btnDelete.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/deleteglow.gif')")
        Me.btnDelete.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/delete.gif')")
        Me.btnPrint.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/printglow.gif')")
        Me.btnPrint.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/print.gif')")
        Me.cmdRefresh.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'../imagesButton2007/refreshglow.gif')")
        Me.cmdRefresh.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'../imagesButton2007/refresh.gif')")
    End Sub
    ''' <summary>
    ''' Loads the apply grid. It sets the business-object filters for the view and takes paging from
    ''' the grid and ddRows, binds the result, then reads the retainer and balance totals.
    ''' </summary>
    Private Sub GridPLoad(ByVal ViewBy As BQENUMS.DORVEDOR_ViewBY)
        Dim dtApplyPayments As DataTable = Nothing
        Try

            Obj_BL_Payment.ViewBy = ViewBy
            If ViewBy = BQENUMS.DORVEDOR_ViewBY.Client Then
                ' An empty box leaves the filter unchanged, so a value set earlier in the same
                ' request still applies.
                If txtInv_ClientID.Text <> String.Empty Then
                    Obj_BL_Payment.ClientID = txtInv_ClientID.Text.Trim
                End If
                If txtProjectID.Text <> String.Empty Then
                    Obj_BL_Payment.ProjectID = txtProjectID.Text.Trim
                End If
            ElseIf ViewBy = BQENUMS.DORVEDOR_ViewBY.Invoice Then
                If txtInv_ClientID.Text <> String.Empty Then
                    Obj_BL_Payment.InvoiceNo = txtInv_ClientID.Text.Trim
                End If
            ElseIf ViewBy = BQENUMS.DORVEDOR_ViewBY.Project Then
                If txtProjectID.Text <> String.Empty Then
                    Obj_BL_Payment.ProjectID = txtProjectID.Text.Trim
                End If
            End If
            Obj_BL_Payment.HidePaidInvoices = chkHidePaidInvoices.Checked
            Obj_BL_Payment.CurrentPage = grdApplyPayments.CurrentPageIndex
            ' ddRows sets the page size used by both the grid and the query, keeping the two
            ' equal.
            grdApplyPayments.PageSize = ddRows.SelectedValue
            Obj_BL_Payment.PageSize = grdApplyPayments.PageSize
            Obj_BL_Payment.MaximumRecords = CType(Session("MaximumRecords"), Integer)
            dtApplyPayments = Obj_BL_Payment.RetrievePaymentDetails
            grdApplyPayments.DataSource = Nothing
            grdApplyPayments.DataSource = dtApplyPayments
            grdApplyPayments.DataBind()
            ' Client and project IDs are set again after binding, whatever the view, so the totals
            ' below use both when they are filled in.
            If txtInv_ClientID.Text <> String.Empty Then
                Obj_BL_Payment.ClientID = txtInv_ClientID.Text.Trim
            End If
            If txtProjectID.Text <> String.Empty Then
                Obj_BL_Payment.ProjectID = txtProjectID.Text.Trim
            End If
            txtProjectRetainerAvailable.Text = FormatCurrency(Obj_BL_Payment.ProjectRetainerAvailable, 2)
            txtClientRetainerAvailable.Text = FormatCurrency(Obj_BL_Payment.ClientRetainerAvailable, 2)
            txtBalance.Text = FormatCurrency(Obj_BL_Payment.NetBalance, 2)
        Catch ex As Exception
            Me.Page.ClientScript.RegisterStartupScript(GetType(Payment), "Load Invoices Error", "<script language=Javascript> alert('Unable to load invoice payment details.'); </script>")
        Finally
            If Not dtApplyPayments Is Nothing Then
                dtApplyPayments = Nothing
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Loads previous payments for the current client or project and refreshes the same three
    ''' totals, written here without currency formatting.
    ''' </summary>
    Private Sub GridPreviousPaymentsLoad(ByVal ViewBy As BQENUMS.DORVEDOR_ViewBY)
        Dim dtPreviousPayments As DataTable = Nothing
        Try
            If txtProjectID.Text <> String.Empty Then
                Obj_BL_Payment.ProjectID = txtProjectID.Text.Trim
            End If
            If txtInv_ClientID.Text <> String.Empty Then
                Obj_BL_Payment.ClientID = txtInv_ClientID.Text.Trim
            End If
            ' Project view applies once any project ID is set, from the box or earlier in this
            ' request; otherwise client view applies.
            If Obj_BL_Payment.ProjectID = String.Empty Then
                Obj_BL_Payment.ViewBy = BQENUMS.DORVEDOR_ViewBY.Client
            Else
                Obj_BL_Payment.ViewBy = BQENUMS.DORVEDOR_ViewBY.Project
            End If
            Obj_BL_Payment.CurrentPage = gridPreviousPayments.CurrentPageIndex
            Obj_BL_Payment.PageSize = gridPreviousPayments.PageSize
            Obj_BL_Payment.MaximumRecords = CType(Session("MaximumRecords"), Integer)

            ' Binding raises DataBinding, which rewrites the column headers through
            ' InitializeLayoutGridPayment.
            dtPreviousPayments = Obj_BL_Payment.RetrievePreviousPayment
            gridPreviousPayments.DataSource = Nothing
            gridPreviousPayments.DataSource = dtPreviousPayments
            gridPreviousPayments.DataBind()
            txtProjectRetainerAvailable.Text = Obj_BL_Payment.ProjectRetainerAvailable
            txtClientRetainerAvailable.Text = Obj_BL_Payment.ClientRetainerAvailable
            txtBalance.Text = Obj_BL_Payment.NetBalance
        Catch ex As Exception
            Me.Page.ClientScript.RegisterStartupScript(GetType(Payment), "Load Previous Payments Error", "<script language=Javascript> alert('Unable to load previous payments.'); </script>")
        Finally
            If Not dtPreviousPayments Is Nothing Then
                dtPreviousPayments = Nothing
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Column 0 keeps its markup header; only columns 1 to 6 are renamed.
    ''' </summary>
    Private Sub InitializeLayoutGridPayment()
        With Me.gridPreviousPayments
            .Columns(1).HeaderText = "Invoice"
            .Columns(2).HeaderText = "Pay ID"
            .Columns(3).HeaderText = Session("Client_CustomLabel") & " ID"
            .Columns(4).HeaderText = "Date"
            .Columns(5).HeaderText = "Amount"
            .Columns(6).HeaderText = "Applied"
        End With
    End Sub
    ''' <summary>
    ''' This column order matches the cell indices read in SavePmntTransactionTable and
    ''' ItemDataBound: 1 and 2 hold the input boxes, 3 the project, 4 the invoice, 5 the date and 8
    ''' the balance.
    ''' </summary>
    Private Sub InitializeLayoutGridInvoices()
        With Me.grdApplyPayments
            .Columns(0).HeaderText = "Apply"
            .Columns(1).HeaderText = "Amount Applied"
            .Columns(2).HeaderText = "LateFee Applied"
            .Columns(3).HeaderText = Session("gs_Project_CusLabels_0") & " ID"
            .Columns(4).HeaderText = "Invoice #"
            .Columns(5).HeaderText = "Invoice Date"
            .Columns(6).HeaderText = "Net Bill"
            .Columns(7).HeaderText = "Paid"
            .Columns(8).HeaderText = "Balance"
            .Columns(9).HeaderText = "Late Fee"
            .Columns(10).HeaderText = "Foreign"
        End With
    End Sub
    ''' <summary>
    ''' Checks the entry, then saves it as a retainer, as invoice applications, or as both. Once
    ''' past the checks it reloads the grids, and it returns True only when a save step reported
    ''' success.
    ''' </summary>
    Private Function SavePayment() As Boolean
        Dim s As Boolean = False
        Select Case Me.ddViewBy.SelectedIndex
            Case 0, 1
                Obj_DL_Payment.ProjectID = txtProjectID.Text.Trim
                Obj_DL_Payment.ClientID = txtInv_ClientID.Text.Trim
                ' Client and project view need a client ID; without one, a hint goes to the
                ' browser status bar and nothing is saved.
                If txtInv_ClientID.Text.Trim.Length <= 0 Then
                    Page.ClientScript.RegisterStartupScript(Page.GetType(), "Alert Message", "<script language=Javascript>window.status='Please specify " & Session("Client_CustomLabel") & " ID or Invoice ID'</script>")
                    Return False
                End If
            Case 2
                If txtInv_ClientID.Text <> String.Empty Then
                    Obj_DL_Payment.InvoiceNo = txtInv_ClientID.Text.Trim
                End If
        End Select
        Obj_DL_Payment.PayModifiedBy = Session("gs_UserID")
        Dim RetAmountApplied As Double = 0
        ' txtrem holds the amount not applied to invoices; empty text counts as 0.
        If txtrem.Text = "" Then
            RetAmountApplied = 0
        Else
            RetAmountApplied = CType(txtrem.Text, Double)
        End If
        ' For Use Retainer, CheckRetainer is asked whether the amount fits. When it does not,
        ' PayAmtApplied is read back as the available retainer, shown in the message and written
        ' into txtAmount, and obj_PM is set so Page_PreRender keeps that value.
        If PaymentMethod() = BQENUMS.DORVEDOR_PayMethod.UseRetainer Then
            Obj_DL_Payment.PayAmtApplied = CDbl(txtAmount.Text.Trim)
            If Obj_DL_Payment.CheckRetainer = False Then
                obj_PM = True
                Dim msg As String = "The retainer Amount available for this " & Session("gs_Project_CusLabels_0") & " is " & Obj_DL_Payment.PayAmtApplied & " .You are trying to apply a retainer amount of " & txtAmount.Text & "."
                msg = msg & " This Amount is greater than the available retainer Amount. VelroVio WebSuite will "
                msg = msg & "adjust your entry to match the available retainer Amount."

                txtAmount.Text = Obj_DL_Payment.PayAmtApplied
                btnCancel.Enabled = True
                lnkCancel.Enabled = True
                chkApplyRet.Checked = False
                ' The script also ticks auto-apply and calls AutoApply before the user saves
                ' again.
                Page.ClientScript.RegisterStartupScript(Page.GetType(), "Alert Message", "<script language=Javascript> alert('" & msg & "');document.getElementById('chkAutoApply').checked=true; AutoApply()</script>")
                Return False
            End If
        End If
        Try
            ' With apply-retainer checked, the whole amount is recorded as a retainer (argument
            ' True) and no invoice rows are saved.
            If chkApplyRet.Checked Then
                Obj_DL_Payment.PayAmtApplied = CDbl(txtAmount.Text.Trim)
                Obj_DL_Payment.PayMethod = PaymentMethod()
                Obj_DL_Payment.PayRef = txtReference.Text
                Obj_DL_Payment.PayMemo = txtMemo.Text
                Obj_DL_Payment.PayDate = Payment_DateControl.PDate
                If Obj_DL_Payment.SaveRetainerTransactionTable(True) Then
                    Me.Page.ClientScript.RegisterStartupScript(GetType(Payment), "Alert Message", "<script language=Javascript> alert('Retainer recorded successfully.');document.getElementById('chkApplyRet').checked=false; </script>")
                    s = True
                End If
            Else
                ' With an unapplied remainder, checked invoices are saved first and the remainder
                ' is then stored as a retainer (argument False). For example, 500 paid with 350
                ' applied saves the invoice rows and a 150 retainer.
                If RetAmountApplied > 0 Then
                    SavePmntTransactionTable(s)
                    Obj_DL_Payment.PayAmtApplied = CDbl(txtrem.Text.Trim)
                    Obj_DL_Payment.PayRemainder = CDbl(txtrem.Text.Trim)
                    Obj_DL_Payment.PayMethod = PaymentMethod()
                    Obj_DL_Payment.PayRef = txtReference.Text
                    Obj_DL_Payment.PayMemo = txtMemo.Text
                    Obj_DL_Payment.PayDate = Payment_DateControl.PDate
                    ' In invoice view the remainder is tied to no project.
                    If Me.ddViewBy.SelectedIndex = 2 Then
                        Obj_DL_Payment.ProjectID = String.Empty
                    End If
                    If Obj_DL_Payment.SaveRetainerTransactionTable(False) Then
                        Me.Page.ClientScript.RegisterStartupScript(GetType(Payment), "Alert Message", "<script language=Javascript> alert('Payment recorded successfully with unused amount as retainer payment.'); </script>")
                        s = True
                    End If
                Else
                    SavePmntTransactionTable(s)
                End If
            End If
        Catch ex As Exception
            s = False
            Me.Page.ClientScript.RegisterStartupScript(GetType(Payment), "Save Payment Error", "<script language=Javascript> alert('The payment could not be saved completely. Please review the entries and try again.'); </script>")
        End Try
        ' Grids reload whatever the outcome, so the page shows what was stored.
        RefreshGridP()
        If ddViewBy.SelectedIndex = 0 Then
            GridPreviousPaymentsLoad(BQENUMS.DORVEDOR_ViewBY.Client)
        ElseIf ddViewBy.SelectedIndex = 1 Then
            GridPreviousPaymentsLoad(BQENUMS.DORVEDOR_ViewBY.Project)
        End If
        Return s
    End Function
    ''' <summary>
    ''' Saves one row per checked invoice under a single new PayID, then the payment header; the
    ''' result goes back through the ByRef flag.
    ''' </summary>
    Private Sub SavePmntTransactionTable(ByRef _rtnstatus As Boolean)
        Obj_DL_Payment.PayID = Guid.NewGuid
        Obj_DL_Payment.PayMethod = PaymentMethod()
        Dim cnt As Integer = grdApplyPayments.Items.Count
        Dim i As Integer = 0, ctlcnt As String = String.Empty
        ' Rows are found by UniqueID, where row i is at ctl(i + 3) padded to two digits. For
        ' example, row 0 gives "grdApplyPayments$ctl03$chkSelInv" and row 7 gives "ctl10".
        For i = 0 To CInt(cnt - 1)
            If i + 3 < 10 Then
                ctlcnt = "0" & i + 3
            Else
                ctlcnt = i + 3
            End If
            Dim chkID As String = "grdApplyPayments" & "$ctl" & ctlcnt & "$chkSelInv"
            Dim chk As CheckBox = CType(Page.FindControl(chkID), CheckBox)
            If Not chk Is Nothing Then
                If chk.Checked Then
                    ' Controls(1) of cells 1 and 2 are the applied-amount and late-fee text boxes.
                    ' TotalPaid adds each row's amount, so rows of 200 and 150 give 350.
                    Obj_DL_Payment.PayAmtApplied = CType(CType(grdApplyPayments.Items(i).Cells(1).Controls(1), TextBox).Text, Double)

                    Obj_DL_Payment.TotalPaid = Obj_DL_Payment.TotalPaid + Obj_DL_Payment.PayAmtApplied
                    Obj_DL_Payment.PayLateFee = CType(CType(grdApplyPayments.Items(i).Cells(2).Controls(1), TextBox).Text, Double)
                    Obj_DL_Payment.ProjectID = grdApplyPayments.Items(i).Cells(3).Text
                    Obj_DL_Payment.InvoiceNo = grdApplyPayments.Items(i).Cells(4).Text
                    Obj_DL_Payment.PayDate = CDate(grdApplyPayments.Items(i).Cells(5).Text)
                    ' The first failed row save stops the loop and skips the header update,
                    ' returning False.
                    If Obj_DL_Payment.Save = False Then
                        _rtnstatus = False
                        Exit Sub
                    Else
                        _rtnstatus = True
                    End If
                End If
            End If
        Next i
        ' Header fields are set after the loop because the loop overwrote PayDate, ProjectID and
        ' InvoiceNo with each invoice's own values.
        Obj_DL_Payment.PayDate = Payment_DateControl.PDate
        Obj_DL_Payment.PayMethod = PaymentMethod()
        Obj_DL_Payment.PayRef = txtReference.Text
        Obj_DL_Payment.PayMemo = txtMemo.Text
        Select Case Me.ddViewBy.SelectedIndex
            Case 0, 1
                Obj_DL_Payment.ClientID = txtInv_ClientID.Text.Trim
                Obj_DL_Payment.ProjectID = txtProjectID.Text.Trim
            Case 2
                If txtInv_ClientID.Text <> String.Empty Then
                    Obj_DL_Payment.InvoiceNo = txtInv_ClientID.Text.Trim
                End If
                Obj_DL_Payment.ProjectID = String.Empty
        End Select

        ' The flag turns True on header success. Otherwise it keeps its value from the row loop:
        ' True if rows were saved, or whatever the caller passed in if no row was checked.
        If Obj_DL_Payment.UpdatePaymentTable Then
            Me.Page.ClientScript.RegisterStartupScript(GetType(Payment), "Alert Message", "<script language=Javascript> alert('Payment recorded successfully.'); </script>")
            _rtnstatus = True
        End If
    End Sub
End Class
End Namespace
