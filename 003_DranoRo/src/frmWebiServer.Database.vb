' Loads database and web settings from an INI file into the form, lets the user choose between an
' Access file and a SQL Server catalog, and checks the chosen database before reading company and
' license data. Load sets the settings path and product code, then calls fp_FillDisplayVars, which
' runs cmdVerify_Click when a database is already named. The file dialog and the Verify button
' reach the same verify path. In SQL mode, verify opens a trial connection through
' ff_ValidateConnectivity and then calls fp_checkValidDB and gp_GetCompanyInfo, while the catalog
' drop-down is refilled by fp_populateDBNames each time it opens. The shared flags gb_InEvalMode
' and fiFormIsLoaded change how later steps behave.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Partial Public Class frmWebiServer
	Inherits System.Windows.Forms.Form
	
	Private Sub cmdExit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdExit.Click
		Me.Close()
	End Sub
	''' <summary>
	''' Reads one key from an INI section with the Win32 GetPrivateProfileString call into a
	''' 255-character buffer of null characters. Because the buffer length is passed as its size,
	''' longer values are cut off. A missing key gets the empty default, and the buffer is passed
	''' through mdlGProc.MyTrim to form the result.
	''' </summary>
	Private Function ff_GetSettings(ByVal AppName As String, ByVal KeyName As String, ByVal filename As String) As String
		Dim Ret As String = New String(Chr(0), 255)

		GetPrivateProfileString(AppName, KeyName, "", Ret, Len(Ret), filename)
		ff_GetSettings = mdlGProc.MyTrim(Ret)
	End Function

	''' <summary>
	''' Each optional value is read twice, once to test for empty and once to assign. An absent key
	''' therefore leaves either the control's current state or the fixed fallback written in the
	''' Else branch.
	''' </summary>
	Private Sub fp_FillDisplayVars()

		'This procedure fill values in the text box from the settings file

		chkSQLServer.Checked = Val(ff_GetSettings("SETUP", "CHKSQLSERVER", fs_SettingsPath)) <> 0

		If chkSQLServer.Checked Then
			' The same DBPATH key holds a catalog name in SQL mode and a file path in Access mode,
			' so which control it feeds depends on the flag read just above.
			cmbDatabaseNames.Text = ff_GetSettings("SETUP", "DBPATH", fs_SettingsPath)
			txtServerName.Text = ff_GetSettings("SETUP", "SQLSERVER", fs_SettingsPath)
			txtSaID.Text = ff_GetSettings("SETUP", "UID", fs_SettingsPath)
			' The stored password is passed through ff_crypt in "D" mode with a fixed key before
			' it is shown.
			txtSaPwd.Text = CStr(ff_crypt("D", "BRINOMEX", ff_GetSettings("SETUP", "PWD", fs_SettingsPath)))
		Else
			txtDb_Path.Text = ff_GetSettings("SETUP", "DBPATH", fs_SettingsPath)
			txtServerName.Text = ""
		End If
		txtLickey.Text = ff_GetSettings("SETUP", "LICKEY", fs_SettingsPath)


		lblNumOfUsers.Text = "Number of Authorized User : " & ff_GetSettings("SETUP", "NOAU", fs_SettingsPath)
		If ff_GetSettings("USERSETTING", "WEBFOLDER", fs_SettingsPath) <> "" Then
			txtWebFolder.Text = ff_GetSettings("USERSETTING", "WEBFOLDER", fs_SettingsPath)
		Else
			' With no folder in the settings, the Path value of the App Paths entry in the
			' local-machine registry is used, and the third argument is the default when that
			' entry is absent.
			txtWebFolder.Text = gf_GetfromRegLocalMachine("Software\Microsoft\Windows\CurrentVersion\App Paths\WebSuiteSetup2007.exe\", "Path", "C:\Program Files\VelroVio Web Suite\Web Suite 2007\")
		End If
		If ff_GetSettings("USERSETTING", "FDOW", fs_SettingsPath) <> "" Then
			lstFirstDay.Text = ff_GetSettings("USERSETTING", "FDOW", fs_SettingsPath)
		Else
			lstFirstDay.Text = "Sunday"
		End If
		If ff_GetSettings("USERSETTING", "SESSIONTIMEOUT", fs_SettingsPath) <> "" Then
			txtSessionTimeOut.Text = ff_GetSettings("USERSETTING", "SESSIONTIMEOUT", fs_SettingsPath)
		Else
			txtSessionTimeOut.Text = "20"
		End If
		If ff_GetSettings("USERSETTING", "WEBCULTURE", fs_SettingsPath) <> "" Then
			txtCulture.Text = ff_GetSettings("USERSETTING", "WEBCULTURE", fs_SettingsPath)
		Else
			txtCulture.Text = "en-US"
		End If
		If ff_GetSettings("USERSETTING", "MINTIMEINCR", fs_SettingsPath) <> "" Then
			txtTimeIncr.Text = ff_GetSettings("USERSETTING", "MINTIMEINCR", fs_SettingsPath)
		Else
			txtTimeIncr.Text = "0.25"
		End If
		If ff_GetSettings("USERSETTING", "SHOWTIMETAX1", fs_SettingsPath) <> "" Then
			' With Option Strict Off the text is converted to Boolean implicitly, so it must read
			' True, False or a number. Other text raises an exception that ends the fill and
			' reaches the Catch in the Load handler.
			chkTimeTax1.Checked = ff_GetSettings("USERSETTING", "SHOWTIMETAX1", fs_SettingsPath)
		End If
		If ff_GetSettings("USERSETTING", "SHOWTIMETAX2", fs_SettingsPath) <> "" Then
			chkTimeTax2.Checked = ff_GetSettings("USERSETTING", "SHOWTIMETAX2", fs_SettingsPath)
		End If
		If ff_GetSettings("USERSETTING", "SHOWTIMETAX3", fs_SettingsPath) <> "" Then
			chkTimeTax3.Checked = ff_GetSettings("USERSETTING", "SHOWTIMETAX3", fs_SettingsPath)
		End If
		If ff_GetSettings("USERSETTING", "SHOWEXPTAX1", fs_SettingsPath) <> "" Then
			chkExpTax1.Checked = ff_GetSettings("USERSETTING", "SHOWEXPTAX1", fs_SettingsPath)
		End If
		If ff_GetSettings("USERSETTING", "SHOWEXPTAX2", fs_SettingsPath) <> "" Then
			chkExpTax2.Checked = ff_GetSettings("USERSETTING", "SHOWEXPTAX2", fs_SettingsPath)
		End If
		If ff_GetSettings("USERSETTING", "SHOWEXPTAX3", fs_SettingsPath) <> "" Then
			chkExpTax3.Checked = ff_GetSettings("USERSETTING", "SHOWEXPTAX3", fs_SettingsPath)
		End If
		If ff_GetSettings("USERSETTING", "STEE", fs_SettingsPath) <> "" Then
			chkTEEval.Checked = ff_GetSettings("USERSETTING", "STEE", fs_SettingsPath)
		End If
		If ff_GetSettings("USERSETTING", "PTEA", fs_SettingsPath) <> "" Then
			chkAutopostTE.Checked = ff_GetSettings("USERSETTING", "PTEA", fs_SettingsPath)
		End If
		If ff_GetSettings("USERSETTING", "PTExpA", fs_SettingsPath) <> "" Then
			chkAutopostExpE.Checked = ff_GetSettings("USERSETTING", "PTExpA", fs_SettingsPath)
		End If
		If ff_GetSettings("USERSETTING", "EPC", fs_SettingsPath) <> "" Then
			chkProjectControl.Checked = ff_GetSettings("USERSETTING", "EPC", fs_SettingsPath)
		End If
		If ff_GetSettings("USERSETTING", "SHOWDISCLAIMER", fs_SettingsPath) <> "" Then
			chkDisclaimer.Checked = ff_GetSettings("USERSETTING", "SHOWDISCLAIMER", fs_SettingsPath)
		End If
		' The disclaimer text can be edited only while its checkbox is not unchecked.
		If chkDisclaimer.CheckState = CheckState.Unchecked Then
			txtDisclaimer.Enabled = False
		Else
			txtDisclaimer.Enabled = True
		End If
		If ff_GetSettings("USERSETTING", "DISCLAIMERTEXT", fs_SettingsPath) <> "" Then
			txtDisclaimer.Text = ff_GetSettings("USERSETTING", "DISCLAIMERTEXT", fs_SettingsPath)
		End If

		' A named database is verified right away at start-up, which clears gb_InEvalMode on
		' success. This runs before Load sets fiFormIsLoaded, so ff_ValidateConnectivity takes its
		' start-up prompt branch.
		If chkSQLServer.Checked Then
			If cmbDatabaseNames.Text <> "" Then
				cmdVerify_Click(cmdVerify, New System.EventArgs())
			Else
				gb_InEvalMode = True
				lblRegister.Enabled = False
			End If
		Else
			If txtDb_Path.Text <> "" Then
				cmdVerify_Click(cmdVerify, New System.EventArgs())
			Else
				gb_InEvalMode = True
				lblRegister.Enabled = False
			End If
			' Register-label visibility is set here only in Access mode. In SQL mode, Load shows
			' the label later when eval mode is still set.
			If gb_InEvalMode Then
				lblRegister.Visible = True
			Else
				lblRegister.Visible = False
			End If
		End If
	End Sub
	''' <summary>
	''' The paths and product code must be set before fp_FillDisplayVars, because the fill reads
	''' fs_SettingsPath and the verify it may trigger tests gs_ProdCode. The Finally block closes
	''' and disposes the splash form whether loading succeeds or fails.
	''' </summary>
	Private Sub frmWebiServer_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Try
			' CInt throws on a non-numeric registry value, which sends control to the Catch and
			' skips the rest of the load.
			Me.Top = CInt(gf_GetfromReg("Software\BRINOMEX\BQWIS07\" & Me.Name, "Top", "10"))
			Me.Left = CInt(gf_GetfromReg("Software\BRINOMEX\BQWIS07\" & Me.Name, "Left", "10"))
			fs_SettingsPath = mdlGProc.APP_PATH & "\BQWEBIS2007.ini"
			gsHelpFilePath = mdlGProc.APP_PATH & "\WEBSUITESERVERHELP.chm"
			TimeLockRegLic.gs_ProdCode = "WS07E"

			frmsplash.pbLoad.Value = 20
			fp_FillDisplayVars()
			frmsplash.pbLoad.Value = 70

			If chkSQLServer.Checked Then
				txtServerName.Enabled = True
				cmbDatabaseNames.Visible = True
			Else
				txtServerName.Text = "SQL Server Name"
				txtServerName.Enabled = False
				cmbDatabaseNames.Visible = False
			End If
			' Setting Checked in code does not raise Click, so the handler is called directly to
			' apply the control states for the loaded mode.
			chkSQLServer_Click(chkSQLServer, New System.EventArgs())

			If gb_InEvalMode Then
				lblRegister.Visible = True
			End If
			' This is set only after the initial fill, so connection failures during start-up use
			' the retry prompt in ff_ValidateConnectivity, and later failures just report and
			' return.
			fiFormIsLoaded = True

			' The tag holds an update address with the running assembly's file version appended as
			' a query value.
			lnkUpdates.Tag = "http://www.updates.example/userservice/webi2005updates.asp?version=" & FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location).FileVersion

			cmdSelectDB.Focus()
			frmsplash.pbLoad.Value = 80

			' PerformClick raises the Click event of cmdSelectDB as if the user had pressed it. It
			' still runs inside the Try, so its errors reach the message box.
			cmdSelectDB.PerformClick()
			frmsplash.pbLoad.Value = 90

		Catch exc As Exception
			MessageBox.Show("An error occured while loading application." & vbCrLf & vbCrLf & "Error:" & exc.Message & vbCrLf & "Please Contact Technical Support For Assistance." & vbCrLf & vbCrLf & "Thank You!", "VelroVio Webi Suite Manager. ", MessageBoxButtons.OK, MessageBoxIcon.Information)
		Finally
			frmsplash.pbLoad.Value = 100
			frmsplash.Close()
			frmsplash.Dispose()

		End Try
	End Sub
	''' <summary>
	''' Switches the form between the SQL Server controls and the Access file controls. Leaving SQL
	''' mode also unchecks Windows authentication so it cannot carry over.
	''' </summary>
	Private Sub chkSQLServer_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkSQLServer.Click

		If chkSQLServer.Checked = True Then
			txtServerName.Enabled = True
			txtServerName.ReadOnly = False
			txtSaID.Enabled = True
			txtSaPwd.Enabled = True
			cmbDatabaseNames.Visible = True
			cmdDb_Path.Visible = False
			txtDb_Path.Visible = False
			chkUseWinAuth.Enabled = True
		Else
			txtServerName.Enabled = False
			txtSaID.Enabled = False
			txtSaPwd.Enabled = False
			cmbDatabaseNames.Visible = False
			cmdDb_Path.Visible = True
			txtDb_Path.Visible = True
			chkUseWinAuth.Checked = False
			chkUseWinAuth.Enabled = False
		End If
	End Sub
	''' <summary>
	''' Opens the file picker in the folder of the current path when that folder exists. Errors from
	''' GetDirectoryName on a malformed path are swallowed, which leaves the startup folder in
	''' place.
	''' </summary>
	Private Sub cmdDb_Path_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDb_Path.Click

		Dim dlg As Windows.Forms.OpenFileDialog = New Windows.Forms.OpenFileDialog
		Dim ls_Path As String
		dlg.Filter = "VelroVio Files(*.mdb)|*.mdb"
		dlg.Title = "Select VelroVio Database File"
		dlg.InitialDirectory = Application.StartupPath

		Try
			If txtDb_Path.Text <> "" Then
				If System.IO.Directory.Exists(System.IO.Path.GetDirectoryName(txtDb_Path.Text)) Then
					dlg.InitialDirectory = System.IO.Path.GetDirectoryName(txtDb_Path.Text)
				Else
					dlg.InitialDirectory = Application.StartupPath
				End If
			End If
		Catch ex As Exception

		End Try
		dlg.DefaultExt = ".mdb"
		dlg.RestoreDirectory = True
		' The path is taken only when the user chooses OK. After the verify, the register label
		' and license key reflect whatever that verify left in the shared state. Concatenating
		' with an empty string turns a Nothing key into an empty string.
		If dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
			ls_Path = dlg.FileName
			If Trim(ls_Path) <> "" Then
				txtDb_Path.Text = Trim(ls_Path)

				Cursor.Current = Cursors.WaitCursor
				cmdVerify_Click(cmdVerify, New System.EventArgs())
			End If

			If gb_InEvalMode Then
				lblRegister.Visible = True
			Else
				lblRegister.Visible = False
			End If

			txtLickey.Text = TimeLockRegLic.gs_Lickey & ""
		End If
		dlg.Dispose()
	End Sub
	Private Sub cmbDatabaseNames_DropDown(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbDatabaseNames.DropDown
		fp_populateDBNames()
	End Sub
	''' <summary>
	''' Requires a server name and a user ID even when Windows authentication is checked. Under On
	''' Error Resume Next, an error while opening is only recorded in Err and tested below, and
	''' errors later in the loop are passed over silently.
	''' </summary>
	Private Sub fp_populateDBNames()
		Dim l_Row As Short
		Dim ls_DBname As String
		Dim Conn As New OleDb.OleDbConnection
		Dim dtSchema, dtSchem As DataTable
		Dim sMessage As String

		If txtServerName.Text.Trim = "" Or txtSaID.Text.Trim = "" Then
			Exit Sub
		End If
		Cursor.Current = Cursors.WaitCursor
		On Error Resume Next
		cmbDatabaseNames.Items.Clear()

		lblStatus.Text = "Connecting to SQL Server..."
		lblStatus.Refresh()
		With Conn
			If chkUseWinAuth.Checked Then
				' Both connection strings leave the catalog empty, so the connection goes to the
				' login's default database on the server.
				.ConnectionString = "Provider=SQLOLEDB;Data Source=" & txtServerName.Text.Trim & ";Initial Catalog=;Integrated Security = SSPI;"
			Else
				.ConnectionString = ff_SqlLoginString("", txtSaPwd.Text.Trim)
			End If
			.Open()
		End With

		If Err.Number() <> 0 Then
			Cursor.Current = Cursors.Default
			lblStatus.Text = ""
			lblStatus.Refresh()
			sMessage = "An error occured while establishing connection with SQL VelroVio database." & vbCrLf & vbCrLf & "Error description: " & Err.Description()
			sMessage = sMessage & vbCrLf & vbCrLf & "Please provide the correct login credentials."
			MessageBox.Show(sMessage, "Connectivity failed.", MessageBoxButtons.OK, MessageBoxIcon.Information)
			Conn.Close()
			Conn = Nothing
			Exit Sub
		End If

		' ServerVersion is compared as text. Because the leading part has two digits, a value such
		' as "06.50..." fails and values from "07" upward pass.
		If Conn.ServerVersion < "07" Then
			Cursor.Current = Cursors.Default
			lblStatus.Text = ""
			lblStatus.Refresh()
			MessageBox.Show("VelroVio Webi Suite requires server version 7.0 or better.", "Message", MessageBoxButtons.OK, MessageBoxIcon.Information)
			Conn.Close()
			Conn = Nothing
			Exit Sub
		End If

		lblStatus.Text = "Getting VelroVio Database Names..."
		lblStatus.Refresh()
		' Get the list of databases in SQL server
		dtSchema = Conn.GetOleDbSchemaTable(OleDb.OleDbSchemaGuid.Catalogs, New Object() {Nothing})

		For l_Row = 0 To (dtSchema.Rows.Count - 1)
			ls_DBname = dtSchema.Rows(l_Row)("CATALOG_NAME").ToString()
			ls_DBname = ls_DBname.ToUpper
			' Skips names ending in ARK and the listed system and sample catalogs. Each remaining
			' catalog is then asked for a table named BQSTable, and only catalogs that have it are
			' added, under their original-case name.
			If Not ls_DBname.Substring(ls_DBname.Length - 3) = "ARK" And Not ls_DBname = "MASTER" And Not ls_DBname = "MSDB" And Not ls_DBname = "MODEL" And Not ls_DBname = "PUBS" And Not ls_DBname = "NORTHWIND" Then
				dtSchem = Conn.GetOleDbSchemaTable(OleDb.OleDbSchemaGuid.Tables, New Object() {ls_DBname, Nothing, "BQSTable", Nothing})
				If dtSchem.Rows.Count > 0 Then
					cmbDatabaseNames.Items.Add(dtSchema.Rows(l_Row)("CATALOG_NAME").ToString())
				End If
				dtSchem = Nothing
			End If
		Next l_Row
		dtSchema = Nothing
		Conn.Close()
		Conn = Nothing
		Cursor.Current = Cursors.Default
		lblStatus.Text = ""
		lblStatus.Refresh()
	End Sub
	''' <summary>
	''' The SQL Server login string. The builder quotes an ID or password that holds a semicolon
	''' or a quote, so it can't break the string or add options to it.
	''' </summary>
	Private Function ff_SqlLoginString(ByVal sCatalog As String, ByVal sPwd As String) As String
		Dim csb As New System.Data.Common.DbConnectionStringBuilder
		csb("Provider") = "SQLOLEDB"
		csb("Data Source") = txtServerName.Text.Trim
		csb("Initial Catalog") = sCatalog
		csb("User ID") = txtSaID.Text.Trim
		csb("Password") = sPwd
		Return csb.ConnectionString
	End Function
	''' <summary>
	''' Returns True only when the connection opens and the version check passes, and the connection
	''' is closed before every return. After the form has loaded, a failure shows a message and
	''' returns False. During start-up, the user is asked whether to retry: Yes repeats the attempt
	''' and No returns False.
	''' </summary>
	Private Function ff_ValidateConnectivity() As Boolean
		Dim Conn As New OleDb.OleDbConnection
		Dim sMessage As String
		On Error Resume Next
		Do
			With Conn
				If chkUseWinAuth.Checked Then
					.ConnectionString = "Provider=SQLOLEDB;Data Source=" & txtServerName.Text.Trim & ";Initial Catalog=;Integrated Security = SSPI;"
				Else
					.ConnectionString = ff_SqlLoginString("", txtSaPwd.Text.Trim)
				End If
				.Open()
			End With
			If Err.Number() <> 0 Then
				' The error is reset so the next pass's check reflects only that pass's Open.
				Err.Number() = 0
				Cursor.Current = Cursors.Default
				sMessage = "An error occured while establishing connection with SQL VelroVio database." & vbCrLf & vbCrLf & "Error Description : " & Err.Description()
				If fiFormIsLoaded Then
					sMessage = sMessage & vbCrLf & vbCrLf & "Please provide the correct login credentials."
					MessageBox.Show(sMessage, "Connectivity failed.", MessageBoxButtons.OK, MessageBoxIcon.Information)
					Conn.Close()
					Conn = Nothing
					ff_ValidateConnectivity = False
					Exit Function
				End If
				sMessage = sMessage & vbCrLf & vbCrLf & "Would you like to try with the different login credentials ?"
				If Not (MessageBox.Show(sMessage, "Connectivity failed.", MessageBoxButtons.YesNo, MessageBoxIcon.Error) = DialogResult.Yes And fiFormIsLoaded = 0) Then
					Conn.Close()
					Conn = Nothing
					ff_ValidateConnectivity = False
					Exit Function
				End If
			Else
				Exit Do
			End If
		Loop

		If Conn.ServerVersion < "07" Then
			Err.Number() = 0
			Cursor.Current = Cursors.Default
			MessageBox.Show("VelroVio Webi Suite requires SQL Server version 7.0 or better.", "Message", MessageBoxButtons.OK, MessageBoxIcon.Information)
			Conn.Close()
			Conn = Nothing
			ff_ValidateConnectivity = False
			Exit Function
		End If

		Conn.Close()
		Conn = Nothing
		ff_ValidateConnectivity = True
	End Function
	''' <summary>
	''' Builds the companion file name by replacing the last three characters with PWD, so
	''' C:\Data\Co.mdb becomes C:\Data\Co.PWD. Because filename is ByRef, the caller's variable is
	''' trimmed in place.
	''' </summary>
	Public Function ff_GetPwd(ByRef filename As String, Optional ByVal SaveNewPasswd As String = "") As String
		Dim ls_tmp As String
		Dim ls_temp As String
		Dim ls_PwdfileName As String

		filename = filename.Trim
		ls_PwdfileName = Microsoft.VisualBasic.Left(filename, Len(filename) - 3) & "PWD"

		Dim llFileNum As Short
		llFileNum = FreeFile()
		On Error Resume Next
		FileOpen(llFileNum, ls_PwdfileName, OpenMode.Input)
		' Error 53 means the file was not found. In that case a fixed encrypted value is written
		' as the file's only line, and its decryption is returned.
		If Err.Number() = 53 Then
			ls_temp = "57FA E3EE5 5"
			ls_tmp = DoDecrypt(ls_temp)
			llFileNum = FreeFile()
			FileOpen(llFileNum, ls_PwdfileName, OpenMode.Output)
			PrintLine(llFileNum, ls_temp)
			FileClose(llFileNum)
			ff_GetPwd = ls_tmp
			Exit Function
		Else
			ls_temp = LineInput(llFileNum)
		End If

		ls_tmp = DoDecrypt(ls_temp)
		' If the stored line decrypts to blank text, admin is encrypted, written over the file and
		' returned as the password.
		If Trim(ls_tmp) = "" Then
			Dim ls_CryptTmp As String
			ls_tmp = "admin"
			Dim li_LoopCtrl As Short
			' Encryption is retried until ff_crypt decodes the result back to the plain text. On
			' the 101st failed try a message is shown, and the last attempt is written anyway.
			Do
				ls_temp = gp_CheckCrypt(ls_tmp)
				ls_CryptTmp = ff_crypt("D", "BRINOMEX", ls_temp)
				If ls_CryptTmp <> ls_tmp Then
					li_LoopCtrl = li_LoopCtrl + 1
					If li_LoopCtrl > 100 Then
						MsgBox("Error encrypting Password", MsgBoxStyle.Critical, "Error")
						Exit Do
					End If
				Else
					Exit Do
				End If
			Loop

			' The input handle is closed before the same path is reopened for output.
			FileClose(llFileNum)
			llFileNum = FreeFile()
			FileOpen(llFileNum, ls_PwdfileName, OpenMode.Output)
			PrintLine(llFileNum, ls_temp)
			FileClose(llFileNum)
			ff_GetPwd = ls_tmp

			Exit Function
		Else
			FileClose(llFileNum)
			ff_GetPwd = ls_tmp
		End If

	End Function

	''' <summary>
	''' Both modes must pass fp_checkValidDB before company data is read. Only after that are eval
	''' mode cleared and the license checked on gc_connection. The empty Catch swallows every error,
	''' which can leave the wait cursor and a partly updated form.
	''' </summary>
	Private Sub cmdVerify_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdVerify.Click
		Dim ll_ReturnValue As Integer
		Dim ls_DbName As String

		Try
			If chkSQLServer.Checked Then
				ls_DbName = mdlGProc.MyTrim(cmbDatabaseNames.Text)
				If ls_DbName = "" Then
					MessageBox.Show("Select the VelroVio database file.", "Message", MessageBoxButtons.OK, MessageBoxIcon.Information)
					Exit Sub
				End If

				Cursor.Current = Cursors.WaitCursor

				If Not ff_ValidateConnectivity() Then
					Cursor.Current = Cursors.Default
					Exit Sub
				End If

				If Not fp_checkValidDB() Then
					Cursor.Current = Cursors.Default
					Exit Sub
				End If

				gp_GetCompanyInfo()
				lblCoName.Text = "Company Name : " & gs_CoName
			Else

				' Dir returns an empty string for a file that does not exist, so a missing file
				' stops the verify before any database check.
				If Dir(txtDb_Path.Text) = "" Then
					MessageBox.Show("VelroVio Web Suite manager cannot locate the following VelroVio datafile." & vbCrLf & vbCrLf & txtDb_Path.Text & vbCrLf & vbCrLf, "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning)
					Exit Sub
				End If
				ls_DbName = Trim(txtDb_Path.Text)
				If ls_DbName = "" Then
					MessageBox.Show("Select the VelroVio database file.", "Message", MessageBoxButtons.OK, MessageBoxIcon.Information)
					Exit Sub
				End If

				Cursor.Current = Cursors.WaitCursor

				If Not fp_checkValidDB() Then
					Cursor.Current = Cursors.Default
					Exit Sub
				End If

				gp_GetCompanyInfo()
				lblCoName.Text = "Company Name : " & gs_CoName
			End If
			lblRegister.Enabled = True
			gb_InEvalMode = False
			ll_ReturnValue = gf_LicKeyCheck60(gc_connection)

			' A license check result of 1 ends the whole application.
			If ll_ReturnValue = 1 Then
				System.Windows.Forms.Application.Exit()
				Exit Sub
			End If
			lblNumOfUsers.Text = "Number of Authorized Users  : " & CStr(TimeLockRegLic.gvi_NumOfPaidUsers)
			txtLickey.Text = TimeLockRegLic.gs_Lickey.Trim

			' For the two listed product codes, the layout follows the SQL checkbox. Any other
			' code forces the Access layout, and the checkbox stays enabled in every branch.
			If UCase(TimeLockRegLic.gs_ProdCode) = "WS07E" Or UCase(TimeLockRegLic.gs_ProdCode) = "WS07P" Then
				If Me.chkSQLServer.CheckState = System.Windows.Forms.CheckState.Checked Then
					txtServerName.Enabled = True
					txtSaID.Enabled = True
					txtSaPwd.Enabled = True
					cmbDatabaseNames.Visible = True
					txtDb_Path.Visible = False
					Me.chkSQLServer.Enabled = True
				Else
					txtServerName.Enabled = False
					txtSaID.Enabled = False
					txtSaPwd.Enabled = False
					cmbDatabaseNames.Visible = False
					txtDb_Path.Visible = True
					Me.chkSQLServer.Enabled = True
				End If
			Else
				txtServerName.Enabled = False
				txtSaID.Enabled = False
				txtSaPwd.Enabled = False
				cmbDatabaseNames.Visible = False
				txtDb_Path.Visible = True
				Me.chkSQLServer.Enabled = True
			End If
			Cursor.Current = Cursors.Default

		Catch
		End Try
	End Sub
End Class
