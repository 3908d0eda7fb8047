<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmUpdate
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerStepThrough()> Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub

	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub

	'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblLink As System.Windows.Forms.LinkLabel
    Friend WithEvents txtMessage As System.Windows.Forms.RichTextBox
    Friend WithEvents frmUpdate_Fill_Panel As System.Windows.Forms.Panel
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents cmdDownload As System.Windows.Forms.Button
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmUpdate))
        Me.lblLink = New System.Windows.Forms.LinkLabel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtMessage = New System.Windows.Forms.RichTextBox()
        Me.frmUpdate_Fill_Panel = New System.Windows.Forms.Panel()
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.cmdDownload = New System.Windows.Forms.Button()
        Me.frmUpdate_Fill_Panel.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblLink
        '
        Me.lblLink.BackColor = System.Drawing.Color.Transparent
        Me.lblLink.LinkBehavior = System.Windows.Forms.LinkBehavior.AlwaysUnderline
        Me.lblLink.Location = New System.Drawing.Point(164, 228)
        Me.lblLink.Name = "lblLink"
        Me.lblLink.Size = New System.Drawing.Size(392, 18)
        Me.lblLink.TabIndex = 2
        Me.lblLink.TabStop = True
        Me.lblLink.Tag = "http://www.vendor.example"
        Me.lblLink.Text = "Click Here to read the log file of this release"
        Me.lblLink.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Yellow
        Me.Label1.Image = CType(resources.GetObject("Label1.Image"), System.Drawing.Image)
        Me.Label1.Location = New System.Drawing.Point(-4, -4)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(152, 254)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Update Available!"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtMessage
        '
        Me.txtMessage.Location = New System.Drawing.Point(148, 1)
        Me.txtMessage.Name = "txtMessage"
        Me.txtMessage.Size = New System.Drawing.Size(416, 247)
        Me.txtMessage.TabIndex = 5
        Me.txtMessage.Text = ""
        '
        'frmUpdate_Fill_Panel
        '
        Me.frmUpdate_Fill_Panel.BackColor = System.Drawing.SystemColors.ControlLight
        Me.frmUpdate_Fill_Panel.Controls.Add(Me.LinkLabel1)
        Me.frmUpdate_Fill_Panel.Controls.Add(Me.cmdClose)
        Me.frmUpdate_Fill_Panel.Controls.Add(Me.cmdDownload)
        Me.frmUpdate_Fill_Panel.Controls.Add(Me.txtMessage)
        Me.frmUpdate_Fill_Panel.Controls.Add(Me.Label1)
        Me.frmUpdate_Fill_Panel.Cursor = System.Windows.Forms.Cursors.Default
        Me.frmUpdate_Fill_Panel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.frmUpdate_Fill_Panel.Location = New System.Drawing.Point(0, 0)
        Me.frmUpdate_Fill_Panel.Name = "frmUpdate_Fill_Panel"
        Me.frmUpdate_Fill_Panel.Size = New System.Drawing.Size(568, 286)
        Me.frmUpdate_Fill_Panel.TabIndex = 0
        '
        'LinkLabel1
        '
        Me.LinkLabel1.Location = New System.Drawing.Point(8, 260)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(250, 14)
        Me.LinkLabel1.TabIndex = 9
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Tag = "http://www.vendor.example"
        Me.LinkLabel1.Text = "Click Here to read the log file of this release"
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdClose.Location = New System.Drawing.Point(384, 254)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(86, 26)
        Me.cmdClose.TabIndex = 8
        Me.cmdClose.Text = "&Close"
        '
        'cmdDownload
        '
        Me.cmdDownload.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdDownload.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdDownload.Location = New System.Drawing.Point(476, 254)
        Me.cmdDownload.Name = "cmdDownload"
        Me.cmdDownload.Size = New System.Drawing.Size(86, 26)
        Me.cmdDownload.TabIndex = 7
        Me.cmdDownload.Text = "&Download"
        '
        'frmUpdate
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(568, 286)
        Me.Controls.Add(Me.frmUpdate_Fill_Panel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmUpdate"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Automatic Update Message"
        Me.frmUpdate_Fill_Panel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
#End Region
End Class
