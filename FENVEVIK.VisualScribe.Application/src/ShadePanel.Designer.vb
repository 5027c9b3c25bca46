Partial Public Class ShadePanel
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents picImage As System.Windows.Forms.PictureBox
    Friend WithEvents pnlRightResize As System.Windows.Forms.Panel
    Friend WithEvents pnlBR As System.Windows.Forms.Panel
    Friend WithEvents pnlBottomResize As System.Windows.Forms.Panel

    Private Sub InitializeComponent()
        Me.picImage = New System.Windows.Forms.PictureBox
        Me.pnlRightResize = New System.Windows.Forms.Panel
        Me.pnlBottomResize = New System.Windows.Forms.Panel
        Me.pnlBR = New System.Windows.Forms.Panel()
        Me.pnlRightResize.SuspendLayout()
        Me.SuspendLayout()
        '
        'picImage
        '
        Me.picImage.BackColor = System.Drawing.Color.Transparent
        Me.picImage.Location = New System.Drawing.Point(2, 2)
        Me.picImage.Name = "picImage"
        Me.picImage.Size = New System.Drawing.Size(40, 28)
        Me.picImage.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.picImage.TabIndex = 0
        Me.picImage.TabStop = False
        Me.picImage.Visible = False
        '
        'pnlRightResize
        '
        Me.pnlRightResize.BackColor = System.Drawing.Color.Transparent
        Me.pnlRightResize.Controls.Add(Me.pnlBR)
        Me.pnlRightResize.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlRightResize.Location = New System.Drawing.Point(300, 0)
        Me.pnlRightResize.Name = "pnlRightResize"
        Me.pnlRightResize.Size = New System.Drawing.Size(4, 208)
        Me.pnlRightResize.TabIndex = 1
        Me.pnlRightResize.Visible = False
        '
        'pnlBottomResize
        '
        Me.pnlBottomResize.BackColor = System.Drawing.Color.Transparent
        Me.pnlBottomResize.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottomResize.Location = New System.Drawing.Point(0, 204)
        Me.pnlBottomResize.Name = "pnlBottomResize"
        Me.pnlBottomResize.Size = New System.Drawing.Size(300, 4)
        Me.pnlBottomResize.TabIndex = 2
        Me.pnlBottomResize.Visible = False
        '
        'pnlBR
        '
        Me.pnlBR.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBR.Location = New System.Drawing.Point(0, 204)
        Me.pnlBR.Name = "pnlBR"
        Me.pnlBR.Size = New System.Drawing.Size(4, 4)
        Me.pnlBR.TabIndex = 3
        '
        'ShadePanel
        '
        Me.Controls.Add(Me.pnlBottomResize)
        Me.Controls.Add(Me.pnlRightResize)
        Me.Controls.Add(Me.picImage)
        Me.Name = "ShadePanel"
        Me.Size = New System.Drawing.Size(304, 208)
        Me.pnlRightResize.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
