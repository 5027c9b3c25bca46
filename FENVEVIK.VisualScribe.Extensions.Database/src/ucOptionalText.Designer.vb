Partial Class ucOptionalText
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

    Friend WithEvents chkDBName As System.Windows.Forms.CheckBox
    Friend WithEvents pnlName As System.Windows.Forms.Panel
    Friend WithEvents txtDBName As System.Windows.Forms.TextBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.chkDBName = New System.Windows.Forms.CheckBox
        Me.pnlName = New System.Windows.Forms.Panel
        Me.txtDBName = New System.Windows.Forms.TextBox
        Me.pnlName.SuspendLayout()
        Me.SuspendLayout()
        '
        'chkDBName
        '
        Me.chkDBName.Dock = System.Windows.Forms.DockStyle.Left
        Me.chkDBName.Name = "chkDBName"
        Me.chkDBName.Size = New System.Drawing.Size(144, 36)
        Me.chkDBName.TabIndex = 0
        Me.chkDBName.Text = "Include the Database Name"
        '
        'pnlName
        '
        Me.pnlName.Controls.AddRange(New System.Windows.Forms.Control() {Me.txtDBName})
        Me.pnlName.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlName.Enabled = False
        Me.pnlName.Location = New System.Drawing.Point(144, 0)
        Me.pnlName.Name = "pnlName"
        Me.pnlName.Size = New System.Drawing.Size(172, 36)
        Me.pnlName.TabIndex = 1
        '
        'txtDBName
        '
        Me.txtDBName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDBName.Name = "txtDBName"
        Me.txtDBName.Size = New System.Drawing.Size(172, 18)
        Me.txtDBName.TabIndex = 1
        Me.txtDBName.Text = ""
        '
        'ucDBNameOptions
        '
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.pnlName, Me.chkDBName})
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ucDBNameOptions"
        Me.Size = New System.Drawing.Size(316, 36)
        Me.pnlName.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
