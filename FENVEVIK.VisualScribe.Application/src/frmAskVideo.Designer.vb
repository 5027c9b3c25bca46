<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAskVideo
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Not components Is Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAskVideo))
        Me.imlIcons = New System.Windows.Forms.ImageList(Me.components)
        Me.pnlBackground = New FENVEVIK.VisualScribe.Application.ShadePanel
        Me.chkShowAtStartup = New System.Windows.Forms.CheckBox
        Me.cmdShow = New System.Windows.Forms.Button
        Me.lblLine3 = New System.Windows.Forms.Label
        Me.lblLine2 = New System.Windows.Forms.Label
        Me.lblLine1 = New System.Windows.Forms.Label
        Me.picBox = New System.Windows.Forms.PictureBox
        Me.pnlBackground.SuspendLayout()
        CType(Me.picBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'imlIcons
        '
        Me.imlIcons.ImageStream = CType(resources.GetObject("imlIcons.ImageStream"), System.Windows.Forms.ImageListStreamer)
        ' The image stream is not shipped: its one icon is filled in here.
        Me.imlIcons.Images.Add(System.Drawing.SystemIcons.Information)
        Me.imlIcons.TransparentColor = System.Drawing.Color.Transparent
        Me.imlIcons.Images.SetKeyName(0, "video.ico")
        '
        'pnlBackground
        '
        Me.pnlBackground.Border3DStyle = System.Windows.Forms.Border3DStyle.Raised
        Me.pnlBackground.BorderColor = System.Drawing.Color.Black
        Me.pnlBackground.Caption = ""
        Me.pnlBackground.CaptionAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.pnlBackground.Color1 = System.Drawing.Color.LightBlue
        Me.pnlBackground.Color2 = System.Drawing.Color.White
        Me.pnlBackground.Controls.Add(Me.chkShowAtStartup)
        Me.pnlBackground.Controls.Add(Me.cmdShow)
        Me.pnlBackground.Controls.Add(Me.lblLine3)
        Me.pnlBackground.Controls.Add(Me.lblLine2)
        Me.pnlBackground.Controls.Add(Me.lblLine1)
        Me.pnlBackground.Controls.Add(Me.picBox)
        Me.pnlBackground.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlBackground.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pnlBackground.GradientMode = System.Drawing.Drawing2D.LinearGradientMode.Horizontal
        Me.pnlBackground.Location = New System.Drawing.Point(0, 0)
        Me.pnlBackground.Name = "pnlBackground"
        Me.pnlBackground.Picture = Nothing
        Me.pnlBackground.PictureSize = FENVEVIK.VisualScribe.Application.ShadePanel.enumPictureSize.None
        Me.pnlBackground.Size = New System.Drawing.Size(398, 268)
        Me.pnlBackground.TabIndex = 0
        '
        'chkShowAtStartup
        '
        Me.chkShowAtStartup.AutoSize = True
        Me.chkShowAtStartup.BackColor = System.Drawing.Color.Transparent
        Me.chkShowAtStartup.Checked = True
        Me.chkShowAtStartup.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkShowAtStartup.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkShowAtStartup.Location = New System.Drawing.Point(12, 245)
        Me.chkShowAtStartup.Name = "chkShowAtStartup"
        Me.chkShowAtStartup.Size = New System.Drawing.Size(202, 18)
        Me.chkShowAtStartup.TabIndex = 12
        Me.chkShowAtStartup.Text = "Show this dialog each time % starts."
        Me.chkShowAtStartup.UseVisualStyleBackColor = False
        '
        'cmdShow
        '
        Me.cmdShow.Location = New System.Drawing.Point(225, 167)
        Me.cmdShow.Name = "cmdShow"
        Me.cmdShow.Size = New System.Drawing.Size(155, 47)
        Me.cmdShow.TabIndex = 11
        Me.cmdShow.Text = "Show Video Now !"
        Me.cmdShow.UseVisualStyleBackColor = True
        '
        'lblLine3
        '
        Me.lblLine3.BackColor = System.Drawing.Color.Transparent
        Me.lblLine3.Location = New System.Drawing.Point(9, 117)
        Me.lblLine3.Name = "lblLine3"
        Me.lblLine3.Size = New System.Drawing.Size(371, 38)
        Me.lblLine3.TabIndex = 10
        Me.lblLine3.Text = "Therefore it is strongly recommended that all new users take a couple of minutes " & _
            "to view the 'Building Scripts' video."
        '
        'lblLine2
        '
        Me.lblLine2.BackColor = System.Drawing.Color.Transparent
        Me.lblLine2.Location = New System.Drawing.Point(12, 35)
        Me.lblLine2.Name = "lblLine2"
        Me.lblLine2.Size = New System.Drawing.Size(368, 82)
        Me.lblLine2.TabIndex = 9
        Me.lblLine2.Text = resources.GetString("lblLine2.Text")
        '
        'lblLine1
        '
        Me.lblLine1.AutoSize = True
        Me.lblLine1.BackColor = System.Drawing.Color.Transparent
        Me.lblLine1.Location = New System.Drawing.Point(12, 9)
        Me.lblLine1.Name = "lblLine1"
        Me.lblLine1.Size = New System.Drawing.Size(94, 16)
        Me.lblLine1.TabIndex = 8
        Me.lblLine1.Text = "Welcome to %"
        '
        'picBox
        '
        Me.picBox.BackColor = System.Drawing.Color.Transparent
        Me.picBox.Image = CType(resources.GetObject("picBox.Image"), System.Drawing.Image)
        Me.picBox.Location = New System.Drawing.Point(15, 158)
        Me.picBox.Name = "picBox"
        Me.picBox.Size = New System.Drawing.Size(91, 64)
        Me.picBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.picBox.TabIndex = 6
        Me.picBox.TabStop = False
        '
        'frmAskVideo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(398, 268)
        Me.Controls.Add(Me.pnlBackground)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmAskVideo"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Welcome"
        Me.TopMost = True
        Me.pnlBackground.ResumeLayout(False)
        Me.pnlBackground.PerformLayout()
        CType(Me.picBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlBackground As FENVEVIK.VisualScribe.Application.ShadePanel
    Friend WithEvents imlIcons As System.Windows.Forms.ImageList
    Friend WithEvents picBox As System.Windows.Forms.PictureBox
    Friend WithEvents lblLine3 As System.Windows.Forms.Label
    Friend WithEvents lblLine2 As System.Windows.Forms.Label
    Friend WithEvents lblLine1 As System.Windows.Forms.Label
    Friend WithEvents cmdShow As System.Windows.Forms.Button
    Friend WithEvents chkShowAtStartup As System.Windows.Forms.CheckBox
End Class
