Imports System.IO
Imports System.Data.OleDb

Partial Public Class frmWebiServer
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Loads the company name and the employee count into gs_CoName and fl_NumofEmp over the shared
    ''' gc_Connection. Any exception is shown in a warning box instead of being raised.
    ''' </summary>
    Public Sub gp_GetCompanyInfo()
        Dim ls_SQLStr As String = String.Empty
        Dim OleDbDataReader1 As OleDbDataReader = Nothing
        Dim OleDbCommand1 As OleDbCommand = Nothing

        Try
            OleDbCommand1 = New OleDbCommand("SELECT Company.CoName, Company.Lickey from Company;", gc_Connection)
            ' SingleRow reads only the first Company row, so only one company name is ever picked
            ' up.
            OleDbDataReader1 = OleDbCommand1.ExecuteReader(CommandBehavior.SingleRow)
            If OleDbDataReader1.Read Then
                ' Appending "" turns a DBNull name into an empty string. A row whose name is null
                ' or blank leaves gs_CoName as it was, while no row at all blanks it.
                If OleDbDataReader1("CoName") & "" <> "" Then
                    gs_CoName = OleDbDataReader1("CoName")
                End If
            Else
                gs_CoName = ""
            End If
            ' The reader has to be closed before the same command and connection run the count
            ' query.
            OleDbDataReader1.Close()
            ls_SQLStr = "SELECT Count(Employee.EmployeeID) FROM Employee;"
            OleDbCommand1.CommandText = ls_SQLStr
            ' The count query runs once here for the DBNull test and a second time to read the
            ' value.
            If Not IsDBNull(OleDbCommand1.ExecuteScalar) Then
                fl_NumofEmp = CInt(OleDbCommand1.ExecuteScalar)
            Else
                fl_NumofEmp = 0
            End If
            OleDbCommand1.Dispose()

        Catch ex As Exception
            MessageBox.Show("Error occurred in gp_GetCompanyInfo():" & vbCrLf & ex.Message, "Warning", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the number of users from the second dash-separated group of the license key, scaled by
    ''' the product code, with a floor of 5. Example for "BCNN-12345-...": the dashes are at 5 and
    ''' 11, so the group is "12345". With "ENT", (12345 - 25) / 75 = 164.27, which rounds to 164.
    ''' With "REG", (12345 - 50) / 69 gives 178. Any other code keeps 12345.
    ''' </summary>
    Private Function gfs_getNumofUsers(ByVal LicKey As String, ByVal ProdCode As String) As String
        Dim ls_LastDash, li_NumofUsers As Short
        Dim ls_str As String
        Dim li_num1 As Short
        Dim lsNumUsers As String


        LicKey = Trim(LicKey)
        ' A blank key returns "5" with no leading space, unlike results built by Str$ below.
        If LicKey = "" Then
            gfs_getNumofUsers = "5"
            Exit Function
        End If
        '12345678901
        'BCNN-12345-12345-12345
        '      ^    ^
        ls_LastDash = InStr(LicKey, "-")
        ' The search for the second dash starts just past the first one.
        li_num1 = InStr(ls_LastDash + 1, LicKey, "-")
        ' If either dash is missing, the default of 5 users is returned.
        If ls_LastDash = 0 Or li_num1 = 0 Then
            gfs_getNumofUsers = "5"
            Exit Function
        End If

        ' This is the gap between the two dashes. Minus one, it is the length of the digits
        ' between them.
        li_NumofUsers = li_num1 - ls_LastDash
        ls_str = Mid$(LicKey, ls_LastDash + 1, li_NumofUsers - 1)
        ' Val reads digits up to the first non-numeric character, so "12A45" gives 12. Any
        ' magnitude above 32767, negative included, becomes 32767 so that CShort cannot overflow.
        If Math.Abs(Val(ls_str)) > 32767 Then ls_str = "32767"
        li_NumofUsers = CShort(Val(ls_str))

        'just in case they made a careless mistake and put in the wrong
        '  license or the wrong product code, we'll assign the multiplier
        '  and adjuster based on the product code not the first 3 letters of license key
        '  so that the correct count is displayed.

        If UCase(ProdCode) = "ENT" Then   'Enterprise
            li_NumofUsers = li_NumofUsers - 25
            ' CShort rounds the Double quotient to the nearest whole number, with ties going to
            ' even.
            li_NumofUsers = CShort(li_NumofUsers / 75)
        ElseIf UCase(ProdCode) = "REG" Then   'Regular
            li_NumofUsers = li_NumofUsers - 50
            li_NumofUsers = CShort(li_NumofUsers / 69)
        End If

        ' Small, zero or negative results are raised to the minimum of 5.
        If li_NumofUsers < 5 Then li_NumofUsers = 5
        ' Str$ puts a leading space before non-negative numbers, so the result looks like " 164"
        ' rather than "164".
        lsNumUsers = Str$(li_NumofUsers)

        gfs_getNumofUsers = lsNumUsers
    End Function

    ''' <summary>
    ''' Uses the same chained cipher as gf_crypt: "E" encrypts to a hex string, "D" decrypts one,
    ''' and any other Action returns an empty string. The return type is left undeclared, so the
    ''' result is an Object.
    ''' </summary>
    Public Function ff_crypt(ByVal Action As String, ByVal Key As String, ByVal Src As String)

        Dim Dest As String = String.Empty
        Dim kPos As Short
        ' An empty Key makes Mid return "", and Asc then fails on the first character.
        Dim KLen As Short = CShort(Key.Length())

        Dim t1, i, ModChar, t2 As Short

        If Action = "E" Then ' Encrypt
            Randomize()
            ' A random seed is written first, as hex, so that decryption can read it back as the
            ' initial mask.
            t2 = CShort(Rnd() * 10000 Mod 255 + 1)
            Dest = Hex(t2)
            For i = 1 To Len(Src)
                ' Worked example: with seed 16, "A" (65) becomes (65 + 16) Mod 255 = 81. With key
                ' character "K" (75), 81 Xor 75 = 26, so the output is "10" followed by "1A".
                t1 = (Asc(Mid$(Src, i, 1)) + t2) Mod 255
                ' The key position cycles 1, 2, ..., KLen, 1, and both directions advance it the
                ' same way.
                If kPos < KLen Then kPos = kPos + 1 Else kPos = 1
                t1 = t1 Xor Asc(Mid$(Key, kPos, 1))
                Dest = Dest & Hex(t1)
                ' Each output byte becomes the mask for the next character, so one changed input
                ' character alters every following output byte.
                t2 = t1
            Next
        ElseIf Action = "D" Then ' Decrypt
            ' The first two hex characters are the seed written at encryption.
            t2 = Val("&H" & Strings.Left(Src, 2))
            For i = 3 To Len(Src) Step 2
                ' Continuing the example: "1A" = 26, 26 Xor 75 = 81, and 81 - 16 = 65, which is
                ' "A".
                t1 = Val("&H" & Trim$(Mid$(Src, i, 2)))
                If kPos < KLen Then kPos = kPos + 1 Else kPos = 1
                ModChar = t1 Xor Asc(Mid$(Key, kPos, 1))
                ' This undoes the Mod 255 wrap. For example, character 250 with mask 10 encrypts
                ' from 5, and since 5 <= 10 it decodes as 255 + 5 - 10 = 250.
                If ModChar <= t2 Then
                    ModChar = 255 + ModChar - t2
                Else
                    ModChar = ModChar - t2
                End If
                Dest = Dest & Chr(ModChar)
                ' The next mask is the cipher byte just read, matching how encryption chains its
                ' bytes.
                t2 = t1
            Next
        End If

        ff_crypt = Dest
    End Function


    ''' <summary>
    ''' Requires a database choice and a stored license key for gs_ProdCode. It then asks for a
    ''' registration code and hands it to gf_ValidateAndSaveRegKey. A return of 0 hides the link,
    ''' and any other value keeps the link visible.
    ''' </summary>
    Private Sub lblRegister_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblRegister.LinkClicked


        Dim ls_Msg As String = String.Empty
        Dim ls_RegCode As String = String.Empty
        Dim ls_lickey As String = String.Empty
        Dim ls_SQLStr As String = String.Empty
        Dim OleDbDataReader1 As OleDbDataReader = Nothing
        Dim OleDbCommand1 As OleDbCommand = Nothing
        Dim ls_Db_Path As String = String.Empty


        Try
            ' Only the control that matches the SQL Server checkbox is checked for text. The query
            ' still runs on gc_Connection.
            If chkSQLServer.Checked Then
                ls_Db_Path = cmbDatabaseNames.Text
            Else
                ls_Db_Path = txtDb_Path.Text
            End If
            If Trim(ls_Db_Path) = "" Then
                MessageBox.Show("Please select the database to verify ? ", "Message", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            ' OleDb binds "?" placeholders by position; the parameter name is only a label.
            ls_SQLStr = "SELECT LicKey FROM BQLicense WHERE ProductCode = ?;"
            OleDbCommand1 = New OleDbCommand(ls_SQLStr, gc_Connection)
            OleDbCommand1.Parameters.AddWithValue("@ProductCode", gs_ProdCode)
            OleDbDataReader1 = OleDbCommand1.ExecuteReader(CommandBehavior.SingleRow)
            If OleDbDataReader1.Read Then
                ' Appending "" turns a null LicKey into an empty string, so a null key fails the
                ' check below.
                ls_lickey = OleDbDataReader1("LicKey") & ""
            End If
            ls_lickey = ls_lickey.Trim
            If ls_lickey = "" Then
                MessageBox.Show("You must first enter a valid license key. ", "Message", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                ' Exit Sub inside Try still runs Finally, so the reader and command are released.
                Exit Sub
            End If

            ls_Msg = "Company Name: " & gs_CoName & vbLf
            ls_Msg = ls_Msg & "Enter registration code:"

            ' InputBox returns an empty string on Cancel, so cancelling skips the whole If block
            ' without a message.
            ls_RegCode = InputBox(ls_Msg, "Registration")
            ls_RegCode = ls_RegCode.Trim

            If ls_RegCode.Trim <> "" Then
                ls_RegCode = ls_RegCode.Trim
                ' Dashes are removed only for the length check. For example, "ABCD-EFGH-IJKL-MNOP"
                ' has 16 characters left and passes, while the dashed code is what gets passed on.
                Dim myKey As String = ls_RegCode.Replace("-", "")

                If myKey.Length < 16 Then
                    MsgBox("Invalid Registration Key.", MsgBoxStyle.Information, "Message")
                    lblRegister.Visible = True
                    Exit Sub
                End If
                ' Success is signalled by a return of 0.
                Dim li_ReVal As Integer = gf_ValidateAndSaveRegKey(ls_RegCode, gs_CoName, gs_ProdCode, "2007V800")

                If li_ReVal = 0 Then
                    MsgBox(gs_ProdName & " registered successfully!", MsgBoxStyle.Information, "Message")
                    lblRegister.Visible = False
                Else
                    MsgBox("There was a problem recording your registration key.", MsgBoxStyle.Information, "Message")
                    lblRegister.Visible = True
                End If
            End If
        Catch ex As Exception
            MessageBox.Show("An error occured while registring your product." & vbCrLf & vbCrLf & "Error:" & ex.Message & vbCrLf & "Please Contact Technical Support For Assistance." & vbCrLf & vbCrLf & "Thank You!", "Error", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            ' These run on every exit path, including the early returns above.
            If OleDbDataReader1 IsNot Nothing Then OleDbDataReader1.Close()
            If OleDbCommand1 IsNot Nothing Then OleDbCommand1.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' The button's caption doubles as its state. In "&amp;Change" it unlocks the key box.
    ''' Otherwise it checks the database, tries the typed key against three product codes, and on
    ''' success updates or inserts the BQLicense row.
    ''' </summary>
    Private Sub cmdValidate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdValidate.Click
        Dim isValidLK As Boolean
        Dim cmd As OleDb.OleDbCommand
        Dim ls_SQLStr, ls_ProdCode As String
        Dim ll_SQLCount As Long

        Try
            'Allow users to enter new license #
            If cmdValidate.Text = "&Change" Then
                txtLickey.Enabled = True
                txtLickey.Focus()
                txtLickey.SelectionStart = 0
                ' Selecting the whole old key lets typing replace it.
                txtLickey.SelectionLength = Me.txtLickey.Text.Length
                cmdValidate.Text = "Vali&date"
                Exit Sub
            End If
            If chkSQLServer.Checked Then
                If Me.cmbDatabaseNames.Text.Trim = "" Then
                    MessageBox.Show("Select the VelroVio database file.", "Message", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    cmdValidate.Text = "&Change"
                    txtLickey.Enabled = False
                    Exit Sub
                Else
                    ' When fp_checkValidDB fails, the routine stops with the caption still
                    ' "Vali&date", so the user can retry.
                    If fp_checkValidDB() = False Then Exit Sub
                End If
            Else
                If txtDb_Path.Text.Trim = "" Then
                    MessageBox.Show("Select the VelroVio database file.", "Message", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    cmdValidate.Text = "&Change"
                    txtLickey.Enabled = False
                    Exit Sub
                Else
                    If fp_checkValidDB() = False Then Exit Sub
                End If
            End If

            isValidLK = False

            ' The three codes are tried in order, and the first to return -1 counts as valid.
            If gf_ValidateLicenseKey(gc_Connection, gs_CoName, "WS07E", "VelroVio Web Suite 2007", "2007V800", txtLickey.Text.Trim) = -1 Then
                isValidLK = True
            ElseIf gf_ValidateLicenseKey(gc_Connection, gs_CoName, "WS07P", "VelroVio Web Suite 2007", "2007V800", txtLickey.Text.Trim) = -1 Then
                isValidLK = True
            ElseIf gf_ValidateLicenseKey(gc_Connection, gs_CoName, "WS07B", "VelroVio Web Suite 2007", "2007V800", txtLickey.Text.Trim) = -1 Then
                isValidLK = True
            End If

            If isValidLK = True Then
                ll_SQLCount = 0

                ' The row is keyed by gs_ProdCode, not by whichever of the three codes matched.
                ' The stored values come from gs_Lickey and gvi_NumOfPaidUsers, not from
                ' txtLickey.
                ls_ProdCode = gs_ProdCode
                ls_SQLStr = "SELECT Count(ProductCode) FROM BQLicense WHERE ProductCode = ?;"
                cmd = New OleDbCommand(ls_SQLStr, gc_Connection)
                cmd.Parameters.AddWithValue("@ProductCode", ls_ProdCode)
                ' The count is converted implicitly into the Long.
                ll_SQLCount = cmd.ExecuteScalar()
                cmd.Cancel()
                ' Clearing the parameters lets the same command be reused for the write.
                ' Parameters must then be added in the order of the "?" marks.
                cmd.Parameters.Clear()

                If ll_SQLCount > 0 Then
                    ' The UPDATE binds LicKey, NumofUsers and then ProductCode, while the INSERT
                    ' below binds ProductCode first to match its column list.
                    ls_SQLStr = "UPDATE BQLicense SET LicKey = ?, NumofUsers = ?  WHERE ProductCode = ?;"
                    cmd.Parameters.AddWithValue("@LicKey", gs_Lickey)
                    cmd.Parameters.AddWithValue("@NumofUsers", CStr(gvi_NumOfPaidUsers))
                    cmd.Parameters.AddWithValue("@ProductCode", gs_ProdCode)
                Else
                    ls_SQLStr = "INSERT INTO BQlicense(ProductCode,lickey,NumofUsers) VALUES(?, ?, ?);"
                    cmd.Parameters.AddWithValue("@ProductCode", gs_ProdCode)
                    cmd.Parameters.AddWithValue("@LicKey", gs_Lickey)
                    cmd.Parameters.AddWithValue("@NumofUsers", CStr(gvi_NumOfPaidUsers))
                End If
                cmd.CommandText = ls_SQLStr
                cmd.ExecuteNonQuery()
                cmd = Nothing
                Me.lblNumOfUsers.Text = "Number of Authorized Users  : " & gvi_NumOfPaidUsers
            End If
            ' The box is locked again whether or not the key validated. An invalid key gets no
            ' message here.
            cmdValidate.Text = "&Change"
            txtLickey.Enabled = False
        Catch ex As Exception
            MessageBox.Show("An error occured while validating your licence key." & vbCrLf & vbCrLf & "Error:" & ex.Message & vbCrLf & "Please Contact Technical Support For Assistance." & vbCrLf & vbCrLf & "Thank You!", "Error", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    Private Sub cmdUpdateIndex_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUpdateIndex.Click
        ' The button click asks for the confirmation message; other callers can pass False to
        ' update silently.
        Call fp_UpdateWebConfiguration(True)

    End Sub
    ''' <summary>
    ''' Rewrites web.config in the web folder. It fixes the folder path, falling back to the App
    ''' Paths registry entry, then reads the whole file and replaces the sessionState and
    ''' globalization elements. Everything from appSettings onward is rebuilt from the form, the
    ''' database choice and the registry. The file is written back, and only then is
    ''' fi_NeedsToUpdateWebSettings cleared.
    ''' </summary>
    Public Sub fp_UpdateWebConfiguration(ByVal showConfirmation As Boolean)

        Dim Start, lngending As Integer
        Dim lstr_WebConfigData As String = String.Empty
        Dim inFile As StreamReader
        Dim outFile As StreamWriter
        Dim lstr_AppSetSectionStart As String

        Try
            'Fix so that web folder always has a '\' at the end
            If Microsoft.VisualBasic.Right(txtWebFolder.Text.Trim, 1) <> Path.DirectorySeparatorChar Then
                ' The trailing separator lets "web.config" be appended directly to the folder
                ' path.
                txtWebFolder.Text = txtWebFolder.Text.Trim & Path.DirectorySeparatorChar
            End If

            ' Dir on a folder path returns the first file inside it, so a missing or empty folder
            ' falls back to the registered path.
            If Dir(txtWebFolder.Text.Trim) = "" Or txtWebFolder.Text.Trim = "" Then
                Dim lsAppPath As String

                lsAppPath = gf_GetfromRegLocalMachine("Software\Microsoft\Windows\CurrentVersion\App Paths\WebSuiteSetup2007.exe\", "Path", "C:\Program Files\VelroVio Web Suite\Web Suite 2007\")
                If Dir(lsAppPath) = "" Then
                    MessageBox.Show("Invalid web folder path. Please specify the correct one." & vbCrLf & vbCrLf & "Thank You!", "Message", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                Else
                    txtWebFolder.Text = lsAppPath
                End If
            End If
            ' The folder may exist but lack web.config; in that case the registered path is also
            ' tried.
            If Dir(txtWebFolder.Text.Trim & "web.config") = "" Then
                Dim lsAppPath As String
                lsAppPath = gf_GetfromRegLocalMachine("Software\Microsoft\Windows\CurrentVersion\App Paths\WebSuiteSetup2007.exe\", "Path", "C:\Program Files\VelroVio Web Suite\Web Suite 2007\")
                If Dir(lsAppPath & "Web.Config") = "" Then
                    MessageBox.Show("Web.config file doesn't exist in the current web folder." & vbCrLf & "Please specify the correct path." & vbCrLf & vbCrLf & "Thank You!", "Message", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                Else
                    txtWebFolder.Text = lsAppPath
                End If
            End If

            inFile = Nothing
            Try
                ' The whole file is held as one string so that it can be edited by index.
                inFile = New System.IO.StreamReader(System.IO.File.OpenRead(txtWebFolder.Text & "web.config"))
                lstr_WebConfigData = inFile.ReadToEnd
            Catch
            Finally
                inFile.Close()
            End Try

            Dim SessionTimeOut As String = "20"
            If txtSessionTimeOut.Text <> "" Then

                ' With Option Strict Off, the text is converted to a number for this comparison.
                ' Values below 1 stop the update and call cmdCS_Click.
                If txtSessionTimeOut.Text < 1 Then
                    MessageBox.Show("Session Time out cannot be less than or equal to Zero. Please specify more than Zero minutes. Thankyou!", "VelroVio Webi Suite Manager. ", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    cmdCS_Click(Nothing, Nothing)
                    Exit Sub
                End If

                If IsNumeric(txtSessionTimeOut.Text) Then
                    ' CInt rounds, so "2.5" gives 2 and "3.5" gives 4.
                    SessionTimeOut = Math.Abs(CInt(txtSessionTimeOut.Text))
                End If
            End If

            'Build the session state line to replace the previous contents of <sessionState in the web config
            Dim ls_AppSetSessionThis As String = "<sessionState mode = ""InProc"" stateConnectionString = ""tcpip=127.0.0.1:42424"" sqlConnectionString = ""data source=127.0.0.1;Trusted_Connection=yes"" cookieless = ""false"" timeout = """ & SessionTimeOut & """ />"

            'Replace the session state that exists
            Start = lstr_WebConfigData.IndexOf("<sessionState")
            ' The element is assumed to be self-closing. The +2 removes the "/>" as well. For
            ' example, Start 100 with "/>" at 180 removes characters 100 to 181. If
            ' "<sessionState" is absent, IndexOf returns -1 and the outer handler reports the
            ' error.
            lngending = lstr_WebConfigData.IndexOf("/>", Start)
            lstr_WebConfigData = lstr_WebConfigData.Remove(Start, lngending - Start + 2)
            lstr_WebConfigData = lstr_WebConfigData.Insert(Start, ls_AppSetSessionThis)

            ' Blank or numeric culture text keeps "en-US".
            Dim ls_Culture As String = "en-US"
            If txtCulture.Text <> "" Then

                If Not IsNumeric(txtCulture.Text) Then
                    ls_Culture = txtCulture.Text
                End If
            End If
            'Build the globalization line to replace the previous contents of <globalization in the web config
            Dim ls_Global As String = "<globalization requestEncoding=""utf-8"" responseEncoding=""utf-8""  culture = """ & ls_Culture & """ />"

            'Replace the globalization that exists
            Start = lstr_WebConfigData.IndexOf("<globalization")
            ' This is the same self-closing replacement as for sessionState.
            lngending = lstr_WebConfigData.IndexOf("/>", Start)
            lstr_WebConfigData = lstr_WebConfigData.Remove(Start, lngending - Start + 2)
            lstr_WebConfigData = lstr_WebConfigData.Insert(Start, ls_Global)

            ' InStr is 1-based, so subtracting 1 gives the 0-based index that Remove expects. If
            ' the tag is absent, Start is -1 and Remove throws.
            Start = InStr(lstr_WebConfigData, "<appSettings>") - 1
            lngending = InStr(lstr_WebConfigData, "</configuration>")
            ' Everything from "<appSettings>" to the end of the file is dropped, including the
            ' closing configuration tag. It is all rebuilt below.
            lstr_WebConfigData = lstr_WebConfigData.Remove(Start, lstr_WebConfigData.Length - Start)


            lstr_AppSetSectionStart = vbCrLf & "<appSettings>" & vbCrLf

            ' A Jet database writes its file path, while SQL Server writes the server, the catalog
            ' and the authentication flag.
            If Not chkSQLServer.Checked Then
                lstr_AppSetSectionStart &= ("<add key='DBName' value = '" & fs_TempDBDir & "' />" & vbCrLf)
                lstr_AppSetSectionStart &= ("<add key='DataProvider' value = 'JET' />" & vbCrLf)
            Else
                lstr_AppSetSectionStart &= "<add key='ServerName' value = '" & fs_ServerName & "' />" & vbCrLf
                lstr_AppSetSectionStart &= "<add key='InitialCatalog' value = '" & fs_InitialCatalog & "' />" & vbCrLf

                lstr_AppSetSectionStart &= ("<add key='DataProvider' value = 'SQL' />" & vbCrLf)
                ' CInt(True) is -1 in Visual Basic, so a checked box writes '-1' and an unchecked
                ' one writes '0'.
                lstr_AppSetSectionStart &= ("<add key='UseWinAuth' value = '" & CStr(CInt(chkUseWinAuth.Checked)) & "' />" & vbCrLf)
            End If


            lstr_AppSetSectionStart &= "<add key='TimeIncr' value = '" & Me.txtTimeIncr.Text & "' />" & vbCrLf
            lstr_AppSetSectionStart &= "<add key='SkipEval' value = '" & CStr(CInt(chkTEEval.Checked)) & "' />" & vbCrLf
            lstr_AppSetSectionStart &= "<add key='AutoApproveTE' value = '" & CStr(CInt(chkAutopostTE.Checked)) & "' />" & vbCrLf
            lstr_AppSetSectionStart &= "<add key='AutoApproveExpE' value = '" & CStr(CInt(chkAutopostExpE.Checked)) & "' />" & vbCrLf

            ' Days map to 1 for Sunday through 7 for Saturday. Text matching no day writes no
            ' FirstDay entry.
            Select Case lstFirstDay.Text.ToUpper
                Case "SUNDAY" : lstr_AppSetSectionStart &= "<add key='FirstDay' value = '1' />" & vbCrLf
                Case "MONDAY" : lstr_AppSetSectionStart &= "<add key='FirstDay' value = '2' />" & vbCrLf
                Case "TUESDAY" : lstr_AppSetSectionStart &= "<add key='FirstDay' value = '3' />" & vbCrLf
                Case "WEDNESDAY" : lstr_AppSetSectionStart &= "<add key='FirstDay' value = '4' />" & vbCrLf
                Case "THURSDAY" : lstr_AppSetSectionStart &= "<add key='FirstDay' value = '5' />" & vbCrLf
                Case "FRIDAY" : lstr_AppSetSectionStart &= "<add key='FirstDay' value = '6' />" & vbCrLf
                Case "SATURDAY" : lstr_AppSetSectionStart &= "<add key='FirstDay' value = '7' />" & vbCrLf
            End Select

            Dim fs_ExpDateKey As String = String.Empty
            Dim fs_lickey As String = String.Empty
            'ExpDate
            fs_ExpDateKey = gf_GetfromReg("hardware\RV05-21F5-F9QT-MEWK", "UFRV-C6U0-KNB8-CTY4", "")

            ' The stored registry value is decrypted with the same key and cipher used elsewhere
            ' in the settings.
            fs_ExpDateKey = CStr(gf_crypt("D", "BRINOMEX", fs_ExpDateKey, True))

            If fs_ExpDateKey <> "" Or IsDate(fs_ExpDateKey) Then
                ' OA dates count in days, so adding 30 moves the expiry thirty days past the
                ' stored date. With nothing stored, today plus 30 days is used.
                gs_ExpDate = CStr(Date.FromOADate(DateValue(fs_ExpDateKey).ToOADate + 30))
            Else
                gs_ExpDate = FormatDateTime(DateAdd(DateInterval.Day, 30, Today), DateFormat.ShortDate)
            End If

            lstr_AppSetSectionStart = lstr_AppSetSectionStart & "<add key='ExpDate' value = '" & gp_CheckCrypt(gs_ExpDate) & "' />" & vbCrLf

            'RegKey1
            fs_lickey = gf_GetfromReg("hardware\RV05-21F5-F9QT-MEWK", "UFRV-C6U0-KNB8-CTY42", "")
            ' This value is overwritten by the loop below, which reassigns gs_RegKey for each slot
            ' it reads.
            gs_RegKey = CStr(gf_crypt("D", "BRINOMEX", fs_lickey, True))


            'check the stored registration keys for a valid one
            For i As Integer = 2 To 99                    'We store 99 keys
                ' Slot numbers are appended to the value name, and the loop stops at the first key
                ' that gf_IsRegKeyOK accepts.
                fs_lickey = gf_GetfromReg("hardware\RV05-21F5-F9QT-MEWK", "UFRV-C6U0-KNB8-CTY4" & i, "")

                gs_RegKey = CStr(gf_crypt("D", "BRINOMEX", fs_lickey, True))
                If gf_IsRegKeyOK(gs_RegKey, gs_CoName, gs_ProdCode, "2007V800") Then
                    gb_InEvalMode = False
                    Exit For
                Else
                    ' If no slot passes, evaluation mode stays on and gs_RegKey holds the last
                    ' slot's decoded value.
                    gb_InEvalMode = True
                End If
            Next i 'Next Registry Key

            ' Evaluation mode writes an empty Regkey; otherwise the accepted key is re-encrypted
            ' with DoEncrypt.
            If gb_InEvalMode Then
                lstr_AppSetSectionStart = lstr_AppSetSectionStart & "<add key='Regkey' value = '' />" & vbCrLf
            Else
                lstr_AppSetSectionStart = lstr_AppSetSectionStart & "<add key='Regkey' value = '" & DoEncrypt(gs_RegKey) & "' />" & vbCrLf
            End If
            lstr_AppSetSectionStart = lstr_AppSetSectionStart + "<add key='Password' value = '" & gp_CheckCrypt(fs_DBPwd) & "' />" & vbCrLf
            lstr_AppSetSectionStart = lstr_AppSetSectionStart + "<add key='ProdCode' value = '" & gp_CheckCrypt(gs_ProdCode) & "' />" & vbCrLf
            lstr_AppSetSectionStart = lstr_AppSetSectionStart + "<add key='MaximumRecords' value='1000' />" & vbCrLf

            lstr_AppSetSectionStart = lstr_AppSetSectionStart + "<add key='SHOWTIMETAX1' value='" & CStr(CInt(chkTimeTax1.Checked)) & "'  />" & vbCrLf
            lstr_AppSetSectionStart = lstr_AppSetSectionStart + "<add key='SHOWTIMETAX2' value='" & CStr(CInt(chkTimeTax2.Checked)) & "'  />" & vbCrLf
            lstr_AppSetSectionStart = lstr_AppSetSectionStart + "<add key='SHOWTIMETAX3' value='" & CStr(CInt(chkTimeTax3.Checked)) & "'  />" & vbCrLf
            lstr_AppSetSectionStart = lstr_AppSetSectionStart + "<add key='SHOWEXPTAX1' value='" & CStr(CInt(chkExpTax1.Checked)) & "'  />" & vbCrLf
            lstr_AppSetSectionStart = lstr_AppSetSectionStart + "<add key='SHOWEXPTAX2' value='" & CStr(CInt(chkExpTax2.Checked)) & "'  />" & vbCrLf
            lstr_AppSetSectionStart = lstr_AppSetSectionStart + "<add key='SHOWEXPTAX3' value='" & CStr(CInt(chkExpTax3.Checked)) & "'  />" & vbCrLf

            lstr_AppSetSectionStart = lstr_AppSetSectionStart & "<add key='ProjectControl' value='" & CStr(CInt(chkProjectControl.Checked)) & "' />" & vbCrLf
            lstr_AppSetSectionStart = lstr_AppSetSectionStart & "<add key='ShowDisclaimer' value='" & CStr(CInt(chkDisclaimer.Checked)) & "' />" & vbCrLf
            ' Escape replaces <, >, &, ' and " with XML entities, so the free text can sit inside
            ' the single-quoted attribute.
            lstr_AppSetSectionStart = lstr_AppSetSectionStart & "<add key='DisclaimerText' value='" & System.Security.SecurityElement.Escape(txtDisclaimer.Text) & "' />" & vbCrLf
            ' AppVer is the file version of the running manager executable.
            lstr_AppSetSectionStart = lstr_AppSetSectionStart & "<add key='AppVer' value='" & System.Diagnostics.FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location).FileVersion & "' />" & vbCrLf


            'CustomField
            lstr_AppSetSectionStart = lstr_AppSetSectionStart & "<add key='HasCustomField1' value='False' />" & vbCrLf
            lstr_AppSetSectionStart = lstr_AppSetSectionStart & "<add key='LabelCustomField1' value='My Label:' />" & vbCrLf

            ' Both closing tags are written here because the truncation removed the original ones.
            lstr_AppSetSectionStart = lstr_AppSetSectionStart & "</appSettings>" & vbCrLf & "</configuration>"

            lstr_WebConfigData = lstr_WebConfigData.Trim  'get rid of line returns at end
            ' Inserting at Length appends the rebuilt section after the trimmed text.
            lstr_WebConfigData = lstr_WebConfigData.Insert(lstr_WebConfigData.Length, lstr_AppSetSectionStart)

            outFile = Nothing
            Try
                ' StreamWriter with a path overwrites the file completely, using UTF-8.
                outFile = New StreamWriter(txtWebFolder.Text & "web.config")
                outFile.Write(lstr_WebConfigData)
            Catch
            Finally
                outFile.Close()
            End Try

            If showConfirmation Then
                MessageBox.Show("Data Updated Successfully!", "Confirmation", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

            ' Only the successful path reaches this line. Early exits and exceptions leave the
            ' pending-update flag as it was.
            fi_NeedsToUpdateWebSettings = 0

        Catch ex As Exception
            MessageBox.Show("An error occured while trying to update web configuration settings." & vbCrLf & vbCrLf & "Error:" & ex.Message & vbCrLf & "Please Contact Technical Support for Assistance." & vbCrLf & vbCrLf & "Thank You!", "Error", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

    End Sub


End Class
