' Handles the server setup form's events: saving the window position and configuration, stepping
' through a five-panel wizard, tracking unsaved web settings and pushing auto-approve flags to the
' database. On close, Closing runs first and may ask whether to save pending web changes. Closed
' then writes the position to the registry, and fp_SetDisplayVars writes every setting to an INI
' file through ff_WriteSettings, passing the SQL password through gp_CheckCrypt first. The change
' handlers share the fi_NeedsToUpdateWebSettings flag, which they set to -1 only once
' fiFormIsLoaded is nonzero, and the Closing handler reads it. The step buttons and the Prev/Next
' handlers each show one panel, hide the other four and enable the arrows by position.
Imports System.Environment
Imports System.Data.OleDb
Imports Microsoft.Win32
Imports System.Windows.Forms
Imports ValleNex

Partial Public Class frmWebiServer
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns the mode "E" output of ff_crypt for NewDate only when decrypting it with mode "D"
    ''' gives NewDate back. Each mismatch counts as a failure and the loop tries again. After 100
    ''' failures it warns the user and returns an empty string, so callers get either a
    ''' round-trip-checked value or "". NewDate is ByRef but is only read here.
    ''' </summary>
    Function gp_CheckCrypt(ByRef NewDate As String) As String
        Dim s_CheckCrypt As String
        Dim s_CheckDate As String
        Dim li_loopCnt As Short
        Dim li_possLoseCnt As Short


        li_loopCnt = 0
        li_possLoseCnt = 0
        ' Do While 1 treats the nonzero constant as True, so the loop ends only through one of the
        ' two Exit Do statements.
        Do While 1
            s_CheckCrypt = ff_crypt("E", "BRINOMEX", NewDate)
            s_CheckDate = ff_crypt("D", "BRINOMEX", s_CheckCrypt)
            If s_CheckDate = NewDate Then
                Exit Do
            End If
            li_possLoseCnt = li_possLoseCnt + 1
            ' The count starts at 0 and rises once per mismatch, so the warning fires on the
            ' hundredth failed round trip.
            If li_possLoseCnt = 100 Then
                Dim ls_Message As String

                ls_Message = "Webi interface has made over 100 attempts to encrypt the registration date"
                ls_Message = ls_Message & "settings. The return string results in invalid entries which can "
                ls_Message = ls_Message & "effect the overall security. Please report this problem to "
                ls_Message = ls_Message & "your software vendor."
                MessageBox.Show(ls_Message, "Problem", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                ' Clearing the result here makes the function return "" rather than the last value
                ' that failed to decrypt back.
                s_CheckCrypt = ""
                Exit Do
            End If
            s_CheckCrypt = ""
            s_CheckDate = ""
        Loop
        gp_CheckCrypt = s_CheckCrypt

    End Function
    ''' <summary>
    ''' Runs after Closing has let the close go ahead. Restoring the normal window state first makes
    ''' Top and Left report the restored position rather than the coordinates of a minimized or
    ''' maximized window.
    ''' </summary>
    Private Sub frmWebiServer_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        Me.WindowState = FormWindowState.Normal

        'Save last pos to registry.
        Dim ls_Key As String
        Dim ls_SubKey As String
        Dim ls_Value As String

        ' The key path ends with the form's Name, so each form that saves this way keeps its own
        ' Top and Left values.
        ls_Key = "Software\BRINOMEX\BQWIS07\" & Me.Name
        ls_SubKey = "Top"
        ls_Value = Me.Top.ToString
        gp_WritetoReg(ls_Key, ls_SubKey, ls_Value)
        Me.Top = CInt(ls_Value)

        ls_Key = "Software\BRINOMEX\BQWIS07\" & Me.Name
        ls_SubKey = "Left"
        ls_Value = Me.Left.ToString
        gp_WritetoReg(ls_Key, ls_SubKey, ls_Value)
        Me.Left = CInt(ls_Value)

        ' The INI settings are written here on every close, whatever answer was given to the save
        ' prompt in Closing.
        fp_SetDisplayVars()
    End Sub
    ''' <summary>
    ''' Writes one key under an INI section through the Windows WritePrivateProfileString call and
    ''' returns its result. Any value other than 1 shows a warning, but the caller carries on.
    ''' Callers pass Integers and CInt-converted Booleans, which VB turns into strings for these
    ''' String parameters: a checked box gives CInt(True) = -1 and is stored as "-1".
    ''' </summary>
    Private Function ff_WriteSettings(ByRef sSection As String, ByRef item As String, ByRef value As String, ByRef path As String)
        Dim result As Object
        result = WritePrivateProfileString(sSection, item, value, path)
        If result <> 1 Then
            MsgBox("An error has occurred.  Settings may not have been saved.", MsgBoxStyle.Exclamation, "WARNING")
        End If
        Return result

    End Function
    ''' <summary>
    ''' Saves the form's settings to the INI file at fs_SettingsPath, with connection and licence
    ''' values under SETUP and web options under USERSETTING. li_Value is overwritten by each call,
    ''' and each call already shows its own warning on failure.
    ''' </summary>
    Private Sub fp_SetDisplayVars()
        Dim li_Value As Short
        ' With SQL Server checked, the server, database name, login ID and password are stored.
        ' Otherwise SQLSERVER is blanked and DBPATH holds the file path from txtDb_Path, so DBPATH
        ' means a database name in one mode and a path in the other.
        If chkSQLServer.Checked Then
            li_Value = Me.ff_WriteSettings("SETUP", "SQLSERVER", txtServerName.Text, fs_SettingsPath)
            li_Value = ff_WriteSettings("SETUP", "DBPATH", cmbDatabaseNames.Text, fs_SettingsPath)
            li_Value = ff_WriteSettings("SETUP", "UID", txtSaID.Text, fs_SettingsPath)
            ' The password is stored only after gp_CheckCrypt, so if its round trip failed a
            ' hundred times, PWD is written as an empty string.
            li_Value = ff_WriteSettings("SETUP", "PWD", gp_CheckCrypt(txtSaPwd.Text), fs_SettingsPath)
        Else
            li_Value = ff_WriteSettings("SETUP", "SQLSERVER", "", fs_SettingsPath)
            li_Value = ff_WriteSettings("SETUP", "DBPATH", txtDb_Path.Text, fs_SettingsPath)
        End If
        ' CInt of a Boolean gives -1 for checked and 0 for unchecked, so every checkbox flag is
        ' saved as "-1" or "0".
        li_Value = ff_WriteSettings("SETUP", "CHKSQLSERVER", CInt(chkSQLServer.Checked), fs_SettingsPath)
        li_Value = ff_WriteSettings("SETUP", "LICKEY", txtLickey.Text, fs_SettingsPath)
        li_Value = ff_WriteSettings("SETUP", "NOAU", gvi_NumOfPaidUsers, fs_SettingsPath)
        li_Value = ff_WriteSettings("USERSETTING", "SESSIONTIMEOUT", txtSessionTimeOut.Text, fs_SettingsPath)
        li_Value = ff_WriteSettings("USERSETTING", "WEBCULTURE", txtCulture.Text, fs_SettingsPath)
        li_Value = ff_WriteSettings("USERSETTING", "WEBFOLDER", txtWebFolder.Text, fs_SettingsPath)
        li_Value = ff_WriteSettings("USERSETTING", "FDOW", lstFirstDay.Text, fs_SettingsPath)
        li_Value = ff_WriteSettings("USERSETTING", "MINTIMEINCR", txtTimeIncr.Text, fs_SettingsPath)
        li_Value = ff_WriteSettings("USERSETTING", "STEE", CInt(chkTEEval.Checked), fs_SettingsPath)
        li_Value = ff_WriteSettings("USERSETTING", "PTEA", CInt(chkAutopostTE.Checked), fs_SettingsPath)
        li_Value = ff_WriteSettings("USERSETTING", "PTExpA", CInt(chkAutopostExpE.Checked), fs_SettingsPath)
        li_Value = ff_WriteSettings("USERSETTING", "EPC", CInt(chkProjectControl.Checked), fs_SettingsPath)
        li_Value = ff_WriteSettings("USERSETTING", "SHOWTIMETAX1", CInt(chkTimeTax1.Checked), fs_SettingsPath)
        li_Value = ff_WriteSettings("USERSETTING", "SHOWTIMETAX2", CInt(chkTimeTax2.Checked), fs_SettingsPath)
        li_Value = ff_WriteSettings("USERSETTING", "SHOWTIMETAX3", CInt(chkTimeTax3.Checked), fs_SettingsPath)
        li_Value = ff_WriteSettings("USERSETTING", "SHOWEXPTAX1", CInt(chkExpTax1.Checked), fs_SettingsPath)
        li_Value = ff_WriteSettings("USERSETTING", "SHOWEXPTAX2", CInt(chkExpTax2.Checked), fs_SettingsPath)
        li_Value = ff_WriteSettings("USERSETTING", "SHOWEXPTAX3", CInt(chkExpTax3.Checked), fs_SettingsPath)
        li_Value = ff_WriteSettings("USERSETTING", "SHOWDISCLAIMER", CInt(chkDisclaimer.Checked), fs_SettingsPath)
        ' Trim drops leading and trailing whitespace from the disclaimer before saving.
        li_Value = ff_WriteSettings("USERSETTING", "DISCLAIMERTEXT", txtDisclaimer.Text.Trim, fs_SettingsPath)

    End Sub
    ''' <summary>
    ''' Lets the user pick the web folder, preselecting the folder in the text box when it exists.
    ''' The returned path is stored with a trailing separator: choosing C:\Web yields C:\Web\, while
    ''' C:\Web\ is kept as is.
    ''' </summary>
    Private Sub cmdWebFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdWebFolder.Click
        Try
            Dim oFolderBrowser As New FolderBrowserDialog
            If txtWebFolder.Text <> "" Then
                If System.IO.Directory.Exists(txtWebFolder.Text) Then oFolderBrowser.SelectedPath = txtWebFolder.Text
            End If
            oFolderBrowser.Description = "Select VelroVio Web Folder"
            ' The dialog result isn't checked, so on Cancel SelectedPath still holds the
            ' preselected folder and the text box is rewritten with that same path.
            oFolderBrowser.ShowDialog()
            Dim sPath = oFolderBrowser.SelectedPath
            ' An empty or blank path leaves the text box unchanged.
            If sPath.Trim <> "" Then
                If Strings.Right(sPath, 1) <> IO.Path.DirectorySeparatorChar Then
                    txtWebFolder.Text = sPath & IO.Path.DirectorySeparatorChar
                Else
                    txtWebFolder.Text = sPath
                End If
            End If
            oFolderBrowser.Dispose()
        Catch ex As Exception
            MessageBox.Show("An error occured while browsing the folders." & vbCrLf & vbCrLf & "Error:" & ex.Message & vbCrLf & "Please Contact Technical Support For Assistance." & vbCrLf & vbCrLf & "Thank You!", "Error", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
    ''' <summary>
    ''' Raised before Closed. When a tracked web setting changed, Yes saves through
    ''' cmdUpdateIndex_Click, Cancel stops the close and No closes without that save.
    ''' MessageBox.Show returns a DialogResult whose Yes and Cancel values equal MsgBoxResult.Yes
    ''' and MsgBoxResult.Cancel, which is why the Short comparison matches.
    ''' </summary>
    Private Sub frmWebiServer_Closing(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Dim nQuit As Short
        If fi_NeedsToUpdateWebSettings = -1 Then
            nQuit = MessageBox.Show("You made some changes in web configration settings.                " & vbCrLf & vbCrLf & "Do you want to save the changes?", "Save settings.", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Warning)

            If nQuit = MsgBoxResult.Yes Then
                cmdUpdateIndex_Click(cmdUpdateIndex, New System.EventArgs())
            ElseIf nQuit = MsgBoxResult.Cancel Then
                eventArgs.Cancel = True

            End If
        End If

        ' The connection is released with gf_Connection(False) only when the close goes ahead.
        If Not eventArgs.Cancel Then Call gf_Connection(False)
    End Sub
    ''' <summary>
    ''' The fiFormIsLoaded check stops values filled in during load from counting as changes. After
    ''' load, any edit sets the flag to -1 for the Closing prompt, and the other change handlers
    ''' below follow the same pattern.
    ''' </summary>
    Private Sub txtWebFolder_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtWebFolder.TextChanged
        If fiFormIsLoaded = 0 Then Exit Sub
        fi_NeedsToUpdateWebSettings = -1
    End Sub
    Private Sub lstFirstDay_SelectedItemChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstFirstDay.SelectedItemChanged
        If fiFormIsLoaded = 0 Then Exit Sub
        fi_NeedsToUpdateWebSettings = -1
    End Sub
    ''' <summary>
    ''' Errors from showing help are discarded, so the click simply does nothing visible when help
    ''' cannot open.
    ''' </summary>
    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        Try
            Call gp_ShowHelp(3, Me)
        Catch

        End Try
    End Sub
    Private Sub lnkUpdates_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkUpdates.LinkClicked
        gp_GetUpdates(False)
    End Sub
    ''' <summary>
    ''' Reuses the splash form as an About box, hiding its progress bar and progress label and
    ''' clearing IsLoading.
    ''' </summary>
    Private Sub cmdAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAbout.Click
        frmsplash = New frmAbout
        frmsplash.Show()
        frmsplash.BringToFront()
        frmsplash.pbLoad.Visible = False
        frmsplash.lblProgress.Visible = False
        frmsplash.IsLoading = False
    End Sub
    ''' <summary>
    ''' The wizard order is FrameStepDB, FrameStepLRKey, FrameAWU, FrameSett, FrameClientSet. Each
    ''' step button shows its panel and hides the other four. It disables Prev on the first panel
    ''' and Next on the last, matching pctPrev_Click and pctNxt_Click.
    ''' </summary>
    Private Sub cmdSelectDB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSelectDB.Click
        FrameStepDB.Visible = True
        cmdSelectDB.Focus()

        FrameStepLRKey.Visible = False
        FrameAWU.Visible = False
        FrameSett.Visible = False
        FrameClientSet.Visible = False

        pctPrev.Enabled = False
        pctNxt.Enabled = True

    End Sub
    Private Sub cmdLK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLK.Click
        FrameStepDB.Visible = False
        FrameStepLRKey.Visible = True
        cmdLK.Focus()

        FrameAWU.Visible = False
        FrameSett.Visible = False
        FrameClientSet.Visible = False

        pctPrev.Enabled = True
        pctNxt.Enabled = True
    End Sub
    Private Sub cmdAU_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAU.Click
        FrameStepDB.Visible = False
        FrameStepLRKey.Visible = False
        FrameAWU.Visible = True
        cmdAU.Focus()

        FrameSett.Visible = False
        FrameClientSet.Visible = False

        pctPrev.Enabled = True
        pctNxt.Enabled = True
    End Sub
    ''' <summary>
    ''' cmdFS opens the last panel, FrameClientSet, so Next is disabled; cmdCS below opens
    ''' FrameSett, the fourth panel.
    ''' </summary>
    Private Sub cmdFS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFS.Click
        FrameStepDB.Visible = False
        FrameStepLRKey.Visible = False
        FrameAWU.Visible = False
        FrameSett.Visible = False
        FrameClientSet.Visible = True
        cmdFS.Focus()

        pctPrev.Enabled = True
        pctNxt.Enabled = False
    End Sub
    Private Sub cmdCS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCS.Click
        FrameStepDB.Visible = False
        FrameStepLRKey.Visible = False
        FrameAWU.Visible = False
        FrameSett.Visible = True
        cmdCS.Focus()

        FrameClientSet.Visible = False
        pctPrev.Enabled = True
        pctNxt.Enabled = True
    End Sub
    ''' <summary>
    ''' Steps back one panel, checking from the last panel to the first. On FrameStepDB no branch
    ''' matches, so the click does nothing, and Prev is already disabled there.
    ''' </summary>
    Private Sub pctPrev_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pctPrev.Click
        If FrameClientSet.Visible Then
            FrameStepDB.Visible = False
            FrameStepLRKey.Visible = False
            FrameAWU.Visible = False
            FrameSett.Visible = True
            cmdCS.Focus()

            FrameClientSet.Visible = False
            pctPrev.Enabled = True
            pctNxt.Enabled = True
        ElseIf FrameSett.Visible Then
            FrameStepDB.Visible = False
            FrameStepLRKey.Visible = False
            FrameAWU.Visible = True
            cmdAU.Focus()

            FrameSett.Visible = False
            FrameClientSet.Visible = False

            pctPrev.Enabled = True
            pctNxt.Enabled = True
        ElseIf FrameAWU.Visible Then
            FrameStepDB.Visible = False
            FrameStepLRKey.Visible = True
            cmdLK.Focus()
            FrameAWU.Visible = False
            FrameSett.Visible = False
            FrameClientSet.Visible = False
            pctPrev.Enabled = True
            pctNxt.Enabled = True
        ElseIf FrameStepLRKey.Visible Then
            FrameStepDB.Visible = True
            cmdSelectDB.Focus()

            FrameStepLRKey.Visible = False
            FrameAWU.Visible = False
            FrameSett.Visible = False
            FrameClientSet.Visible = False

            pctPrev.Enabled = False
            pctNxt.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Steps forward one panel. On FrameClientSet no branch matches, and Next is already disabled
    ''' there.
    ''' </summary>
    Private Sub pctNxt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pctNxt.Click
        If FrameStepDB.Visible Then
            FrameStepDB.Visible = False
            FrameStepLRKey.Visible = True
            cmdLK.Focus()

            FrameAWU.Visible = False
            FrameSett.Visible = False
            FrameClientSet.Visible = False

            pctNxt.Enabled = True
            pctPrev.Enabled = True
        ElseIf FrameStepLRKey.Visible Then
            FrameStepDB.Visible = False
            FrameStepLRKey.Visible = False
            FrameAWU.Visible = True
            cmdAU.Focus()
            FrameSett.Visible = False
            FrameClientSet.Visible = False
            pctNxt.Enabled = True
            pctPrev.Enabled = True

        ElseIf FrameAWU.Visible Then
            FrameStepDB.Visible = False
            FrameStepLRKey.Visible = False
            FrameAWU.Visible = False
            FrameSett.Visible = True
            cmdCS.Focus()

            FrameClientSet.Visible = False
            pctNxt.Enabled = True
            pctPrev.Enabled = True

        ElseIf FrameSett.Visible Then
            FrameStepDB.Visible = False
            FrameStepLRKey.Visible = False
            FrameAWU.Visible = False
            FrameSett.Visible = False
            FrameClientSet.Visible = True
            cmdFS.Focus()
            pctNxt.Enabled = False
            pctPrev.Enabled = True
        End If

    End Sub

    Private Sub txtTimeIncr_ValueChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtTimeIncr.ValueChanged
        If fiFormIsLoaded = 0 Then Exit Sub
        fi_NeedsToUpdateWebSettings = -1
    End Sub

    Private Sub chkTEEval_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkTEEval.CheckedChanged
        If fiFormIsLoaded = 0 Then Exit Sub
        fi_NeedsToUpdateWebSettings = -1
    End Sub
    Private Sub chkAutopost_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkAutopostTE.CheckedChanged
        If fiFormIsLoaded = 0 Then Exit Sub
        fi_NeedsToUpdateWebSettings = -1
    End Sub
    Private Sub chkProjectControl_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkProjectControl.CheckedChanged
        If fiFormIsLoaded = 0 Then Exit Sub
        fi_NeedsToUpdateWebSettings = -1
    End Sub

    Private Sub pctNxt_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles pctNxt.MouseMove
    End Sub
    Private Sub pctNxt_MouseLeave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles pctNxt.MouseLeave
    End Sub
    Private Sub pctPrev_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles pctPrev.MouseMove
    End Sub
    Private Sub pctPrev_MouseLeave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles pctPrev.MouseLeave
    End Sub
    ''' <summary>
    ''' Without a connection string, the user is sent to the database step instead. After the
    ''' user-management dialog closes, licensing is read again, so the user count label and the
    ''' licence key box show the values it now returns.
    ''' </summary>
    Private Sub btnUserMgmt_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnUserMgmt.Click
        If gs_ConnectString.Length <= 0 Then
            MessageBox.Show("No database specified. Please specify the VelroVio Database. Thankyou!", "VelroVio Webi Suite Manager. ", MessageBoxButtons.OK, MessageBoxIcon.Information)
            cmdSelectDB_Click(Nothing, Nothing)
            Exit Sub
        End If
        Dim oUserMgt As New ValleNex.frmUserManagment
        oUserMgt.connectionString = gs_ConnectString
        oUserMgt.gs_ProdCode = "WS"
        oUserMgt.gs_prodVersion = "07"
        oUserMgt.gsDwData = 6
        oUserMgt.gsHelpFilePath = "\WEBSUITESERVERHELP.chm"
        oUserMgt.gs_GroupHelpMapID = 6
        oUserMgt.ShowDialog()

        gf_CheckLicensing(gc_Connection, gs_CoName, "WS07", "VelroVio Web Suite 2007", "2007V800")
        ' A zero count from the licence check falls back to 5, which fp_SetDisplayVars then also
        ' writes as NOAU.
        If gvi_NumOfPaidUsers = 0 Then gvi_NumOfPaidUsers = 5
        lblNumOfUsers.Text = "Number of Authorized Users  : " & gvi_NumOfPaidUsers
        txtLickey.Text = gs_Lickey
    End Sub


    ''' <summary>
    ''' Windows authentication uses no SQL login, so the ID and password boxes are disabled while it
    ''' is checked. Their text is kept.
    ''' </summary>
    Private Sub chkUseWinAuth_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUseWinAuth.CheckedChanged
        If chkUseWinAuth.Checked Then
            txtSaID.Enabled = False
            txtSaPwd.Enabled = False
        Else
            txtSaID.Enabled = True
            txtSaPwd.Enabled = True
        End If
    End Sub

    Private Sub chkDisclaimer_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDisclaimer.CheckedChanged

    End Sub

    ''' <summary>
    ''' Applies the time-entry auto-approve checkbox to the database straight away. The UPDATE has
    ''' no WHERE clause, so every PROJECT row gets -1 when checked or 0 when not. Errors are shown
    ''' in a message and not raised.
    ''' </summary>
    Private Sub cmdAATE_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAATE.Click
        If chkAutopostTE.Checked Then
            li_Value = -1
        Else
            li_Value = 0
        End If

        sSQL = "UPDATE PROJECT SET AutoApproveTE = " & li_Value & ";"

        Try
            cmd = New OleDbCommand(sSQL, gc_Connection)

            ' If the update fails, the Catch shows the error in a message.
            cmd.ExecuteNonQuery()

        Catch ex As Exception
            MessageBox.Show("An error occurred while updating the projects." & vbCrLf & vbCrLf & "Error:" & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Finally
            cmd.Dispose()
            If cmd IsNot Nothing Then cmd = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Works like cmdAATE_Click, using the expense checkbox and the AutoApproveEL column.
    ''' </summary>
    Private Sub cmdAAEL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAAEL.Click
        If chkAutopostExpE.Checked Then
            li_Value = -1
        Else
            li_Value = 0
        End If

        sSQL = "UPDATE PROJECT SET AutoApproveEL = " & li_Value & ";"

        Try
            cmd = New OleDbCommand(sSQL, gc_Connection)

            cmd.ExecuteNonQuery()

        Catch ex As Exception
            MessageBox.Show("An error occurred while updating the projects." & vbCrLf & vbCrLf & "Error:" & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Finally
            cmd.Dispose()
            If cmd IsNot Nothing Then cmd = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' The disclaimer text box can be edited only while the disclaimer is shown. Its text is still
    ''' saved, trimmed, by fp_SetDisplayVars either way.
    ''' </summary>
    Private Sub chkDisclaimer_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkDisclaimer.CheckStateChanged
        txtDisclaimer.Enabled = chkDisclaimer.Checked
    End Sub
End Class
