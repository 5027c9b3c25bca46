Partial Class ucHelpHyperLinkText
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
  Friend WithEvents lnkText As System.Windows.Forms.LinkLabel

  'Required by the Windows Form Designer
  Private components As System.ComponentModel.IContainer

  'NOTE: The following procedure is required by the Windows Form Designer
  'It can be modified using the Windows Form Designer.
  'Do not modify it using the code editor.
  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Me.lnkText = New System.Windows.Forms.LinkLabel()
    Me.SuspendLayout()
    '
    'lnkText
    '
    Me.lnkText.Dock = System.Windows.Forms.DockStyle.Fill
    Me.lnkText.LinkArea = New System.Windows.Forms.LinkArea(0, 0)
    Me.lnkText.Name = "lnkText"
    Me.lnkText.Size = New System.Drawing.Size(344, 208)
    Me.lnkText.TabIndex = 0
    Me.lnkText.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'ucHelpHyperLinkText
    '
    Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.lnkText})
    Me.Name = "ucHelpHyperLinkText"
    Me.Size = New System.Drawing.Size(344, 208)
    Me.ResumeLayout(False)

  End Sub

End Class
