Partial Class frmWizard
   Inherits System.Windows.Forms.Form

   'Form overrides dispose to clean up the component list.
   Protected Overrides Sub Dispose(ByVal disposing As Boolean)
      If disposing Then
         If Not (components Is Nothing) Then
            components.Dispose()
         End If
      End If
      MyBase.Dispose(disposing)
   End Sub
   Friend WithEvents pnlBottom As System.Windows.Forms.Panel
   Friend WithEvents cmdClose As System.Windows.Forms.Button
   Friend WithEvents cmdNext As System.Windows.Forms.Button
   Friend WithEvents cmdPrev As System.Windows.Forms.Button
   Friend WithEvents pnlMain As System.Windows.Forms.Panel
   Friend WithEvents Label1 As System.Windows.Forms.Label
   Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
   Friend WithEvents chkXXXXX As System.Windows.Forms.CheckBox

   'Required by the Windows Form Designer
   Private components As System.ComponentModel.IContainer

   'NOTE: The following procedure is required by the Windows Form Designer
   'It can be modified using the Windows Form Designer.  
   'Do not modify it using the code editor.
   <System.Diagnostics.DebuggerStepThrough()> _
   Private Sub InitializeComponent()
      Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmWizard))
      Me.pnlBottom = New System.Windows.Forms.Panel
      Me.chkXXXXX = New System.Windows.Forms.CheckBox
      Me.GroupBox1 = New System.Windows.Forms.GroupBox
      Me.cmdPrev = New System.Windows.Forms.Button
      Me.cmdNext = New System.Windows.Forms.Button
      Me.cmdClose = New System.Windows.Forms.Button
      Me.pnlMain = New System.Windows.Forms.Panel
      Me.Label1 = New System.Windows.Forms.Label
      Me.pnlBottom.SuspendLayout()
      Me.pnlMain.SuspendLayout()
      Me.SuspendLayout()
      '
      'pnlBottom
      '
      Me.pnlBottom.Controls.Add(Me.chkXXXXX)
      Me.pnlBottom.Controls.Add(Me.GroupBox1)
      Me.pnlBottom.Controls.Add(Me.cmdPrev)
      Me.pnlBottom.Controls.Add(Me.cmdNext)
      Me.pnlBottom.Controls.Add(Me.cmdClose)
      Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
      Me.pnlBottom.Location = New System.Drawing.Point(0, 199)
      Me.pnlBottom.Name = "pnlBottom"
      Me.pnlBottom.Size = New System.Drawing.Size(366, 36)
      Me.pnlBottom.TabIndex = 0
      '
      'chkXXXXX
      '
      Me.chkXXXXX.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.chkXXXXX.Location = New System.Drawing.Point(4, 4)
      Me.chkXXXXX.Name = "chkXXXXX"
      Me.chkXXXXX.Size = New System.Drawing.Size(144, 32)
      Me.chkXXXXX.TabIndex = 4
      Me.chkXXXXX.Text = "Don't show this wizard again."
      Me.chkXXXXX.Visible = False
      '
      'GroupBox1
      '
      Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Top
      Me.GroupBox1.Location = New System.Drawing.Point(0, 0)
      Me.GroupBox1.Name = "GroupBox1"
      Me.GroupBox1.Size = New System.Drawing.Size(366, 4)
      Me.GroupBox1.TabIndex = 3
      Me.GroupBox1.TabStop = False
      Me.GroupBox1.Text = "GroupBox1"
      '
      'cmdPrev
      '
      Me.cmdPrev.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.cmdPrev.Enabled = False
      Me.cmdPrev.Location = New System.Drawing.Point(160, 8)
      Me.cmdPrev.Name = "cmdPrev"
      Me.cmdPrev.Size = New System.Drawing.Size(64, 24)
      Me.cmdPrev.TabIndex = 2
      Me.cmdPrev.Text = "< Prev"
      '
      'cmdNext
      '
      Me.cmdNext.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.cmdNext.Enabled = False
      Me.cmdNext.Location = New System.Drawing.Point(228, 8)
      Me.cmdNext.Name = "cmdNext"
      Me.cmdNext.Size = New System.Drawing.Size(64, 24)
      Me.cmdNext.TabIndex = 1
      Me.cmdNext.Text = "Next >"
      '
      'cmdClose
      '
      Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
      Me.cmdClose.Location = New System.Drawing.Point(296, 8)
      Me.cmdClose.Name = "cmdClose"
      Me.cmdClose.Size = New System.Drawing.Size(64, 24)
      Me.cmdClose.TabIndex = 0
      Me.cmdClose.Text = "Close"
      '
      'pnlMain
      '
      Me.pnlMain.Controls.Add(Me.Label1)
      Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Fill
      Me.pnlMain.Location = New System.Drawing.Point(0, 0)
      Me.pnlMain.Name = "pnlMain"
      Me.pnlMain.Size = New System.Drawing.Size(366, 199)
      Me.pnlMain.TabIndex = 1
      '
      'Label1
      '
      Me.Label1.Dock = System.Windows.Forms.DockStyle.Fill
      Me.Label1.ForeColor = System.Drawing.Color.Red
      Me.Label1.Location = New System.Drawing.Point(0, 0)
      Me.Label1.Name = "Label1"
      Me.Label1.Size = New System.Drawing.Size(366, 199)
      Me.Label1.TabIndex = 0
      Me.Label1.Text = "Unable to load the requested page."
      Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
      '
      'frmWizard
      '
      Me.AcceptButton = Me.cmdNext
      Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
      Me.CancelButton = Me.cmdClose
      Me.ClientSize = New System.Drawing.Size(366, 235)
      Me.Controls.Add(Me.pnlMain)
      Me.Controls.Add(Me.pnlBottom)
      Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
      Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
      Me.MaximizeBox = False
      Me.MinimizeBox = False
      Me.Name = "frmWizard"
      Me.ShowInTaskbar = False
      Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
      Me.Text = "Wizard"
      Me.pnlBottom.ResumeLayout(False)
      Me.pnlMain.ResumeLayout(False)
      Me.ResumeLayout(False)

   End Sub

End Class
