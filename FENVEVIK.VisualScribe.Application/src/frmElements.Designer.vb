Partial Class frmElements
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents uWorkArea As ucWorkArea

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer


    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents cmnuElemRightClick As System.Windows.Forms.ContextMenu
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.cmnuElemRightClick = New System.Windows.Forms.ContextMenu
        Me.mnuElemProperties = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.mnuElemGenerate = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.mnuElemRename = New System.Windows.Forms.MenuItem
        Me.mnuElemDelete = New System.Windows.Forms.MenuItem
        Me.mnuElemHelpBar = New System.Windows.Forms.MenuItem
        Me.mnuElemHelp = New System.Windows.Forms.MenuItem
        Me.mmnuMain = New System.Windows.Forms.MainMenu(Me.components)
        Me.MenuItem7 = New System.Windows.Forms.MenuItem
        Me.mnuEditCut = New System.Windows.Forms.MenuItem
        Me.mnuEditCopy = New System.Windows.Forms.MenuItem
        Me.mnuEditPaste = New System.Windows.Forms.MenuItem
        Me.mnuView = New System.Windows.Forms.MenuItem
        Me.MenuItem8 = New System.Windows.Forms.MenuItem
        Me.mnuViewZoom50 = New System.Windows.Forms.MenuItem
        Me.mnuViewZoom75 = New System.Windows.Forms.MenuItem
        Me.mnuViewZoom100 = New System.Windows.Forms.MenuItem
        Me.mnuViewZoom150 = New System.Windows.Forms.MenuItem
        Me.tmrName = New System.Windows.Forms.Timer(Me.components)
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.cmnRightClickLine = New System.Windows.Forms.ContextMenu
        Me.mnuLineRemove = New System.Windows.Forms.MenuItem
        Me.uWorkArea = New ucWorkArea
        Me.pnlRename = New FENVEVIK.VisualScribe.Utility.ucFrame
        Me.txtRename = New System.Windows.Forms.TextBox
        Me.pnlMenuClick = New System.Windows.Forms.Panel
        Me.uWorkArea.SuspendLayout()
        Me.pnlRename.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmnuElemRightClick
        '
        Me.cmnuElemRightClick.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuElemProperties, Me.MenuItem2, Me.mnuElemGenerate, Me.MenuItem3, Me.mnuElemRename, Me.mnuElemDelete, Me.mnuElemHelpBar, Me.mnuElemHelp})
        '
        'mnuElemProperties
        '
        Me.mnuElemProperties.Index = 0
        Me.mnuElemProperties.MergeOrder = 100
        Me.mnuElemProperties.Text = "&All Properties..."
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 1
        Me.MenuItem2.MergeOrder = 105
        Me.MenuItem2.Text = "-"
        '
        'mnuElemGenerate
        '
        Me.mnuElemGenerate.Index = 2
        Me.mnuElemGenerate.MergeOrder = 110
        Me.mnuElemGenerate.Text = "&Generate Script"
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 3
        Me.MenuItem3.MergeOrder = 115
        Me.MenuItem3.Text = "-"
        '
        'mnuElemRename
        '
        Me.mnuElemRename.Index = 4
        Me.mnuElemRename.MergeOrder = 120
        Me.mnuElemRename.Text = "&Rename"
        '
        'mnuElemDelete
        '
        Me.mnuElemDelete.Index = 5
        Me.mnuElemDelete.MergeOrder = 130
        Me.mnuElemDelete.Text = "&Delete"
        '
        'mnuElemHelpBar
        '
        Me.mnuElemHelpBar.Index = 6
        Me.mnuElemHelpBar.MergeOrder = 135
        Me.mnuElemHelpBar.Text = "-"
        '
        'mnuElemHelp
        '
        Me.mnuElemHelp.Index = 7
        Me.mnuElemHelp.MergeOrder = 140
        Me.mnuElemHelp.Text = "Help on ???"
        '
        'mmnuMain
        '
        Me.mmnuMain.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem7, Me.mnuView})
        '
        'MenuItem7
        '
        Me.MenuItem7.Index = 0
        Me.MenuItem7.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuEditCut, Me.mnuEditCopy, Me.mnuEditPaste})
        Me.MenuItem7.MergeType = System.Windows.Forms.MenuMerge.Remove
        Me.MenuItem7.Text = "&Edit"
        Me.MenuItem7.Visible = False
        '
        'mnuEditCut
        '
        Me.mnuEditCut.Index = 0
        Me.mnuEditCut.Shortcut = System.Windows.Forms.Shortcut.CtrlX
        Me.mnuEditCut.Text = "&Cut"
        '
        'mnuEditCopy
        '
        Me.mnuEditCopy.Index = 1
        Me.mnuEditCopy.Shortcut = System.Windows.Forms.Shortcut.CtrlC
        Me.mnuEditCopy.Text = "&Copy"
        '
        'mnuEditPaste
        '
        Me.mnuEditPaste.Index = 2
        Me.mnuEditPaste.Shortcut = System.Windows.Forms.Shortcut.CtrlV
        Me.mnuEditPaste.Text = "&Paste"
        '
        'mnuView
        '
        Me.mnuView.Index = 1
        Me.mnuView.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem8})
        Me.mnuView.MergeOrder = 15
        Me.mnuView.Text = "&View"
        '
        'MenuItem8
        '
        Me.MenuItem8.Index = 0
        Me.MenuItem8.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuViewZoom50, Me.mnuViewZoom75, Me.mnuViewZoom100, Me.mnuViewZoom150})
        Me.MenuItem8.Text = "Zoom"
        '
        'mnuViewZoom50
        '
        Me.mnuViewZoom50.Index = 0
        Me.mnuViewZoom50.Text = "50 %"
        '
        'mnuViewZoom75
        '
        Me.mnuViewZoom75.Index = 1
        Me.mnuViewZoom75.Text = "75 %"
        '
        'mnuViewZoom100
        '
        Me.mnuViewZoom100.Index = 2
        Me.mnuViewZoom100.Text = "100 %"
        '
        'mnuViewZoom150
        '
        Me.mnuViewZoom150.Index = 3
        Me.mnuViewZoom150.Text = "150 %"
        '
        'tmrName
        '
        Me.tmrName.Enabled = True
        Me.tmrName.Interval = 3000
        '
        'cmnRightClickLine
        '
        Me.cmnRightClickLine.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuLineRemove})
        '
        'mnuLineRemove
        '
        Me.mnuLineRemove.Index = 0
        Me.mnuLineRemove.Text = "Remove"
        '
        'uWorkArea
        '
        Me.uWorkArea.AllowDrop = True
        Me.uWorkArea.AutoScroll = True
        Me.uWorkArea.BackColor = System.Drawing.SystemColors.Window
        Me.uWorkArea.Controls.Add(Me.pnlRename)
        Me.uWorkArea.Controls.Add(Me.pnlMenuClick)
        Me.uWorkArea.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HelpProvider1.SetHelpKeyword(Me.uWorkArea, "Using_TheWorkArea.html")
        Me.HelpProvider1.SetHelpNavigator(Me.uWorkArea, System.Windows.Forms.HelpNavigator.Topic)
        Me.uWorkArea.Location = New System.Drawing.Point(0, 0)
        Me.uWorkArea.Name = "uWorkArea"
        Me.HelpProvider1.SetShowHelp(Me.uWorkArea, True)
        Me.uWorkArea.Size = New System.Drawing.Size(344, 84)
        Me.uWorkArea.TabIndex = 0
        '
        'pnlRename
        '
        Me.pnlRename.BackColor = System.Drawing.SystemColors.ControlLight
        Me.pnlRename.Controls.Add(Me.txtRename)
        Me.pnlRename.Location = New System.Drawing.Point(64, 136)
        Me.pnlRename.Name = "pnlRename"
        Me.pnlRename.Size = New System.Drawing.Size(176, 28)
        Me.pnlRename.TabIndex = 2
        Me.pnlRename.Visible = False
        '
        'txtRename
        '
        Me.txtRename.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtRename.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtRename.Location = New System.Drawing.Point(4, 4)
        Me.txtRename.Name = "txtRename"
        Me.txtRename.Size = New System.Drawing.Size(168, 18)
        Me.txtRename.TabIndex = 4
        Me.txtRename.Text = "TextBox1"
        '
        'pnlMenuClick
        '
        Me.pnlMenuClick.Location = New System.Drawing.Point(16, 12)
        Me.pnlMenuClick.Name = "pnlMenuClick"
        Me.pnlMenuClick.Size = New System.Drawing.Size(224, 72)
        Me.pnlMenuClick.TabIndex = 1
        Me.pnlMenuClick.Visible = False
        '
        'frmElements
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(344, 84)
        Me.Controls.Add(Me.uWorkArea)
        Me.KeyPreview = True
        Me.Menu = Me.mmnuMain
        Me.Name = "frmElements"
        Me.Text = "frmElements"
        Me.uWorkArea.ResumeLayout(False)
        Me.uWorkArea.PerformLayout()
        Me.pnlRename.ResumeLayout(False)
        Me.pnlRename.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents mnuElemProperties As System.Windows.Forms.MenuItem
    Friend WithEvents mnuElemRename As System.Windows.Forms.MenuItem
    Friend WithEvents mnuElemGenerate As System.Windows.Forms.MenuItem
    Friend WithEvents mmnuMain As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem7 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem8 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEditCut As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEditCopy As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEditPaste As System.Windows.Forms.MenuItem
    Friend WithEvents mnuViewZoom50 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuViewZoom75 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuViewZoom100 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuViewZoom150 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuElemDelete As System.Windows.Forms.MenuItem
    Friend WithEvents tmrName As System.Windows.Forms.Timer
    Friend WithEvents mnuView As System.Windows.Forms.MenuItem
    Friend WithEvents pnlMenuClick As System.Windows.Forms.Panel
    Friend WithEvents pnlRename As FENVEVIK.VisualScribe.Utility.ucFrame
    Friend WithEvents txtRename As System.Windows.Forms.TextBox
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents mnuElemHelp As System.Windows.Forms.MenuItem
    Friend WithEvents cmnRightClickLine As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuLineRemove As System.Windows.Forms.MenuItem
    Friend WithEvents mnuElemHelpBar As System.Windows.Forms.MenuItem
End Class
