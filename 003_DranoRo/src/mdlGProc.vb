Option Strict Off
Option Explicit On
Imports Microsoft.Win32
Imports System.Data.OleDb
''' <summary>
''' Holds the program's shared state and helpers: trimming, registry reads and writes, a scalar
''' database query over a shared OLE DB connection, single-instance detection, licence checks and an
''' online update path. Main refuses to start a second copy, shows a splash form and runs the main
''' form; once that form closes it may launch a downloaded updater. gp_GetUpdates fetches a version
''' list with gf_GetWebDoc, compares it to this executable's file version, then either shows the
''' release notes or downloads the updater. The "RunUpdate" registry value ties the download to the
''' prompt in Main, and gc_Connection is opened and closed only through gf_Connection.
''' </summary>
Module mdlGProc

    Public Const msgInfoOK = 64
    Public Const msgQYN = 36
    Public Const msgCOK = 16
    Public Const msgCYN = 20
    Public gb_CancelPressed As Boolean
    ''' <summary>
    ''' Directory of the running executable without a trailing separator, e.g. "C:\App\x.exe" gives
    ''' "C:\App"; the updater is written to and started from here.
    ''' </summary>
    Public APP_PATH As String = Application.ExecutablePath.Substring(0, Application.ExecutablePath.LastIndexOfAny("\/"))
    Public gb_InEvalMode As Boolean
    Public gs_ConnectString As String = String.Empty
    Public gs_ExpDate As String
    Public gs_RegKey As String
    Public gs_CoName As String
    Public frmsplash As frmAbout
    Public Const HELP_CONTEXT = &H1
    Public Const HELP_FINDER = &HB
    Public Const HELP_PARTIALKEY = &H105
    Public Const SM_REMOTESESSION = &H1000&
    Public gsHelpFilePath As String
    ''' <summary>
    ''' One connection shared by the whole program; gf_Connection gives it its connection string
    ''' from gs_ConnectString and opens and closes it.
    ''' </summary>
    Public gc_Connection As New OleDbConnection
    Public Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Int32, ByVal lpFileName As String) As Int32
    Public Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As Int32, ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Int32, ByVal lpFileName As String) As Int32
    Public Declare Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Int32
    Public Declare Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As Int32, ByVal lpString As Int32, ByVal lpFileName As String) As Int32
    Public Declare Function lstrcat Lib "kernel32" Alias "lstrcatA" (ByVal lpString1 As String, ByVal lpString2 As String) As Int32
    Public Declare Function BQHelp Lib "user32" Alias "WinHelpA" (ByVal hwnd As Int32, ByVal lpHelpFile As String, ByVal wCommand As Int32, ByVal dwData As Int32) As Int32
    Public Declare Function GetSystemMetrics Lib "User32" (ByVal metric As Int32) As Int32
    '*******************************************************
    ' Name:	MyTrim()
    ' Abstract:	Remove leading and trailing junk from string
    '*******************************************************
    Public Function MyTrim(ByVal inString As String) As String

        ' Left trim runs first, so an all-blank or empty input comes back as an empty string from
        ' the first call.
        MyTrim = MyRTrim(MyLTrim(inString))

    End Function

    '*******************************************************
    ' Name:	MyRTrim()
    ' Abstract:	Remove trailing junk from string
    '*******************************************************
    Public Function MyRTrim(ByVal inString As String) As String

        Dim Pos As Integer

        ' Scans backwards from the last character; every character whose code is 32 or less
        ' (space, tab, CR, LF and other control characters) counts as junk.
        Pos = Len(inString)


        If Pos > 0 Then
            While Asc(Mid(inString, Pos, 1)) <= 32
                Pos = Pos - 1
                ' All characters were junk, e.g. " \t", so nothing is left to keep.
                If Pos = 0 Then Return String.Empty

            End While
            ' Example: "ab \r\n" has length 5; the scan stops at position 2, giving "ab".
            Return Left(inString, Pos)
        Else
            Return String.Empty
        End If

    End Function

    '*******************************************************
    ' Name:	MyLTrim()
    ' Abstract:	Remove leading junk from string
    '*******************************************************
    Public Function MyLTrim(ByVal inString As String) As String

        Dim strPos As Integer, NewPos As Integer

        strPos = Len(inString)

        If strPos > 0 Then
            NewPos = 1
            ' Same junk rule as MyRTrim, scanning forwards from position 1; Mid is 1-based.
            While Asc(Mid(inString, NewPos, 1)) <= 32
                NewPos = NewPos + 1
                If NewPos > strPos Then Return String.Empty

            End While
            ' Example: "  ab" stops at position 3, so Mid returns "ab".
            Return Mid(inString, NewPos)
        Else
            Return String.Empty
        End If

    End Function

    Public Function gf_GetfromReg(ByRef keybuffer As String, ByRef KeyValue As String, Optional ByVal defaultValue As String = "") As String

        Dim subkey As String
        Dim retvalue As String = ""
        subkey = keybuffer
        ' Opens the HKCU subkey read-only; a missing key returns Nothing instead of raising.
        Dim WorkKey As RegistryKey = Registry.CurrentUser.OpenSubKey(subkey)
        If WorkKey Is Nothing Then
            If defaultValue <> "" Then retvalue = defaultValue
        Else
            ' A missing value with no default gives Nothing, which VB string comparison treats as
            ' equal to "", so callers such as Main comparing with "1" still work.
            retvalue = WorkKey.GetValue(KeyValue, If(defaultValue <> "", defaultValue, Nothing))
        End If
        If WorkKey IsNot Nothing Then WorkKey.Close()
        gf_GetfromReg = retvalue
    End Function
    Public Function gf_GetfromRegLocalMachine(ByRef keybuffer As String, ByRef KeyValue As String, Optional ByVal defaultValue As String = "") As String
        Try
            Dim subkey As String
            Dim retvalue As String = ""
            subkey = keybuffer
            ' Reads HKLM; any exception, such as denied access, is caught below and the default is
            ' returned.
            Dim WorkKey As RegistryKey = Registry.LocalMachine.OpenSubKey(subkey)
            If WorkKey Is Nothing Then
                If defaultValue <> "" Then retvalue = defaultValue
            Else
                retvalue = WorkKey.GetValue(KeyValue, defaultValue)
            End If
            If WorkKey IsNot Nothing Then WorkKey.Close()
            Return retvalue
        Catch ex As Exception
            Return defaultValue
        End Try
    End Function
    Public Sub gp_WritetoReg(ByRef BufferString As String, ByRef TheKey As String, ByRef TheKeyValue As String)
        Dim WorkKey As RegistryKey
        Dim subkey As String

        subkey = BufferString
        ' CreateSubKey opens the HKCU key writable, creating it when absent, so writes succeed on
        ' a first run; the value is stored as a string.
        WorkKey = Registry.CurrentUser.CreateSubKey(subkey)

        WorkKey.SetValue(TheKey, TheKeyValue)
        WorkKey.Close()

    End Sub

    Public Function gf_ExecuteQueryScalar(ByVal pString As String, ByVal pls_Connection As OleDbConnection) As String
        Dim vReturn As String = ""
        ' Blank or whitespace-only SQL returns "" without touching the connection.
        If pString.Trim = "" Then Return vReturn

        ' Errors are swallowed from here on: a failed query, or a Nothing result whose ToString
        ' then fails, leaves ls_temp at "" and "" is returned; the connection must already be open
        ' (see gf_Connection).
        On Error Resume Next
        Dim ls_temp As String = ""
        Dim lcmd_Temp As OleDbCommand = New OleDbCommand
        With lcmd_Temp
            .Connection = pls_Connection
            .CommandType = CommandType.Text
            ' Allows the query up to 90 seconds before timing out.
            .CommandTimeout = 90
            .CommandText = pString
        End With
        Dim temp As Object
        temp = lcmd_Temp.ExecuteScalar
        ls_temp = temp.ToString
        lcmd_Temp = Nothing
        Return ls_temp

    End Function
    Public Function PrevInstance() As Boolean
        Try
            ' On the Windows 95/98/ME family (minor versions 0, 10, 90) only the process-name
            ' count decides.
            Select Case Environment.OSVersion.Platform
                Case System.PlatformID.Win32Windows
                    Select Case Environment.OSVersion.Version.Minor
                        Case 0, 10, 90 '95   98   ME
                            If Diagnostics.Process.GetProcessesByName(Diagnostics.Process.GetCurrentProcess.ProcessName).Length > 1 Then
                                Return True
                            Else
                                Return False
                            End If
                    End Select
            End Select

            ' In a remote desktop session another copy of the same name is allowed, so each remote
            ' user can run one; a nonzero metric counts as True under Option Strict Off.
            If GetSystemMetrics(SM_REMOTESESSION) Then
                Return False
            Else
                ' More than one process with this name means another copy is already running.
                If Diagnostics.Process.GetProcessesByName(Diagnostics.Process.GetCurrentProcess.ProcessName).Length > 1 Then
                    Return True
                Else
                    Return False
                End If
            End If
        Catch ex As Exception

        End Try
        ' Reached when a check throws; a failed check never blocks startup.
        Return False
    End Function
    <STAThread()> _
    Public Sub Main()
        If PrevInstance() = True Then
            Exit Sub
        End If
        ' The splash form is shown and DoEvents lets it paint before the main form's message loop
        ' starts.
        frmsplash = New frmAbout
        frmsplash.Show()
        Application.DoEvents()
        ' Blocks until the main form closes; the update prompt below therefore appears only after
        ' the program's work is done.
        Application.Run(New frmWebiServer)

        Dim l_RunUpdate As String = gf_GetfromReg("Software\BRINOMEX\BQWIS07\", "RunUpdate", "0")
        ' "1" is written by gf_GetWebDoc only after a download finished without being cancelled.
        If l_RunUpdate = "1" Then
            If MsgBox("Would you like to install the recently downloaded update?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Question") = MsgBoxResult.Yes Then
                Shell(APP_PATH & "\WSUpdate.exe", AppWinStyle.MinimizedFocus)
                ' The flag is reset after launching, so the prompt is not repeated on the next
                ' exit.
                gp_WritetoReg("Software\BRINOMEX\BQWIS07\", "RunUpdate", "0")
            End If
        End If
        Application.Exit()
    End Sub
    Public Function gf_LicKeyCheck60(ByRef pCN As OleDbConnection) As Integer
        Dim vRet As Integer
        Dim vRT As Integer
        ' Both licence checks run only when a company name is set; vRT, the time-lock result,
        ' picks the branch below.
        If gs_CoName <> "" Then
            vRet = TimeLockRegLic.gf_CheckLicensing(pCN, gs_CoName, "WS07", "VelroVio Web Suite 2007", "2007V800")
            vRT = TimeLockRegLic.gf_CheckTimeLock(gs_CoName, TimeLockRegLic.gs_ProdCode, "VelroVio Web Suite 2007", "2007V800")
        Else
            gb_InEvalMode = True
            gf_LicKeyCheck60 = 0
        End If
        ' Result 0 marks the copy as licensed; 999 and 1000 keep evaluation mode but still return
        ' 0; any other code is returned to the caller in evaluation mode.
        Select Case vRT
            Case 0
                vRet = TimeLockRegLic.gf_CheckLicensing(pCN, gs_CoName, "WS07", "VelroVio Web Suite 2007", "2007V800")
                gb_InEvalMode = False
                Return 0
            Case 999
                ' Expired Evaluations 
                If TimeLockRegLic.gvi_NumOfPaidUsers = 0 Then TimeLockRegLic.gvi_NumOfPaidUsers = 5
                ' A nonzero licensing result switches the product identity to the enterprise
                ' flavour.
                If vRet <> 0 Then
                    TimeLockRegLic.gs_ProdFlavor = "ENT"
                    TimeLockRegLic.gs_ProdCode = "WS07E"
                    TimeLockRegLic.gs_ProdName = "VelroVio Web Suite Enterprise"
                End If
                gb_InEvalMode = True
                Return 0
            Case 1000
                ' Expired AMC

                If TimeLockRegLic.gvi_NumOfPaidUsers = 0 Then TimeLockRegLic.gvi_NumOfPaidUsers = 5
                If vRet <> 0 Then
                    TimeLockRegLic.gs_ProdFlavor = "ENT"

                    TimeLockRegLic.gs_ProdCode = "WS07E"
                    TimeLockRegLic.gs_ProdName = "VelroVio Web Suite Enterprise"
                End If
                gb_InEvalMode = True
                Return 0
            Case Else
                gb_InEvalMode = True
                Return vRT
        End Select
    End Function
    Public Sub gf_Connection(ByVal openConn As Boolean)
        If openConn = True Then
            ' Opens only from Closed and copies the connection string first, so a repeat call on
            ' an open connection is harmless.
            If gc_Connection.State = ConnectionState.Closed Then
                gc_Connection.ConnectionString = gs_ConnectString
                gc_Connection.Open()
            End If
        Else
            ' Closes only from Open; other states are left untouched.
            If gc_Connection.State = ConnectionState.Open Then
                gc_Connection.Close()
            End If
        End If
    End Sub

    Public Sub gp_GetUpdates(Optional ByVal MessageOnly As Boolean = False)
        ' Any error, including a malformed update list, silently ends the routine.
        On Error Resume Next
        Dim l_UpdateText As String = ""
        Dim l_veryOldVersion As Boolean = False
        Dim result() As String
        Dim l_NewMajorVersion As String
        Dim l_NewMinorVersion As String
        Dim l_NewServiceVersion As String
        Dim l_UpgradeLink As String
        Dim l_UpgradeToVersion As String
        Dim l_UpgradeFromVersion As String
        Dim l_LogURL As String
        Dim l_msg As String
        Dim l_MajorVersion As String
        Dim l_MinorVersion As String
        Dim l_ServiceVersion As String
        Dim l_Rev As String
        Dim l_paidupdate As String
        Dim l_OutDatedURL As String
        Dim l_msg_major As String
        Dim l_msg_minor As String
        Dim l_msg_Service As String
        Dim l_newpath As String

        l_veryOldVersion = False

        l_UpdateText = gf_GetWebDoc("https://www.vendor.example/UserService/GALNOREXUpdates.txt", False)
        ' gf_GetWebDoc returns "" on any failure, so a network problem ends the check here.
        If l_UpdateText = "" Then Exit Sub

oldversioncheck:
        l_UpdateText = l_UpdateText.Replace(vbLf, "")

        l_NewMajorVersion = String.Empty
        l_NewMinorVersion = String.Empty
        l_NewServiceVersion = String.Empty
        l_UpgradeLink = String.Empty
        l_paidupdate = String.Empty
        l_Rev = String.Empty
        l_newpath = String.Empty
        l_LogURL = String.Empty
        l_msg_major = String.Empty
        l_msg_minor = String.Empty
        l_msg_Service = String.Empty
        l_OutDatedURL = String.Empty

        ' After LF removal the list splits on CR into lines; the values are read from the odd
        ' indexes 1 through 23.
        result = l_UpdateText.Split(vbCr)


        If UBound(result) > 0 Then
            l_NewMajorVersion = result(1)
            l_NewMinorVersion = result(3)
            l_NewServiceVersion = result(5)
            l_UpgradeLink = result(7)
            l_paidupdate = result(9)
            l_Rev = result(11)
            l_OutDatedURL = result(13)
            l_newpath = result(15)
            l_LogURL = result(17)
            l_msg_major = result(19)
            l_msg_minor = result(21)
            l_msg_Service = result(23)

        End If

        ' The installed version is this executable's file version: major, minor and build parts.
        l_MajorVersion = FileVersionInfo.GetVersionInfo(Reflection.Assembly.GetExecutingAssembly().Location()).FileMajorPart & ""
        l_MinorVersion = FileVersionInfo.GetVersionInfo(Reflection.Assembly.GetExecutingAssembly().Location()).FileMinorPart & ""
        l_ServiceVersion = FileVersionInfo.GetVersionInfo(Reflection.Assembly.GetExecutingAssembly().Location()).FileBuildPart & ""


        Dim l_HasUpdate As Boolean = False
        ' Compares major, then minor, then build, each as an integer; e.g. installed 7.2.5 against
        ' listed 7.3.0: majors tie, 3 > 2, so an update exists; listed 7.2.5 gives no update.
        l_HasUpdate = CInt(l_NewMajorVersion) > CInt(l_MajorVersion) OrElse (CInt(l_NewMajorVersion) = CInt(l_MajorVersion) AndAlso (CInt(l_NewMinorVersion) > CInt(l_MinorVersion) OrElse (CInt(l_NewMinorVersion) = CInt(l_MinorVersion) AndAlso CInt(l_NewServiceVersion) > CInt(l_ServiceVersion))))
        If l_HasUpdate Then


            ' Updates marked "1" in the paid field are neither offered nor downloaded.
            If l_paidupdate <> "1" Then

                l_UpdateText = ""
                ' The silent path downloads the updater with ShowProgress set, which writes it to
                ' disk and sets the RunUpdate flag.
                If Not MessageOnly Then
                    ' The update is saved and later run, so it is taken only over https.
                    If l_UpgradeLink.StartsWith("https://", StringComparison.OrdinalIgnoreCase) Then l_UpdateText = gf_GetWebDoc(l_UpgradeLink, False, , , , , , True)
                Else

                    ' l_UpgradeFromVersion carries the listed new version and l_UpgradeToVersion
                    ' the installed one, and the message uses them that way.
                    l_UpgradeFromVersion = l_NewMajorVersion & "." & l_NewMinorVersion & "." & l_NewServiceVersion
                    l_UpgradeToVersion = l_MajorVersion & "." & l_MinorVersion & "." & l_ServiceVersion

                    ' The notes are built as RTF for the update form's rich text box; the three
                    ' release-note lines are inserted as-is.
                    l_msg = "{\rtf1\ansi\ansicpg1252\deff0\deflang1033{\fonttbl{\f0\fnil\fcharset0 Arial;}{\f1\fnil Arial;}}"
                    l_msg = l_msg & "\viewkind4\uc1\pard\b\fs24 There is a free VelroVio Web Suite update available. \b0\fs20 We recommend "
                    l_msg = l_msg & "that you download it now. Updates are provided to you via Internet by BRINOMEX Software Inc., "
                    l_msg = l_msg & "based on the most requested features and known problems.\par"
                    l_msg = l_msg & "\par"
                    l_msg = l_msg & "Your Current Version is\b\fs24  \fs20 " & l_UpgradeToVersion & "\par"
                    l_msg = l_msg & "\fs24 Upgrade Version available = " & l_UpgradeFromVersion & "\b0\i\f1\par"
                    l_msg = l_msg & "\b\i0\f0\par"
                    l_msg = l_msg & "\ul What is New in this Version?\par"
                    l_msg = l_msg & "\ulnone\b0\fs20 " & l_msg_major & "\par"
                    l_msg = l_msg & "\par"
                    l_msg = l_msg & "\ulnone\b0\fs20 " & l_msg_minor & "\par"
                    l_msg = l_msg & "\par"
                    l_msg = l_msg & "\ulnone\b0\fs20 " & l_msg_Service & "\par"
                    l_msg = l_msg & "\par"
                    l_msg = l_msg & "\b For detailed list of changes, click on the log file below.\par"
                    l_msg = l_msg & "\par"
                    l_msg = l_msg & "}"

                    Dim frm As frmUpdate = New frmUpdate
                    frm.txtMessage.Rtf = l_msg
                    ' The change-log address rides in the link label's Tag for the form to open.
                    frm.LinkLabel1.Tag = l_LogURL
                    frm.Show()
                    frm.BringToFront()


                End If

            End If
            Exit Sub
        Else

            If l_veryOldVersion Then
                l_UpdateText = gf_GetWebDoc("https://www.vendor.example/UserService/GALNOREXUpdates.txt", False)
                l_veryOldVersion = False

                GoTo oldversioncheck
            Else
                ' Only a silent check, such as one at startup, stays quiet when no update exists.
                If Not MessageOnly Then
                    MsgBox("You are using the latest version of VelroVio Web Suite 2007.", MsgBoxStyle.Information, "Message")
                End If

                Exit Sub
            End If


        End If


    End Sub
    Public Function gf_GetWebDoc(ByVal URL As String, Optional ByVal UseProxy As Boolean = False, Optional ByVal ProxyAddress As String = "", Optional ByVal ProxyPort As Integer = 0, Optional ByVal UserName As String = "", Optional ByVal PassWord As String = "", Optional ByVal Domain As String = "", Optional ByVal ShowProgress As Boolean = False) As String
        Try
            Dim strResp As String
            ' 1000-byte buffer for the binary download loop below.
            Dim buf(999) As Byte
            Dim i As Integer
            Dim wrte As System.Net.WebRequest
            Dim resp As System.Net.WebResponse
            Dim retstream As System.IO.Stream
            wrte = System.Net.WebRequest.Create(URL)
            If UseProxy Then
                Dim webproxy As System.Net.WebProxy = New System.Net.WebProxy(ProxyAddress, ProxyPort)
                If Domain <> "" Then
                    webproxy.Credentials = New System.Net.NetworkCredential(UserName, PassWord, Domain)
                Else
                    webproxy.Credentials = New System.Net.NetworkCredential(UserName, PassWord)
                End If

                wrte.Proxy = webproxy
            End If

            wrte.Method = "GET"
            ' Five-second timeout applies to getting the response.
            wrte.Timeout = 5000
            resp = wrte.GetResponse
            If ShowProgress = True Then
                ' The flag is cleared before the file is overwritten, so a partial or cancelled
                ' download is never offered for install.
                gp_WritetoReg("Software\BRINOMEX\BQWIS07\", "RunUpdate", "0")
                Dim fstr As IO.FileStream = Nothing
                Dim frm As msgForm = Nothing
                Try
                ' FileMode.Create replaces any earlier updater in the program directory.
                fstr = New IO.FileStream(APP_PATH & "\WSUpdate.exe", IO.FileMode.Create)

                retstream = resp.GetResponseStream
                frm = New msgForm
                frm.cmdCancel.Visible = True
                frm.Text1.Visible = False
                frm.pbconv.Visible = False
                frm.Text2.Text = "Downloading Update:"

                frm.Show()
                ' ContentLength is -1 when the server does not send a length; the bar's maximum is
                ' then left unchanged.
                If resp.ContentLength >= 0 Then frm.pbProg.Maximum = resp.ContentLength
                gb_CancelPressed = False
                Do
                    i = retstream.Read(buf, 0, 1000)
                    fstr.Write(buf, 0, i)
                    ' Clamps the bar so a body longer than announced cannot push Value past
                    ' Maximum.
                    If (frm.pbProg.Value + i <= frm.pbProg.Maximum) Then
                        frm.pbProg.Value += i
                    Else
                        frm.pbProg.Value = frm.pbProg.Maximum
                    End If
                    frm.txtProg.Text = "Downloading " & CInt(frm.pbProg.Value / 1024) & "kb of " & CInt(resp.ContentLength / 1024) & "kb"
                    ' DoEvents keeps the form responsive so its cancel button can set
                    ' gb_CancelPressed during the loop.
                    Application.DoEvents()

                    If gb_CancelPressed = True Then
                        gb_CancelPressed = False
                        ' Cancel skips setting the flag and the success message but still closes
                        ' the streams and the form below.
                        GoTo nextStep
                    End If

                    ' Read returns 0 at end of stream; that last zero-length write is harmless.
                    If i = 0 Then Exit Do
                Loop
                frm.pbProg.Value = frm.pbProg.Maximum
                ' Set only after the whole body is written; Main reads it to offer installation.
                gp_WritetoReg("Software\BRINOMEX\BQWIS07\", "RunUpdate", "1")

                frm.Close()
                frm = Nothing
                MsgBox("Download completed successfully!", MsgBoxStyle.Information, "Message")
nextStep:
                retstream.Close()
                fstr.Close()
                If IsNothing(frm) = False Then
                    frm.Close()
                    frm = Nothing
                End If

                ' The binary path returns "Done" instead of the body, including after a cancel.
                strResp = "Done"
                Catch ex2 As Exception
                    If fstr IsNot Nothing Then fstr.Close()
                    resp.Close()
                    If frm IsNot Nothing Then frm.Close()
                    ' Rethrows after closing the file, response and form, so the outer handler
                    ' shows its dialog and returns "".
                    Throw
                End Try
            Else

                ' Text responses are decoded as UTF-7.
                Dim reader As System.IO.StreamReader = New System.IO.StreamReader(resp.GetResponseStream, System.Text.Encoding.UTF7)
                strResp = reader.ReadToEnd
                reader.Close()
            End If
            Return strResp

        Catch ex As Exception

            ' Any failure, text or binary, ends in this prompt to open the support page and an
            ' empty result.
            If MessageBox.Show("An unknown error occured while trying to download the update" & vbCrLf & "Would You like to manually download this update from BRINOMEX Website ?", "Update Download Error", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then

                Dim myprocess As New ProcessStartInfo("http://www.vendor.example/SupportPages/webi.htm")
                Process.Start(myprocess)

            End If
            Return String.Empty
        End Try
    End Function
    Public Sub gp_ShowHelp(ByVal HelpIndex As Short, ByRef pForm As System.Windows.Forms.Form)
        On Error GoTo erh
        ' The help index is passed as a topic id into the file at gsHelpFilePath; any failure,
        ' such as a missing file, is ignored.
        Help.ShowHelp(pForm, gsHelpFilePath, HelpNavigator.TopicId, CStr(HelpIndex))
        Exit Sub
erh:
        Err.Clear()
        Exit Sub
    End Sub

End Module
