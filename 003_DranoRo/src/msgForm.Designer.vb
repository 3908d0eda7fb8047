<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class msgForm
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
    Friend WithEvents Text1 As System.Windows.Forms.Label
    Friend WithEvents Text2 As System.Windows.Forms.Label
    Friend WithEvents pbconv As System.Windows.Forms.ProgressBar
    Friend WithEvents pbProg As System.Windows.Forms.ProgressBar
    Friend WithEvents txtProg As System.Windows.Forms.Label
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Text1 = New System.Windows.Forms.Label
        Me.Text2 = New System.Windows.Forms.Label
        Me.pbconv = New System.Windows.Forms.ProgressBar
        Me.pbProg = New System.Windows.Forms.ProgressBar
        Me.txtProg = New System.Windows.Forms.Label
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Text1
        '
        Me.Text1.Location = New System.Drawing.Point(12, 9)
        Me.Text1.Name = "Text1"
        Me.Text1.Size = New System.Drawing.Size(360, 16)
        Me.Text1.TabIndex = 0
        '
        'pbconv
        '
        Me.pbconv.Location = New System.Drawing.Point(12, 28)
        Me.pbconv.Name = "pbconv"
        Me.pbconv.Size = New System.Drawing.Size(360, 12)
        Me.pbconv.TabIndex = 1
        '
        'Text2
        '
        Me.Text2.Location = New System.Drawing.Point(12, 46)
        Me.Text2.Name = "Text2"
        Me.Text2.Size = New System.Drawing.Size(360, 16)
        Me.Text2.TabIndex = 2
        '
        'pbProg
        '
        Me.pbProg.Location = New System.Drawing.Point(12, 65)
        Me.pbProg.Name = "pbProg"
        Me.pbProg.Size = New System.Drawing.Size(360, 12)
        Me.pbProg.TabIndex = 3
        '
        'txtProg
        '
        Me.txtProg.Location = New System.Drawing.Point(12, 83)
        Me.txtProg.Name = "txtProg"
        Me.txtProg.Size = New System.Drawing.Size(270, 16)
        Me.txtProg.TabIndex = 4
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(297, 80)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 23)
        Me.cmdCancel.TabIndex = 5
        Me.cmdCancel.Text = "&Cancel"
        '
        'msgForm
        '
        Me.ClientSize = New System.Drawing.Size(384, 111)
        Me.Controls.Add(Me.Text1)
        Me.Controls.Add(Me.pbconv)
        Me.Controls.Add(Me.Text2)
        Me.Controls.Add(Me.pbProg)
        Me.Controls.Add(Me.txtProg)
        Me.Controls.Add(Me.cmdCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "msgForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Message"
        Me.ResumeLayout(False)

    End Sub
#End Region
End Class
