<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDefaultOutputConfigure
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents chkAutoSave As System.Windows.Forms.CheckBox
    Friend WithEvents chkSaveOnWarning As System.Windows.Forms.CheckBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents fraAutoSave As System.Windows.Forms.Panel
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.chkAutoSave = New System.Windows.Forms.CheckBox
        Me.chkSaveOnWarning = New System.Windows.Forms.CheckBox
        Me.Button1 = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.fraAutoSave = New System.Windows.Forms.Panel
        Me.fraAutoSave.SuspendLayout()
        Me.SuspendLayout()
        '
        'chkAutoSave
        '
        Me.chkAutoSave.Location = New System.Drawing.Point(8, 8)
        Me.chkAutoSave.Name = "chkAutoSave"
        Me.chkAutoSave.Size = New System.Drawing.Size(288, 16)
        Me.chkAutoSave.TabIndex = 0
        Me.chkAutoSave.Text = "Automatically Save Script(s) after each Generation"
        '
        'chkSaveOnWarning
        '
        Me.chkSaveOnWarning.Location = New System.Drawing.Point(4, 0)
        Me.chkSaveOnWarning.Name = "chkSaveOnWarning"
        Me.chkSaveOnWarning.Size = New System.Drawing.Size(276, 16)
        Me.chkSaveOnWarning.TabIndex = 0
        Me.chkSaveOnWarning.Text = "Save even if Warnings are present in the Script(s)"
        '
        'Button1
        '
        Me.Button1.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.Button1.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Button1.Location = New System.Drawing.Point(192, 62)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(52, 24)
        Me.Button1.TabIndex = 2
        Me.Button1.Text = "&OK"
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(248, 62)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(52, 24)
        Me.cmdCancel.TabIndex = 3
        Me.cmdCancel.Text = "&Cancel"
        '
        'fraAutoSave
        '
        Me.fraAutoSave.Controls.AddRange(New System.Windows.Forms.Control() {Me.chkSaveOnWarning})
        Me.fraAutoSave.Enabled = False
        Me.fraAutoSave.Location = New System.Drawing.Point(20, 32)
        Me.fraAutoSave.Name = "fraAutoSave"
        Me.fraAutoSave.Size = New System.Drawing.Size(304, 20)
        Me.fraAutoSave.TabIndex = 1
        '
        'frmDefaultOutputConfigure
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(306, 91)
        Me.ControlBox = False
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.fraAutoSave, Me.cmdCancel, Me.Button1, Me.chkAutoSave})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "frmDefaultOutputConfigure"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Standard Script Viewer Settings"
        Me.fraAutoSave.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
