Partial Class ucInstallLicenceKeys
    Inherits System.Windows.Forms.UserControl

    Public Sub New()
        InitializeComponent()
    End Sub

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Component As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents cmdInstAll As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cmdInstSel As System.Windows.Forms.Button
    Friend WithEvents pnlButtons As System.Windows.Forms.Panel
    Friend WithEvents lvKeys As System.Windows.Forms.ListView
    Friend WithEvents ttDisplay As System.Windows.Forms.ToolTip

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.Label1 = New System.Windows.Forms.Label
        Me.lvKeys = New System.Windows.Forms.ListView
        Me.Component = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.cmdInstAll = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.Button1 = New System.Windows.Forms.Button
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.cmdInstSel = New System.Windows.Forms.Button
        Me.pnlButtons = New System.Windows.Forms.Panel
        Me.ttDisplay = New System.Windows.Forms.ToolTip(Me.components)
        Me.pnlButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(256, 20)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "The following licence Keys are available to install:"
        '
        'lvKeys
        '
        Me.lvKeys.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvKeys.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.Component, Me.ColumnHeader1, Me.ColumnHeader2})
        Me.lvKeys.FullRowSelect = True
        Me.lvKeys.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lvKeys.HideSelection = False
        Me.lvKeys.Location = New System.Drawing.Point(4, 32)
        Me.lvKeys.MultiSelect = False
        Me.lvKeys.Name = "lvKeys"
        Me.lvKeys.Size = New System.Drawing.Size(436, 108)
        Me.lvKeys.TabIndex = 2
        Me.lvKeys.View = System.Windows.Forms.View.Details
        '
        'Component
        '
        Me.Component.Text = "Component"
        Me.Component.Width = 180
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Current Licence"
        Me.ColumnHeader1.Width = 116
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "New Licence"
        Me.ColumnHeader2.Width = 133
        '
        'cmdInstAll
        '
        Me.cmdInstAll.Location = New System.Drawing.Point(4, 44)
        Me.cmdInstAll.Name = "cmdInstAll"
        Me.cmdInstAll.Size = New System.Drawing.Size(68, 32)
        Me.cmdInstAll.TabIndex = 3
        Me.cmdInstAll.Text = "Install All"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(256, 20)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "The following licence Keys are available to install:"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(4, 44)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(68, 28)
        Me.Button1.TabIndex = 3
        Me.Button1.Text = "Button1"
        '
        'Label3
        '
        Me.Label3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.Location = New System.Drawing.Point(76, 52)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(364, 24)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "Updates all licences on the list to the New licence status."
        '
        'Label4
        '
        Me.Label4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label4.Location = New System.Drawing.Point(76, 12)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(364, 24)
        Me.Label4.TabIndex = 1
        Me.Label4.Text = "Updates the selected licence to the New licence status."
        '
        'cmdInstSel
        '
        Me.cmdInstSel.Enabled = False
        Me.cmdInstSel.Location = New System.Drawing.Point(4, 4)
        Me.cmdInstSel.Name = "cmdInstSel"
        Me.cmdInstSel.Size = New System.Drawing.Size(68, 32)
        Me.cmdInstSel.TabIndex = 3
        Me.cmdInstSel.Text = "Install Selected"
        '
        'pnlButtons
        '
        Me.pnlButtons.Controls.AddRange(New System.Windows.Forms.Control() {Me.cmdInstSel, Me.Label3, Me.cmdInstAll, Me.Button1, Me.Label4})
        Me.pnlButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlButtons.Location = New System.Drawing.Point(0, 140)
        Me.pnlButtons.Name = "pnlButtons"
        Me.pnlButtons.Size = New System.Drawing.Size(444, 76)
        Me.pnlButtons.TabIndex = 4
        '
        'ucInstallLicenceKeys
        '
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.pnlButtons, Me.lvKeys, Me.Label1, Me.Label2})
        Me.Name = "ucInstallLicenceKeys"
        Me.Size = New System.Drawing.Size(444, 216)
        Me.pnlButtons.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
