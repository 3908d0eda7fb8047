' Shows and saves one user's personal display settings (weekends, totals, start/stop times,
' return-to-new modes and optional tax fields) on a web page backed by session state. Each request
' first rejects expired sessions and users without the settings permission, then fp_GetSecurity
' turns the security string into read/update flags in Session, which fp_ImplementSecurity applies
' to the save controls. On the first load fp_BindControlsToPage fills the checkboxes, preferring
' cached Session values and falling back to stored settings. A save writes each checkbox as "1" or
' "0" through gf_WriteSettings, mirrors it into the same Session keys, and then closes the browser
' window.
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Web
Imports CrystalDecisions.Shared
Imports System.Data.OleDb
Imports System.Configuration

Partial Public Class UserPreference
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Private designerPlaceholderDeclaration As System.Object

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    ''' <summary>
    ''' Runs before Load and only calls the empty designer hook, so no controls are set up here.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        '
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Every check below runs on postbacks too, so a session that expires or loses permission while
    ''' the page is open is stopped before any save handler runs.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Put user code to initialize the page here
        If Session("ID") <> Session.SessionID Then
            MaintainScrollPositionOnPostBack = False
            Response.Write("<center><font face=Arial><b>Session has been expired<br>Please login again.")
            ' Response.End stops the request at this point, so nothing after it on the page runs.
            Response.End()
        End If
        ' With late binding a missing entry compares equal to False as well, so a session without
        ' this permission flag is refused too.
        If Session("MainSecurity_USER_SETTINGS") = False Then
            MaintainScrollPositionOnPostBack = False
            Response.Write("<center><font face=Arial><b>You don't have VelroVio permissions to access this page<br>Please contact your System Administrator.<br>Thank You!")
            Response.End()
        End If
        ' Order matters: fp_GetSecurity fills the AllowRead/AllowUpdate session flags that
        ' fp_ImplementSecurity reads on the next line.
        fp_GetSecurity(Session("gs_UserID").ToString)
        fp_ImplementSecurity()
        ' Binding runs only on the first load, so that on a postback the checkbox states posted by
        ' the user are not overwritten before the save handler reads them.
        If Not Page.IsPostBack Then
            fp_BindControlsToPage()
            ' These attributes are set once; web control attributes stay in view state, so they
            ' survive the postbacks that follow.
            lnkHelp.Attributes.Add("href", "javascript:DisplayHelp('/settings/user_preferences.htm',true)")
            cmdSave.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'imagesButton2007/saveglow.gif')")
            cmdSave.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'imagesButton2007/save.gif')")
        End If
    End Sub
    ''' <summary>
    ''' Saves first and then registers a script that closes the window; the script runs only when
    ''' the browser renders the response, after the settings are written.
    ''' </summary>
    Private Sub cmdSave_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdSave.Click
        fp_SaveSettings()
        Page.ClientScript.RegisterClientScriptBlock(GetType(UserPreference), "Alert Message", "<script language=Javascript> window.close(); </script>")
    End Sub
    Private Sub lnkSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkSave.Click
        fp_SaveSettings()
        Page.ClientScript.RegisterClientScriptBlock(GetType(UserPreference), "Alert Message", "<script language=Javascript> window.close(); </script>")
    End Sub

    Private Sub cmdSave1_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdSave.Click
        fp_SaveSettings()
        Page.ClientScript.RegisterClientScriptBlock(GetType(UserPreference), "Alert Message", "<script language=Javascript> window.close(); </script>")
    End Sub

    Private Sub lnkSave1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkSave.Click
        fp_SaveSettings()
        Page.ClientScript.RegisterClientScriptBlock(GetType(UserPreference), "Alert Message", "<script language=Javascript> window.close(); </script>")
    End Sub
    ''' <summary>
    ''' Both flags start as True, so when security is off, or the string has no denying flag, the
    ''' user can read and update.
    ''' </summary>
    Private Sub fp_GetSecurity(ByVal UID As String)
        Dim lnno1, lnCount As Short
        Dim lb_btnVisible(3) As Byte
        'check whether sprocess has called in case of visibility/editablity false condition
        Session("AllowRead_UPref") = True
        Session("AllowUpdate_UPref") = True
        Dim ls_sql As String

        If Session("gb_SecurityOn") = True Then
            ' The returned string holds single-digit flags separated by one character; position 0
            ' is read and position 1 is update.
            ls_sql = gf_GetSecuritySettings(15, UID, Session("cnGlobal"), True)
            'removing the leading pipe
            If Left(ls_sql, 1) = "|" Then
                ' Mid keeps the characters between the first and last ones, which removes the
                ' leading pipe and the final character. Example: "|1|0|" becomes "1|0".
                ls_sql = Mid(ls_sql, 2, ls_sql.Length - 2)
            End If
            lnCount = 0
            ' Steps by 2 to pick only the flag digits and skip the separators. For "1|0" it reads
            ' index 0 ("1") and index 2 ("0"), giving read allowed and update denied.
            For lnno1 = 0 To (Len(Trim(ls_sql))) - 1 Step 2
                lb_btnVisible(lnCount) = CType("1", Byte)
                lb_btnVisible(lnCount) = CType(ls_sql.Substring(lnno1, 1), Byte)
                lnCount += 1
            Next
            ' A zero read flag ends the response at once with the permission message, so the
            ' update flag below is only set for users who may read.
            If lb_btnVisible(0) = 0 Then '--------- UserPreference security--Read 
                Session("AllowRead_UPref") = False
            End If
            If Session("AllowRead_UPref") = False Then
                MaintainScrollPositionOnPostBack = False
                Response.Write("<center><font face=Arial><b>You don't have VelroVio permissions to access this page<br>Please contact your System Administrator.<br>Thank You!")
                Response.End()
            ElseIf Session("AllowRead_UPref") = False Then
            End If
            ' Update denial does not block the page; fp_ImplementSecurity only disables the save
            ' controls.
            If lb_btnVisible(1) = 0 Then '--------- UserPreference security--Update
                Session("AllowUpdate_UPref") = False
            End If
        End If
    End Sub
    ''' <summary>
    ''' Depends on fp_GetSecurity having run in this request; both save controls follow the same
    ''' update flag.
    ''' </summary>
    Private Sub fp_ImplementSecurity()
        cmdSave.Enabled = Session("AllowUpdate_UPref")
        lnkSave.Enabled = Session("AllowUpdate_UPref")
    End Sub
    ''' <summary>
    ''' Each setting is written for the upper-cased user ID as "1" or "0", and the matching Session
    ''' key is updated, so later pages see the new value without reading the store again.
    ''' </summary>
    Private Sub fp_SaveSettings()
        If ichkShowWeekends.Checked = True Then
            gf_WriteSettings(Session("cnGlobal"), "SHOW_WEEKENDS", "1", True, UCase(Session("gs_UserID")))
            Session("ShowWeekends") = True
        Else
            gf_WriteSettings(Session("cnGlobal"), "SHOW_WEEKENDS", "0", True, UCase(Session("gs_UserID")))
            Session("ShowWeekends") = False
        End If

        If ichkRBAddNewModeTE.Checked = True Then
            gf_WriteSettings(Session("cnGlobal"), "RETURN_NEW_MODE_TE", "1", True, UCase(Session("gs_UserID")))
            Session("RBAddNewModeTE") = True
        Else
            gf_WriteSettings(Session("cnGlobal"), "RETURN_NEW_MODE_TE", "0", True, UCase(Session("gs_UserID")))
            Session("RBAddNewModeTE") = False
        End If

        ' The stored key is SHOW_TOTALS_USER, while the session key is DoNotShowTotalsUser; both
        ' hold the same checkbox value.
        If ichkDoNotShowTotals.Checked = True Then
            gf_WriteSettings(Session("cnGlobal"), "SHOW_TOTALS_USER", "1", True, UCase(Session("gs_UserID")))
            Session("DoNotShowTotalsUser") = True
        Else
            gf_WriteSettings(Session("cnGlobal"), "SHOW_TOTALS_USER", "0", True, UCase(Session("gs_UserID")))
            Session("DoNotShowTotalsUser") = False
        End If

        If chkStartStopTime.Checked = True Then
            gf_WriteSettings(Session("cnGlobal"), "SHOW_START_STOP", "1", True, UCase(Session("gs_UserID")))
            Session("SHOW_START_STOP") = True
        Else
            gf_WriteSettings(Session("cnGlobal"), "SHOW_START_STOP", "0", True, UCase(Session("gs_UserID")))
            Session("SHOW_START_STOP") = False
        End If

        If ichkRBAddNewModeEE.Checked = True Then
            gf_WriteSettings(Session("cnGlobal"), "RETURN_NEW_MODE_EE", "1", True, UCase(Session("gs_UserID")))
            Session("RBAddNewModeEE") = True
        Else
            gf_WriteSettings(Session("cnGlobal"), "RETURN_NEW_MODE_EE", "0", True, UCase(Session("gs_UserID")))
            Session("RBAddNewModeEE") = False
        End If

        ' A tax box is saved only when enabled, which fp_BindControlsToPage decides from the
        ' configuration on the first load; while it is disabled the stored value is left as it
        ' was.
        If ichkTax1FieldforTE.Enabled = True Then
            If ichkTax1FieldforTE.Checked = True Then
                gf_WriteSettings(Session("cnGlobal"), "SHOW_TAX1_FLD_TE", "1", True, UCase(Session("gs_UserID")))
                Session("ShowTax1FieldforTE") = True
            Else
                gf_WriteSettings(Session("cnGlobal"), "SHOW_TAX1_FLD_TE", "0", True, UCase(Session("gs_UserID")))
                Session("ShowTax1FieldforTE") = False
            End If
        End If
        If ichkTax2FieldforTE.Enabled = True Then
            If ichkTax2FieldforTE.Checked = True Then
                gf_WriteSettings(Session("cnGlobal"), "SHOW_TAX2_FLD_TE", "1", True, UCase(Session("gs_UserID")))
                Session("ShowTax2FieldforTE") = True
            Else
                gf_WriteSettings(Session("cnGlobal"), "SHOW_TAX2_FLD_TE", "0", True, UCase(Session("gs_UserID")))
                Session("ShowTax2FieldforTE") = False
            End If
        End If
        If ichkTax3FieldforTE.Enabled = True Then
            If ichkTax3FieldforTE.Checked = True Then
                gf_WriteSettings(Session("cnGlobal"), "SHOW_TAX3_FLD_TE", "1", True, UCase(Session("gs_UserID")))
                Session("ShowTax3FieldforTE") = True
            Else
                gf_WriteSettings(Session("cnGlobal"), "SHOW_TAX3_FLD_TE", "0", True, UCase(Session("gs_UserID")))
                Session("ShowTax3FieldforTE") = False
            End If
        End If
        If ichkTax1FieldforEE.Enabled = True Then
            If ichkTax1FieldforEE.Checked = True Then
                gf_WriteSettings(Session("cnGlobal"), "SHOW_TAX1_FLD_EE", "1", True, UCase(Session("gs_UserID")))
                Session("ShowTax1FieldforEE") = True
            Else
                gf_WriteSettings(Session("cnGlobal"), "SHOW_TAX1_FLD_EE", "0", True, UCase(Session("gs_UserID")))
                Session("ShowTax1FieldforEE") = False
            End If
        End If
        If ichkTax2FieldforEE.Enabled = True Then
            If ichkTax2FieldforEE.Checked = True Then
                gf_WriteSettings(Session("cnGlobal"), "SHOW_TAX2_FLD_EE", "1", True, UCase(Session("gs_UserID")))
                Session("ShowTax2FieldforEE") = True
            Else
                gf_WriteSettings(Session("cnGlobal"), "SHOW_TAX2_FLD_EE", "0", True, UCase(Session("gs_UserID")))
                Session("ShowTax2FieldforEE") = False
            End If
        End If
        If ichkTax3FieldforEE.Enabled = True Then
            If ichkTax3FieldforEE.Checked = True Then
                gf_WriteSettings(Session("cnGlobal"), "SHOW_TAX3_FLD_EE", "1", True, UCase(Session("gs_UserID")))
                Session("ShowTax3FieldforEE") = True
            Else
                gf_WriteSettings(Session("cnGlobal"), "SHOW_TAX3_FLD_EE", "0", True, UCase(Session("gs_UserID")))
                Session("ShowTax3FieldforEE") = False
            End If
        End If
    End Sub
    ''' <summary>
    ''' For most settings a value already in Session wins over the store, so a value saved earlier
    ''' in this session is shown without a database read. Otherwise the stored string is converted
    ''' with CBool, where "1" gives True and "0" gives False, and cached in Session.
    ''' </summary>
    Private Sub fp_BindControlsToPage()
        If Session("ShowWeekends") IsNot Nothing Then
            If Session("ShowWeekends") Then
                ichkShowWeekends.Checked = True
            Else
                ichkShowWeekends.Checked = False
            End If
        Else
            Session("ShowWeekends") = CBool(gf_GetSettings(Session("cnGlobal"), "SHOW_WEEKENDS", "0", True, Session("gs_UserID").ToUpper))
            ichkShowWeekends.Checked = Session("ShowWeekends")
        End If

        If Session("RBAddNewModeTE") IsNot Nothing Then
            If Session("RBAddNewModeTE") Then
                ichkRBAddNewModeTE.Checked = True
            Else
                ichkRBAddNewModeTE.Checked = False
            End If
        Else
            ' Unlike the other settings, this read passes "1" rather than "0" as its third
            ' argument.
            Session("RBAddNewModeTE") = CBool(gf_GetSettings(Session("cnGlobal"), "RETURN_NEW_MODE_TE", "1", True, Session("gs_UserID").ToUpper))
            ichkRBAddNewModeTE.Checked = Session("RBAddNewModeTE")
        End If

        If Session("DoNotShowTotalsUser") IsNot Nothing Then
            If Session("DoNotShowTotalsUser") Then
                ichkDoNotShowTotals.Checked = True
            Else
                ichkDoNotShowTotals.Checked = False
            End If
        Else
            Session("DoNotShowTotalsUser") = CBool(gf_GetSettings(Session("cnGlobal"), "SHOW_TOTALS_USER", "0", True, Session("gs_UserID").ToUpper))
            ichkDoNotShowTotals.Checked = Session("DoNotShowTotalsUser")
        End If

        If Session("RBAddNewModeEE") IsNot Nothing Then
            If Session("RBAddNewModeEE") Then
                ichkRBAddNewModeEE.Checked = True
            Else
                ichkRBAddNewModeEE.Checked = False
            End If
        Else
            Session("RBAddNewModeEE") = CBool(gf_GetSettings(Session("cnGlobal"), "RETURN_NEW_MODE_EE", "0", True, Session("gs_UserID").ToUpper))
            ichkRBAddNewModeEE.Checked = Session("RBAddNewModeEE")
        End If

        ' This setting skips the Session cache and is always read from the store, replacing
        ' whatever Session held.
        Session("SHOW_START_STOP") = CBool(gf_GetSettings(Session("cnGlobal"), "SHOW_START_STOP", "0", True, Session("gs_UserID").ToUpper))
        If Session("SHOW_START_STOP") = True Then
            chkStartStopTime.Checked = True
        Else
            chkStartStopTime.Checked = False
        End If

        ' The TE tax boxes are enabled only when the configuration value is exactly "-1"; any
        ' other value or a missing key disables the box.
        If ConfigurationManager.AppSettings("SHOWTIMETAX1") = "-1" Then
            ichkTax1FieldforTE.Enabled = True
            If Session("ShowTax1FieldforTE") IsNot Nothing Then
                If Session("ShowTax1FieldforTE") Then
                    ichkTax1FieldforTE.Checked = True
                Else
                    ichkTax1FieldforTE.Checked = False
                End If
            Else
                Session("ShowTax1FieldforTE") = CBool(gf_GetSettings(Session("cnGlobal"), "SHOW_TAX1_FLD_TE", "0", True, Session("gs_UserID").ToUpper))
                ichkTax1FieldforTE.Checked = Session("ShowTax1FieldforTE")
            End If
        Else
            ichkTax1FieldforTE.Enabled = False
            ' Forcing the session value to False when the option is turned off in the
            ' configuration hides the field for this session, whatever value is stored.
            Session("ShowTax1FieldforTE") = False
        End If

        If ConfigurationManager.AppSettings("SHOWTIMETAX2") = "-1" Then
            ichkTax2FieldforTE.Enabled = True
            If Session("ShowTax2FieldforTE") IsNot Nothing Then
                If Session("ShowTax2FieldforTE") Then
                    ichkTax2FieldforTE.Checked = True
                Else
                    ichkTax2FieldforTE.Checked = False
                End If
            Else
                Session("ShowTax2FieldforTE") = CBool(gf_GetSettings(Session("cnGlobal"), "SHOW_TAX2_FLD_TE", "0", True, Session("gs_UserID").ToUpper))
                ichkTax2FieldforTE.Checked = Session("ShowTax2FieldforTE")
            End If
        Else
            ichkTax2FieldforTE.Enabled = False
            Session("ShowTax2FieldforTE") = False
        End If

        If ConfigurationManager.AppSettings("SHOWTIMETAX3") = "-1" Then
            ichkTax3FieldforTE.Enabled = True
            If Session("ShowTax3FieldforTE") IsNot Nothing Then
                If Session("ShowTax3FieldforTE") Then
                    ichkTax3FieldforTE.Checked = True
                Else
                    ichkTax3FieldforTE.Checked = False
                End If
            Else
                Session("ShowTax3FieldforTE") = CBool(gf_GetSettings(Session("cnGlobal"), "SHOW_TAX3_FLD_TE", "0", True, Session("gs_UserID").ToUpper))
                ichkTax3FieldforTE.Checked = Session("ShowTax3FieldforTE")
            End If
        Else
            ichkTax3FieldforTE.Enabled = False
            Session("ShowTax3FieldforTE") = False
        End If

        ' The EE tax boxes follow the same rule, using the SHOWEXPTAX keys in the configuration.
        If ConfigurationManager.AppSettings("SHOWEXPTAX1") = "-1" Then
            ichkTax1FieldforEE.Enabled = True
            If Session("ShowTax1FieldforEE") IsNot Nothing Then
                If Session("ShowTax1FieldforEE") Then
                    ichkTax1FieldforEE.Checked = True
                Else
                    ichkTax1FieldforEE.Checked = False
                End If
            Else
                Session("ShowTax1FieldforEE") = CBool(gf_GetSettings(Session("cnGlobal"), "SHOW_TAX1_FLD_EE", "0", True, Session("gs_UserID").ToUpper))
                ichkTax1FieldforEE.Checked = Session("ShowTax1FieldforEE")
            End If
        Else
            ichkTax1FieldforEE.Enabled = False
            Session("ShowTax1FieldforEE") = False
        End If

        If ConfigurationManager.AppSettings("SHOWEXPTAX2") = "-1" Then
            ichkTax2FieldforEE.Enabled = True
            If Session("ShowTax2FieldforEE") IsNot Nothing Then
                If Session("ShowTax2FieldforEE") Then
                    ichkTax2FieldforEE.Checked = True
                Else
                    ichkTax2FieldforEE.Checked = False
                End If
            Else
                Session("ShowTax2FieldforEE") = CBool(gf_GetSettings(Session("cnGlobal"), "SHOW_TAX2_FLD_EE", "0", True, Session("gs_UserID").ToUpper))
                ichkTax2FieldforEE.Checked = Session("ShowTax2FieldforEE")
            End If
        Else
            ichkTax2FieldforEE.Enabled = False
            Session("ShowTax2FieldforEE") = False
        End If

        If ConfigurationManager.AppSettings("SHOWEXPTAX3") = "-1" Then
            ichkTax3FieldforEE.Enabled = True
            If Session("ShowTax3FieldforEE") IsNot Nothing Then
                If Session("ShowTax3FieldforEE") Then
                    ichkTax3FieldforEE.Checked = True
                Else
                    ichkTax3FieldforEE.Checked = False
                End If
            Else
                Session("ShowTax3FieldforEE") = CBool(gf_GetSettings(Session("cnGlobal"), "SHOW_TAX3_FLD_EE", "0", True, Session("gs_UserID").ToUpper))
                ichkTax3FieldforEE.Checked = Session("ShowTax3FieldforEE")
            End If
        Else
            ichkTax3FieldforEE.Enabled = False
            Session("ShowTax3FieldforEE") = False
        End If
    End Sub

    ''' <summary>
    ''' Runs at the end of every request to this page and clears the AllowToUse_Emp session entry.
    ''' </summary>
    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Unload
        Session.Remove("AllowToUse_Emp")
    End Sub
End Class
