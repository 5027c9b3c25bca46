Partial Class ucNullUserProperty
#Region "Windows Form Designer generated code "
    'UserControl overrides dispose to clean up the component list.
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
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lblText = New System.Windows.Forms.Label
        Me.lblWidth = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'lblText
        '
        Me.lblText.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblText.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblText.ForeColor = System.Drawing.SystemColors.GrayText
        Me.lblText.Name = "lblText"
        Me.lblText.Size = New System.Drawing.Size(150, 150)
        Me.lblText.TabIndex = 2
        Me.lblText.Text = "sdfgsdfg"
        Me.lblText.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblWidth
        '
        Me.lblWidth.AutoSize = True
        Me.lblWidth.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblWidth.Location = New System.Drawing.Point(28, 104)
        Me.lblWidth.Name = "lblWidth"
        Me.lblWidth.Size = New System.Drawing.Size(47, 15)
        Me.lblWidth.TabIndex = 3
        Me.lblWidth.Text = "Label11"
        Me.lblWidth.Visible = False
        '
        'ucNullUserProperty
        '
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblWidth, Me.lblText})
        Me.Name = "ucNullUserProperty"
        Me.ResumeLayout(False)

    End Sub
	Friend WithEvents lblText As System.Windows.Forms.Label
    Friend WithEvents lblWidth As System.Windows.Forms.Label
#End Region
End Class
