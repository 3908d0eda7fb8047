Imports System.Configuration

Partial Public Class wbFrmLogin
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    ''' <summary>
    ''' Runs on the page Init event, before Page_Load, and only forwards to the empty
    ''' InitializeComponent.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region


    ''' <summary>
    ''' Runs on every request for the page. A local request carrying Show=TRUE gets a diagnostic
    ''' dump and is then ended. Every other request has its control widths set, and on the first
    ''' request only, the version, disclaimer, custom field settings and update text are loaded into
    ''' the controls and Session.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim strVersion As String
        ' AndAlso short-circuits, so ToUpper is never called when the Show parameter is absent.
        ' The comparison ignores case, so Show=true also qualifies, but a request that is not
        ' local never does.
        If Request.IsLocal AndAlso Not Request.QueryString("Show") Is Nothing AndAlso Request.QueryString("Show").ToUpper() = "TRUE" Then
            Try
                Response.Write("<DIV>")
                Response.Write("Request LogonUserIdentity VARIABLE -------------------------")
                Response.Write("<BR>")
                Response.Write("<BR>Request LogonUserIdentity Name: " + Request.LogonUserIdentity.Name)
                Response.Write("<BR>")
                Response.Write("<BR>Request LogonUserIdentity User: " + Request.LogonUserIdentity.User.ToString())
                Response.Write("<BR>")
                Response.Write("<BR>Request LogonUserIdentity Owner: " + Request.LogonUserIdentity.Owner.ToString())
                Response.Write("<BR>")
                Response.Write("<BR>")
                Response.Write("ENVIRONMENT VARIABLE-----------------------------------------")
                Response.Write("<BR>")
                Response.Write("<BR>Environment Username: " + Environment.UserName.ToString())
                Response.Write("<BR>")
                Response.Write("<br>Environment User Domain Name: " + Environment.UserDomainName.ToString())
                Response.Write("<BR>")
                Response.Write("<BR>")
                Response.Write("Page User Identity VARIABLE----------------------------------")
                Response.Write("<BR>")
                Response.Write("<br>Page User Identity Name: " + Page.User.Identity.Name.ToString())
                Response.Write("<BR>")
                Response.Write("<br>Page User IsAuthenticated: " + Page.User.Identity.IsAuthenticated.ToString())
                Response.Write("<BR>")
                Response.Write("<br>Page User AuthenticationType: " + Page.User.Identity.AuthenticationType.ToString())
                Response.Write("<DIV>")
                Response.Write("<BR>")
                Response.Write("<BR>")
                Response.Write("<DIV>")
                Response.Write("BEGIN BLOCK Application Setting Module -------------------------")
                Response.Write("<BR>")
                Response.Write("<BR>")
                ' Builds one string of "key : value<BR>" pairs, one per appSettings entry, in
                ' index order. With no entries the loop body never runs and an empty string is
                ' written.
                Dim strAppSettings As String = ""
                Dim i As Integer = 0
                For i = 0 To ConfigurationManager.AppSettings.Count - 1
                    strAppSettings = strAppSettings + ConfigurationManager.AppSettings.GetKey(i) + " : " + ConfigurationManager.AppSettings.Item(i) + "<BR>"
                Next
                Response.Write(strAppSettings)
                Response.Write("<DIV>")
                Response.Write("<BR>")
                Response.Write("END BLOCK Application Setting Module -------------------------")
            Catch ex As System.NullReferenceException
                Response.Write("Error")
            Finally
                ' Ending the response in Finally means the diagnostic mode never falls through to
                ' the login form code below, whether the dump succeeded or failed.
                Response.End()
            End Try
        End If
        ' Styles are added on every request, postbacks included, so the widths hold after each
        ' round trip.
        txtPW.Style.Add("width", "246px")
        txtID.Style.Add("width", "246px")
        cmdOK.Style.Add("width", "67px")
        ' Cleared on each load so a message from an earlier login attempt does not persist; on the
        ' first request it is refilled from gp_GetUpdates further down.
        txtMessage.Text = ""

        ' The remaining setup runs once per page visit; postbacks from cmdOK keep the values
        ' already rendered in the controls.
        If Me.IsPostBack = False Then
            ' Reads the file version stamped on the executing assembly's file on disk.
            strVersion = System.Diagnostics.FileVersionInfo.GetVersionInfo(Reflection.Assembly.GetExecutingAssembly.Location).FileVersion
            If strVersion Is Nothing Or strVersion = "" Or strVersion = "0.0.0.0" Then
                strVersion = ConfigurationManager.AppSettings("AppVer")
            End If
            strVersion = "Version: " + strVersion
            lblVersion.Text = strVersion
            ' The text, including its "Version: " prefix, is kept in Session under ls_Version as
            ' well as shown in lblVersion.
            Session("ls_Version") = strVersion
            ' The link runs the script call DisplayHelp('login.htm',true) instead of navigating to
            ' a page address.
            lnkHelp.Attributes.Add("href", "javascript:DisplayHelp('login.htm',true)")
            txtDisclaimer.Style.Add("width", "352px")
            txtDisclaimer.Style.Add("height", "52px")
            ' These two settings are copied into Session unchanged, with no check that they exist.
            Session("HasCustomField1") = ConfigurationManager.AppSettings("HasCustomField1")
            Session("LabelCustomField1") = ConfigurationManager.AppSettings("LabelCustomField1")

            ' When the ShowDisclaimer setting converts to False, both disclaimer controls are
            ' hidden. cmdOK_Click tests chkDisclaimer.Visible, so hiding the box also removes the
            ' need to tick it.
            If CBool(ConfigurationManager.AppSettings("ShowDisclaimer")) = False Then
                chkDisclaimer.Visible = False
                txtDisclaimer.Visible = False
            Else
                ' The box starts unticked on each fresh visit, so the user must agree again before
                ' cmdOK_Click lets the login go on.
                chkDisclaimer.Checked = False
                txtDisclaimer.Text = CStr(ConfigurationManager.AppSettings("DisclaimerText"))
            End If
            ' Replaces the empty message with whatever gp_GetUpdates(True) returns.
            txtMessage.Text = gp_GetUpdates(True)
        End If

    End Sub

    ''' <summary>
    ''' Handles the login button, in a fixed order. It validates the input, builds the connection
    ''' string, opens the connection, stores it in Session("cnGlobal") and rejects an SQL Server
    ''' back end paired with the REG product code. It then checks licence, web access and password.
    ''' Only after all three pass are permissions, settings, labels and activities loaded and the
    ''' logon recorded, leading to the redirect to wbFrmMain.aspx.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim strPwd, strUseNTAuth As String
        Dim oDBCN As System.Data.OleDb.OleDbConnection
        Dim isEnterpriseMode As Boolean

        ' The status label and message box are reset so that only this attempt's outcome is shown.
        lblStatus.Visible = True
        lblStatus.Text = ""
        txtMessage.Text = ""

        ' A blank or all-space user ID stops the attempt before any configuration is read or any
        ' database is opened.
        If txtID.Text.Trim = "" Then
            lblStatus.Text = "Status: Please enter a valid User ID."
        ElseIf chkDisclaimer.Visible And Not chkDisclaimer.Checked Then
            lblStatus.Text = "You have not agreed to the below mentioned terms and conditions."
        Else
            'Check For Data Provider----------------------------------------------------

            Session("gs_ClientIPAddress") = Request.UserHostName

            ' The DataProvider setting chooses between the Jet branch and the SQL Server branch.
            ' ff_UserLog also reads it back later when it purges old logon rows.
            Session("gs_DataProvider") = ConfigurationManager.AppSettings("DataProvider")

            ' UCase makes the match ignore case, so "jet" also selects the Jet branch. Any other
            ' value, including a missing one, goes to the SQLOLEDB branch.
            If UCase(Session("gs_DataProvider")) = "JET" Then
                ' The stored Password setting is passed through gf_crypt with mode "D". The result
                ' is used both in Session("Password") and as the Jet database password.
                strPwd = ConfigurationManager.AppSettings("Password")
                'Decrypt the BQW Password and BQW decryption string should be same
                strPwd = CStr(gf_crypt("D", "YOUR_ENCRYPTION_KEY", strPwd, True))


                Session("Password") = strPwd
                ' DBName supplies the database file for the Jet OLE DB 4.0 provider.
                Session("gs_ConnectString") = "Provider=Microsoft.JET.OLEDB.4.0;Data Source=" + ConfigurationManager.AppSettings("DBName") + ";Jet OLEDB:Database Password=" + strPwd

            Else
                ' Appending "" turns a missing UseWinAuth setting into an empty string, which the
                ' next line maps to "0".
                strUseNTAuth = ConfigurationManager.AppSettings("UseWinAuth") & ""
                If strUseNTAuth.Trim = "" Then strUseNTAuth = "0"

                ' "0" selects a SQL Server login written into the connection string. Any other
                ' value, such as "1", selects Windows integrated security (SSPI) instead.
                If strUseNTAuth.Trim = "0" Then
                    Session("gs_ConnectString") = "Provider=SQLOLEDB" + ";Data Source=" + ConfigurationManager.AppSettings("ServerName") + ";Initial Catalog=" + ConfigurationManager.AppSettings("InitialCatalog") + ";User ID=VelroVioSQL;Password=YOUR_DB_PASSWORD"
                Else
                    Session("gs_ConnectString") = "Provider=SQLOLEDB" + ";Data Source=" + ConfigurationManager.AppSettings("ServerName") + ";Initial Catalog=" + ConfigurationManager.AppSettings("InitialCatalog") + ";Integrated Security = SSPI;"
                End If

            End If
            'Decrypt the Product code and Product code encryption string should be same
            Session("ProdCode") = (gf_crypt("D", "YOUR_ENCRYPTION_KEY", ConfigurationManager.AppSettings("ProdCode") & "", True))

            ' An empty connection string, or a product code that decrypts to empty, means the
            ' installation is not configured. The message is written and Response.End stops the
            ' request, so nothing below runs.
            If Session("gs_ConnectString") = "" Or Session("ProdCode") = "" Then
                Response.Write("<P><P><U><Center><B><FONT Face= 'Arial' color ='darkBlue' size=4 >VelroVio Web Suite Manager is not properly Configured.</B><br><P></U>" + _
                               "<P><FONT Face= 'Arial' color ='black' size=3 >Run VelroVio Web Suite Manager on Server and Please go through Steps [1 to 3].<br>" + _
                               "If the Problem still persists then Contact Technical Support for more Assistance. <BR> <P>Thank You!")
                Response.End()
            Else
                'Open a connection--------------------------------------------
                oDBCN = New System.Data.OleDb.OleDbConnection(CStr(Session("gs_ConnectString")))
                ' If opening fails, the error text is written and the response is ended inside the
                ' Catch, so the code below never runs with an unopened connection.
                Try
                    oDBCN.Open()
                Catch e1 As Exception
                    Response.Write("<P><P><U><Center><B><FONT Face= 'Arial' color ='darkBlue' size=4 >VelroVio WebSuite encountered some problem with the database.</B><br><P></U>" + _
                                   "<P><FONT Face= 'Arial' color ='black' size=3 >Error Message:-  " + e1.Message + "<br>" + _
                                   "Please contact your system administrator." + _
                                   "<BR> <P>Thank You!")
                    Response.End()
                End Try

                ' The helpers below for licence, web user, password, security, settings, labels
                ' and activities read this connection from Session("cnGlobal"), so it must be
                ' stored before any of them is called.
                Session("cnGlobal") = oDBCN
                ' Copies the ASP.NET session ID into Session("ID").
                Session("ID") = Session.SessionID
                '----------------------------------------------------------------------------------------
                'Check For Enterprise Licence 
                isEnterpriseMode = (InStr(1, Session("gs_ConnectString").ToString, "SQLOLEDB") <> 0)

                ' isEnterpriseMode is True whenever the SQL Server branch built the connection
                ' string, because that string contains SQLOLEDB. Paired with the REG product code,
                ' the request is refused: the connection string and cnGlobal are cleared in
                ' Session and the response ends.
                If isEnterpriseMode = True And UCase(Session("ProdCode")) = "REG" Then
                    Response.Write("<P><P><U><Center><B><FONT Face= 'Arial' color ='darkBlue' size=4 >Invalid VelroVio Web Suite Enterprise License Number</B><br><P></U>" + _
                                   "<P><FONT Face= 'Arial' color ='black' size=3 >You don't have a valid License for VelroVio Web Suite Enterprise version.<br>" + _
                                   "To purchase License for Enterprise version please call Example Corp.<BR> <P>Thank You!")
                    Session("gs_ConnectString") = ""
                    Session("cnGlobal") = Nothing
                    Response.End()
                Else
                    ' Security starts off and is switched on only after a successful password
                    ' check, from the SUPERVISOR settings.
                    Session("gb_SecurityOn") = False


                    ' The three checks are nested because each depends on the one before.
                    ' fb_IsLicencedCopy loads the company name and replaces Session("ProdCode"),
                    ' InEvalMode and the paid user count. fb_IsWebUser queries with that product
                    ' code and stores the web user count. fb_IsValidBQPassword sets gs_UserID,
                    ' which the permission calls below need.
                    If fb_IsLicencedCopy() Then
                        If fb_IsWebUser(txtID.Text.Trim) Then
                            If fb_IsValidBQPassword(txtID.Text.Trim, txtPW.Text.Trim) Then

                                '-------------------------------------------------------------------------
                                'BEGIN Retrieve Permissions
                                Session("gb_SecurityOn") = fp_IsBQSecurityOn()

                                ' Every permission starts granted. When security is on, the four
                                ' security readers below narrow these values; when it is off they
                                ' stay True for the whole session.
                                Session("MainSecurity_BR") = True
                                Session("MainSecurity_IR") = True
                                Session("MainSecurity_CLIENT") = True
                                Session("MainSecurity_PROJECT") = True
                                Session("MainSecurity_EMPLOYEE") = True
                                Session("MainSecurity_TC") = True
                                Session("MainSecurity_TIMER") = True
                                Session("MainSecurity_EL") = True
                                Session("MainSecurity_SEARCH") = True
                                Session("MainSecurity_AC") = True
                                Session("MainSecurity_EC") = True
                                Session("MainSecurity_REPORTS") = True
                                Session("MainSecurity_SYS_SETTINGS") = True
                                Session("MainSecurity_USER_SETTINGS") = True
                                Session("MainSecurity_BUDGET") = True
                                Session("MainSecurity_ESTIMATE") = True
                                Session("MainSecurity_PAYMENT") = True
                                Session("MainSecurity_PROJECTCONTROL") = True
                                Session("MainSecurity_SFS") = True
                                Session("MainSecurity_EFS") = True

                                ' The timer, time clicker, interactive report and expense log
                                ' flags are narrowed only by fp_getOtherUserSecurity, the SYS
                                ' flags by fp_GetSystemSettingUserSecurity and the report flags by
                                ' fp_GetStandardReportsSecurity.
                                Session("giAllowMutipleTimer") = True
                                Session("giTimerAllowRun") = True

                                Session("SYS_AllowRead") = True
                                Session("SYS_AllowUpdate") = True

                                Session("giAllowToUseTC") = True
                                Session("AllowRead_IR") = True
                                Session("giAllowToUseEL") = True

                                Session("giAllowRead") = True
                                Session("giAgingReports") = True
                                Session("giActivityReports") = True
                                Session("giExpenseReports") = True
                                Session("giBillingReports") = True
                                Session("giClientReports") = True
                                Session("giCompanyReports") = True
                                Session("giEmployeeReports") = True
                                Session("giProjectReports") = True
                                Session("giPaymentReports") = True
                                Session("giAnalysisReports") = True
                                Session("giRecentReports") = True

                                ' Each security reader gets the user ID that fb_IsValidBQPassword
                                ' stored. For users other than SUPERVISOR, that is the EmployeeID
                                ' spelling from the Employee table.
                                If Session("gb_SecurityOn") = True Then
                                    Call fp_GetMainSecurity(Session("gs_UserID").ToString())
                                    Call fp_GetStandardReportsSecurity(Session("gs_UserID").ToString())
                                    Call fp_getOtherUserSecurity(Session("gs_UserID").ToString())
                                    Call fp_GetSystemSettingUserSecurity(Session("gs_UserID").ToString())
                                End If
                                'BEGIN -----------Get some BQ Global Settings from Miscellaneous Table-----------------
                                Call fp_GetWebiSettings()
                                'END -----------Get some BQ Global Settings from Miscellaneous Table-----------------
                                Call fp_GetCustomLabels()
                                Call fp_GetCustomActivities()

                                ' The non-short-circuit Or means ff_UserLog always runs, so the
                                ' BQUsers row is written or the licence limit checked even in
                                ' evaluation mode. Evaluation mode still redirects when the log
                                ' fails. Redirect with True ends the response, so the Close at the
                                ' end of this method is skipped and the connection stays open in
                                ' cnGlobal.
                                If ff_UserLog(CStr(Session("gs_UserID")), "LOGON") = True Or Session("InEvalMode") = True Then
                                    Response.Redirect("wbFrmMain.aspx", True)
                                Else
                                    ' On a refused logon, the limit message built in ff_UserLog is
                                    ' shown. The user ID and password stored by
                                    ' fb_IsValidBQPassword are cleared so the session is not left
                                    ' logged in.
                                    txtMessage.Text = Session("gsMessage")
                                    'The login page is already validated the User/password
                                    'So no need to allow the person to login through browser
                                    Session("gs_UserID") = ""
                                    Session("gs_UserPassword") = ""
                                End If 'Log the User
                            End If
                        End If
                    Else
                        ' On a licence failure the status label is hidden; fp_IsRegistered and the
                        ' Catch in fb_IsLicencedCopy write their text to txtMessage instead.
                        lblStatus.Visible = False

                    End If 'Licence Mode

                    ' Reached on every path that did not redirect or end the response. The
                    ' connection is closed, and any error from Close is ignored.
                    Try
                        Session("cnGlobal").Close()
                    Catch
                    End Try
                End If 'Check DB Provider for Eval Mode
            End If 'Check for registration
        End If
    End Sub

#Region " Private functions "
#Region "Get Security User Security From WebUsers Table"

    ''' <summary>
    ''' Fills the MainSecurity flags from the given user's section 0 security string. Fields are
    ''' split on "|", picked by fixed position and converted with CBool, so "0" gives False and "1"
    ''' gives True.
    ''' </summary>
    Private Sub fp_GetMainSecurity(ByVal UID As String)
        'This Method Set the User Permission for the User Specified...
        Dim strMainSecurity As String
        strMainSecurity = gf_GetSecuritySettings(0, UID, Session("cnGlobal"), True)

        ' An empty string leaves all the defaults set in cmdOK_Click untouched.
        If strMainSecurity <> "" Then
            Try
                Dim ls_SecParams() As String
                ls_SecParams = Split(strMainSecurity, "|", -1, CompareMethod.Binary)
                ' Flags are assigned in this order, not by index, so a short string fails part
                ' way. With 30 fields, every flag up to MainSecurity_BUDGET (index 5) is assigned,
                ' then index 33 throws and the Catch swallows it. The flags after that point are
                ' left as they were. A field CBool cannot convert stops the sequence the same way.
                Session("MainSecurity_BR") = CBool(ls_SecParams(4))
                Session("MainSecurity_IR") = CBool(ls_SecParams(13))
                Session("MainSecurity_CLIENT") = CBool(ls_SecParams(6))
                Session("MainSecurity_PROJECT") = CBool(ls_SecParams(16))
                Session("MainSecurity_EMPLOYEE") = CBool(ls_SecParams(9))
                Session("MainSecurity_TC") = CBool(ls_SecParams(8))
                Session("MainSecurity_TIMER") = CBool(ls_SecParams(23))
                Session("MainSecurity_EL") = CBool(ls_SecParams(10))
                Session("MainSecurity_SEARCH") = CBool(ls_SecParams(27))
                Session("MainSecurity_AC") = CBool(ls_SecParams(1))
                Session("MainSecurity_EC") = CBool(ls_SecParams(21))
                Session("MainSecurity_REPORTS") = CBool(ls_SecParams(17))
                Session("MainSecurity_SYS_SETTINGS") = CBool(ls_SecParams(20))
                Session("MainSecurity_USER_SETTINGS") = CBool(ls_SecParams(15))
                Session("MainSecurity_BUDGET") = CBool(ls_SecParams(5))
                Session("MainSecurity_ESTIMATE") = CBool(ls_SecParams(33))
                Session("MainSecurity_PAYMENT") = CBool(ls_SecParams(14))
                Session("MainSecurity_PROJECTCONTROL") = CBool(ls_SecParams(31))
                Session("MainSecurity_SFS") = CBool(ls_SecParams(11))
                Session("MainSecurity_EFS") = CBool(ls_SecParams(12))
                Session("MainSecurity_Vendor") = CBool(ls_SecParams(29))
            Catch ex As Exception
            End Try
        End If

    End Sub
#End Region

#Region "Coding to increment the Last Inv Num by 1 if IncLastInvNumByOne is True "
    ''' <summary>
    ''' Loads the last invoice number into Session("LastInvNum") in braced form and refreshes
    ''' Session("LastDraftInvNum"). Only a ReadMiscTable of -1 lets the stored value through;
    ''' fp_GetWebiSettings passes -1.
    ''' </summary>
    Public Sub gp_GetLastInvNum(ByVal ReadMiscTable As Integer)
        'Added the code to increment the Last Inv Num by 1 if IncLastInvNumByOne is True 
        Dim str_LastInvNumInDB As String = String.Empty
        Dim str_LastInvNumInForm As String = String.Empty

        ' Reads LastInvNum from the Miscellaneous table over the session connection.
        str_LastInvNumInDB = gf_ExecuteQueryScalar("SELECT Miscellaneous.LastInvNum from Miscellaneous", Session("cnGlobal"))

        If str_LastInvNumInDB <> "" Then
            If ReadMiscTable = -1 Then
                str_LastInvNumInForm = str_LastInvNumInDB & ""
            End If
        Else
            Session("LastInvNum") = "1000"
        End If

        ' After the branch above, Session("LastInvNum") holds str_LastInvNumInForm. That is the
        ' database value when it was non-empty and ReadMiscTable was -1, otherwise an empty
        ' string, which gp_AddCurlyBrackets turns into "{1000}".
        Session("LastInvNum") = str_LastInvNumInForm

        ' A value with a closing brace after its first character counts as already bracketed, so
        ' "INV{42}" is kept. "1005" or an empty string goes to gp_AddCurlyBrackets, which also
        ' writes its result back to the table.
        If Not Session("LastInvNum").ToString.IndexOf("}") > 0 Then
            Session("LastInvNum") = gp_AddCurlyBrackets(CStr(Session("LastInvNum")))
        End If
        Dim StrLastDraftInvNum As String = "1000"

        ' The draft number is read with "1000" as the default, the same value is written straight
        ' back, and it is then copied into Session.
        StrLastDraftInvNum = gf_GetSettings(CType(Session("cnGlobal"), OleDb.OleDbConnection), "GENERAL_LASTDRAFTINVNUM", "1000", False, "")

        gf_WriteSettings(CType(Session("cnGlobal"), OleDb.OleDbConnection), "GENERAL_LASTDRAFTINVNUM", StrLastDraftInvNum, False, "")
        Session("LastDraftInvNum") = StrLastDraftInvNum

    End Sub
#End Region

#Region " Coding to add curly brackets to LastInvNum "
    ''' <summary>
    ''' Returns the invoice number with its numeric part wrapped in braces and stores that form in
    ''' Miscellaneous.LastInvNum. It finds the first digit (MaxNumPos) and the first searched letter
    ''' or punctuation mark (MinCharPos), with 9999 meaning none was found. From those two positions
    ''' it decides where the braces go.
    ''' </summary>
    Friend Function gp_AddCurlyBrackets(ByVal pLastInvNum As String) As String
        'Purpose : Add curly Brackets { and } to Last invoice number
        'Inputs : p_LastInvNum
        'Returns : LastInvNum with curly brackets.
        Dim LastInvNum As String
        Dim MaxNumPos As Short
        Dim MinCharPos As Short
        Dim MinPos As Short
        Dim Pos As Short
        Dim PrefixStr As String
        Dim SuffixStr As String
        Dim ValStr As String
        Dim prs As System.Data.DataRow
        Try

            'Check for empty variable
            If Trim(pLastInvNum) = "" Then
                ' An empty or all-space input becomes "{1000}", and that value still reaches the
                ' UPDATE below.
                gp_AddCurlyBrackets = "{1000}"
            Else
                LastInvNum = Trim(pLastInvNum)

                ' Search for occurrence of numbers or punctuation and return first position
                MaxNumPos = 9999
                ' InStr is 1-based and returns 0 when the character is absent, so zero is skipped
                ' and MaxNumPos keeps the smallest position of any digit. For "INV0042" it is 4.
                For Pos = 0 To 9
                    MinPos = InStr(1, LastInvNum, CStr(Pos), CompareMethod.Binary)
                    If MinPos < MaxNumPos And MinPos <> 0 Then MaxNumPos = MinPos
                Next Pos

                ' The three loops cover ASCII 33 to 47 (punctuation such as - and /), 65 to 90 (A
                ' to Z) and 97 to 126 (a to z and { | } ~). Characters 58 to 64 and 91 to 96 are
                ' not searched, so they never count as non-numeric here.
                MinCharPos = 9999
                For Pos = 33 To 47
                    MinPos = InStr(1, LastInvNum, Chr(Pos), CompareMethod.Binary)
                    If MinPos < MinCharPos And MinPos <> 0 Then MinCharPos = MinPos
                Next Pos

                For Pos = 65 To 90
                    MinPos = InStr(1, LastInvNum, Chr(Pos), CompareMethod.Binary)
                    If MinPos < MinCharPos And MinPos <> 0 Then MinCharPos = MinPos
                Next Pos

                For Pos = 97 To 126
                    MinPos = InStr(1, LastInvNum, Chr(Pos), CompareMethod.Binary)
                    If MinPos < MinCharPos And MinPos <> 0 Then MinCharPos = MinPos
                Next Pos


                ' When no searched character is present, the whole input goes through Val and is
                ' braced, so "01005" becomes "{1005}".
                If MinCharPos = 9999 Then
                    pLastInvNum = "{" & Val(pLastInvNum) & "}"
                Else

                    Select Case MaxNumPos
                        ' With leading digits, the digits before the first searched character
                        ' become the braced number and the rest is kept as a suffix. For "1005-A",
                        ' MinCharPos is 5, so the suffix is Right(..., 6 - 5 + 1) = "-A", the
                        ' prefix is "1005", and the result is "{1005}-A".
                        Case 1
                            SuffixStr = Right(LastInvNum, Len(Trim(pLastInvNum)) - MinCharPos + 1) ' Get any suffix
                            PrefixStr = Left(LastInvNum, MinCharPos - 1) ' Get Count minus any characters
                            PrefixStr = Val(PrefixStr)
                            pLastInvNum = "{" & PrefixStr & "}" & SuffixStr
                        Case Else
                            ' With no digit at all, a "0" is appended and treated as the number,
                            ' so "INV" becomes "INV0" with MaxNumPos 4, giving "INV{0}".
                            ' pLastInvNum is updated too because its length feeds the Right call
                            ' below.
                            If MaxNumPos = 9999 Then
                                LastInvNum = LastInvNum & "0"
                                pLastInvNum = LastInvNum
                                MaxNumPos = Len(LastInvNum)
                            End If
                            ' Text before the first digit is the prefix. From the first digit on,
                            ' Val keeps the leading number and drops leading zeros, so "INV0042"
                            ' gives prefix "INV", ValStr "0042" and then "INV{42}".
                            PrefixStr = Left(LastInvNum, MaxNumPos - 1) ' Get Count minus any characters
                            ValStr = Right(LastInvNum, Len(Trim(pLastInvNum)) - MaxNumPos + 1) ' Get Count minus any characters
                            ' Convert and strip leading zeros
                            ValStr = Val(ValStr)
                            ' The empty string at the front makes the concatenation a string even
                            ' though ValStr came from Val.
                            pLastInvNum = "" & PrefixStr & "{" & ValStr & "}"
                    End Select
                End If

                ' The result is trimmed before it is returned and stored.
                pLastInvNum = Trim(pLastInvNum)

                gp_AddCurlyBrackets = pLastInvNum
            End If
            Dim temp1 As String
            temp1 = String.Empty

            ' Each call rewrites LastInvNum in the Miscellaneous row whose VersionNum is '6.00'.
            ' Single quotes are doubled so the value fits inside the string literal.
            gf_ExecuteQuery(CType(Session("cnGlobal"), OleDb.OleDbConnection), "UPDATE Miscellaneous SET LastInvNum = '" & Replace(gp_AddCurlyBrackets, "'", "''") & "' WHERE VersionNum = '6.00';")
        Catch ex As Exception

            ' Any failure, in the parsing or in the UPDATE, makes the function return Nothing even
            ' if a bracketed value was already computed.
            gp_AddCurlyBrackets = Nothing
        Finally

            prs = Nothing
        End Try

    End Function
#End Region

#Region " Get Custom Lables "
    ''' <summary>
    ''' Loads display captions from the CustomLabel table into Session. Each caption first gets its
    ''' built-in default, then one query by table name and field name, and a non-blank result
    ''' replaces the default. Each query has its own Try, so a failure leaves that caption at its
    ''' default and the next one is still read. One command object is reused with only CommandText
    ''' changing, and it is disposed at the end.
    ''' </summary>
    Public Sub fp_GetCustomLabels()

        'Retrieve the custom field labels from the database
        Dim lscls_CoCusLabels As String
        Dim locn_GetLabels As New System.Data.OleDb.OleDbCommand

        locn_GetLabels.Connection = Session("cnGlobal")

        Session("CompanyCustomLabel") = "Company"
        Try

            locn_GetLabels.CommandText = "SELECT cFieldCaption FROM CustomLabel WHERE cTableName = 'Company' AND cFieldName='CAPTION';"

            ' ExecuteScalar gives Nothing when no row matches. Appending "" turns that into an
            ' empty string, so a missing row keeps the default instead of failing on Trim.
            lscls_CoCusLabels = locn_GetLabels.ExecuteScalar & ""
            If lscls_CoCusLabels.Trim <> "" Then
                Session("CompanyCustomLabel") = lscls_CoCusLabels
            End If
        Catch
        End Try

        Session("CMainExpenseTax") = "Main Expense Tax"
        Try

            locn_GetLabels.CommandText = "SELECT cFieldCaption FROM CustomLabel WHERE cTableName = 'Company' AND cFieldName='Main Expense Tax (MET)';"

            lscls_CoCusLabels = locn_GetLabels.ExecuteScalar & ""
            If lscls_CoCusLabels.Trim <> "" Then
                Session("CMainExpenseTax") = lscls_CoCusLabels
            End If
        Catch
        End Try

        Session("CMainServiceTax") = "Main Service Tax"
        Try

            locn_GetLabels.CommandText = "SELECT cFieldCaption FROM CustomLabel WHERE cTableName = 'Company' AND cFieldName='Main Service Tax (MST)';"

            lscls_CoCusLabels = locn_GetLabels.ExecuteScalar & ""
            If lscls_CoCusLabels.Trim <> "" Then
                Session("CMainServiceTax") = lscls_CoCusLabels
            End If
        Catch
        End Try

        Session("TECustomLabel") = "Time Entry"
        Try

            locn_GetLabels.CommandText = "SELECT cFieldCaption FROM CustomLabel WHERE cTableName = 'Time Entry' AND cFieldName='CAPTION';"

            lscls_CoCusLabels = locn_GetLabels.ExecuteScalar & ""
            If lscls_CoCusLabels.Trim <> "" Then
                Session("TECustomLabel") = lscls_CoCusLabels
            End If
        Catch
        End Try

        Session("TECustomLabelFlag1") = "Flag 1"
        Try

            locn_GetLabels.CommandText = "SELECT cFieldCaption FROM CustomLabel WHERE cTableName = 'Time Entry' AND cFieldName='Flag1';"

            lscls_CoCusLabels = locn_GetLabels.ExecuteScalar & ""
            If lscls_CoCusLabels.Trim <> "" Then
                Session("TECustomLabelFlag1") = lscls_CoCusLabels
            End If
        Catch
        End Try


        Session("TECustomLabelFlag2") = "Flag 2"
        Try

            locn_GetLabels.CommandText = "SELECT cFieldCaption FROM CustomLabel WHERE cTableName = 'Time Entry' AND cFieldName='Flag2';"

            lscls_CoCusLabels = locn_GetLabels.ExecuteScalar & ""
            If lscls_CoCusLabels.Trim <> "" Then
                Session("TECustomLabelFlag2") = lscls_CoCusLabels
            End If
        Catch
        End Try

        Session("TECustomLabelFlag3") = "Flag 3"
        Try


            locn_GetLabels.CommandText = "SELECT cFieldCaption FROM CustomLabel WHERE cTableName = 'Time Entry' AND cFieldName='Flag3';"

            lscls_CoCusLabels = locn_GetLabels.ExecuteScalar & ""
            If lscls_CoCusLabels.Trim <> "" Then
                Session("TECustomLabelFlag3") = lscls_CoCusLabels
            End If
        Catch
        End Try

        Session("VNDRCustonLabel") = "Vendor"
        Try
            locn_GetLabels.CommandText = "SELECT cFieldCaption FROM CustomLabel WHERE cTableName = 'Vendor' AND cFieldName='CAPTION';"

            lscls_CoCusLabels = locn_GetLabels.ExecuteScalar & ""
            If lscls_CoCusLabels.Trim <> "" Then
                Session("VNDRCustonLabel") = lscls_CoCusLabels

            End If
        Catch
        End Try

        Session("ELCustomLabel") = "Expense Log"
        Try

            locn_GetLabels.CommandText = "SELECT cFieldCaption FROM CustomLabel WHERE cTableName = 'Expense Log' AND cFieldName='CAPTION'"

            lscls_CoCusLabels = locn_GetLabels.ExecuteScalar & ""
            If lscls_CoCusLabels.Trim <> "" Then
                Session("ELCustomLabel") = lscls_CoCusLabels
            End If
        Catch
        End Try

        Session("gs_Project_CusLabels_0") = "Project"
        Try

            locn_GetLabels.CommandText = "SELECT cFieldCaption FROM CustomLabel WHERE cTableName = 'Project' AND cFieldName='CAPTION'"

            lscls_CoCusLabels = locn_GetLabels.ExecuteScalar & ""
            If lscls_CoCusLabels.Trim <> "" Then
                Session("gs_Project_CusLabels_0") = lscls_CoCusLabels
            End If
        Catch
        End Try

        Session("gs_Employee_CusLabels_0") = "Employee"

        Try

            locn_GetLabels.CommandText = "SELECT cFieldCaption FROM CustomLabel WHERE cTableName = 'Employee' AND cFieldName='CAPTION'"

            lscls_CoCusLabels = locn_GetLabels.ExecuteScalar & ""
            If lscls_CoCusLabels.Trim <> "" Then
                Session("gs_Employee_CusLabels_0") = lscls_CoCusLabels
            End If
        Catch
        End Try

        Session("EC_CustomLabel") = "Expense"
        Try

            locn_GetLabels.CommandText = "SELECT cFieldCaption FROM CustomLabel WHERE cTableName = 'Expense Code' AND cFieldName='CAPTION'"

            lscls_CoCusLabels = locn_GetLabels.ExecuteScalar & ""
            If lscls_CoCusLabels.Trim <> "" Then
                Session("EC_CustomLabel") = lscls_CoCusLabels
            End If
        Catch
        End Try

        Session("Client_CustomLabel") = "Client"
        Try

            locn_GetLabels.CommandText = "SELECT cFieldCaption FROM CustomLabel WHERE cTableName = 'Client' AND cFieldName='CAPTION'"

            lscls_CoCusLabels = locn_GetLabels.ExecuteScalar & ""
            If lscls_CoCusLabels.Trim <> "" Then
                Session("Client_CustomLabel") = lscls_CoCusLabels
            End If
        Catch
        End Try

        Session("Activity_CustomLabel") = "Activity"
        Try

            locn_GetLabels.CommandText = "SELECT cFieldCaption FROM CustomLabel WHERE cTableName = 'Activity Code' AND cFieldName='CAPTION'"

            lscls_CoCusLabels = locn_GetLabels.ExecuteScalar & ""
            If lscls_CoCusLabels.Trim <> "" Then
                Session("Activity_CustomLabel") = lscls_CoCusLabels
            End If
        Catch
        End Try

        Session("Budget_CustomLabel") = "Budget"
        Try

            locn_GetLabels.CommandText = "SELECT cFieldCaption FROM CustomLabel WHERE cTableName = 'Budget' AND cFieldName='CAPTION'"

            lscls_CoCusLabels = locn_GetLabels.ExecuteScalar & ""
            If lscls_CoCusLabels.Trim <> "" Then
                Session("Budget_CustomLabel") = lscls_CoCusLabels
            End If
        Catch
        End Try

        Session("Estimate_CustomLabel") = "Estimate"
        Try

            locn_GetLabels.CommandText = "SELECT cFieldCaption FROM CustomLabel WHERE cTableName = 'Estimate' AND cFieldName='CAPTION'"

            lscls_CoCusLabels = locn_GetLabels.ExecuteScalar & ""
            If lscls_CoCusLabels.Trim <> "" Then
                Session("Estimate_CustomLabel") = lscls_CoCusLabels
            End If
        Catch
        End Try
        locn_GetLabels.Dispose()
    End Sub
#End Region

    ' ff_GetRegistrationKey function is used to get the registration number of the BQW
    ' Here "coname" is the company name and "pdCode" is the Product Code name of the BQW
    '********************************************************************************************
    Private Function ff_GetRegistrationKey(ByVal coname As String, ByVal pdCode As String) As String
        Dim coname1 As String
        Dim prg_name As String
        Dim prdName As String
        Dim koflet As String
        Dim slength As Long, xcode As Long, xmin As Long, xmax As Long, xsum As Long
        Dim xn As Long
        Dim keycode As Long
        Dim keycode1 As Long
        Dim keycode2 As Long

        'store companyname in coname1
        coname1 = UCase(coname)
        ' Trimming after upper-casing means "  Abc " and "ABC" produce the same key.
        coname1 = Trim(coname1)

        slength = Len(coname1)
        ' A name that is blank after trimming returns an empty key at once.
        If slength = 0 Then
            ff_GetRegistrationKey = ""
            Exit Function
        End If
        ' Walks the name once, tracking the smallest and largest character codes and their sum.
        For xn = 1 To slength
            ' Asc reads only the first character of what Mid returns, so each pass sees the
            ' character at position xn.
            koflet = Mid(coname1, xn, xn)
            xcode = Asc(koflet)
            'To pick up which is min ascii Value
            If xn = 1 Then
                xmin = xcode
                xmax = xcode
            End If
            If xmin > xcode Then xmin = xcode
            If xmax < xcode Then xmax = xcode
            ' For the name "AB" the sum is 65 + 66 = 131.
            xsum += xcode
        Next

        Dim nlimit As Integer = 300
        xmax = CLng(xmax + Len(coname1) = Len(coname1))
        xmin = xmin + Len(coname1)
        keycode = (xmax + xmin + nlimit) * 12
        keycode1 = (xmax + xmin) * 13
        ' Only the product code "ENT", in any case, takes the first formula. With the sum 131 from
        ' "AB", it gives 300 * 75 + 25 + 131 = 22656, while any other code gives 300 * 69 + 50 +
        ' 131 = 20881.
        If UCase(pdCode) = "ENT" Then
            keycode2 = (nlimit * 75) + 25 + xsum
        Else
            keycode2 = (nlimit * 69) + 50 + xsum
        End If
        ' Str puts a leading space before a non-negative number, so Trim is needed before the
        ' three parts are joined with "-".
        prdName = Trim(Str(keycode2))
        prg_name = Trim(Str(keycode))
        koflet = Trim(Str(keycode1))
        ff_GetRegistrationKey = prg_name & "-" & prdName & "-" & koflet
    End Function

    ''' <summary>
    ''' Decides whether login may go ahead on licence grounds and sets Session("InEvalMode"). A
    ''' Regkey that decrypts to a key TimeLockRegLic.gf_IsRegKeyOK accepts for the company name
    ''' means registered. Otherwise ExpDate is decrypted and compared with today: a later date
    ''' allows evaluation login with a days-left message, while any other date refuses login.
    ''' </summary>
    Private Function fp_IsRegistered() As Boolean
        Dim strExpDate As String = ConfigurationManager.AppSettings("ExpDate")
        Dim strRegKey As String = ConfigurationManager.AppSettings("Regkey")
        Dim blnRegistered As Boolean
        Dim strExpiry As String
        Dim objDaysLeft As Object

        If strRegKey <> "" Then
            strRegKey = DoDecrypt(strRegKey)
            ' Session("gs_CoName") must already be loaded; fb_IsLicencedCopy does this before
            ' calling this method.
            blnRegistered = TimeLockRegLic.gf_IsRegKeyOK(strRegKey, CStr(Session("gs_CoName")), "WS07E", "2007V800")
            If Not blnRegistered Then
                strExpiry = DoDecrypt(strExpDate)
                ' The test is strictly later than today, so on the expiry date itself the
                ' evaluation is over. CDate throws on text it cannot parse, and that exception
                ' reaches the Catch in fb_IsLicencedCopy.
                If CDate(strExpiry) > Today Then
                    ' DateDiff counts whole days from today, so an expiry ten days ahead appends
                    ' "Days remaining = 10".
                    objDaysLeft = DateDiff(DateInterval.Day, Today, CDate(strExpiry))
                    Session("EvalMessage") = "You are currently using an evaluation copy of VelroVio Web Suite 2007."
                    Session("EvalMessage") += "The program will expire on " + strExpiry
                    Session("EvalMessage") += ". Days remaining = " & objDaysLeft
                    blnRegistered = True
                    strRegKey = "EVAL"
                Else
                    ' The expiry text goes to txtMessage and the status label is cleared, since
                    ' cmdOK_Click hides lblStatus on this path anyway.
                    txtMessage.Text = "Your Evaluation period has expired." & vbLf
                    txtMessage.Text += "Please call 555-555-0102 to purchase license keys." & vbLf
                    txtMessage.Visible = True
                    blnRegistered = False
                    lblStatus.Text = ""
                End If
            End If
        Else
            ' With no Regkey setting at all, the same evaluation check as above runs directly.
            strExpiry = DoDecrypt(strExpDate)
            If CDate(strExpiry) > Today Then
                objDaysLeft = DateDiff(DateInterval.Day, Today, CDate(strExpiry))
                Session("EvalMessage") = "You are currently using an evaluation copy of VelroVio Web Suite 2007."
                Session("EvalMessage") += "The program will expire on " + strExpiry
                Session("EvalMessage") += ". Days remaining = " & objDaysLeft
                blnRegistered = True
                strRegKey = "EVAL"
            Else
                txtMessage.Text = "Your Evaluation period has expired." & vbLf
                txtMessage.Text += "Please call 555-555-0102 to purchase license keys." & vbLf
                txtMessage.Visible = True
                blnRegistered = False
                lblStatus.Text = ""
            End If
        End If

        ' Only the evaluation branches set strRegKey to "EVAL". A valid key or an expired
        ' evaluation therefore gives InEvalMode False, which makes ff_UserLog enforce the paid
        ' user limits.
        If strRegKey = "EVAL" Then
            Session("InEvalMode") = True
        Else
            Session("InEvalMode") = False
        End If
        Return blnRegistered
    End Function

    ''' <summary>
    ''' Returns True only when the SUPERVISOR section 0 security string starts with "1". A string
    ''' starting "0", an empty string, or a first character CShort cannot convert (caught and
    ''' treated as 0) gives False.
    ''' </summary>
    Private Function fp_IsBQSecurityOn() As Boolean
        Dim strSecurity As String = gf_GetSecuritySettings(0, "SUPERVISOR", Session("cnGlobal"), True)
        Dim intSecurityOn As Short

        If strSecurity <> "" Then
            Try
                intSecurityOn = CShort(Left(strSecurity, 1))
            Catch ex As Exception
                intSecurityOn = 0
            End Try
            If intSecurityOn = 1 Then
                fp_IsBQSecurityOn = True
            Else
                fp_IsBQSecurityOn = False
            End If
        Else
            fp_IsBQSecurityOn = False
        End If
    End Function

    ''' <summary>
    ''' Loads the company details into Session, then requires fp_IsRegistered and ff_LicKeyCheck70
    ''' to pass. A missing Company row or a blank company name fails at once with a status message.
    ''' An exception fails with its text in txtMessage.
    ''' </summary>
    Private Function fb_IsLicencedCopy() As Boolean
        Dim li_Licenced As Short = -1
        Dim sSQL As String = "SELECT CoName, COAddress , COCity, COState, COZip,CoPhone,CoFax FROM Company;"
        Dim lscls_Company As New System.Data.OleDb.OleDbCommand(sSQL, CType(Session("cnGlobal"), OleDb.OleDbConnection))
        lscls_Company.CommandText = sSQL
        ' The reader is opened outside the Try, so an error from this query is not caught here and
        ' goes up to cmdOK_Click.
        Dim lsdr_Company As System.Data.OleDb.OleDbDataReader = lscls_Company.ExecuteReader(CommandBehavior.SingleRow)

        Try
            ' Only the first Company row is read, as SingleRow requests.
            If lsdr_Company.Read() Then
                If lsdr_Company("CoName").ToString().Trim() = "" Then
                    fb_IsLicencedCopy = False
                    lblStatus.Text = "The Company Name in your database is blank. Please enter your company name in VelroVio application."
                    Return False
                End If
                ' Later steps read these values; fp_IsRegistered and ff_LicKeyCheck70 use
                ' gs_CoName.
                Session("gs_CoName") = lsdr_Company("CoName").ToString().Trim()
                Session("gs_CoAddress") = lsdr_Company("CoAddress").ToString().Trim()
                Session("gs_CoCity") = lsdr_Company("CoCity").ToString().Trim()
                Session("gs_CoState") = lsdr_Company("CoState").ToString().Trim()
                Session("gs_CoZip") = lsdr_Company("CoZip").ToString().Trim()
                Session("gs_CoPhone") = lsdr_Company("CoPhone").ToString().Trim()
                Session("gs_CoFax") = lsdr_Company("CoFax").ToString().Trim()
            Else
                fb_IsLicencedCopy = False
                lblStatus.Text = "The Company Name in your database is blank. Please enter your company name in VelroVio application."
                Return False
            End If

            ' The reader is closed before fp_IsRegistered and ff_LicKeyCheck70 use the same
            ' connection, since an OLE DB connection cannot run another command while a data
            ' reader on it is still open.
            If Not lsdr_Company.IsClosed Then
                lsdr_Company.Close()
            End If

            If Not fp_IsRegistered() Then
                Return False
            End If

            ' ff_LicKeyCheck70 always returns True, so the licence result here hinges on the
            ' checks above. Its effect is copying the product code, product name and paid user
            ' count into Session.
            Return ff_LicKeyCheck70(CType(Session("cnGlobal"), OleDb.OleDbConnection))
        Catch ex As Exception
            ' li_Licenced starts at -1 and becomes 0 only here.
            li_Licenced = 0
            txtMessage.Text = "An Error Occurred While Validating Licence Key" & ControlChars.NewLine _
                    & "Error: " & ex.Message & ControlChars.NewLine _
                    & "Please Contact Technical Support for Assistance."
        Finally
            ' Close is repeated in Finally because the early Return paths skip the Close above,
            ' and closing an already closed reader is allowed.
            If Not lsdr_Company Is Nothing Then
                lsdr_Company.Close()
            End If
            lscls_Company.Dispose()
            lsdr_Company = Nothing
        End Try
        ' Every path through the Try returns directly, so this line is reached only after the
        ' Catch and returns False.
        Return li_Licenced <> 0
    End Function

#Region " Check if logined to BQ web or BQ"
    ''' <summary>
    ''' Returns True unless a user other than SUPERVISOR has no WebUsers row for the current product
    ''' code, or an error occurs. It then stores the total number of web users for that product code
    ''' in Session("giBQWebUsers"), which ff_UserLog compares with the paid licence count.
    ''' </summary>
    Private Function fb_IsWebUser(ByVal UID As String) As Boolean
        Dim lscls_WebUser As System.Data.OleDb.OleDbCommand = Nothing
        Dim sSQL As String = String.Empty
        Dim ls_WebAccess As Short
        ls_WebAccess = -1

        Try
            ' SUPERVISOR, in any case, skips the per-user check and is always allowed.
            If UID.ToUpper <> "SUPERVISOR" Then
                ' OLE DB binds "?" markers by position, not by name, so the two parameters must be
                ' added in the order Misc1, EmployeeID.
                sSQL = "SELECT COUNT(*) FROM WebUsers WHERE  WebUsers.Misc1 = ? AND EmployeeID=?;"

                lscls_WebUser = New System.Data.OleDb.OleDbCommand(sSQL, Session("cnGlobal"))
                lscls_WebUser.Parameters.AddWithValue("Misc1", Session("ProdCode") & "")
                lscls_WebUser.Parameters.AddWithValue("EmployeeID", UID)
                ' The scalar query runs twice, once for the DBNull test and once for the value. A
                ' count below 1 denies access, so a user with no matching row gets 0 and the
                ' message below.
                If IsDBNull(lscls_WebUser.ExecuteScalar()) = False Then
                    Session("giBQWebUsers") = lscls_WebUser.ExecuteScalar()
                    If Session("giBQWebUsers") < 1 Then
                        ls_WebAccess = 0
                    End If
                Else
                    ls_WebAccess = 0
                End If
            Else
                ls_WebAccess = -1
            End If
            ' The total is recounted for all users of this product code, overwriting the per-user
            ' count stored above.
            sSQL = "SELECT COUNT(*) FROM WebUsers WHERE  WebUsers.Misc1 = ?;"
            lscls_WebUser = New System.Data.OleDb.OleDbCommand(sSQL, Session("cnGlobal"))
            lscls_WebUser.Parameters.AddWithValue("Misc1", Session("ProdCode") & "")
            If IsDBNull(lscls_WebUser.ExecuteScalar()) = False Then
                Session("giBQWebUsers") = lscls_WebUser.ExecuteScalar()
            Else
                Session("giBQWebUsers") = 0
            End If

        Catch ex As Exception
            ' Any failure denies access and shows the error text, which the authorization message
            ' below then replaces.
            ls_WebAccess = 0
            txtMessage.Text = "An Error Occurred While Validating Web Users" & ControlChars.NewLine _
                    & "Error: " & ex.Message & ControlChars.NewLine _
                    & "Please Contact Technical Support for Assistance."
        Finally
            lscls_WebUser.Dispose()
        End Try
        ' ls_WebAccess uses -1 for allowed and 0 for denied, and every denial ends with this
        ' message in txtMessage.
        If ls_WebAccess = 0 Then
            txtMessage.Text = "You are not authorized to use VelroVio Web Interface." & ControlChars.NewLine _
                    & "Please contact your system administrator."
        End If
        Return ls_WebAccess <> 0
    End Function
#End Region
#Region "Check for a valid BQ password for the user logining into BQ Webinterface"
    ''' <summary>
    ''' Checks the entered password and, on success, stores the user ID and password in Session. The
    ''' section 0 security string holds the stored password before its first "|". A string with no
    ''' "|", or no string at all, means the password must equal the user ID. Both comparisons ignore
    ''' case.
    ''' </summary>
    Private Function fb_IsValidBQPassword(ByVal UID As String, ByVal PWD As String) As Boolean
        Dim ls_PWD As String = ""
        Dim ls_SecParams As String = ""
        Dim li_PosOfDelimiter As Integer
        Dim ls_WebLogin As Short

        Try
            ls_SecParams = gf_GetSecuritySettings(0, UID, Session("cnGlobal"), False)
            If ls_SecParams.Trim <> "" Then
                ' Only the text before the first delimiter is the password, so "abc|1|0" stores
                ' "abc" and accepts "ABC" or "abc".
                li_PosOfDelimiter = ls_SecParams.IndexOf("|")
                If li_PosOfDelimiter <> -1 Then
                    ls_PWD = ls_SecParams.Substring(0, li_PosOfDelimiter)
                    If PWD.ToUpper = ls_PWD.ToUpper Then
                        ls_WebLogin = -1
                    Else
                        ls_WebLogin = 0
                    End If
                Else
                    ' With no delimiter the user ID itself is the password, compared after
                    ' trimming and ignoring case, so ID "abc" accepts password "ABC".
                    If PWD.Trim.ToUpper = UID.Trim.ToUpper Then
                        ls_WebLogin = -1
                    Else
                        ls_WebLogin = 0
                    End If
                End If

            Else
                If PWD.Trim.ToUpper = UID.Trim.ToUpper Then
                    ls_WebLogin = -1
                Else
                    ls_WebLogin = 0
                End If
            End If

            If ls_WebLogin = 0 Then
                lblStatus.Text = "Login Denied: Not a Valid Password."
            Else
                ' The ID is first stored upper-cased. For anyone but SUPERVISOR it is then
                ' replaced by the EmployeeID as spelled in the Employee table, and if that lookup
                ' throws, the upper-cased form stays.
                Session("gs_UserID") = UID.ToUpper.Trim
                Try
                    If UID.ToUpper.Trim <> "SUPERVISOR" Then
                        ' The ID passes through gf_CleanString before being placed inside the
                        ' quoted literal of this query.
                        Session("gs_UserID") = gf_ExecuteQueryScalar("SELECT EmployeeID FROM Employee WHERE EmployeeID = '" & gf_CleanString(UID.Trim) & "';", Session("cnGlobal"))
                    End If
                Catch ex As Exception
                End Try
                ' The password is stored trimmed; cmdOK_Click clears it again if ff_UserLog
                ' refuses the logon.
                Session("gs_UserPassword") = PWD.Trim
            End If
            ' Any exception in the whole check returns False.
            fb_IsValidBQPassword = ls_WebLogin <> 0
        Catch ex As Exception
            fb_IsValidBQPassword = False
        End Try
    End Function
#End Region


#Region " WebUser table Entry for LogOn,LogOff and Reset a Web User "

    ''' <summary>
    ''' Records or removes rows in BQUsers for the current product code, matching fAction without
    ''' regard to case. LOGON enforces the paid user limits and inserts a row; LOGOFF purges rows
    ''' older than two days, then this employee's rows; RESET deletes every row for the product
    ''' code. A blank empID returns False, and any other action ends the Select with no Return,
    ''' giving the Boolean default False.
    ''' </summary>
    Private Function ff_UserLog(ByVal empID As String, ByVal fAction As String) As Boolean
        Dim li_WebLicUserCount As Short = 0
        Session("gsMessage") = ""
        Dim lsUserID As String
        Dim sSQL As String
        Dim lscls_CmdBuilder As System.Data.OleDb.OleDbCommand
        If empID.Trim <> "" Then
            ' lsUserID holds the upper-cased action, not a user ID.
            lsUserID = fAction.ToUpper()
            Select Case lsUserID
                Case "LOGON"
                    ' The first limit compares employees marked as web users against purchased
                    ' licences, and is skipped in evaluation mode. With 6 web users and 5 paid
                    ' licences the logon is refused, with the counts in Session("gsMessage").
                    If Session("giBQWebUsers") > Session("gvi_NumOfPaidWebUsers") And Session("InEvalMode") = False Then
                        Session("gsMessage") = " Number of purchased licenses = " & CStr(Session("gvi_NumOfPaidWebUsers")) & vbLf
                        Session("gsMessage") += " Number of Employees marked as Web Users = " & CStr(Session("giBQWebUsers")) & vbLf
                        Session("gsMessage") += " If you like to purchase additional licenses, please call " & vbLf
                        Session("gsMessage") += " Example Corp at 555-555-0100.  " & vbLf
                        Return False
                    Else

                        lscls_CmdBuilder = New System.Data.OleDb.OleDbCommand
                        Try
                            ' When a client address is known, any earlier row for the same product
                            ' code and address is deleted first. Logging in again from the same
                            ' machine therefore replaces its row instead of adding one.
                            If Session("gs_ClientIPAddress") <> "" Then
                                Session("gs_ClientIPAddress") = gf_CleanString(CStr(Session("gs_ClientIPAddress")))
                                'Delete previous entires for the logining employee having the same Client
                                sSQL = "DELETE FROM BQUsers WHERE (BQUsers.Misc1=?) AND (BQUsers.Misc2=?);"
                                lscls_CmdBuilder.Connection = Session("cnGlobal")
                                lscls_CmdBuilder.CommandText = sSQL
                                lscls_CmdBuilder.Parameters.Clear()
                                lscls_CmdBuilder.Parameters.AddWithValue("Misc1", Session("ProdCode") & "")
                                lscls_CmdBuilder.Parameters.AddWithValue("Misc2", Session("gs_ClientIPAddress") & "")
                                lscls_CmdBuilder.ExecuteNonQuery()
                            End If

                            ' The second limit counts the rows left for this product code before
                            ' the new row is inserted. With 6 rows and 5 paid licences, outside
                            ' evaluation mode, the logon is refused.
                            sSQL = "SELECT COUNT(*) FROM BQUsers WHERE Misc1=?"
                            lscls_CmdBuilder.CommandText = sSQL
                            lscls_CmdBuilder.Parameters.Clear()
                            lscls_CmdBuilder.Parameters.AddWithValue("Misc1", Session("ProdCode") & "")
                            If IsDBNull(lscls_CmdBuilder.ExecuteScalar) = False Then
                                li_WebLicUserCount = lscls_CmdBuilder.ExecuteScalar
                            End If

                            If li_WebLicUserCount > Session("gvi_NumOfPaidWebUsers") And Session("InEvalMode") = False Then
                                Session("gsMessage") = " Number of purchased licenses = " & CStr(Session("gvi_NumOfPaidWebUsers")) & vbLf
                                Session("gsMessage") += " Number of users currently logged = " & CStr(li_WebLicUserCount) & vbLf
                                Session("gsMessage") += " If you like to purchase additional licenses, please call " & vbLf
                                Session("gsMessage") += " Example Corp at 555-555-0101.  " & vbLf
                                Return False
                            End If

                            ' The row ID is a new GUID and the login time is the current UTC time
                            ' formatted by MakeUSDATE, both written as literals. The three "?"
                            ' values follow in the order EmployeeID, Misc1, Misc2, and the
                            ' parameters must be added in that order.
                            sSQL = "INSERT INTO BQUsers(UserID, EmployeeID, LoginTime, Misc1, Misc2) VALUES( '"
                            sSQL = sSQL + System.Guid.NewGuid.ToString & "',?,'" + MakeUSDATE(System.TimeZone.CurrentTimeZone.ToUniversalTime(System.DateTime.Now)) + "',?,?)"
                            lscls_CmdBuilder.CommandText = sSQL
                            lscls_CmdBuilder.Parameters.Clear()
                            lscls_CmdBuilder.Parameters.AddWithValue("EmployeeID", empID.ToUpper)
                            lscls_CmdBuilder.Parameters.AddWithValue("Misc1", Session("ProdCode") & "")
                            lscls_CmdBuilder.Parameters.AddWithValue("Misc2", Session("gs_ClientIPAddress") & "")
                            lscls_CmdBuilder.ExecuteNonQuery()
                            ' Success comes only after the insert. Any exception from the deletes,
                            ' count or insert returns False, and Finally disposes the command.
                            Return True
                        Catch ex As System.Exception
                            Return False
                        Finally
                            lscls_CmdBuilder.Dispose()
                        End Try
                    End If
                ' Errors from the purge are ignored, so the employee's own rows below are still
                ' deleted.
                Case "LOGOFF"
                    Try
                        'Delete all the entries in the User Table whose time difference from the current time is grater than 2 days
                        'This will take care of the client who crashed without logging off.
                        Dim ldt_DefaultDate As DateTime = DateAdd(DateInterval.Day, -2, Now)
                        ' Only an exact, case-sensitive "SQL" DataProvider uses the numeric date
                        ' from gf_GetDecimalDate. Every other value, Jet included, uses a #...#
                        ' date literal from MakeUSDATE.
                        If Session("gs_DataProvider") = "SQL" Then
                            sSQL = "DELETE FROM BQUsers WHERE LoginTime < " & gf_GetDecimalDate(ldt_DefaultDate) & ";"
                        Else
                            sSQL = "DELETE FROM BQUsers WHERE LoginTime < #" + MakeUSDATE(ldt_DefaultDate) + "#;"
                        End If
                        gf_ExecuteQuery(CType(Session("cnGlobal"), OleDb.OleDbConnection), sSQL)
                    Catch ex As System.Exception

                    End Try

                    lscls_CmdBuilder = New System.Data.OleDb.OleDbCommand

                    ' Removes every row for this employee and product code, whatever client
                    ' address it came from.
                    sSQL = "DELETE FROM BQUsers WHERE (EmployeeID=?) "
                    sSQL = sSQL + "AND (Misc1 = ?)"
                    Try
                        lscls_CmdBuilder.Connection = Session("cnGlobal")

                        lscls_CmdBuilder.CommandText = sSQL
                        lscls_CmdBuilder.Parameters.AddWithValue("EmployeeID", empID.ToUpper())
                        lscls_CmdBuilder.Parameters.AddWithValue("Misc1", Session("ProdCode") & "")
                        lscls_CmdBuilder.ExecuteNonQuery()
                        Return True
                    Catch
                        Return False
                    Finally
                        lscls_CmdBuilder.Dispose()
                    End Try

                ' Clears all logon rows for the current product code, freeing every licence slot
                ' at once.
                Case "RESET"
                    lscls_CmdBuilder = New System.Data.OleDb.OleDbCommand
                    sSQL = "DELETE FROM BQUsers WHERE Misc1 = ?"
                    Try
                        lscls_CmdBuilder.Connection = Session("cnGlobal")

                        lscls_CmdBuilder.CommandText = sSQL
                        lscls_CmdBuilder.Parameters.AddWithValue("Misc1", Session("ProdCode") & "")
                        lscls_CmdBuilder.ExecuteNonQuery()
                        Return True
                    Catch
                        Return False
                    Finally
                        lscls_CmdBuilder.Dispose()
                    End Try
            End Select
        Else
            Return False
        End If

    End Function
#End Region
#End Region

    ''' <summary>
    ''' Closes the shared connection and removes it from Session.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' With On Error Resume Next, a missing or already closed connection does not stop the next
        ' line, so the Session entry is always cleared.
        On Error Resume Next

        Session("cnGlobal").Close()
        Session("cnGlobal") = Nothing

    End Sub

#Region "Fill the Web Interface Settings "
    ''' <summary>
    ''' Loads session settings after login: the braced last invoice number through
    ''' gp_GetLastInvNum(-1), the record limit and the project control switch.
    ''' </summary>
    Private Sub fp_GetWebiSettings()


        'Clear the web table to first time login-------------------
        Dim empID As String = UCase(Session("gs_UserID"))

        gp_GetLastInvNum(-1)


        ' The current Session value is passed as the default, so MaximumRecords is kept when the
        ' stored setting is absent.
        Session("MaximumRecords") = gf_GetSettings(CType(Session("cnGlobal"), OleDb.OleDbConnection), "MAX_RECORDS", CStr(Session("MaximumRecords")), False, "")

        ' Project control is on only when the ProjectControl setting equals -1 and the
        ' USE_PROJECT_CONTROL setting, defaulting to True, converts to True; otherwise it is
        ' False.
        If ConfigurationManager.AppSettings("ProjectControl") = -1 Then
            Session("UseProjectCtrl") = True
            Session("UseProjectCtrl") = CBool(gf_GetSettings(CType(Session("cnGlobal"), OleDb.OleDbConnection), "USE_PROJECT_CONTROL", CStr(Session("UseProjectCtrl")), False, ""))
        Else
            Session("UseProjectCtrl") = False
        End If

    End Sub
#End Region

    ''' <summary>
    ''' Turns off standard report permissions from the section 17 security string. Values sit at
    ''' every other character and are read into a 13-entry byte array. An entry of 0 turns the
    ''' matching Session flag off, and entries the string never reaches stay 0, so their flags are
    ''' turned off too.
    ''' </summary>
    Private Sub fp_GetStandardReportsSecurity(ByVal UID As String)
        Dim ai_ReportSecurity(12) As Byte
        Dim i As Short
        Dim strBinaryString As String
        Dim j As Short
        strBinaryString = gf_GetSecuritySettings(17, UID, Session("cnGlobal"), True)

        ' A leading "|" strips both the first and last characters, so "|1|0|1|" becomes "1|0|1".
        If Microsoft.VisualBasic.Left(strBinaryString, 1) = "|" Then strBinaryString = Microsoft.VisualBasic.Mid(strBinaryString, 2, strBinaryString.Length - 2)

        j = 0
        ' Step 2 skips the separators, so "1|0|1" gives entries 1, 0, 1 and turns giAgingReports
        ' off. Entries 3 to 11 are never filled and stay 0, so giExpenseReports through
        ' giRecentReports are turned off as well.
        For i = 0 To CShort(Len(Trim(strBinaryString)) - 1) Step 2
            ai_ReportSecurity(j) = "1"
            ai_ReportSecurity(j) = CByte(strBinaryString.Substring(i, 1))
            j = j + 1
        Next i

        'Set the Report Security for Standard Reports
        If ai_ReportSecurity(0) = 0 Then Session("giAllowRead") = False
        If ai_ReportSecurity(1) = 0 Then Session("giAgingReports") = False
        If ai_ReportSecurity(2) = 0 Then Session("giActivityReports") = False
        If ai_ReportSecurity(3) = 0 Then Session("giExpenseReports") = False
        If ai_ReportSecurity(4) = 0 Then Session("giBillingReports") = False
        If ai_ReportSecurity(5) = 0 Then Session("giClientReports") = False
        If ai_ReportSecurity(6) = 0 Then Session("giCompanyReports") = False
        If ai_ReportSecurity(7) = 0 Then Session("giEmployeeReports") = False
        If ai_ReportSecurity(8) = 0 Then Session("giProjectReports") = False
        If ai_ReportSecurity(9) = 0 Then Session("giPaymentReports") = False
        If ai_ReportSecurity(10) = 0 Then Session("giAnalysisReports") = False
        If ai_ReportSecurity(11) = 0 Then Session("giRecentReports") = False

    End Sub

    ''' <summary>
    ''' Applies the timer, time clicker, interactive report and expense log permissions. In each
    ''' security string, only the value "0" in the checked field turns a flag off; any other value
    ''' leaves the True default from cmdOK_Click. No value is returned, so the result is the default
    ''' False, which callers ignore.
    ''' </summary>
    Private Function fp_getOtherUserSecurity(ByVal UID As String) As Boolean
        'security for timer
        Dim strSecurityTimer As String = gf_GetSecuritySettings(23, UID, Session("cnGlobal"), True)  'to get the timer security

        Dim sSecurityTimer() As String = strSecurityTimer.Split("|"c)
        If sSecurityTimer(0) = "0" Then
            Session("giTimerAllowRun") = False
        End If
        ' The third field controls multiple timers and is read only when present, so a string with
        ' two fields leaves giAllowMutipleTimer True.
        If sSecurityTimer.Length > 2 AndAlso sSecurityTimer(2) = "0" Then
            Session("giAllowMutipleTimer") = False
        End If


        '-- to get Time Clicker security
        sSecurityTimer = Nothing
        strSecurityTimer = gf_GetSecuritySettings(8, UID, Session("cnGlobal"), True)

        sSecurityTimer = strSecurityTimer.Split("|"c)
        If sSecurityTimer(0) = "0" Then
            Session("giAllowToUseTC") = False
        End If

        '--to get Interactive report security
        sSecurityTimer = Nothing
        strSecurityTimer = gf_GetSecuritySettings(13, UID, Session("cnGlobal"), True)

        sSecurityTimer = strSecurityTimer.Split("|"c)
        If sSecurityTimer(0) = "0" Then
            Session("AllowRead_IR") = False
        End If

        '--to get Expense Log Security
        sSecurityTimer = Nothing
        strSecurityTimer = gf_GetSecuritySettings(10, UID, Session("cnGlobal"), True)

        sSecurityTimer = strSecurityTimer.Split("|"c)
        If sSecurityTimer(0) = "0" Then
            Session("giAllowToUseEL") = False
        End If
    End Function

    ''' <summary>
    ''' Applies the system settings read and update permissions from the section 20 security string,
    ''' only while security is on.
    ''' </summary>
    Private Function fp_GetSystemSettingUserSecurity(ByVal UID As String) As Boolean
        Dim strSystemSettingsSecurity As String  'system settings security
        strSystemSettingsSecurity = gf_GetSecuritySettings(20, UID, Session("cnGlobal"), True)

        Dim lscls_SecurityParams() As String = strSystemSettingsSecurity.Split("|"c)

        If Session("gb_SecurityOn") = True Then

            If lscls_SecurityParams(0) = "0" Then
                Session("SYS_AllowRead") = False
            End If

            ' The update field is read only when a second field exists; a lone "1" leaves
            ' SYS_AllowUpdate True.
            If lscls_SecurityParams.Length > 1 AndAlso lscls_SecurityParams(1) = "0" Then
                Session("SYS_AllowUpdate") = False
            End If
        End If
    End Function

    ''' <summary>
    ''' Calls TimeLockRegLic.gf_CheckLicensing and copies the resulting paid user count and product
    ''' values into Session. In evaluation mode a paid count of 0 becomes 5, and a nonzero check
    ''' result selects the enterprise product values. It always returns True, so it never blocks the
    ''' login itself.
    ''' </summary>
    Private Function ff_LicKeyCheck70(ByRef pCN As OleDb.OleDbConnection) As Boolean
        '... returns False to exit; but True is returned to let user log in
        Dim li_ChkLicRet As Integer

        li_ChkLicRet = TimeLockRegLic.gf_CheckLicensing(pCN, Session("gs_CoName").ToString().Trim(), "WS07", "VelroVio Web Suite 2007", "2007V800")

        If Session("InEvalMode") = True Then
            If TimeLockRegLic.gvi_NumOfPaidUsers = 0 Then TimeLockRegLic.gvi_NumOfPaidUsers = 5

            If li_ChkLicRet <> 0 Then
                TimeLockRegLic.gs_ProdFlavor = "ENT"
                TimeLockRegLic.gs_ProdCode = "WS07E"
                TimeLockRegLic.gs_ProdName = "VelroVio Web Suite Enterprise"
            End If
        End If
        ' ff_UserLog compares both of its counts against this paid user count.
        Session("gvi_NumOfPaidWebUsers") = TimeLockRegLic.gvi_NumOfPaidUsers

        Session("gs_ProdFlavor") = TimeLockRegLic.gs_ProdFlavor
        ' Replacing Session("ProdCode") here changes the Misc1 value that fb_IsWebUser and
        ' ff_UserLog query with afterwards.
        Session("ProdCode") = TimeLockRegLic.gs_ProdCode
        Session("gs_ProdName") = TimeLockRegLic.gs_ProdName

        Return True
    End Function
#Region "Get the Custom Activities"
    ''' <summary>
    ''' Loads activity codes and the decimal place count from BQSTable into Session. Each value has
    ''' its own default and its own Try, following the same pattern as fp_GetCustomLabels.
    ''' </summary>
    Public Sub fp_GetCustomActivities()

        'Retrieve the custom activities from the database
        Dim lscls_ActCusLabels As String
        Dim locn_GetActivities As New System.Data.OleDb.OleDbCommand

        locn_GetActivities.Connection = Session("cnGlobal")

        ' Defaults such as "GEN:COMP" apply when the parameter row is missing or blank, or its
        ' query fails.
        Session("Activity_COMP") = "GEN:COMP"
        Try
            locn_GetActivities.CommandText = "SELECT ParamValue FROM BQSTable WHERE ParamName = 'ACTIVITY_COMP' ;"

            lscls_ActCusLabels = locn_GetActivities.ExecuteScalar & ""
            If lscls_ActCusLabels.Trim <> "" Then
                Session("Activity_COMP") = lscls_ActCusLabels
            End If
        Catch
        End Try

        Session("Activity_HOL") = "GEN:HOL"
        Try
            locn_GetActivities.CommandText = "SELECT ParamValue FROM BQSTable WHERE ParamName ='ACTIVITY_HOL';"

            lscls_ActCusLabels = locn_GetActivities.ExecuteScalar & ""
            If lscls_ActCusLabels.Trim <> "" Then
                Session("Activity_HOL") = lscls_ActCusLabels
            End If
        Catch
        End Try

        Session("Activity_SICK") = "GEN:SICK"
        Try
            locn_GetActivities.CommandText = "SELECT ParamValue FROM BQSTable WHERE ParamName ='ACTIVITY_SICK';"

            lscls_ActCusLabels = locn_GetActivities.ExecuteScalar & ""
            If lscls_ActCusLabels.Trim <> "" Then
                Session("Activity_SICK") = lscls_ActCusLabels
            End If
        Catch
        End Try

        Session("Activity_VAC") = "GEN:VAC"
        Try
            locn_GetActivities.CommandText = "SELECT ParamValue FROM BQSTable WHERE ParamName ='ACTIVITY_VAC';"

            lscls_ActCusLabels = locn_GetActivities.ExecuteScalar & ""
            If lscls_ActCusLabels.Trim <> "" Then
                Session("Activity_VAC") = lscls_ActCusLabels
            End If
        Catch
        End Try

        'Get the number of decimal places
        Session("No_Decimals") = 2
        Try
            locn_GetActivities.CommandText = "SELECT ParamValue FROM BQSTable WHERE ParamName ='MISC_DECIMAL_PLACES';"

            lscls_ActCusLabels = locn_GetActivities.ExecuteScalar & ""
            If lscls_ActCusLabels.Trim <> "" Then
                ' The default is the number 2, but a value found in the table is stored as a
                ' string.
                Session("No_Decimals") = lscls_ActCusLabels
            End If
        Catch
        End Try
        locn_GetActivities.Dispose()
    End Sub
#End Region

End Class
