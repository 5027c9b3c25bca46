<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class ucLabel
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblCaption = New System.Windows.Forms.Label
        Me.grpUnderline = New System.Windows.Forms.GroupBox
        Me.lblWidth = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'lblCaption
        '
        Me.lblCaption.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblCaption.Name = "lblCaption"
        Me.lblCaption.Size = New System.Drawing.Size(436, 13)
        Me.lblCaption.TabIndex = 0
        Me.lblCaption.Text = "Label1g"
        '
        'grpUnderline
        '
        Me.grpUnderline.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpUnderline.Location = New System.Drawing.Point(0, 13)
        Me.grpUnderline.Name = "grpUnderline"
        Me.grpUnderline.Size = New System.Drawing.Size(444, 4)
        Me.grpUnderline.TabIndex = 1
        Me.grpUnderline.TabStop = False
        Me.grpUnderline.Text = "GroupBox1"
        '
        'lblWidth
        '
        Me.lblWidth.AutoSize = True
        Me.lblWidth.Location = New System.Drawing.Point(200, 0)
        Me.lblWidth.Name = "lblWidth"
        Me.lblWidth.Size = New System.Drawing.Size(45, 13)
        Me.lblWidth.TabIndex = 2
        Me.lblWidth.Text = "Label1g"
        Me.lblWidth.Visible = False
        '
        'ucLabel
        '
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblWidth, Me.grpUnderline, Me.lblCaption})
        Me.Name = "ucLabel"
        Me.Size = New System.Drawing.Size(436, 17)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblCaption As System.Windows.Forms.Label
    Friend WithEvents grpUnderline As System.Windows.Forms.GroupBox
    Friend WithEvents lblWidth As System.Windows.Forms.Label

End Class
