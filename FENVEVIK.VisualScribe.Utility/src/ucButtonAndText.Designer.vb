Partial Public MustInherit Class ucButtonAndText
    Inherits System.Windows.Forms.UserControl

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblMain As System.Windows.Forms.Label
    Friend WithEvents ttButton As System.Windows.Forms.ToolTip
    Protected WithEvents cmdOpen As System.Windows.Forms.Button
    Friend WithEvents lblWidth As System.Windows.Forms.Label

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.cmdOpen = New System.Windows.Forms.Button
        Me.lblMain = New System.Windows.Forms.Label
        Me.lblWidth = New System.Windows.Forms.Label
        Me.ttButton = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'cmdOpen
        '
        Me.cmdOpen.Location = New System.Drawing.Point(2, 2)
        Me.cmdOpen.Name = "cmdOpen"
        Me.cmdOpen.Size = New System.Drawing.Size(24, 24)
        Me.cmdOpen.TabIndex = 0
        Me.cmdOpen.Text = "..."
        '
        'lblMain
        '
        Me.lblMain.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblMain.Location = New System.Drawing.Point(30, 7)
        Me.lblMain.Name = "lblMain"
        Me.lblMain.Size = New System.Drawing.Size(118, 16)
        Me.lblMain.TabIndex = 1
        '
        'lblWidth
        '
        Me.lblWidth.AutoSize = True
        Me.lblWidth.Location = New System.Drawing.Point(30, 7)
        Me.lblWidth.Name = "lblWidth"
        Me.lblWidth.TabIndex = 2
        Me.lblWidth.Visible = False
        '
        'ucButtonAndText
        '
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.cmdOpen, Me.lblMain, Me.lblWidth})
        Me.Name = "ucButtonAndText"
        Me.Size = New System.Drawing.Size(150, 28)
        Me.ResumeLayout(False)

    End Sub
End Class
