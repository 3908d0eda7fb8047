Imports System.IO
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' One test per job of the manager, driven through the form's own controls and handlers under Xvfb.
<Collection("manager")>
Public Class ManagerTests

    <Fact>
    Public Sub Start_ShowsSplashThenMainFormAndSavesSettingsOnClose()
        ' Main runs on a thread of its own because it blocks in its message loop until the main
        ' form closes. The timer is created on that thread, so its ticks run inside Main's loop.
        Dim app As String = NewFolder()
        Dim title As String = Nothing, splashGone As Boolean
        Dim th As New Thread(Sub()
                                 mdlGProc.APP_PATH = app
                                 ' Every 200 ms it looks for the visible manager window, records
                                 ' its caption, and checks whether the splash is disposed. Load's
                                 ' Finally closes and disposes frmsplash, so it should be by then.
                                 ' Closing the window then lets Main return.
                                 Dim t As New Windows.Forms.Timer With {.Interval = 200}
                                 AddHandler t.Tick, Sub()
                                                        For Each f As Form In Application.OpenForms
                                                            If TypeOf f Is frmWebiServer AndAlso f.Visible Then
                                                                t.Stop()
                                                                title = f.Text
                                                                splashGone = mdlGProc.frmsplash.IsDisposed
                                                                f.Close()
                                                                Exit For
                                                            End If
                                                        Next
                                                    End Sub
                                 t.Start()
                                 mdlGProc.Main()
                             End Sub)
        th.Start()
        ' Join returns False after 60 s if Main never ended, for example when a box stays open or
        ' the window is never found.
        Assert.True(th.Join(60000))
        Assert.Equal("VelroVio Web Suite Server Manager", title)
        Assert.True(splashGone)
        Assert.Contains("[SETUP]", File.ReadAllText(Path.Combine(app, "BQWEBIS2007.ini")))
    End Sub

    <Fact>
    Public Sub Settings_KeptInIniAcrossRestart_AndVerifiedOnLoad()
        Dim app As String = NewFolder()
        ' The answers are used in the order boxes appear; any box beyond the first is closed.
        Using m As New Modal("No")
            Dim f As frmWebiServer = OpenManager(app)
            Verify(f)
            f.lstFirstDay.Text = "Monday"
            f.txtCulture.Text = "en-GB"
            f.Close()
        End Using
        ' On reopening, fp_FillDisplayVars finds SQL Server mode with a database name in the INI
        ' and calls cmdVerify_Click. This decrypts the stored password and reconnects, so the
        ' company label is filled.
        Using m As New Modal()
            Dim f As frmWebiServer = OpenManager(app)
            Assert.True(f.chkSQLServer.Checked)
            Assert.Equal(Db, f.cmbDatabaseNames.Text)
            Assert.Equal("YOUR_DB_PASSWORD", f.txtSaPwd.Text)
            Assert.Equal("Monday", f.lstFirstDay.Text)
            Assert.Equal("en-GB", f.txtCulture.Text)
            Assert.Equal("Company Name : Manager Test Co", f.lblCoName.Text)
            ' No box was raised, so the verify run during Load found the saved server, login and
            ' database sufficient.
            Assert.Empty(m.Seen)
            f.Close()
        End Using
    End Sub

    <Fact>
    Public Sub DatabaseList_HoldsTheSuiteDatabase()
        Using m As New Modal()
            Dim f As frmWebiServer = OpenManager(NewFolder())
            EnterServer(f)
            ' Raising DropDown runs fp_populateDBNames. It needs both server name and ID, which
            ' EnterServer fills, and it lists only catalogs holding a BQSTable table.
            Raise(f.cmbDatabaseNames, "OnDropDown", EventArgs.Empty)
            Assert.Contains(Db, f.cmbDatabaseNames.Items.Cast(Of String)())
            ' postgres holds no BQSTable, so the schema query for it returns no rows and it is
            ' left out.
            Assert.DoesNotContain("postgres", f.cmbDatabaseNames.Items.Cast(Of String)())
            f.Close()
        End Using
    End Sub

    <Fact>
    Public Sub Verify_ConnectsReadsCompanyAndFollowsTheRefusedLicence()
        Using m As New Modal()
            Dim f As frmWebiServer = OpenManager(NewFolder())
            Verify(f)
            Assert.Empty(m.Seen)
            ' fp_checkValidDB leaves gc_Connection open and stores the catalog in gs_ConnectString
            ' through ff_SqlLoginString.
            Assert.Equal(ConnectionState.Open, mdlGProc.gc_Connection.State)
            Assert.Contains("Initial Catalog=" & Db, mdlGProc.gs_ConnectString)
            Assert.Equal("Company Name : Manager Test Co", f.lblCoName.Text)
            ' Expired evaluation: the code grants its 5 evaluation seats.
            Assert.Equal("Number of Authorized Users  : 5", f.lblNumOfUsers.Text)
            ' cmdVerify_Click sets gb_InEvalMode to False just before gf_LicKeyCheck60, so True
            ' here comes from the licence check itself.
            Assert.True(mdlGProc.gb_InEvalMode)
            f.Close()
        End Using
    End Sub

    <Fact>
    Public Sub Verify_RejectsADatabaseWithoutBQSTable()
        Using m As New Modal()
            Dim f As frmWebiServer = OpenManager(NewFolder())
            ' The login succeeds, so ff_ValidateConnectivity passes. fp_checkValidDB then finds no
            ' BQSTable, shows its box and returns False before the company is read.
            Verify(f, "postgres")
            Assert.Equal(New String() {"Message: The selected database is not a VelroVio database."}, m.Seen)
            ' The label keeps the text it had before verifying; Trim makes the check ignore
            ' spacing around it.
            Assert.Equal("Company Name :", f.lblCoName.Text.Trim)
            f.Close()
        End Using
    End Sub

    <Fact>
    Public Sub Licence_ValidateAndRegisterAreRefused()
        Using m As New Modal()
            Dim f As frmWebiServer = OpenManager(NewFolder())
            Verify(f)
            f.cmdLK.PerformClick()
            f.cmdValidate.PerformClick()
            ' The "&" marks the access key and is compared as is here; Modal strips it only when
            ' matching answers to buttons.
            Assert.Equal("Vali&date", f.cmdValidate.Text)
            f.txtLickey.Text = "WS07E-1234-5678"
            f.cmdValidate.PerformClick()
            Assert.Equal("&Change", f.cmdValidate.Text)
            ' Even after a key is typed and accepted on screen, no licence row reaches the
            ' database.
            Assert.Equal(0L, ManagerDb.Scalar("SELECT count(*) FROM BQLicense"))
            ClickLink(f.lblRegister)
            Assert.Equal(New String() {"Message: You must first enter a valid license key. "}, m.Seen)
            f.Close()
        End Using
    End Sub

    <Fact>
    Public Sub UserManagement_OpensForTheVerifiedDatabase()
        Using m As New Modal()
            Dim f As frmWebiServer = OpenManager(NewFolder())
            Verify(f)
            f.cmdAU.PerformClick()
            f.btnUserMgmt.PerformClick()
            ' The user window is modal, so the click blocks in ShowDialog until Modal's timer
            ' closes it, since no answers are queued. It stays in Forms, and Single fails unless
            ' exactly one modal window appeared.
            Dim users As ValleNex.frmUserManagment = m.Forms.Single()
            Assert.Equal(mdlGProc.gs_ConnectString, users.connectionString)
            Assert.Equal("WS", users.gs_ProdCode)
            Assert.Equal("Number of Authorized Users  : 5", f.lblNumOfUsers.Text)
            f.Close()
        End Using
    End Sub

    <Fact>
    Public Sub AutoApprove_SetsEveryProject()
        Using m As New Modal("No")
            Dim f As frmWebiServer = OpenManager(NewFolder())
            Verify(f)
            f.cmdCS.PerformClick()
            f.chkAutopostTE.Checked = True
            f.chkAutopostExpE.Checked = False
            f.cmdAATE.PerformClick()
            f.cmdAAEL.PerformClick()
            ' The test data holds two projects. -1 is a VB True stored as a number and 0 a False,
            ' so both buttons wrote their checkbox's value to each project.
            Assert.Equal(2L, ManagerDb.Scalar("SELECT count(*) FROM Project WHERE AutoApproveTE = -1 AND AutoApproveEL = 0"))
            f.Close()
        End Using
    End Sub

    <Fact>
    Public Sub WebFolder_ChosenFolderEndsWithASeparator()
        Dim site As String = NewFolder()
        Using m As New Modal("OK")
            Dim f As frmWebiServer = OpenManager(NewFolder())
            f.cmdFS.PerformClick()
            f.txtWebFolder.Text = site
            f.cmdWebFolder.PerformClick()
            ' The folder dialog has no msgbox_text field, so Modal records its caption with an
            ' empty message.
            Assert.Equal("Browse For Folder: ", m.Seen.Single())
            ' On this platform the directory separator is "/", so the chosen folder comes back
            ' with it appended.
            Assert.Equal(site & "/", f.txtWebFolder.Text)
            f.Close()
        End Using
    End Sub

    <Fact>
    Public Sub UpdateWebConfig_WritesTheSiteKeysForTheChosenDatabase()
        ' A copy of the site (its pages, web.config and the built bin/) that the manager configures.
        Dim site As String = NewFolder()
        ' obj/ is skipped; only the pages, web.config and bin/ are needed for the site to run.
        CopySite(Path.Combine(ManagerDb.Root, "001_GALNOREX/src"), site)
        Using m As New Modal("OK")
            Dim f As frmWebiServer = OpenManager(NewFolder())
            Verify(f)
            ' The trailing separator matches what the folder button leaves in the box, and the
            ' manager appends web.config to it.
            f.txtWebFolder.Text = site & "/"
            f.txtSessionTimeOut.Text = "30"
            f.lstFirstDay.Text = "Tuesday"
            f.chkAutopostTE.Checked = True
            f.cmdUpdateIndex.PerformClick()
            Assert.Equal(New String() {"Confirmation: Data Updated Successfully!"}, m.Seen)
            f.Close()
        End Using
        Dim cfg As New Xml.XmlDocument
        cfg.Load(Path.Combine(site, "web.config"))
        ' SelectSingleNode returns Nothing for a missing key, so .Value then throws and fails the
        ' test at that key.
        Dim key = Function(k As String) cfg.SelectSingleNode("/configuration/appSettings/add[@key='" & k & "']/@value").Value
        Assert.Equal("localhost", key("ServerName"))
        Assert.Equal(Db, key("InitialCatalog"))
        Assert.Equal("SQL", key("DataProvider"))
        Assert.Equal("0", key("UseWinAuth"))
        Assert.Equal("-1", key("AutoApproveTE"))
        ' 3 is Tuesday in VB's FirstDayOfWeek numbering, where Sunday is 1.
        Assert.Equal("3", key("FirstDay"))
        Assert.Equal("", key("Regkey"))
        Assert.NotEqual("", key("Password"))
        ' The password is written encoded: neither empty nor the plain text typed in step 1.
        Assert.NotEqual("YOUR_DB_PASSWORD", key("Password"))
        Assert.NotEqual("", key("ProdCode"))
        Assert.Equal("30", cfg.SelectSingleNode("//sessionState/@timeout").Value)

        ' The site's login then runs its own licence logic on these keys: with no registration the
        ' manager wrote an evaluation expiry, so the web user E1 logs in (evaluation mode) and is online.
        Dim run As String = NewFolder()
        Dim siteScript As String = Path.Combine(ManagerDb.Root, "001_GALNOREX/site.sh")
        ' FreePort asks the system for an unused loopback port and releases it. site.sh then
        ' starts the site on that port and prints its URL.
        Dim url As String = RunBash(siteScript & " start " & site & " " & FreePort() & " " & run).Trim()
        Try
            Dim login As New WebLogin(url)
            ' Post appends the page's hidden inputs, HTML-decoded and then URL-escaped, as a
            ' browser would post them back.
            login.Post("txtID=E1&txtPW=E1&cmdOK=OK")
            ' Url is the response URI after any redirects, so ending on the main page means the
            ' login was accepted.
            Assert.EndsWith("/wbFrmMain.aspx", login.Url)
            Assert.Equal(1L, ManagerDb.Scalar("SELECT COUNT(*) FROM BQUsers WHERE EmployeeID = 'E1'"))
        Finally
            ' Runs even when an assert fails, so the site process does not outlive the test.
            RunBash(siteScript & " stop " & run)
        End Try
    End Sub

    <Fact>
    Public Sub Close_WithUnsavedSettings_CancelKeepsTheFormOpen()
        ' The first close prompt gets Cancel and the second gets No.
        Using m As New Modal("Cancel", "No")
            Dim f As frmWebiServer = OpenManager(NewFolder())
            ' Changing the first day marks the settings as unsaved, so Close asks before closing.
            f.lstFirstDay.SelectedItem = "Friday"
            f.Close()
            Assert.True(f.Visible)
            f.Close()
            Assert.False(f.Visible)
            ' One prompt is seen for each Close call: the cancelled one and the one answered No.
            Assert.Equal(2, m.Seen.Count)
            Assert.StartsWith("Save settings.: You made some changes", m.Seen(0))
        End Using
    End Sub

    <Fact>
    Public Sub Close_Cancelled_LeavesTheDatabaseOpen()
        ' Resets every project first, so the count below reflects only the click made after the
        ' cancelled close.
        ManagerDb.Scalar("UPDATE Project SET AutoApproveTE = 0")
        Dim f As frmWebiServer
        Using m As New Modal()
            f = OpenManager(NewFolder())
            Verify(f)
            f.cmdCS.PerformClick()
            f.chkAutopostTE.Checked = True
        End Using
        Using m As New Modal("Cancel", "No")
            f.Close()
            ' The Cancel answer kept the form, and the connection opened by Verify, usable for
            ' this write.
            f.cmdAATE.PerformClick()
            Assert.Equal(2L, ManagerDb.Scalar("SELECT count(*) FROM Project WHERE AutoApproveTE = -1"))
            f.Close()
        End Using
    End Sub

    <Fact>
    Public Sub About_ShowsTheVersionAndClosesOnClick()
        Using m As New Modal()
            Dim f As frmWebiServer = OpenManager(NewFolder())
            f.cmdAbout.PerformClick()
            ' Load disposed the splash, so the About button has set frmsplash to the form it
            ' shows.
            Dim about As frmAbout = mdlGProc.frmsplash
            Assert.True(about.Visible)
            ' The progress bar is used only while loading, so it is hidden when the window is
            ' shown as About.
            Assert.False(about.pbLoad.Visible)
            Assert.Equal(FileVersionInfo.GetVersionInfo(GetType(frmAbout).Assembly.Location).FileVersion, about.lblVersion.Text)
            ' Clicking the window closes and disposes it, as the splash is disposed after Load.
            Raise(about, "OnClick", EventArgs.Empty)
            Assert.True(about.IsDisposed)
            f.Close()
        End Using
    End Sub

    <Fact>
    Public Sub Updates_UnreachableServer_OffersTheManualDownload()
        ' Any request goes to a closed port on this machine, never to the maker's server.
        Net.WebRequest.DefaultWebProxy = New Net.WebProxy("http://127.0.0.1:9")
        Using m As New Modal("No")
            Dim f As frmWebiServer = OpenManager(NewFolder())
            ' Load set the link's Tag to the update URL with the running file version appended.
            ClickLink(f.lnkUpdates)
            Assert.Equal(1, m.Seen.Count)
            ' "No" declines the offer that follows the error text, so exactly one box is seen.
            Assert.StartsWith("Update Download Error: An unknown error occured while trying to download the update", m.Seen(0))
            f.Close()
        End Using
    End Sub
End Class
