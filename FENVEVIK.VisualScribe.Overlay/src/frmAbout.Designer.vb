Partial Public Class frmAbout
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As TransparentLabel
    Friend WithEvents Label2 As TransparentLabel
    Friend WithEvents lblEngineVer As System.Windows.Forms.Label
    Friend WithEvents lblAppVer As System.Windows.Forms.Label
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents TransparentLabel1 As TransparentLabel
    Friend WithEvents lblGUIVersion As System.Windows.Forms.Label
    Friend WithEvents pnlBottom As System.Windows.Forms.Panel

    'Required for Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmAbout))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label1 = New TransparentLabel
        Me.Label2 = New TransparentLabel
        Me.lblEngineVer = New System.Windows.Forms.Label
        Me.lblAppVer = New System.Windows.Forms.Label
        Me.PictureBox2 = New System.Windows.Forms.PictureBox
        Me.cmdClose = New System.Windows.Forms.Button
        Me.TransparentLabel1 = New TransparentLabel
        Me.lblGUIVersion = New System.Windows.Forms.Label
        Me.pnlBottom = New System.Windows.Forms.Panel
        Me.pnlBottom.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(386, 4)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "GroupBox1"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(96, 44)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(152, 16)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Engine Version"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(96, 24)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(152, 16)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Application Version"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblEngineVer
        '
        Me.lblEngineVer.Location = New System.Drawing.Point(248, 44)
        Me.lblEngineVer.Name = "lblEngineVer"
        Me.lblEngineVer.Size = New System.Drawing.Size(128, 16)
        Me.lblEngineVer.TabIndex = 7
        Me.lblEngineVer.Text = "0.0"
        '
        'lblAppVer
        '
        Me.lblAppVer.Location = New System.Drawing.Point(248, 24)
        Me.lblAppVer.Name = "lblAppVer"
        Me.lblAppVer.Size = New System.Drawing.Size(128, 16)
        Me.lblAppVer.TabIndex = 6
        Me.lblAppVer.Text = "0.0"
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
        Me.PictureBox2.Location = New System.Drawing.Point(4, 8)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(88, 96)
        Me.PictureBox2.TabIndex = 8
        Me.PictureBox2.TabStop = False
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.BackColor = System.Drawing.SystemColors.Control
        Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdClose.Location = New System.Drawing.Point(320, 88)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(60, 24)
        Me.cmdClose.TabIndex = 0
        Me.cmdClose.Text = "&Close"
        '
        'TransparentLabel1
        '
        Me.TransparentLabel1.BackColor = System.Drawing.Color.Transparent
        Me.TransparentLabel1.Location = New System.Drawing.Point(96, 64)
        Me.TransparentLabel1.Name = "TransparentLabel1"
        Me.TransparentLabel1.Size = New System.Drawing.Size(152, 16)
        Me.TransparentLabel1.TabIndex = 4
        Me.TransparentLabel1.Text = "User Interface Version"
        Me.TransparentLabel1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblGUIVersion
        '
        Me.lblGUIVersion.Location = New System.Drawing.Point(248, 64)
        Me.lblGUIVersion.Name = "lblGUIVersion"
        Me.lblGUIVersion.Size = New System.Drawing.Size(128, 16)
        Me.lblGUIVersion.TabIndex = 7
        Me.lblGUIVersion.Text = "0.0"
        '
        'pnlBottom
        '
        Me.pnlBottom.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label2, Me.Label1, Me.lblGUIVersion, Me.TransparentLabel1, Me.PictureBox2, Me.lblAppVer, Me.lblEngineVer, Me.cmdClose})
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottom.Location = New System.Drawing.Point(0, 139)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(386, 116)
        Me.pnlBottom.TabIndex = 9
        '
        'frmAbout
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(386, 255)
        Me.ControlBox = False
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.pnlBottom, Me.GroupBox1})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAbout"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "About"
        Me.pnlBottom.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
