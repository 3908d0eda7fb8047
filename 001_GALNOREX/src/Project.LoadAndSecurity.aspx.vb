' Code-behind for the project maintenance page: every request first checks the session and the
' project-access flag, and the first request then loads per-user security flags, settings and
' custom labels into Session before configuring controls. The security step stores one Boolean per
' permission in Session, and the implement step reads those flags back into the Enabled state of
' matching button and link pairs, so it must run after them. Later postbacks skip setup and rely
' on the Session values and control state kept from the first load.
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine
Imports System.Web.Mail

Partial Public Class Project
    Inherits System.Web.UI.Page

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' A missing Session("ID") compares as an empty string, so it counts as expired too;
        ' Response.End stops the request so nothing below runs.
        If Session("ID") <> Session.SessionID Then
            MaintainScrollPositionOnPostBack = False
            Response.Write("<center><font face=Arial><b>Session has been expired<br>Please login again.")
            Response.End()
        End If
        If Session("MainSecurity_PROJECT") = False Then
            MaintainScrollPositionOnPostBack = False
            Response.Write("<center><font face=Arial><b>You don't have VelroVio permissions to access this page<br>Please contact your System Administrator.<br>Thank You!")
            Response.End()
        End If
        ' The order matters here: security flags must be in Session before
        ' fp_ImplementProjectSecurity reads them, and custom labels must be loaded before the grid
        ' header uses them.
        If Not Page.IsPostBack Then
            fp_MacSettings()
            fp_GetProjectSecurity(Session("gs_UserID").ToString)
            fp_GetClientSecurity(Session("gs_UserID").ToString)
            fp_ImplementProjectSecurity()
            fp_ControlAttributes()
            Me.txtFind.Style.Add("width", "120")

            Session("pfs_LastSortOrder") = "ASC"
            'Load the custom labels
            fp_GetProjectCustomLabel()
            ' Appending "" turns a missing session value into an empty string, so the default
            ' header stays when no custom label exists.
            If Session("gs_Project_CusLabels_0") & "" <> "" Then
                gridProject.Columns(1).HeaderText = Session("gs_Project_CusLabels_0") & " ID:"
            End If
            fp_GetProjectSettings()
            fp_HideShowControls()
            IdTextBox.Visible = True
            lblProject.Visible = True
            lblProjCode.Visible = False
            txtPhase.Visible = False
            lblProjPhase.Visible = False
            fp_PopulateCombos()
            fp_ClickNew()
        Else
            ' A clone made elsewhere sets NewPCloneID, which forces one grid refresh on the
            ' current page and is then cleared so later postbacks don't reload.
            If Session("NewPCloneID") <> "" Then
                fp_PopulateProjectGrid(Me.gridProject.CurrentPageIndex)
                Session("NewPCloneID") = ""
            End If
        End If

        ' Runs on every request, first load and postback alike.
        fp_PopulateAjaxTable(False)
        If ddProjectTerm.SelectedValue = "" Then
            fp_TermCurrencyCombo()
        End If

        txtCode.Enabled = True
        txtCode.Focus()
        ' The client-side check is wired only when updating is allowed, so a disabled button gets
        ' no script.
        If cmdUpdate.Enabled = True Then
            cmdUpdate.Attributes.Add("onclick", "javascript:chkclient();")
            lnkUpdate.Attributes.Add("onclick", "javascript:chkclient();")
        End If

        cmdClone.ToolTip = "Clone Current " & Session("gs_Project_CusLabels_0") & ""
        cmdGroup.ToolTip = "Edit Current " & Session("gs_Project_CusLabels_0") & ""
    End Sub
    Private Sub fp_GetProjectSettings()
        Try
            ' The inner Try lets a bad or missing auto-increment setting fail alone without
            ' skipping the sort order and record limit below.
            Try
                Session("chk_Auto_Inc_Proj_Code") = CBool(gf_GetSettings(Session("cnGlobal"), "AUTO_INCR_PROJ_CODE", "", True, Session("gs_UserID").ToUpper))
            Catch ex As Exception
                'ignore.
            End Try

            ' Stored as a full clause including the leading space, so it can be appended directly
            ' to a query string.
            Session("pfs_OrderBy") = " ORDER BY " & gf_GetSettings(Session("cnGlobal"), "PROJ_GRID_SORTFLD", "ProjectID", True, Session("gs_UserID").ToUpper)
            fs_MaxRecords = gf_GetSettings(Session("cnGlobal"), "MAX_RECORDS", Session("MaximumRecords"), False, "")
        Catch ex As Exception
            'ignore
        End Try
    End Sub
    Private Sub fp_GetProjectSecurity(ByVal UID As String)
        ' Fourteen slots (0 to 13), all starting at zero, so any flag the settings string doesn't
        ' supply ends up denied.
        Dim arr(13) As Byte
        ' Everything defaults to allowed, so with security off the user gets full access.
        Session("AllowToUse_Proj") = True
        Session("AllowUpdate_Proj") = True
        Session("AllowDelete_Proj") = True
        Session("AllowAddNew_Proj") = True
        Session("AllowReadUpdateDeleteAll_Proj") = True
        Session("AllowGroupToUse_Proj") = True
        Session("AllowGroupUpdate_Proj") = True
        Session("AllowGroupDelete_Proj") = True
        Session("AccessToAccTab_Proj") = True
        Session("AllowSetBillingInfo_Proj") = True
        Session("AccessToDetailTab_Proj") = True
        Session("Show_Proj_History") = True
        Dim strTemp As String
        Dim i As Short, z As Short
        If Session("gb_SecurityOn") = True Then
            strTemp = gf_GetSecuritySettings(16, UID, Session("cnGlobal"), True)
            ' A string wrapped in pipes loses its first and last character; for example "|1|0|1|"
            ' becomes "1|0|1".
            If Left(strTemp, 1) = "|" Then
                strTemp = Mid(strTemp, 2, strTemp.Length - 2)
            End If
            i = 0
            'Converts Chr to its number value
            For z = 0 To Len(Trim(strTemp)) - 1 Step 2
                arr(i) = CByte("1")
                arr(i) = CByte(strTemp.Substring(z, 1))
                i += 1
            Next
            If arr(0) = 0 Then Session("AllowToUse_Proj") = False
            ' Without use permission the request ends here, before the remaining flags are
            ' examined.
            If Session("AllowToUse_Proj") = False Then
                MaintainScrollPositionOnPostBack = False
                Response.Write("<center><font face=Arial><b>You don't have VelroVio permissions to access this page<br>Please contact your System Administrator.<br>Thank You!")
                Response.End()
            End If
            If arr(1) = 0 Then Session("AllowUpdate_Proj") = False
            If arr(2) = 0 Then Session("AllowDelete_Proj") = False
            If arr(3) = 0 Then Session("AllowAddNew_Proj") = False
            If arr(4) = 0 Then Session("AllowReadUpdateDeleteAll_Proj") = False
            If arr(5) = 0 Then Session("AllowGroupToUse_Proj") = False
            If arr(6) = 0 Then Session("AllowGroupUpdate_Proj") = False
            If arr(7) = 0 Then Session("AllowGroupDelete_Proj") = False
            If arr(9) = 0 Then Session("AccessToAccTab_Proj") = False
            If arr(10) = 0 Then Session("AllowSetBillingInfo_Proj") = False
            If arr(11) = 0 Then Session("AccessToDetailTab_Proj") = False
            If arr(13) = 0 Then Session("Show_Proj_History") = False
        End If
    End Sub

    Private Sub fp_ImplementProjectSecurity()
        cmdNew.Enabled = Session("AllowAddNew_Proj")
        lnkNew.Enabled = Session("AllowAddNew_Proj")
        cmdSave.Enabled = Session("AllowAddNew_Proj")
        lnkSave.Enabled = Session("AllowAddNew_Proj")
        cmdClone.Enabled = Session("AllowAddNew_Proj")
        lnkClone.Enabled = Session("AllowAddNew_Proj")

        If Session("AllowGroupToUse_Proj") = True Then
            ' Both branches register under the same type and key, so only one of the two scripts
            ' is emitted per page.
            Page.ClientScript.RegisterStartupScript(GetType(Project), "Alert Message", "<script language=Javascript>document.getElementById('cmdGroup').disabled = false;</script>")
        Else
            Page.ClientScript.RegisterStartupScript(GetType(Project), "Alert Message", "<script language=Javascript>document.getElementById('cmdGroup').disabled = true;</script>")
        End If
        cmdGroup.Enabled = Session("AllowGroupToUse_Proj")
        lnkGroup.Enabled = Session("AllowGroupToUse_Proj")
        cmdDelete.Enabled = Session("AllowDelete_Proj")
        lnkDelete.Enabled = Session("AllowDelete_Proj")
        btnBilling.Enabled = Session("AllowSetBillingInfo_Proj")
        btnOptions.Enabled = Session("AccessToDetailTab_Proj")
        cmdUpdate.Enabled = Session("AllowUpdate_Proj")
        lnkUpdate.Enabled = Session("AllowUpdate_Proj")
        ' A missing session value compares as not True, so the on-the-fly client link stays
        ' disabled unless the flag was explicitly set.
        If Session("AllowAddNew_ClientProjScreen") = True Then
            lnk_onflyClient.Enabled = Session("AllowAddNew_ClientProjScreen")
        Else
            lnk_onflyClient.Enabled = False
        End If
    End Sub
End Class
