Partial Class ucHelpOptions
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    If disposing Then
      If Not (components Is Nothing) Then
        components.Dispose()
      End If
    End If
    MyBase.Dispose(disposing)
  End Sub
  Friend WithEvents lblQuestion As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents pnlCheck As System.Windows.Forms.Panel

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Me.lblQuestion = New System.Windows.Forms.Label()
    Me.Panel1 = New System.Windows.Forms.Panel()
    Me.Panel2 = New System.Windows.Forms.Panel()
    Me.pnlCheck = New System.Windows.Forms.Panel()
    Me.Panel1.SuspendLayout()
    Me.SuspendLayout()
    '
    'lblQuestion
    '
    Me.lblQuestion.Dock = System.Windows.Forms.DockStyle.Top
    Me.lblQuestion.Name = "lblQuestion"
    Me.lblQuestion.Size = New System.Drawing.Size(412, 56)
    Me.lblQuestion.TabIndex = 0
    Me.lblQuestion.Text = "Please select an option."
    Me.lblQuestion.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'Panel1
    '
    Me.Panel1.Controls.AddRange(New System.Windows.Forms.Control() {Me.pnlCheck, Me.Panel2})
    Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
    Me.Panel1.Location = New System.Drawing.Point(0, 56)
    Me.Panel1.Name = "Panel1"
    Me.Panel1.Size = New System.Drawing.Size(412, 160)
    Me.Panel1.TabIndex = 1
    '
    'Panel2
    '
    Me.Panel2.Dock = System.Windows.Forms.DockStyle.Left
    Me.Panel2.Name = "Panel2"
    Me.Panel2.Size = New System.Drawing.Size(12, 160)
    Me.Panel2.TabIndex = 1
    '
    'pnlCheck
    '
    Me.pnlCheck.Dock = System.Windows.Forms.DockStyle.Fill
    Me.pnlCheck.Location = New System.Drawing.Point(12, 0)
    Me.pnlCheck.Name = "pnlCheck"
    Me.pnlCheck.Size = New System.Drawing.Size(400, 160)
    Me.pnlCheck.TabIndex = 2
    '
    'ucHelpOptions
    '
    Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Panel1, Me.lblQuestion})
    Me.Name = "ucHelpOptions"
    Me.Size = New System.Drawing.Size(412, 216)
    Me.Panel1.ResumeLayout(False)
    Me.ResumeLayout(False)

  End Sub

End Class
