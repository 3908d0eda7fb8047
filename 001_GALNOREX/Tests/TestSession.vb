Imports System.Web

''' <summary>
''' Test-only page (copied into the site for the test run only): fills the Session the way the login
''' leaves it once its licence, user and password checks pass, then goes to ?go=page.
''' </summary>
Public Class TestSession
    Inherits UI.Page

    Private Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        ' ?end=1 ends the session (as its time-out does), which runs Global.asax's Session_End.
        If Request.QueryString("end") = "1" Then
            Session.Abandon()
            Return
        End If
        Dim user As String = If(Request.QueryString("user"), "ADMIN")
        Session("gs_DataProvider") = "SQL"
        Session("gs_ConnectString") = "Provider=SQLOLEDB;Data Source=localhost;Initial Catalog=" & SiteFixture.Database & ";User ID=VelroVioSQL;Password=YOUR_DB_PASSWORD"
        ' The site's own OleDbConnection type (the stand-in compiled into GALNOREX.dll).
        Dim cn As Object = Activator.CreateInstance(GetType(GALNOREX.mdlGProc).Assembly.GetType("System.Data.OleDb.OleDbConnection"), CStr(Session("gs_ConnectString")))
        cn.Open()
        Session("cnGlobal") = cn
        Session("ID") = Session.SessionID
        Session("ProdCode") = "WS07E"
        Session("gs_ClientIPAddress") = Request.UserHostName
        Session("gs_UserID") = user
        Session("gs_CoName") = "Test Company"
        Session("gb_SecurityOn") = Request.QueryString("security") = "on"
        Session("InEvalMode") = False
        For Each key As String In {"MainSecurity_BR", "MainSecurity_IR", "MainSecurity_CLIENT", "MainSecurity_PROJECT", "MainSecurity_EMPLOYEE",
                                   "MainSecurity_TC", "MainSecurity_TIMER", "MainSecurity_EL", "MainSecurity_SEARCH", "MainSecurity_AC",
                                   "MainSecurity_EC", "MainSecurity_REPORTS", "MainSecurity_SYS_SETTINGS", "MainSecurity_USER_SETTINGS",
                                   "MainSecurity_BUDGET", "MainSecurity_ESTIMATE", "MainSecurity_PAYMENT", "MainSecurity_PROJECTCONTROL",
                                   "MainSecurity_SFS", "MainSecurity_EFS", "giAllowMutipleTimer", "giTimerAllowRun", "SYS_AllowRead",
                                   "SYS_AllowUpdate", "giAllowToUseTC", "AllowRead_IR", "giAllowToUseEL", "giAllowRead", "giAgingReports",
                                   "giActivityReports", "giExpenseReports", "giBillingReports", "giClientReports", "giCompanyReports",
                                   "giEmployeeReports", "giProjectReports", "giPaymentReports", "giAnalysisReports", "giRecentReports"}
            Session(key) = True
        Next
        Session("MaximumRecords") = 1000
        ' The rest as the login's own code does it (wbFrmLogin.cmdOK_Click after the password check).
        Dim login As New GALNOREX.wbFrmLogin
        If Session("gb_SecurityOn") Then
            For Each name As String In {"fp_GetMainSecurity", "fp_GetStandardReportsSecurity", "fp_getOtherUserSecurity", "fp_GetSystemSettingUserSecurity"}
                LoginMethod(name).Invoke(login, {user})
            Next
        End If
        LoginMethod("fp_GetWebiSettings").Invoke(login, Nothing)
        login.fp_GetCustomLabels()
        login.fp_GetCustomActivities()
        Response.Redirect(If(Request.QueryString("go"), "wbFrmLogin.aspx"), False)
    End Sub

    Private Shared Function LoginMethod(ByVal name As String) As Reflection.MethodInfo
        Return GetType(GALNOREX.wbFrmLogin).GetMethod(name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
    End Function
End Class
