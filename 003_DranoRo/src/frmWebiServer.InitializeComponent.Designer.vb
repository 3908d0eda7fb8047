Partial Public Class frmWebiServer
    Inherits System.Windows.Forms.Form

    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents FrameAWU As System.Windows.Forms.GroupBox
    Friend WithEvents FrameStepLRKey As System.Windows.Forms.GroupBox
    Friend WithEvents txtLickey As System.Windows.Forms.TextBox
    Friend WithEvents cmdValidate As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents cmdLK As System.Windows.Forms.Button
    Friend WithEvents cmdAU As System.Windows.Forms.Button
    Friend WithEvents cmdSelectDB As System.Windows.Forms.Button
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents lblNext3 As System.Windows.Forms.Label
    Friend WithEvents lblNext2 As System.Windows.Forms.Label
    Friend WithEvents lblNext1 As System.Windows.Forms.Label
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents CmdLaunchWebi As System.Windows.Forms.Button
    Friend WithEvents cmdWebi As System.Windows.Forms.Button
    Friend WithEvents cmdCS As System.Windows.Forms.Button
    Friend WithEvents FrameStepDB As System.Windows.Forms.GroupBox
    Friend WithEvents ttIcons As System.Windows.Forms.ToolTip
    Friend WithEvents components As System.ComponentModel.IContainer
    Friend WithEvents lblRegister As System.Windows.Forms.LinkLabel
    Friend WithEvents FrameClientSet As System.Windows.Forms.GroupBox
    Friend WithEvents cmdWebFolder As System.Windows.Forms.Button
    Friend WithEvents txtWebFolder As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents lblNumOfUsers As System.Windows.Forms.Label
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents cmdAbout As System.Windows.Forms.Button
    Friend WithEvents chkSQLServer As System.Windows.Forms.CheckBox
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents lnkUpdates As System.Windows.Forms.LinkLabel
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents cmdUpdateIndex As System.Windows.Forms.Button
    Friend WithEvents cmdExit As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmWebiServer))
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.FrameSett = New System.Windows.Forms.GroupBox
        Me.cmdAAEL = New System.Windows.Forms.Button
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label18 = New System.Windows.Forms.Label
        Me.chkAutopostExpE = New System.Windows.Forms.CheckBox
        Me.chkExpTax3 = New System.Windows.Forms.CheckBox
        Me.chkExpTax2 = New System.Windows.Forms.CheckBox
        Me.chkExpTax1 = New System.Windows.Forms.CheckBox
        Me.chkTimeTax3 = New System.Windows.Forms.CheckBox
        Me.chkTimeTax2 = New System.Windows.Forms.CheckBox
        Me.chkTimeTax1 = New System.Windows.Forms.CheckBox
        Me.Label17 = New System.Windows.Forms.Label
        Me.Label16 = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.txtCulture = New System.Windows.Forms.TextBox
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.txtSessionTimeOut = New System.Windows.Forms.TextBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.lstFirstDay = New System.Windows.Forms.DomainUpDown
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.chkProjectControl = New System.Windows.Forms.CheckBox
        Me.chkTEEval = New System.Windows.Forms.CheckBox
        Me.txtTimeIncr = New System.Windows.Forms.NumericUpDown
        Me.Label11 = New System.Windows.Forms.Label
        Me.chkAutopostTE = New System.Windows.Forms.CheckBox
        Me.cmdAATE = New System.Windows.Forms.Button
        Me.FrameClientSet = New System.Windows.Forms.GroupBox
        Me.chkDisclaimer = New System.Windows.Forms.CheckBox
        Me.txtDisclaimer = New System.Windows.Forms.TextBox
        Me.Label20 = New System.Windows.Forms.Label
        Me.Label19 = New System.Windows.Forms.Label
        Me.cmdWebFolder = New System.Windows.Forms.Button
        Me.txtWebFolder = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.FrameAWU = New System.Windows.Forms.GroupBox
        Me.Label21 = New System.Windows.Forms.Label
        Me.lblUserMgmt = New System.Windows.Forms.Label
        Me.btnUserMgmt = New System.Windows.Forms.Button
        Me.FrameStepDB = New System.Windows.Forms.GroupBox
        Me.chkUseWinAuth = New System.Windows.Forms.CheckBox
        Me.Label23 = New System.Windows.Forms.Label
        Me.Label22 = New System.Windows.Forms.Label
        Me.chkSQLServer = New System.Windows.Forms.CheckBox
        Me.txtServerName = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtSaPwd = New System.Windows.Forms.TextBox
        Me.txtSaID = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.lblDb_File = New System.Windows.Forms.Label
        Me.cmdDb_Path = New System.Windows.Forms.Button
        Me.lblCoName = New System.Windows.Forms.Label
        Me.cmdVerify = New System.Windows.Forms.Button
        Me.cmbDatabaseNames = New System.Windows.Forms.ComboBox
        Me.txtDb_Path = New System.Windows.Forms.TextBox
        Me.FrameStepLRKey = New System.Windows.Forms.GroupBox
        Me.Label27 = New System.Windows.Forms.Label
        Me.Label25 = New System.Windows.Forms.Label
        Me.lblRegister = New System.Windows.Forms.LinkLabel
        Me.lblNumOfUsers = New System.Windows.Forms.Label
        Me.txtLickey = New System.Windows.Forms.TextBox
        Me.cmdValidate = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.Label36 = New System.Windows.Forms.Label
        Me.lblNext4 = New System.Windows.Forms.Label
        Me.cmdFS = New System.Windows.Forms.Button
        Me.Label5 = New System.Windows.Forms.Label
        Me.pctNxt = New System.Windows.Forms.PictureBox
        Me.pctPrev = New System.Windows.Forms.PictureBox
        Me.lblNext3 = New System.Windows.Forms.Label
        Me.lblNext2 = New System.Windows.Forms.Label
        Me.lblNext1 = New System.Windows.Forms.Label
        Me.cmdCS = New System.Windows.Forms.Button
        Me.cmdAU = New System.Windows.Forms.Button
        Me.cmdLK = New System.Windows.Forms.Button
        Me.cmdSelectDB = New System.Windows.Forms.Button
        Me.Label24 = New System.Windows.Forms.Label
        Me.Label26 = New System.Windows.Forms.Label
        Me.Label32 = New System.Windows.Forms.Label
        Me.Label31 = New System.Windows.Forms.Label
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.cmdAbout = New System.Windows.Forms.Button
        Me.lblStatus = New System.Windows.Forms.Label
        Me.cmdExit = New System.Windows.Forms.Button
        Me.cmdHelp = New System.Windows.Forms.Button
        Me.lnkUpdates = New System.Windows.Forms.LinkLabel
        Me.cmdUpdateIndex = New System.Windows.Forms.Button
        Me.ttIcons = New System.Windows.Forms.ToolTip(Me.components)
        Me.Panel1.SuspendLayout()
        Me.FrameSett.SuspendLayout()
        CType(Me.txtTimeIncr, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.FrameClientSet.SuspendLayout()
        Me.FrameAWU.SuspendLayout()
        Me.FrameStepDB.SuspendLayout()
        Me.FrameStepLRKey.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.pctNxt, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pctPrev, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel3.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.FrameSett)
        Me.Panel1.Controls.Add(Me.FrameClientSet)
        Me.Panel1.Controls.Add(Me.FrameAWU)
        Me.Panel1.Controls.Add(Me.FrameStepDB)
        Me.Panel1.Controls.Add(Me.FrameStepLRKey)
        Me.Panel1.Location = New System.Drawing.Point(8, 104)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(620, 256)
        Me.Panel1.TabIndex = 0
        '
        'FrameSett
        '
        Me.FrameSett.Controls.Add(Me.cmdAAEL)
        Me.FrameSett.Controls.Add(Me.Label6)
        Me.FrameSett.Controls.Add(Me.Label4)
        Me.FrameSett.Controls.Add(Me.Label18)
        Me.FrameSett.Controls.Add(Me.chkAutopostExpE)
        Me.FrameSett.Controls.Add(Me.chkExpTax3)
        Me.FrameSett.Controls.Add(Me.chkExpTax2)
        Me.FrameSett.Controls.Add(Me.chkExpTax1)
        Me.FrameSett.Controls.Add(Me.chkTimeTax3)
        Me.FrameSett.Controls.Add(Me.chkTimeTax2)
        Me.FrameSett.Controls.Add(Me.chkTimeTax1)
        Me.FrameSett.Controls.Add(Me.Label17)
        Me.FrameSett.Controls.Add(Me.Label16)
        Me.FrameSett.Controls.Add(Me.Label15)
        Me.FrameSett.Controls.Add(Me.txtCulture)
        Me.FrameSett.Controls.Add(Me.Label14)
        Me.FrameSett.Controls.Add(Me.Label12)
        Me.FrameSett.Controls.Add(Me.txtSessionTimeOut)
        Me.FrameSett.Controls.Add(Me.Label13)
        Me.FrameSett.Controls.Add(Me.lstFirstDay)
        Me.FrameSett.Controls.Add(Me.Label8)
        Me.FrameSett.Controls.Add(Me.Label10)
        Me.FrameSett.Controls.Add(Me.chkProjectControl)
        Me.FrameSett.Controls.Add(Me.chkTEEval)
        Me.FrameSett.Controls.Add(Me.txtTimeIncr)
        Me.FrameSett.Controls.Add(Me.Label11)
        Me.FrameSett.Controls.Add(Me.chkAutopostTE)
        Me.FrameSett.Controls.Add(Me.cmdAATE)
        Me.FrameSett.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FrameSett.Location = New System.Drawing.Point(-3, -16)
        Me.FrameSett.Name = "FrameSett"
        Me.FrameSett.Size = New System.Drawing.Size(624, 274)
        Me.FrameSett.TabIndex = 31
        Me.FrameSett.TabStop = False
        Me.FrameSett.Text = "Step 4: Web Client Settings :"
        '
        'cmdAAEL
        '
        Me.cmdAAEL.BackColor = System.Drawing.Color.Transparent
        Me.cmdAAEL.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdAAEL.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAAEL.Image = CType(resources.GetObject("cmdAAEL.Image"), System.Drawing.Image)
        Me.cmdAAEL.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdAAEL.Location = New System.Drawing.Point(564, 163)
        Me.cmdAAEL.Name = "cmdAAEL"
        Me.cmdAAEL.Size = New System.Drawing.Size(36, 24)
        Me.cmdAAEL.TabIndex = 52
        Me.cmdAAEL.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ttIcons.SetToolTip(Me.cmdAAEL, "Click to apply setting to existing data")
        Me.cmdAAEL.UseVisualStyleBackColor = False
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.MidnightBlue
        Me.Label6.Location = New System.Drawing.Point(100, 204)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(460, 1)
        Me.Label6.TabIndex = 49
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.MidnightBlue
        Me.Label4.Location = New System.Drawing.Point(164, 88)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(392, 1)
        Me.Label4.TabIndex = 11
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("Verdana", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.ForeColor = System.Drawing.Color.RoyalBlue
        Me.Label18.Location = New System.Drawing.Point(30, 24)
        Me.Label18.Name = "Label18"
        Me.Label18.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label18.Size = New System.Drawing.Size(194, 13)
        Me.Label18.TabIndex = 51
        Me.Label18.Text = "[Step 4] Web Client Settings:"
        Me.Label18.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'chkAutopostExpE
        '
        Me.chkAutopostExpE.Location = New System.Drawing.Point(240, 161)
        Me.chkAutopostExpE.Name = "chkAutopostExpE"
        Me.chkAutopostExpE.Size = New System.Drawing.Size(320, 29)
        Me.chkAutopostExpE.TabIndex = 50
        Me.chkAutopostExpE.Text = "Approve &Expense Log automatically as they are recorded"
        '
        'chkExpTax3
        '
        Me.chkExpTax3.Checked = True
        Me.chkExpTax3.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkExpTax3.Location = New System.Drawing.Point(316, 236)
        Me.chkExpTax3.Name = "chkExpTax3"
        Me.chkExpTax3.Size = New System.Drawing.Size(52, 16)
        Me.chkExpTax3.TabIndex = 48
        Me.chkExpTax3.Text = "Tax 3"
        '
        'chkExpTax2
        '
        Me.chkExpTax2.Checked = True
        Me.chkExpTax2.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkExpTax2.Location = New System.Drawing.Point(248, 236)
        Me.chkExpTax2.Name = "chkExpTax2"
        Me.chkExpTax2.Size = New System.Drawing.Size(52, 16)
        Me.chkExpTax2.TabIndex = 47
        Me.chkExpTax2.Text = "Tax 2"
        '
        'chkExpTax1
        '
        Me.chkExpTax1.Checked = True
        Me.chkExpTax1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkExpTax1.Location = New System.Drawing.Point(176, 236)
        Me.chkExpTax1.Name = "chkExpTax1"
        Me.chkExpTax1.Size = New System.Drawing.Size(52, 16)
        Me.chkExpTax1.TabIndex = 46
        Me.chkExpTax1.Text = "Tax 1"
        '
        'chkTimeTax3
        '
        Me.chkTimeTax3.Checked = True
        Me.chkTimeTax3.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkTimeTax3.Location = New System.Drawing.Point(316, 216)
        Me.chkTimeTax3.Name = "chkTimeTax3"
        Me.chkTimeTax3.Size = New System.Drawing.Size(52, 16)
        Me.chkTimeTax3.TabIndex = 45
        Me.chkTimeTax3.Text = "Tax 3"
        '
        'chkTimeTax2
        '
        Me.chkTimeTax2.Checked = True
        Me.chkTimeTax2.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkTimeTax2.Location = New System.Drawing.Point(248, 216)
        Me.chkTimeTax2.Name = "chkTimeTax2"
        Me.chkTimeTax2.Size = New System.Drawing.Size(52, 16)
        Me.chkTimeTax2.TabIndex = 44
        Me.chkTimeTax2.Text = "Tax 2"
        '
        'chkTimeTax1
        '
        Me.chkTimeTax1.Checked = True
        Me.chkTimeTax1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkTimeTax1.Location = New System.Drawing.Point(176, 216)
        Me.chkTimeTax1.Name = "chkTimeTax1"
        Me.chkTimeTax1.Size = New System.Drawing.Size(52, 16)
        Me.chkTimeTax1.TabIndex = 43
        Me.chkTimeTax1.Text = "Tax 1"
        '
        'Label17
        '
        Me.Label17.Location = New System.Drawing.Point(44, 236)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(108, 16)
        Me.Label17.TabIndex = 42
        Me.Label17.Text = "Expense Log:-"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label16
        '
        Me.Label16.Location = New System.Drawing.Point(48, 216)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(104, 16)
        Me.Label16.TabIndex = 41
        Me.Label16.Text = "Time Entry:-"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label15
        '
        Me.Label15.Location = New System.Drawing.Point(32, 196)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(72, 16)
        Me.Label15.TabIndex = 40
        Me.Label15.Text = "Show Fields:"
        '
        'txtCulture
        '
        Me.txtCulture.Location = New System.Drawing.Point(416, 48)
        Me.txtCulture.Name = "txtCulture"
        Me.txtCulture.Size = New System.Drawing.Size(108, 20)
        Me.txtCulture.TabIndex = 38
        Me.txtCulture.Text = "en-US"
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(320, 52)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(88, 16)
        Me.Label14.TabIndex = 39
        Me.Label14.Text = "Culture : "
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(248, 52)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(46, 16)
        Me.Label12.TabIndex = 37
        Me.Label12.Text = "minutes"
        '
        'txtSessionTimeOut
        '
        Me.txtSessionTimeOut.Location = New System.Drawing.Point(196, 48)
        Me.txtSessionTimeOut.Name = "txtSessionTimeOut"
        Me.txtSessionTimeOut.Size = New System.Drawing.Size(48, 20)
        Me.txtSessionTimeOut.TabIndex = 35
        Me.txtSessionTimeOut.Text = "20"
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(48, 52)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(140, 16)
        Me.Label13.TabIndex = 36
        Me.Label13.Text = "Session State Time out : "
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lstFirstDay
        '
        Me.lstFirstDay.BackColor = System.Drawing.Color.White
        Me.lstFirstDay.Items.Add("Sunday")
        Me.lstFirstDay.Items.Add("Monday")
        Me.lstFirstDay.Items.Add("Tuesday")
        Me.lstFirstDay.Items.Add("Wednesday")
        Me.lstFirstDay.Items.Add("Thursday")
        Me.lstFirstDay.Items.Add("Friday")
        Me.lstFirstDay.Items.Add("Saturday")
        Me.lstFirstDay.Location = New System.Drawing.Point(416, 104)
        Me.lstFirstDay.Name = "lstFirstDay"
        Me.lstFirstDay.ReadOnly = True
        Me.lstFirstDay.Size = New System.Drawing.Size(108, 20)
        Me.lstFirstDay.TabIndex = 34
        Me.lstFirstDay.Text = "Sunday"
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(272, 108)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(136, 16)
        Me.Label8.TabIndex = 33
        Me.Label8.Text = "First Day of the Week : "
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(28, 80)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(142, 16)
        Me.Label10.TabIndex = 12
        Me.Label10.Text = "Time Entry && Expense Log:"
        '
        'chkProjectControl
        '
        Me.chkProjectControl.Location = New System.Drawing.Point(52, 161)
        Me.chkProjectControl.Name = "chkProjectControl"
        Me.chkProjectControl.Size = New System.Drawing.Size(176, 29)
        Me.chkProjectControl.TabIndex = 10
        Me.chkProjectControl.Text = "Enable &Project Control"
        '
        'chkTEEval
        '
        Me.chkTEEval.Checked = True
        Me.chkTEEval.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkTEEval.Location = New System.Drawing.Point(52, 133)
        Me.chkTEEval.Name = "chkTEEval"
        Me.chkTEEval.Size = New System.Drawing.Size(176, 29)
        Me.chkTEEval.TabIndex = 4
        Me.chkTEEval.Text = "&Skip Time and Expense entry Evaluation"
        '
        'txtTimeIncr
        '
        Me.txtTimeIncr.DecimalPlaces = 2
        Me.txtTimeIncr.Increment = New Decimal(New Integer() {25, 0, 0, 131072})
        Me.txtTimeIncr.Location = New System.Drawing.Point(196, 104)
        Me.txtTimeIncr.Name = "txtTimeIncr"
        Me.txtTimeIncr.Size = New System.Drawing.Size(57, 20)
        Me.txtTimeIncr.TabIndex = 2
        Me.txtTimeIncr.Value = New Decimal(New Integer() {25, 0, 0, 131072})
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(36, 108)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(152, 16)
        Me.Label11.TabIndex = 8
        Me.Label11.Text = "Min. Time Increment  Value : "
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'chkAutopostTE
        '
        Me.chkAutopostTE.Location = New System.Drawing.Point(240, 133)
        Me.chkAutopostTE.Name = "chkAutopostTE"
        Me.chkAutopostTE.Size = New System.Drawing.Size(320, 29)
        Me.chkAutopostTE.TabIndex = 5
        Me.chkAutopostTE.Text = "Approve &Time Entries automatically as they are recorded"
        '
        'cmdAATE
        '
        Me.cmdAATE.BackColor = System.Drawing.Color.Transparent
        Me.cmdAATE.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdAATE.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAATE.Image = CType(resources.GetObject("cmdAATE.Image"), System.Drawing.Image)
        Me.cmdAATE.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdAATE.Location = New System.Drawing.Point(564, 135)
        Me.cmdAATE.Name = "cmdAATE"
        Me.cmdAATE.Size = New System.Drawing.Size(36, 24)
        Me.cmdAATE.TabIndex = 3
        Me.cmdAATE.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ttIcons.SetToolTip(Me.cmdAATE, "Click to apply setting to existing data")
        Me.cmdAATE.UseVisualStyleBackColor = False
        '
        'FrameClientSet
        '
        Me.FrameClientSet.Controls.Add(Me.chkDisclaimer)
        Me.FrameClientSet.Controls.Add(Me.txtDisclaimer)
        Me.FrameClientSet.Controls.Add(Me.Label20)
        Me.FrameClientSet.Controls.Add(Me.Label19)
        Me.FrameClientSet.Controls.Add(Me.cmdWebFolder)
        Me.FrameClientSet.Controls.Add(Me.txtWebFolder)
        Me.FrameClientSet.Controls.Add(Me.Label7)
        Me.FrameClientSet.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FrameClientSet.Location = New System.Drawing.Point(-3, -16)
        Me.FrameClientSet.Name = "FrameClientSet"
        Me.FrameClientSet.Size = New System.Drawing.Size(624, 274)
        Me.FrameClientSet.TabIndex = 29
        Me.FrameClientSet.TabStop = False
        Me.FrameClientSet.Text = "Step 5: Web  Folder Settings :"
        '
        'chkDisclaimer
        '
        Me.chkDisclaimer.Location = New System.Drawing.Point(34, 137)
        Me.chkDisclaimer.Name = "chkDisclaimer"
        Me.chkDisclaimer.Size = New System.Drawing.Size(208, 20)
        Me.chkDisclaimer.TabIndex = 33
        Me.chkDisclaimer.Text = "Show Disclaimer on Login Page"
        '
        'txtDisclaimer
        '
        Me.txtDisclaimer.Location = New System.Drawing.Point(35, 158)
        Me.txtDisclaimer.Multiline = True
        Me.txtDisclaimer.Name = "txtDisclaimer"
        Me.txtDisclaimer.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtDisclaimer.Size = New System.Drawing.Size(523, 94)
        Me.txtDisclaimer.TabIndex = 34
        Me.txtDisclaimer.Text = "By using this program, I certify all time reported to be complete and accurate."
        '
        'Label20
        '
        Me.Label20.Location = New System.Drawing.Point(30, 54)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(457, 19)
        Me.Label20.TabIndex = 53
        Me.Label20.Text = "Browse to the location where you have installed the VelroVio Web Suite 2007 appli" & _
            "cation."
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Font = New System.Drawing.Font("Verdana", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.ForeColor = System.Drawing.Color.RoyalBlue
        Me.Label19.Location = New System.Drawing.Point(30, 31)
        Me.Label19.Name = "Label19"
        Me.Label19.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label19.Size = New System.Drawing.Size(207, 13)
        Me.Label19.TabIndex = 52
        Me.Label19.Text = "[Step 5] Web  Folder Settings :"
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cmdWebFolder
        '
        Me.cmdWebFolder.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdWebFolder.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdWebFolder.Location = New System.Drawing.Point(561, 100)
        Me.cmdWebFolder.Name = "cmdWebFolder"
        Me.cmdWebFolder.Size = New System.Drawing.Size(24, 21)
        Me.cmdWebFolder.TabIndex = 32
        Me.cmdWebFolder.Text = "..."
        '
        'txtWebFolder
        '
        Me.txtWebFolder.Location = New System.Drawing.Point(34, 100)
        Me.txtWebFolder.Name = "txtWebFolder"
        Me.txtWebFolder.Size = New System.Drawing.Size(523, 20)
        Me.txtWebFolder.TabIndex = 31
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(32, 82)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(126, 16)
        Me.Label7.TabIndex = 9
        Me.Label7.Text = "Location of Web Folder:"
        '
        'FrameAWU
        '
        Me.FrameAWU.Controls.Add(Me.Label21)
        Me.FrameAWU.Controls.Add(Me.lblUserMgmt)
        Me.FrameAWU.Controls.Add(Me.btnUserMgmt)
        Me.FrameAWU.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FrameAWU.Location = New System.Drawing.Point(-3, -16)
        Me.FrameAWU.Name = "FrameAWU"
        Me.FrameAWU.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FrameAWU.Size = New System.Drawing.Size(624, 274)
        Me.FrameAWU.TabIndex = 18
        Me.FrameAWU.TabStop = False
        Me.FrameAWU.Text = "Step 3: License && Web User Management"
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Font = New System.Drawing.Font("Verdana", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.ForeColor = System.Drawing.Color.RoyalBlue
        Me.Label21.Location = New System.Drawing.Point(30, 31)
        Me.Label21.Name = "Label21"
        Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label21.Size = New System.Drawing.Size(292, 13)
        Me.Label21.TabIndex = 52
        Me.Label21.Text = "[Step 3] Licensing && Web User Management"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblUserMgmt
        '
        Me.lblUserMgmt.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUserMgmt.Location = New System.Drawing.Point(30, 58)
        Me.lblUserMgmt.Name = "lblUserMgmt"
        Me.lblUserMgmt.Size = New System.Drawing.Size(544, 30)
        Me.lblUserMgmt.TabIndex = 24
        Me.lblUserMgmt.Text = "Product Licensing and User Management allows you to manage the licensing and user " & _
            "authorization of VelroVio Web Suite and other products of BRINOMEX Software."
        '
        'btnUserMgmt
        '
        Me.btnUserMgmt.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnUserMgmt.Location = New System.Drawing.Point(33, 95)
        Me.btnUserMgmt.Name = "btnUserMgmt"
        Me.btnUserMgmt.Size = New System.Drawing.Size(205, 26)
        Me.btnUserMgmt.TabIndex = 23
        Me.btnUserMgmt.Text = "Launch User Management Console..."
        Me.btnUserMgmt.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'FrameStepDB
        '
        Me.FrameStepDB.Controls.Add(Me.chkUseWinAuth)
        Me.FrameStepDB.Controls.Add(Me.Label23)
        Me.FrameStepDB.Controls.Add(Me.Label22)
        Me.FrameStepDB.Controls.Add(Me.chkSQLServer)
        Me.FrameStepDB.Controls.Add(Me.txtServerName)
        Me.FrameStepDB.Controls.Add(Me.Label2)
        Me.FrameStepDB.Controls.Add(Me.txtSaPwd)
        Me.FrameStepDB.Controls.Add(Me.txtSaID)
        Me.FrameStepDB.Controls.Add(Me.Label3)
        Me.FrameStepDB.Controls.Add(Me.Label9)
        Me.FrameStepDB.Controls.Add(Me.lblDb_File)
        Me.FrameStepDB.Controls.Add(Me.cmdDb_Path)
        Me.FrameStepDB.Controls.Add(Me.lblCoName)
        Me.FrameStepDB.Controls.Add(Me.cmdVerify)
        Me.FrameStepDB.Controls.Add(Me.cmbDatabaseNames)
        Me.FrameStepDB.Controls.Add(Me.txtDb_Path)
        Me.FrameStepDB.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FrameStepDB.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FrameStepDB.Location = New System.Drawing.Point(-3, -16)
        Me.FrameStepDB.Name = "FrameStepDB"
        Me.FrameStepDB.Size = New System.Drawing.Size(624, 274)
        Me.FrameStepDB.TabIndex = 30
        Me.FrameStepDB.TabStop = False
        Me.FrameStepDB.Text = "Step 1: Select VelroVio database"
        '
        'chkUseWinAuth
        '
        Me.chkUseWinAuth.Location = New System.Drawing.Point(155, 152)
        Me.chkUseWinAuth.Name = "chkUseWinAuth"
        Me.chkUseWinAuth.Size = New System.Drawing.Size(176, 18)
        Me.chkUseWinAuth.TabIndex = 4
        Me.chkUseWinAuth.Text = "Use Windows authentication"
        '
        'Label23
        '
        Me.Label23.Location = New System.Drawing.Point(29, 51)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(541, 32)
        Me.Label23.TabIndex = 36
        Me.Label23.Text = "Select the VelroVio Database File and click Verify. This modifies the Web.config" & _
            " file to reflect the new selected database. After verification, Company Name wil" & _
            "l be displayed below. "
        '
        'Label22
        '
        Me.Label22.BackColor = System.Drawing.Color.Transparent
        Me.Label22.Font = New System.Drawing.Font("Verdana", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label22.ForeColor = System.Drawing.Color.RoyalBlue
        Me.Label22.Location = New System.Drawing.Point(30, 31)
        Me.Label22.Name = "Label22"
        Me.Label22.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label22.Size = New System.Drawing.Size(293, 16)
        Me.Label22.TabIndex = 35
        Me.Label22.Text = "[Step 1] Select VelroVio Database:"
        '
        'chkSQLServer
        '
        Me.chkSQLServer.Location = New System.Drawing.Point(379, 152)
        Me.chkSQLServer.Name = "chkSQLServer"
        Me.chkSQLServer.Size = New System.Drawing.Size(110, 18)
        Me.chkSQLServer.TabIndex = 5
        Me.chkSQLServer.Text = "Use S&QL Server"
        '
        'txtServerName
        '
        Me.txtServerName.Location = New System.Drawing.Point(155, 100)
        Me.txtServerName.Name = "txtServerName"
        Me.txtServerName.Size = New System.Drawing.Size(328, 20)
        Me.txtServerName.TabIndex = 1
        Me.txtServerName.Text = "SQL Server Name"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(100, 128)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(38, 18)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "ID :"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtSaPwd
        '
        Me.txtSaPwd.Location = New System.Drawing.Point(365, 128)
        Me.txtSaPwd.Name = "txtSaPwd"
        Me.txtSaPwd.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtSaPwd.Size = New System.Drawing.Size(118, 20)
        Me.txtSaPwd.TabIndex = 3
        Me.txtSaPwd.Text = "admin"
        '
        'txtSaID
        '
        Me.txtSaID.Location = New System.Drawing.Point(155, 128)
        Me.txtSaID.Name = "txtSaID"
        Me.txtSaID.Size = New System.Drawing.Size(128, 20)
        Me.txtSaID.TabIndex = 2
        Me.txtSaID.Text = "VelroVioSQL"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(299, 130)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(64, 18)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Password:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(51, 104)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(88, 18)
        Me.Label9.TabIndex = 4
        Me.Label9.Text = "SQL Server:"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblDb_File
        '
        Me.lblDb_File.Location = New System.Drawing.Point(19, 184)
        Me.lblDb_File.Name = "lblDb_File"
        Me.lblDb_File.Size = New System.Drawing.Size(128, 18)
        Me.lblDb_File.TabIndex = 6
        Me.lblDb_File.Text = "VelroVio Database File : "
        Me.lblDb_File.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cmdDb_Path
        '
        Me.cmdDb_Path.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdDb_Path.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDb_Path.Location = New System.Drawing.Point(490, 185)
        Me.cmdDb_Path.Name = "cmdDb_Path"
        Me.cmdDb_Path.Size = New System.Drawing.Size(24, 21)
        Me.cmdDb_Path.TabIndex = 7
        Me.cmdDb_Path.Text = "..."
        '
        'lblCoName
        '
        Me.lblCoName.AutoSize = True
        Me.lblCoName.Location = New System.Drawing.Point(59, 216)
        Me.lblCoName.Name = "lblCoName"
        Me.lblCoName.Size = New System.Drawing.Size(88, 13)
        Me.lblCoName.TabIndex = 5
        Me.lblCoName.Text = "Company Name :"
        Me.lblCoName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblCoName.UseMnemonic = False
        '
        'cmdVerify
        '
        Me.cmdVerify.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdVerify.Location = New System.Drawing.Point(518, 184)
        Me.cmdVerify.Name = "cmdVerify"
        Me.cmdVerify.Size = New System.Drawing.Size(91, 25)
        Me.cmdVerify.TabIndex = 8
        Me.cmdVerify.Text = "&Verify"
        '
        'cmbDatabaseNames
        '
        Me.cmbDatabaseNames.Location = New System.Drawing.Point(155, 184)
        Me.cmbDatabaseNames.Name = "cmbDatabaseNames"
        Me.cmbDatabaseNames.Size = New System.Drawing.Size(332, 21)
        Me.cmbDatabaseNames.TabIndex = 6
        '
        'txtDb_Path
        '
        Me.txtDb_Path.Location = New System.Drawing.Point(155, 184)
        Me.txtDb_Path.Name = "txtDb_Path"
        Me.txtDb_Path.Size = New System.Drawing.Size(332, 20)
        Me.txtDb_Path.TabIndex = 1
        '
        'FrameStepLRKey
        '
        Me.FrameStepLRKey.Controls.Add(Me.Label27)
        Me.FrameStepLRKey.Controls.Add(Me.Label25)
        Me.FrameStepLRKey.Controls.Add(Me.lblRegister)
        Me.FrameStepLRKey.Controls.Add(Me.lblNumOfUsers)
        Me.FrameStepLRKey.Controls.Add(Me.txtLickey)
        Me.FrameStepLRKey.Controls.Add(Me.cmdValidate)
        Me.FrameStepLRKey.Controls.Add(Me.Label1)
        Me.FrameStepLRKey.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FrameStepLRKey.Location = New System.Drawing.Point(-3, -16)
        Me.FrameStepLRKey.Name = "FrameStepLRKey"
        Me.FrameStepLRKey.Size = New System.Drawing.Size(624, 274)
        Me.FrameStepLRKey.TabIndex = 12
        Me.FrameStepLRKey.TabStop = False
        Me.FrameStepLRKey.Text = "Step 2: Enter License and Registration Key"
        '
        'Label27
        '
        Me.Label27.Location = New System.Drawing.Point(29, 52)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(523, 33)
        Me.Label27.TabIndex = 36
        Me.Label27.Text = "If you have purchased VelroVio Web Suite, you must have received valid registrat" & _
            "ion and license keys. In that case, click on the Change button and enter the Web" & _
            " i License Key."
        '
        'Label25
        '
        Me.Label25.BackColor = System.Drawing.Color.Transparent
        Me.Label25.Font = New System.Drawing.Font("Verdana", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label25.ForeColor = System.Drawing.Color.RoyalBlue
        Me.Label25.Location = New System.Drawing.Point(30, 31)
        Me.Label25.Name = "Label25"
        Me.Label25.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label25.Size = New System.Drawing.Size(293, 16)
        Me.Label25.TabIndex = 35
        Me.Label25.Text = "[Step 2] Enter License and Registration Key:"
        '
        'lblRegister
        '
        Me.lblRegister.AutoSize = True
        Me.lblRegister.Location = New System.Drawing.Point(27, 229)
        Me.lblRegister.Name = "lblRegister"
        Me.lblRegister.Size = New System.Drawing.Size(253, 13)
        Me.lblRegister.TabIndex = 15
        Me.lblRegister.TabStop = True
        Me.lblRegister.Text = "This product is not registered. Click here to Register "
        '
        'lblNumOfUsers
        '
        Me.lblNumOfUsers.AutoSize = True
        Me.lblNumOfUsers.Location = New System.Drawing.Point(30, 173)
        Me.lblNumOfUsers.Name = "lblNumOfUsers"
        Me.lblNumOfUsers.Size = New System.Drawing.Size(148, 13)
        Me.lblNumOfUsers.TabIndex = 3
        Me.lblNumOfUsers.Text = "Number of Authorized Users : "
        Me.lblNumOfUsers.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtLickey
        '
        Me.txtLickey.Enabled = False
        Me.txtLickey.Location = New System.Drawing.Point(30, 134)
        Me.txtLickey.Name = "txtLickey"
        Me.txtLickey.Size = New System.Drawing.Size(339, 20)
        Me.txtLickey.TabIndex = 14
        '
        'cmdValidate
        '
        Me.cmdValidate.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdValidate.Location = New System.Drawing.Point(374, 132)
        Me.cmdValidate.Name = "cmdValidate"
        Me.cmdValidate.Size = New System.Drawing.Size(73, 24)
        Me.cmdValidate.TabIndex = 13
        Me.cmdValidate.Text = "&Change"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(24, 114)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(105, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Web i License Key : "
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Panel2
        '
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Controls.Add(Me.Label36)
        Me.Panel2.Controls.Add(Me.lblNext4)
        Me.Panel2.Controls.Add(Me.cmdFS)
        Me.Panel2.Controls.Add(Me.Label5)
        Me.Panel2.Controls.Add(Me.pctNxt)
        Me.Panel2.Controls.Add(Me.pctPrev)
        Me.Panel2.Controls.Add(Me.lblNext3)
        Me.Panel2.Controls.Add(Me.lblNext2)
        Me.Panel2.Controls.Add(Me.lblNext1)
        Me.Panel2.Controls.Add(Me.cmdCS)
        Me.Panel2.Controls.Add(Me.cmdAU)
        Me.Panel2.Controls.Add(Me.cmdLK)
        Me.Panel2.Controls.Add(Me.cmdSelectDB)
        Me.Panel2.Controls.Add(Me.Label24)
        Me.Panel2.Controls.Add(Me.Label26)
        Me.Panel2.Controls.Add(Me.Label32)
        Me.Panel2.Controls.Add(Me.Label31)
        Me.Panel2.Location = New System.Drawing.Point(8, 8)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(620, 97)
        Me.Panel2.TabIndex = 0
        '
        'Label36
        '
        Me.Label36.BackColor = System.Drawing.Color.Transparent
        Me.Label36.Font = New System.Drawing.Font("Verdana", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label36.ForeColor = System.Drawing.Color.RoyalBlue
        Me.Label36.Location = New System.Drawing.Point(158, 5)
        Me.Label36.Name = "Label36"
        Me.Label36.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label36.Size = New System.Drawing.Size(293, 16)
        Me.Label36.TabIndex = 34
        Me.Label36.Text = "Steps to Configure VelroVio Web Suite 2007"
        '
        'lblNext4
        '
        Me.lblNext4.Image = CType(resources.GetObject("lblNext4.Image"), System.Drawing.Image)
        Me.lblNext4.Location = New System.Drawing.Point(416, 46)
        Me.lblNext4.Name = "lblNext4"
        Me.lblNext4.Size = New System.Drawing.Size(29, 19)
        Me.lblNext4.TabIndex = 32
        '
        'cmdFS
        '
        Me.cmdFS.BackColor = System.Drawing.Color.Transparent
        Me.cmdFS.BackgroundImage = CType(resources.GetObject("cmdFS.BackgroundImage"), System.Drawing.Image)
        Me.cmdFS.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdFS.ForeColor = System.Drawing.Color.LightSteelBlue
        Me.cmdFS.Location = New System.Drawing.Point(456, 32)
        Me.cmdFS.Name = "cmdFS"
        Me.cmdFS.Size = New System.Drawing.Size(40, 40)
        Me.cmdFS.TabIndex = 33
        Me.ttIcons.SetToolTip(Me.cmdFS, "( 5 ) Webi Folder Setting")
        Me.cmdFS.UseVisualStyleBackColor = False
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.ForeColor = System.Drawing.Color.Black
        Me.Label5.Location = New System.Drawing.Point(452, 72)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(53, 21)
        Me.Label5.TabIndex = 31
        Me.Label5.Text = "( Step 5 )"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pctNxt
        '
        Me.pctNxt.Cursor = System.Windows.Forms.Cursors.Hand
        Me.pctNxt.Image = CType(resources.GetObject("pctNxt.Image"), System.Drawing.Image)
        Me.pctNxt.Location = New System.Drawing.Point(504, 32)
        Me.pctNxt.Name = "pctNxt"
        Me.pctNxt.Size = New System.Drawing.Size(44, 36)
        Me.pctNxt.TabIndex = 30
        Me.pctNxt.TabStop = False
        Me.ttIcons.SetToolTip(Me.pctNxt, "Next Step")
        '
        'pctPrev
        '
        Me.pctPrev.Cursor = System.Windows.Forms.Cursors.Hand
        Me.pctPrev.Image = CType(resources.GetObject("pctPrev.Image"), System.Drawing.Image)
        Me.pctPrev.Location = New System.Drawing.Point(56, 32)
        Me.pctPrev.Name = "pctPrev"
        Me.pctPrev.Size = New System.Drawing.Size(44, 36)
        Me.pctPrev.TabIndex = 29
        Me.pctPrev.TabStop = False
        Me.ttIcons.SetToolTip(Me.pctPrev, "Previous Step")
        '
        'lblNext3
        '
        Me.lblNext3.Image = CType(resources.GetObject("lblNext3.Image"), System.Drawing.Image)
        Me.lblNext3.Location = New System.Drawing.Point(336, 46)
        Me.lblNext3.Name = "lblNext3"
        Me.lblNext3.Size = New System.Drawing.Size(29, 19)
        Me.lblNext3.TabIndex = 20
        '
        'lblNext2
        '
        Me.lblNext2.Image = CType(resources.GetObject("lblNext2.Image"), System.Drawing.Image)
        Me.lblNext2.Location = New System.Drawing.Point(248, 46)
        Me.lblNext2.Name = "lblNext2"
        Me.lblNext2.Size = New System.Drawing.Size(29, 19)
        Me.lblNext2.TabIndex = 19
        '
        'lblNext1
        '
        Me.lblNext1.Image = CType(resources.GetObject("lblNext1.Image"), System.Drawing.Image)
        Me.lblNext1.Location = New System.Drawing.Point(163, 46)
        Me.lblNext1.Name = "lblNext1"
        Me.lblNext1.Size = New System.Drawing.Size(29, 19)
        Me.lblNext1.TabIndex = 18
        '
        'cmdCS
        '
        Me.cmdCS.BackColor = System.Drawing.Color.Transparent
        Me.cmdCS.BackgroundImage = CType(resources.GetObject("cmdCS.BackgroundImage"), System.Drawing.Image)
        Me.cmdCS.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdCS.ForeColor = System.Drawing.Color.LightSteelBlue
        Me.cmdCS.Location = New System.Drawing.Point(376, 32)
        Me.cmdCS.Name = "cmdCS"
        Me.cmdCS.Size = New System.Drawing.Size(40, 40)
        Me.cmdCS.TabIndex = 27
        Me.ttIcons.SetToolTip(Me.cmdCS, "( 4 ) Web and Client Settings")
        Me.cmdCS.UseVisualStyleBackColor = False
        '
        'cmdAU
        '
        Me.cmdAU.BackColor = System.Drawing.Color.Transparent
        Me.cmdAU.BackgroundImage = CType(resources.GetObject("cmdAU.BackgroundImage"), System.Drawing.Image)
        Me.cmdAU.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdAU.ForeColor = System.Drawing.Color.LightSteelBlue
        Me.cmdAU.Location = New System.Drawing.Point(288, 32)
        Me.cmdAU.Name = "cmdAU"
        Me.cmdAU.Size = New System.Drawing.Size(40, 40)
        Me.cmdAU.TabIndex = 17
        Me.ttIcons.SetToolTip(Me.cmdAU, "( 3 ) Assign Web i Users")
        Me.cmdAU.UseVisualStyleBackColor = False
        '
        'cmdLK
        '
        Me.cmdLK.BackColor = System.Drawing.Color.Transparent
        Me.cmdLK.BackgroundImage = CType(resources.GetObject("cmdLK.BackgroundImage"), System.Drawing.Image)
        Me.cmdLK.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdLK.ForeColor = System.Drawing.Color.LightSteelBlue
        Me.cmdLK.Location = New System.Drawing.Point(200, 32)
        Me.cmdLK.Name = "cmdLK"
        Me.cmdLK.Size = New System.Drawing.Size(40, 40)
        Me.cmdLK.TabIndex = 11
        Me.cmdLK.Tag = ""
        Me.ttIcons.SetToolTip(Me.cmdLK, "( 2 ) Enter License and Registration Keys")
        Me.cmdLK.UseVisualStyleBackColor = False
        '
        'cmdSelectDB
        '
        Me.cmdSelectDB.BackColor = System.Drawing.Color.Transparent
        Me.cmdSelectDB.BackgroundImage = CType(resources.GetObject("cmdSelectDB.BackgroundImage"), System.Drawing.Image)
        Me.cmdSelectDB.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdSelectDB.ForeColor = System.Drawing.Color.LightSteelBlue
        Me.cmdSelectDB.Location = New System.Drawing.Point(112, 32)
        Me.cmdSelectDB.Name = "cmdSelectDB"
        Me.cmdSelectDB.Size = New System.Drawing.Size(40, 40)
        Me.cmdSelectDB.TabIndex = 0
        Me.ttIcons.SetToolTip(Me.cmdSelectDB, "( 1 ) Select VelroVio Database")
        Me.cmdSelectDB.UseVisualStyleBackColor = False
        '
        'Label24
        '
        Me.Label24.BackColor = System.Drawing.Color.Transparent
        Me.Label24.ForeColor = System.Drawing.Color.Black
        Me.Label24.Location = New System.Drawing.Point(372, 72)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(53, 21)
        Me.Label24.TabIndex = 11
        Me.Label24.Text = "( Step 4 )"
        Me.Label24.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label26
        '
        Me.Label26.BackColor = System.Drawing.Color.Transparent
        Me.Label26.ForeColor = System.Drawing.Color.Black
        Me.Label26.Location = New System.Drawing.Point(284, 72)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(53, 21)
        Me.Label26.TabIndex = 10
        Me.Label26.Text = "( Step 3 )"
        Me.Label26.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label32
        '
        Me.Label32.BackColor = System.Drawing.Color.Transparent
        Me.Label32.ForeColor = System.Drawing.Color.Black
        Me.Label32.Location = New System.Drawing.Point(196, 72)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(53, 21)
        Me.Label32.TabIndex = 7
        Me.Label32.Text = "( Step 2 )"
        Me.Label32.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label31
        '
        Me.Label31.BackColor = System.Drawing.Color.Transparent
        Me.Label31.ForeColor = System.Drawing.Color.Black
        Me.Label31.Location = New System.Drawing.Point(108, 72)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(53, 21)
        Me.Label31.TabIndex = 4
        Me.Label31.Text = "( Step 1 )"
        Me.Label31.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.cmdAbout)
        Me.Panel3.Controls.Add(Me.lblStatus)
        Me.Panel3.Controls.Add(Me.cmdExit)
        Me.Panel3.Controls.Add(Me.cmdHelp)
        Me.Panel3.Controls.Add(Me.lnkUpdates)
        Me.Panel3.Controls.Add(Me.cmdUpdateIndex)
        Me.Panel3.Location = New System.Drawing.Point(8, 363)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(620, 52)
        Me.Panel3.TabIndex = 2
        '
        'cmdAbout
        '
        Me.cmdAbout.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdAbout.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdAbout.Location = New System.Drawing.Point(319, 11)
        Me.cmdAbout.Name = "cmdAbout"
        Me.cmdAbout.Size = New System.Drawing.Size(71, 27)
        Me.cmdAbout.TabIndex = 36
        Me.cmdAbout.Text = "&About"
        Me.ttIcons.SetToolTip(Me.cmdAbout, "About VelroVio Web i Suite")
        '
        'lblStatus
        '
        Me.lblStatus.Location = New System.Drawing.Point(5, 26)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(263, 16)
        Me.lblStatus.TabIndex = 10
        Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmdExit
        '
        Me.cmdExit.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdExit.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdExit.Location = New System.Drawing.Point(544, 11)
        Me.cmdExit.Name = "cmdExit"
        Me.cmdExit.Size = New System.Drawing.Size(71, 27)
        Me.cmdExit.TabIndex = 38
        Me.cmdExit.Text = "E&xit"
        Me.ttIcons.SetToolTip(Me.cmdExit, "Exit from VelroVio web i suite Server Manager")
        '
        'cmdHelp
        '
        Me.cmdHelp.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdHelp.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdHelp.Location = New System.Drawing.Point(394, 11)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(71, 27)
        Me.cmdHelp.TabIndex = 35
        Me.cmdHelp.Text = "&Help"
        Me.ttIcons.SetToolTip(Me.cmdHelp, "Help for Velrovio Web i Suite")
        '
        'lnkUpdates
        '
        Me.lnkUpdates.AutoSize = True
        Me.lnkUpdates.Location = New System.Drawing.Point(4, 6)
        Me.lnkUpdates.Name = "lnkUpdates"
        Me.lnkUpdates.Size = New System.Drawing.Size(209, 13)
        Me.lnkUpdates.TabIndex = 34
        Me.lnkUpdates.TabStop = True
        Me.lnkUpdates.Tag = "http://www.updates.example/userservice/webi2005updates.asp?version=5.0.2.0"
        Me.lnkUpdates.Text = "Click here to check for available updates..."
        '
        'cmdUpdateIndex
        '
        Me.cmdUpdateIndex.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdUpdateIndex.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdUpdateIndex.Location = New System.Drawing.Point(469, 11)
        Me.cmdUpdateIndex.Name = "cmdUpdateIndex"
        Me.cmdUpdateIndex.Size = New System.Drawing.Size(71, 27)
        Me.cmdUpdateIndex.TabIndex = 34
        Me.cmdUpdateIndex.Text = "&Update"
        Me.ttIcons.SetToolTip(Me.cmdUpdateIndex, "Update Web and Client Settings")
        '
        'frmWebiServer
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.AliceBlue
        Me.ClientSize = New System.Drawing.Size(637, 412)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "frmWebiServer"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "VelroVio Web Suite Server Manager"
        Me.Panel1.ResumeLayout(False)
        Me.FrameSett.ResumeLayout(False)
        Me.FrameSett.PerformLayout()
        CType(Me.txtTimeIncr, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FrameClientSet.ResumeLayout(False)
        Me.FrameClientSet.PerformLayout()
        Me.FrameAWU.ResumeLayout(False)
        Me.FrameAWU.PerformLayout()
        Me.FrameStepDB.ResumeLayout(False)
        Me.FrameStepDB.PerformLayout()
        Me.FrameStepLRKey.ResumeLayout(False)
        Me.FrameStepLRKey.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        CType(Me.pctNxt, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pctPrev, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
