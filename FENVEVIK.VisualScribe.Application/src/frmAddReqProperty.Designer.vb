Partial Class frmAddReqProperty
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents cmdAdd As System.Windows.Forms.Button
    Friend WithEvents cmdCreate As System.Windows.Forms.Button
    Friend WithEvents cmdEdit As System.Windows.Forms.Button
    Friend WithEvents pnlTop As System.Windows.Forms.Panel
    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Friend WithEvents pnlMain As System.Windows.Forms.Panel
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents prgVarDef As System.Windows.Forms.PropertyGrid
    Friend WithEvents cmdDelete As System.Windows.Forms.Button
    Friend WithEvents trvReqProp As System.Windows.Forms.TreeView

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.pnlTop = New System.Windows.Forms.Panel()
        Me.trvReqProp = New System.Windows.Forms.TreeView()
        Me.cmdDelete = New System.Windows.Forms.Button()
        Me.cmdEdit = New System.Windows.Forms.Button()
        Me.cmdCreate = New System.Windows.Forms.Button()
        Me.cmdAdd = New System.Windows.Forms.Button()
        Me.pnlBottom = New System.Windows.Forms.Panel()
        Me.prgVarDef = New System.Windows.Forms.PropertyGrid()
        Me.pnlMain = New System.Windows.Forms.Panel()
        Me.Splitter1 = New System.Windows.Forms.Splitter()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.pnlTop.SuspendLayout()
        Me.pnlBottom.SuspendLayout()
        Me.pnlMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlTop
        '
        Me.pnlTop.Controls.AddRange(New System.Windows.Forms.Control() {Me.trvReqProp, Me.cmdDelete, Me.cmdEdit, Me.cmdCreate, Me.cmdAdd})
        Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(268, 123)
        Me.pnlTop.TabIndex = 0
        '
        'trvReqProp
        '
        Me.trvReqProp.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.trvReqProp.FullRowSelect = True
        Me.trvReqProp.HideSelection = False
        Me.trvReqProp.ImageIndex = -1
        Me.trvReqProp.Name = "trvReqProp"
        Me.trvReqProp.SelectedImageIndex = -1
        Me.trvReqProp.ShowLines = False
        Me.trvReqProp.ShowPlusMinus = False
        Me.trvReqProp.ShowRootLines = False
        Me.trvReqProp.Size = New System.Drawing.Size(204, 119)
        Me.trvReqProp.TabIndex = 0
        '
        'cmdDelete
        '
        Me.cmdDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdDelete.Enabled = False
        Me.cmdDelete.Location = New System.Drawing.Point(204, 56)
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.Size = New System.Drawing.Size(64, 24)
        Me.cmdDelete.TabIndex = 3
        Me.cmdDelete.Text = "&Delete"
        '
        'cmdEdit
        '
        Me.cmdEdit.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdEdit.Enabled = False
        Me.cmdEdit.Location = New System.Drawing.Point(204, 28)
        Me.cmdEdit.Name = "cmdEdit"
        Me.cmdEdit.Size = New System.Drawing.Size(64, 24)
        Me.cmdEdit.TabIndex = 2
        Me.cmdEdit.Text = "&Edit..."
        '
        'cmdCreate
        '
        Me.cmdCreate.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCreate.Location = New System.Drawing.Point(204, 84)
        Me.cmdCreate.Name = "cmdCreate"
        Me.cmdCreate.Size = New System.Drawing.Size(64, 24)
        Me.cmdCreate.TabIndex = 4
        Me.cmdCreate.Text = "&Create..."
        '
        'cmdAdd
        '
        Me.cmdAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAdd.Enabled = False
        Me.cmdAdd.Location = New System.Drawing.Point(204, 0)
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.Size = New System.Drawing.Size(64, 24)
        Me.cmdAdd.TabIndex = 1
        Me.cmdAdd.Text = "&Add"
        '
        'pnlBottom
        '
        Me.pnlBottom.Controls.AddRange(New System.Windows.Forms.Control() {Me.prgVarDef})
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottom.Location = New System.Drawing.Point(0, 127)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(268, 152)
        Me.pnlBottom.TabIndex = 1
        '
        'prgVarDef
        '
        Me.prgVarDef.BackColor = System.Drawing.SystemColors.Window
        Me.prgVarDef.CommandsBackColor = System.Drawing.SystemColors.Window
        Me.prgVarDef.CommandsVisibleIfAvailable = True
        Me.prgVarDef.Dock = System.Windows.Forms.DockStyle.Fill
        Me.prgVarDef.LargeButtons = False
        Me.prgVarDef.LineColor = System.Drawing.SystemColors.ScrollBar
        Me.prgVarDef.Name = "prgVarDef"
        Me.prgVarDef.PropertySort = System.Windows.Forms.PropertySort.Alphabetical
        Me.prgVarDef.Size = New System.Drawing.Size(268, 152)
        Me.prgVarDef.TabIndex = 0
        Me.prgVarDef.Text = "PropertyGrid1"
        Me.prgVarDef.ToolbarVisible = False
        Me.prgVarDef.ViewBackColor = System.Drawing.SystemColors.Window
        Me.prgVarDef.ViewForeColor = System.Drawing.SystemColors.WindowText
        '
        'pnlMain
        '
        Me.pnlMain.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlMain.Controls.AddRange(New System.Windows.Forms.Control() {Me.pnlTop, Me.Splitter1, Me.pnlBottom})
        Me.pnlMain.Location = New System.Drawing.Point(4, 8)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Size = New System.Drawing.Size(268, 279)
        Me.pnlMain.TabIndex = 0
        '
        'Splitter1
        '
        Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Splitter1.Location = New System.Drawing.Point(0, 123)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(268, 4)
        Me.Splitter1.TabIndex = 1
        Me.Splitter1.TabStop = False
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdClose.Location = New System.Drawing.Point(208, 291)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(64, 24)
        Me.cmdClose.TabIndex = 1
        Me.cmdClose.Text = "&Close"
        '
        'frmAddReqProperty
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(276, 316)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.cmdClose, Me.pnlMain})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Name = "frmAddReqProperty"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Available Project Properties"
        Me.pnlTop.ResumeLayout(False)
        Me.pnlBottom.ResumeLayout(False)
        Me.pnlMain.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
