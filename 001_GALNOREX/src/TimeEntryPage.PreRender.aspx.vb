' Prepares the time-entry page for rendering and rebuilds its lookup data whenever the
' employee/vendor or project box changes. cmbViewBy picks which of the two text boxes holds the
' employee or vendor and which holds the project, and both methods branch on that index in the
' same way. txtEmpProj_TextChanged copies the box values and several Session flags onto
' obj_GetDataTable, then stores five active-record tables in Session for later lookups.
' Page_PreRender may lock the employee box to the logged-in user and call that handler itself. It
' then sets labels, the popup links for list selection, field visibility and the effects of the
' cancel-all or new commands.
Option Explicit On

#Region "Imports Statment"
Imports System.Web.UI.WebControls
Imports System.Web
Imports System.Web.Mail
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
#End Region

Partial Public Class TimeEntryPage
    Inherits System.Web.UI.Page

    Implements System.Web.SessionState.IRequiresSessionState

#Region "Global Variables"

#End Region

#Region "Controls"

#End Region

#Region "Unique Subs/Functions"

    ''' <summary>
    ''' Shared by both boxes, so its output depends on the current view, not on which box changed.
    ''' It also runs directly from Page_PreRender when project control is on.
    ''' </summary>
    Protected Sub txtEmpProj_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtEmpProj2.TextChanged, txtEmpProj.TextChanged
        ' Views 0 and 2 keep the employee or vendor in txtEmpProj and the project in txtEmpProj2.
        ' View 1 swaps them, so the IDs are read crosswise in the Else branch.
        If cmbViewBy.SelectedIndex = 0 Or cmbViewBy.SelectedIndex = 2 Then
            obj_GetDataTable.CurrentEmployeeID = txtEmpProj.Text
            obj_GetDataTable.CurrentProjectID = txtEmpProj2.Text
            ' A Nothing sender leaves the stored focus target untouched.
            If sender Is Nothing Then
            ElseIf CType(sender, TextBox).ID = "txtEmpProj" Then
                ' Focus moves to the box after the one that changed: first box to second box,
                ' second box to activity.
                Session("gs_TC2FocusID") = "txtEmpProj2"
            Else
                Session("gs_TC2FocusID") = "txtActivity"
            End If
        Else
            obj_GetDataTable.CurrentEmployeeID = txtEmpProj2.Text
            obj_GetDataTable.CurrentProjectID = txtEmpProj.Text
            If CType(sender, TextBox).ID = "txtEmpProj" Then
                Session("gs_TC2FocusID") = "txtEmpProj2"
            Else
                Session("gs_TC2FocusID") = "txtActivity"
            End If
        End If

        ' The user, filter and on/off state are refreshed from Session and the checkbox on every
        ' call, because obj_GetDataTable is reused across calls.
        obj_GetDataTable.CurrentUserLoggedIn = CStr(Session("gs_UserID"))
        obj_GetDataTable.EmpFilter = CStr(Session("gs_EmpFilter"))
        obj_GetDataTable.FiltersONOFF = chkFilters.Checked
        obj_GetDataTable.ProjectFieldNames = "ProjectID + ';.' + ProjectName"

        ' When no limit is stored in Session, the table queries fall back to 1000 records.
        If Not Session("MaximumRecords") Is Nothing Then
            obj_GetDataTable.MaximumRecords = CInt(Session("MaximumRecords"))
        Else
            obj_GetDataTable.MaximumRecords = 1000
        End If
        If Not Session("UseProjectCtrl") Is Nothing Then
            obj_GetDataTable.ProjectControl = CBool(Session("UseProjectCtrl"))
        Else
            obj_GetDataTable.ProjectControl = False
        End If

        ' Converting a missing Session value with CType gives False, so both permissions default
        ' to off.
        obj_GetDataTable.GetAllEmployeeData = CType(Session("giTERUDNUrTEs"), Boolean)
        obj_GetDataTable.EmployeeManagerSecurity = CType(Session("gi_TEAllow_RUD_EmpMNGR"), Boolean)

        ' All five tables are fetched again with the IDs just set, so any later lookup reads data
        ' that matches the current boxes.
        Session("TcWVEmpVenTableAJAX") = obj_GetDataTable.GetDataTable(BQENUMS.DORVEDOR_TableName.EmpVen, BQENUMS.DORVEDOR_Status.Active, BQENUMS.DORVEDOR_CallingPage.TimeCardPage)
        Session("TcWVEmployeeTableAJAX") = obj_GetDataTable.GetDataTable(BQENUMS.DORVEDOR_TableName.Employees, BQENUMS.DORVEDOR_Status.Active, BQENUMS.DORVEDOR_CallingPage.TimeCardPage)
        Session("TcWVVendorTableAJAX") = obj_GetDataTable.GetDataTable(BQENUMS.DORVEDOR_TableName.Vendors, BQENUMS.DORVEDOR_Status.Active, BQENUMS.DORVEDOR_CallingPage.TimeCardPage)
        Session("TcWVProjectTableAJAX") = obj_GetDataTable.GetDataTable(BQENUMS.DORVEDOR_TableName.Projects, BQENUMS.DORVEDOR_Status.Active, BQENUMS.DORVEDOR_CallingPage.TimeCardPage)
        Session("TcWVActivityTableAJAX") = obj_GetDataTable.GetDataTable(BQENUMS.DORVEDOR_TableName.Activities, BQENUMS.DORVEDOR_Status.Active, BQENUMS.DORVEDOR_CallingPage.TimeCardPage)

        ' save DisplaySettings
        fp_SaveDisplaySettings()
    End Sub

#End Region

    ''' <summary>
    ''' PreRender runs after the postback event handlers, so the box values and _RequestingControl
    ''' seen here are final for this request.
    ''' </summary>
    Protected Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreRender
        ' An empty user ID and the SUPERVISOR account, in any letter case, skip both the box lock
        ' and the project-control refresh.
        If CBool(Session("gs_UserID") <> "" AndAlso Session("gs_UserID").ToString.ToUpper <> "SUPERVISOR") Then
            ' The box is locked only when neither the all-employees permission nor the manager
            ' permission is granted.
            If CObj(Session("giTERUDNUrTEs")) = CObj(False) Then
                If CObj(Session("gi_TEAllow_RUD_EmpMNGR")) = CObj(True) Then
                Else
                    ' The employee or vendor box gets the user's ID and becomes read-only, while
                    ' the project box stays editable.
                    If cmbViewBy.SelectedIndex = 0 Or cmbViewBy.SelectedIndex = 2 Then
                        txtEmpProj.Text = CStr(Session("gs_UserID"))
                        txtEmpProj.ReadOnly = True
                        txtEmpProj2.ReadOnly = False
                    Else
                        txtEmpProj2.Text = CStr(Session("gs_UserID"))
                        txtEmpProj2.ReadOnly = True
                        txtEmpProj.ReadOnly = False
                    End If
                End If
            End If
            ' Passing txtEmpProj as sender rebuilds the Session tables with the locked ID and sets
            ' the focus target to txtEmpProj2.
            If Session("UseProjectCtrl") IsNot Nothing Then
                If CObj(Session("UseProjectCtrl")) = CObj("True") Then
                    txtEmpProj_TextChanged(txtEmpProj, Nothing)
                End If
            End If
        End If

        Dim sEmpQuery, sProjQuery As String

        sEmpQuery = ""
        sProjQuery = ""

        ' sEmpQuery always takes the employee or vendor box and sProjQuery the project box, whichever
        ' text box holds them in this view.
        If cmbViewBy.SelectedIndex = 0 Or cmbViewBy.SelectedIndex = 2 Then
            sEmpQuery = fp_HrefQueryValue(txtEmpProj.Text)
            sProjQuery = fp_HrefQueryValue(txtEmpProj2.Text)
        Else
            sEmpQuery = fp_HrefQueryValue(txtEmpProj2.Text)
            sProjQuery = fp_HrefQueryValue(txtEmpProj.Text)
        End If

        ' Each view gets its own labels, and its popup links carry ReqObj equal to the view index.
        If cmbViewBy.SelectedIndex = 0 Then
            lblEmpProj.Text = CStr(Session("gs_Employee_CusLabels_0") & ":")
            lblEmpProj2.Text = CStr(Session("gs_Project_CusLabels_0") & ":")

            ' In the link, txtBx and reqtextbxName name the box the list fills. cEID and cPID pass
            ' the current employee and project values, encoded by fp_HrefQueryValue.
            lstcmbEmp1.Attributes.Add("href", "javascript:OpenCustomizedPage('frmList.aspx?frm=tc2&txtBx=1&ReqObj=0&EmpMNGR=" & Session("gi_TEAllow_RUD_EmpMNGR") & "&TERUDNUrTEs=" & Session("giTERUDNUrTEs") & "&cEID=" & sEmpQuery & "&CRul=True" & "&cPID=" & sProjQuery & "&PC=" & Session("UseProjectCtrl") & "&reqtextbxName=txtEmpProj&flts=" & chkFilters.Checked & "','List_Form','status=1,top=20,left=70,toolbar=0,width=590,height=610,scrollbars=1,resizable=0')")
            lstcmbEmp2.Attributes.Add("href", "javascript:OpenCustomizedPage('frmList.aspx?frm=tc2&txtBx=2&ReqObj=0&EmpMNGR=" & Session("gi_TEAllow_RUD_EmpMNGR") & "&TERUDNUrTEs=" & Session("giTERUDNUrTEs") & "&cEID=" & sEmpQuery & "&CRul=True" & "&cPID=" & sProjQuery & "&PC=" & Session("UseProjectCtrl") & "&reqtextbxName=txtEmpProj2&flts=" & chkFilters.Checked & "','List_Form','status=1,top=20,left=70,toolbar=0,width=590,height=610,scrollbars=1,resizable=0')")
        ElseIf cmbViewBy.SelectedIndex = 1 Then
            lblEmpProj.Text = CStr(Session("gs_Project_CusLabels_0") & ":")
            ' View 1's second box accepts either an employee or a vendor, so its label joins both
            ' custom labels.
            lblEmpProj2.Text = CStr(Session("gs_Employee_CusLabels_0") & "/" & Session("VNDRCustonLabel") & ":")

            lstcmbEmp1.Attributes.Add("href", "javascript:OpenCustomizedPage('frmList.aspx?frm=tc2&txtBx=1&ReqObj=1&EmpMNGR=" & Session("gi_TEAllow_RUD_EmpMNGR") & "&TERUDNUrTEs=" & Session("giTERUDNUrTEs") & "&cEID=" & sEmpQuery & "&CRul=True" & "&cPID=" & sProjQuery & "&PC=" & Session("UseProjectCtrl") & "&reqtextbxName=txtEmpProj&flts=" & chkFilters.Checked & "','List_Form','status=1,top=20,left=70,toolbar=0,width=590,height=610,scrollbars=1,resizable=0')")
            lstcmbEmp2.Attributes.Add("href", "javascript:OpenCustomizedPage('frmList.aspx?frm=tc2&txtBx=2&ReqObj=1&EmpMNGR=" & Session("gi_TEAllow_RUD_EmpMNGR") & "&TERUDNUrTEs=" & Session("giTERUDNUrTEs") & "&cEID=" & sEmpQuery & "&CRul=True" & "&cPID=" & sProjQuery & "&PC=" & Session("UseProjectCtrl") & "&reqtextbxName=txtEmpProj2&flts=" & chkFilters.Checked & "','List_Form','status=1,top=20,left=70,toolbar=0,width=590,height=610,scrollbars=1,resizable=0')")
        ElseIf cmbViewBy.SelectedIndex = 2 Then
            lblEmpProj.Text = CStr(Session("VNDRCustonLabel") & ":")
            lblEmpProj2.Text = CStr(Session("gs_Project_CusLabels_0") & ":")

            lstcmbEmp1.Attributes.Add("href", "javascript:OpenCustomizedPage('frmList.aspx?frm=tc2&txtBx=1&ReqObj=2&EmpMNGR=" & Session("gi_TEAllow_RUD_EmpMNGR") & "&TERUDNUrTEs=" & Session("giTERUDNUrTEs") & "&cEID=" & sEmpQuery & "&CRul=True" & "&cPID=" & sProjQuery & "&PC=" & Session("UseProjectCtrl") & "&reqtextbxName=txtEmpProj&flts=" & chkFilters.Checked & "' ,'List_Form','status=1,top=20,left=70,toolbar=0,width=590,height=610,scrollbars=1,resizable=0')")
            lstcmbEmp2.Attributes.Add("href", "javascript:OpenCustomizedPage('frmList.aspx?frm=tc2&txtBx=2&ReqObj=2&EmpMNGR=" & Session("gi_TEAllow_RUD_EmpMNGR") & "&TERUDNUrTEs=" & Session("giTERUDNUrTEs") & "&cEID=" & sEmpQuery & "&CRul=True" & "&cPID=" & sProjQuery & "&PC=" & Session("UseProjectCtrl") & "&reqtextbxName=txtEmpProj2&flts=" & chkFilters.Checked & "','List_Form','status=1,top=20,left=70,toolbar=0,width=590,height=610,scrollbars=1,resizable=0')")
        End If

        ' This link uses the view index directly as ReqObj, so it matches the values hard-coded in
        ' the three branches above.
        lstActivity.Attributes.Add("href", "javascript:OpenCustomizedPage('frmList.aspx?frm=tc2&txtBx=3&ReqObj=" & cmbViewBy.SelectedIndex & "&EmpMNGR=" & Session("gi_TEAllow_RUD_EmpMNGR") & "&TERUDNUrTEs=" & Session("giTERUDNUrTEs") & "&cEID=" & sEmpQuery & "&CRul=True" & "&cPID=" & sProjQuery & "&PC=" & Session("UseProjectCtrl") & "&reqtextbxName=txtActivity&flts=" & chkFilters.Checked & "','List_Form','status=1,top=20,left=70,toolbar=0,width=590,height=610,scrollbars=1,resizable=0')")

        '-- START TIME & Stop  Dropdown Start
        If CObj(Session("SHOW_START_STOP")) = CObj(True) Then
            ' The start and stop dropdowns and their labels appear only when SHOW_START_STOP
            ' equals True.
            ddStartTime.Visible = True
            ddStopTime.Visible = True
            Label1.Visible = True
            Label2.Visible = True
        Else
            ddStartTime.Visible = False
            ddStopTime.Visible = False
            Label1.Visible = False
            Label2.Visible = False
        End If
        '-- Allow Hours Start
        If CObj(Session("ShowAHrs")) = CObj(False) Then
            ' The allowed-hours field and its label are hidden when ShowAHrs equals False and
            ' shown when it is True.
            txtaHours.Visible = False
            lblaHours.Visible = False

        Else
            txtaHours.Visible = True
            lblaHours.Visible = True
        End If
        '-- Billable Hours Start
        If CObj(Session("ShowBHrs")) = CObj(False) Then
            ' The billable-hours field follows the same rule, driven by ShowBHrs.
            txtTEHours.Visible = False
            lblTEHours.Visible = False
        Else
            txtTEHours.Visible = True
            lblTEHours.Visible = True
        End If

        ' When no requesting control is recorded for this request, the clear and new steps below
        ' are skipped.
        If Not _RequestingControl Is Nothing Then
            ' IDs are compared in upper case, so the button and link variants match regardless of
            ' casing. A visible ImgCover clears the fields just as cancel-all does.
            If _RequestingControl.ID.ToString.ToUpper = "CMDCANCELALL" Or _RequestingControl.ID.ToString.ToUpper = "LNKCANCELALL" Or ImgCover.Visible = True Then
                ' if user clicks cancle all clear all fields
                If cmbViewBy.SelectedIndex = 2 Then
                    ' In view 2, txtProjectName is cleared along with the project box.
                    txtProjectName.Text = String.Empty
                    txtEmpProj2.Text = String.Empty
                Else
                    ' in Employee and Project Mode do not clear txtProjectName only txtEmpProj2
                    txtEmpProj2.Text = String.Empty
                End If
                ' The rate, text, tax and activity fields are cleared in every view.
                txtTEBillRate.Text = String.Empty
                txtTECostRate.Text = String.Empty
                txtTEDescription.Text = String.Empty
                txtTEMemo.Text = String.Empty
                txtTETax1.Text = String.Empty
                txtTETax2.Text = String.Empty
                txtTETax3.Text = String.Empty
                txtActivity.Text = String.Empty
            ElseIf _RequestingControl.ID.ToString.ToUpper = "CMDNEW" Or _RequestingControl.ID.ToString.ToUpper = "LNKNEW" Then
                ' The new command reveals the second day, month and year dropdowns.
                ddDay2.Visible = True
                ddMonth2.Visible = True
                ddYear2.Visible = True
            End If
        End If
    End Sub

    ' Encodes a query-string value for use inside a javascript: href string literal;
    ' the href is percent-decoded once before the script runs.
    Private Shared Function fp_HrefQueryValue(ByVal value As String) As String
        ' Trace for O'Neil: UrlEncode leaves the apostrophe, giving O'Neil. The first Replace
        ' gives O%27Neil and the second gives O%2527Neil. The href decode turns that back into
        ' O%27Neil, so no quote ends the script string early, and frmList.aspx reads O'Neil.
        Return HttpUtility.UrlEncode(value).Replace("'", "%27").Replace("%", "%25")
    End Function

End Class
