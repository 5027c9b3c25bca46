Partial Class frmLA
    Inherits System.Windows.Forms.Form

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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer. 
    'Do not modify it using the code editor.
    Friend WithEvents rtfLicence As System.Windows.Forms.RichTextBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents optDecline As System.Windows.Forms.RadioButton
    Friend WithEvents optAgree As System.Windows.Forms.RadioButton
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.rtfLicence = New System.Windows.Forms.RichTextBox
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.optAgree = New System.Windows.Forms.RadioButton
        Me.optDecline = New System.Windows.Forms.RadioButton
        Me.cmdClose = New System.Windows.Forms.Button
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'rtfLicence
        '
        Me.rtfLicence.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.rtfLicence.Location = New System.Drawing.Point(4, 4)
        Me.rtfLicence.Name = "rtfLicence"
        Me.rtfLicence.ReadOnly = True
        Me.rtfLicence.Size = New System.Drawing.Size(304, 148)
        Me.rtfLicence.TabIndex = 0
        Me.rtfLicence.Text = ""
        '
        'Panel1
        '
        Me.Panel1.Controls.AddRange(New System.Windows.Forms.Control() {Me.optAgree, Me.optDecline, Me.cmdClose})
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 158)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(314, 28)
        Me.Panel1.TabIndex = 1
        '
        'optAgree
        '
        Me.optAgree.Location = New System.Drawing.Point(132, 6)
        Me.optAgree.Name = "optAgree"
        Me.optAgree.Size = New System.Drawing.Size(96, 16)
        Me.optAgree.TabIndex = 2
        Me.optAgree.Text = "I &Agree"
        '
        'optDecline
        '
        Me.optDecline.Checked = True
        Me.optDecline.Location = New System.Drawing.Point(4, 6)
        Me.optDecline.Name = "optDecline"
        Me.optDecline.Size = New System.Drawing.Size(96, 16)
        Me.optDecline.TabIndex = 1
        Me.optDecline.TabStop = True
        Me.optDecline.Text = "I do &Not agree"
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.Location = New System.Drawing.Point(260, 4)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(48, 20)
        Me.cmdClose.TabIndex = 0
        Me.cmdClose.Text = "&OK"
        '
        'frmLA
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(314, 186)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Panel1, Me.rtfLicence})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmLA"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Licence Agreement"
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
