Partial Class ucHelpText
    Inherits System.Windows.Forms.UserControl

    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing AndAlso Not components Is Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(Disposing)
    End Sub
    Friend WithEvents lblText As System.Windows.Forms.Label
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lblText = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'lblText
        '
        Me.lblText.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblText.Name = "lblText"
        Me.lblText.Size = New System.Drawing.Size(348, 150)
        Me.lblText.TabIndex = 0
        Me.lblText.Text = "Label1"
        Me.lblText.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ucHelpText
        '
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblText})
        Me.Name = "ucHelpText"
        Me.Size = New System.Drawing.Size(348, 150)
        Me.ResumeLayout(False)

    End Sub

End Class
