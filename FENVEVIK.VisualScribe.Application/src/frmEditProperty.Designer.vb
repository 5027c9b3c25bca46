Partial Class frmEditProperty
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
    Friend WithEvents pnlPropertiesControls As System.Windows.Forms.Panel
    Friend WithEvents pnlButtons As System.Windows.Forms.Panel
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdAdd As System.Windows.Forms.Button
    Friend WithEvents lblInfo As System.Windows.Forms.Label
    Friend WithEvents tmrChanged As System.Windows.Forms.Timer
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents pnlEnclosing As System.Windows.Forms.Panel

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.pnlPropertiesControls = New System.Windows.Forms.Panel()
        Me.lblInfo = New System.Windows.Forms.Label()
        Me.pnlButtons = New System.Windows.Forms.Panel()
        Me.cmdAdd = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.tmrChanged = New System.Windows.Forms.Timer(Me.components)
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.pnlEnclosing = New System.Windows.Forms.Panel()
        Me.pnlPropertiesControls.SuspendLayout()
        Me.pnlButtons.SuspendLayout()
        Me.pnlEnclosing.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlPropertiesControls
        '
        Me.pnlPropertiesControls.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblInfo})
        Me.pnlPropertiesControls.Location = New System.Drawing.Point(36, 60)
        Me.pnlPropertiesControls.Name = "pnlPropertiesControls"
        Me.pnlPropertiesControls.Size = New System.Drawing.Size(256, 168)
        Me.pnlPropertiesControls.TabIndex = 0
        '
        'lblInfo
        '
        Me.lblInfo.ForeColor = System.Drawing.SystemColors.GrayText
        Me.lblInfo.Location = New System.Drawing.Point(16, 28)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(216, 116)
        Me.lblInfo.TabIndex = 0
        Me.lblInfo.Text = "This project does not yet have any properties.  To Create properties, click the '" & _
            "Add / Remove' button below, or drag Elements onto the main Work Area."
        Me.lblInfo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblInfo.Visible = False
        '
        'pnlButtons
        '
        Me.pnlButtons.Controls.AddRange(New System.Windows.Forms.Control() {Me.cmdAdd, Me.cmdCancel, Me.cmdOK, Me.GroupBox1})
        Me.pnlButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlButtons.Location = New System.Drawing.Point(0, 250)
        Me.pnlButtons.Name = "pnlButtons"
        Me.pnlButtons.Size = New System.Drawing.Size(362, 44)
        Me.pnlButtons.TabIndex = 1
        '
        'cmdAdd
        '
        Me.cmdAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdAdd.Location = New System.Drawing.Point(4, 18)
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.Size = New System.Drawing.Size(124, 24)
        Me.cmdAdd.TabIndex = 1
        Me.cmdAdd.Text = "Add / Remove / Edit..."
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(308, 18)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(52, 24)
        Me.cmdCancel.TabIndex = 3
        Me.cmdCancel.Text = "&Cancel"
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.Location = New System.Drawing.Point(252, 18)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(52, 24)
        Me.cmdOK.TabIndex = 2
        Me.cmdOK.Text = "&OK"
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Location = New System.Drawing.Point(0, 10)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(372, 4)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "GroupBox1"
        '
        'tmrChanged
        '
        Me.tmrChanged.Enabled = True
        Me.tmrChanged.Interval = 500
        '
        'pnlEnclosing
        '
        Me.pnlEnclosing.AutoScroll = True
        Me.pnlEnclosing.Controls.AddRange(New System.Windows.Forms.Control() {Me.pnlPropertiesControls})
        Me.pnlEnclosing.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlEnclosing.Name = "pnlEnclosing"
        Me.pnlEnclosing.Size = New System.Drawing.Size(362, 250)
        Me.pnlEnclosing.TabIndex = 0
        '
        'frmEditProperty
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(362, 294)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.pnlEnclosing, Me.pnlButtons})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.HelpProvider1.SetHelpKeyword(Me, "Using_ConfiguringElements.html")
        Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Name = "frmEditProperty"
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "frmEditProperty"
        Me.pnlPropertiesControls.ResumeLayout(False)
        Me.pnlButtons.ResumeLayout(False)
        Me.pnlEnclosing.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
