Partial Class frmMain
    Inherits System.Windows.Forms.Form
#Region " Windows Form Designer generated code "
    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents cmdBrowse As System.Windows.Forms.Button
    Friend WithEvents dlgOpen As System.Windows.Forms.OpenFileDialog
    Friend WithEvents imlIcons As System.Windows.Forms.ImageList
    Friend WithEvents cmdSave As System.Windows.Forms.Button
    Friend WithEvents cmnRightClick As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuRemove As System.Windows.Forms.MenuItem
    Friend WithEvents trvExt As System.Windows.Forms.TreeView
    Friend WithEvents prgExtension As System.Windows.Forms.PropertyGrid
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents cmdExit As System.Windows.Forms.Button
    Friend WithEvents cmdClear As System.Windows.Forms.Button
    Friend WithEvents cmdRemove As System.Windows.Forms.Button

    'This call is required by the Windows Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmMain))
        Me.trvExt = New System.Windows.Forms.TreeView
        Me.cmnRightClick = New System.Windows.Forms.ContextMenu
        Me.mnuRemove = New System.Windows.Forms.MenuItem
        Me.imlIcons = New System.Windows.Forms.ImageList(Me.components)
        Me.Label1 = New System.Windows.Forms.Label
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.prgExtension = New System.Windows.Forms.PropertyGrid
        Me.cmdBrowse = New System.Windows.Forms.Button
        Me.cmdExit = New System.Windows.Forms.Button
        Me.dlgOpen = New System.Windows.Forms.OpenFileDialog
        Me.cmdSave = New System.Windows.Forms.Button
        Me.cmdClear = New System.Windows.Forms.Button
        Me.cmdRemove = New System.Windows.Forms.Button
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'trvExt
        '
        Me.trvExt.ContextMenu = Me.cmnRightClick
        Me.trvExt.Dock = System.Windows.Forms.DockStyle.Fill
        Me.trvExt.FullRowSelect = True
        Me.trvExt.HideSelection = False
        Me.trvExt.ImageList = Me.imlIcons
        Me.trvExt.Name = "trvExt"
        Me.trvExt.ShowPlusMinus = False
        Me.trvExt.ShowRootLines = False
        Me.trvExt.Size = New System.Drawing.Size(388, 200)
        Me.trvExt.Sorted = True
        Me.trvExt.TabIndex = 0
        '
        'cmnRightClick
        '
        Me.cmnRightClick.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuRemove})
        '
        'mnuRemove
        '
        Me.mnuRemove.Index = 0
        Me.mnuRemove.Text = "&Remove"
        '
        'imlIcons
        '
        Me.imlIcons.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.imlIcons.ImageSize = New System.Drawing.Size(16, 16)
        Me.imlIcons.ImageStream = CType(resources.GetObject("imlIcons.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlIcons.TransparentColor = System.Drawing.Color.Transparent
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(348, 16)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "The items configured as available to Visual Scribe are shown below:"
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.Controls.AddRange(New System.Windows.Forms.Control() {Me.trvExt, Me.Splitter1, Me.prgExtension})
        Me.Panel1.Location = New System.Drawing.Point(4, 28)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(388, 288)
        Me.Panel1.TabIndex = 2
        '
        'Splitter1
        '
        Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Splitter1.Location = New System.Drawing.Point(0, 200)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(388, 4)
        Me.Splitter1.TabIndex = 2
        Me.Splitter1.TabStop = False
        '
        'prgExtension
        '
        Me.prgExtension.CommandsVisibleIfAvailable = True
        Me.prgExtension.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.prgExtension.HelpVisible = False
        Me.prgExtension.LargeButtons = False
        Me.prgExtension.LineColor = System.Drawing.SystemColors.ScrollBar
        Me.prgExtension.Location = New System.Drawing.Point(0, 204)
        Me.prgExtension.Name = "prgExtension"
        Me.prgExtension.PropertySort = System.Windows.Forms.PropertySort.NoSort
        Me.prgExtension.Size = New System.Drawing.Size(388, 84)
        Me.prgExtension.TabIndex = 1
        Me.prgExtension.Text = "prgExtension"
        Me.prgExtension.ToolbarVisible = False
        Me.prgExtension.ViewBackColor = System.Drawing.SystemColors.Window
        Me.prgExtension.ViewForeColor = System.Drawing.SystemColors.WindowText
        '
        'cmdBrowse
        '
        Me.cmdBrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdBrowse.Location = New System.Drawing.Point(396, 28)
        Me.cmdBrowse.Name = "cmdBrowse"
        Me.cmdBrowse.Size = New System.Drawing.Size(68, 24)
        Me.cmdBrowse.TabIndex = 3
        Me.cmdBrowse.Text = "&Browse..."
        '
        'cmdExit
        '
        Me.cmdExit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdExit.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdExit.Location = New System.Drawing.Point(396, 324)
        Me.cmdExit.Name = "cmdExit"
        Me.cmdExit.Size = New System.Drawing.Size(68, 24)
        Me.cmdExit.TabIndex = 4
        Me.cmdExit.Text = "E&xit"
        '
        'dlgOpen
        '
        Me.dlgOpen.DefaultExt = "dll"
        Me.dlgOpen.Filter = "DLLs|*.dll|All files|*.*"
        '
        'cmdSave
        '
        Me.cmdSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSave.Location = New System.Drawing.Point(396, 56)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(68, 24)
        Me.cmdSave.TabIndex = 5
        Me.cmdSave.Text = "&Save"
        '
        'cmdClear
        '
        Me.cmdClear.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClear.Location = New System.Drawing.Point(396, 84)
        Me.cmdClear.Name = "cmdClear"
        Me.cmdClear.Size = New System.Drawing.Size(68, 24)
        Me.cmdClear.TabIndex = 6
        Me.cmdClear.Text = "&Clear"
        '
        'cmdRemove
        '
        Me.cmdRemove.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdRemove.Enabled = False
        Me.cmdRemove.Location = New System.Drawing.Point(396, 112)
        Me.cmdRemove.Name = "cmdRemove"
        Me.cmdRemove.Size = New System.Drawing.Size(68, 24)
        Me.cmdRemove.TabIndex = 7
        Me.cmdRemove.Text = "&Remove"
        '
        'frmMain
        '
        Me.AllowDrop = True
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.cmdExit
        Me.ClientSize = New System.Drawing.Size(464, 349)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.cmdRemove, Me.cmdClear, Me.cmdSave, Me.cmdExit, Me.cmdBrowse, Me.Panel1, Me.Label1})
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Extension Manager"
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
#End Region
End Class
