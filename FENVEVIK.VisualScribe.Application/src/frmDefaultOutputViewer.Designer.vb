<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class frmDefaultOutputViewer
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
    Friend WithEvents pnlWhole As System.Windows.Forms.Panel
    Friend WithEvents pnlScripts As System.Windows.Forms.Panel
    Friend WithEvents pnlBottomButtons As System.Windows.Forms.Panel
    Friend WithEvents pnlWarnings As System.Windows.Forms.Panel
    Friend WithEvents pnlWarningsList As System.Windows.Forms.Panel
    Friend WithEvents trvWarnings As System.Windows.Forms.TreeView
    Friend WithEvents Splitter2 As System.Windows.Forms.Splitter
    Friend WithEvents pnlCallStack As System.Windows.Forms.Panel
    Friend WithEvents trvCallStack As System.Windows.Forms.TreeView
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents splitWarnings As System.Windows.Forms.Splitter
    Friend WithEvents tabScripts As System.Windows.Forms.TabControl
    Friend WithEvents chkShowWarnings As System.Windows.Forms.CheckBox
    Friend WithEvents imlIcons As System.Windows.Forms.ImageList
    Friend WithEvents cmdShowSource As System.Windows.Forms.Button
    Friend WithEvents mmnuMain As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents dlgSave As System.Windows.Forms.SaveFileDialog
    Friend WithEvents mnuSaveAllGen As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFile As System.Windows.Forms.MenuItem
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider

#Region " Windows Form Designer generated code "

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmDefaultOutputViewer))
        Me.pnlWhole = New System.Windows.Forms.Panel
        Me.pnlScripts = New System.Windows.Forms.Panel
        Me.tabScripts = New System.Windows.Forms.TabControl
        Me.splitWarnings = New System.Windows.Forms.Splitter
        Me.pnlWarnings = New System.Windows.Forms.Panel
        Me.pnlWarningsList = New System.Windows.Forms.Panel
        Me.trvWarnings = New System.Windows.Forms.TreeView
        Me.imlIcons = New System.Windows.Forms.ImageList(Me.components)
        Me.Splitter2 = New System.Windows.Forms.Splitter
        Me.pnlCallStack = New System.Windows.Forms.Panel
        Me.trvCallStack = New System.Windows.Forms.TreeView
        Me.pnlBottomButtons = New System.Windows.Forms.Panel
        Me.cmdShowSource = New System.Windows.Forms.Button
        Me.chkShowWarnings = New System.Windows.Forms.CheckBox
        Me.cmdClose = New System.Windows.Forms.Button
        Me.mmnuMain = New System.Windows.Forms.MainMenu
        Me.mnuFile = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.mnuSaveAllGen = New System.Windows.Forms.MenuItem
        Me.dlgSave = New System.Windows.Forms.SaveFileDialog
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.pnlWhole.SuspendLayout()
        Me.pnlScripts.SuspendLayout()
        Me.pnlWarnings.SuspendLayout()
        Me.pnlWarningsList.SuspendLayout()
        Me.pnlCallStack.SuspendLayout()
        Me.pnlBottomButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlWhole
        '
        Me.pnlWhole.Controls.AddRange(New System.Windows.Forms.Control() {Me.pnlScripts, Me.splitWarnings, Me.pnlWarnings, Me.pnlBottomButtons})
        Me.pnlWhole.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlWhole.DockPadding.All = 2
        Me.pnlWhole.Name = "pnlWhole"
        Me.pnlWhole.Size = New System.Drawing.Size(428, 333)
        Me.pnlWhole.TabIndex = 0
        '
        'pnlScripts
        '
        Me.pnlScripts.Controls.AddRange(New System.Windows.Forms.Control() {Me.tabScripts})
        Me.pnlScripts.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlScripts.Location = New System.Drawing.Point(2, 2)
        Me.pnlScripts.Name = "pnlScripts"
        Me.pnlScripts.Size = New System.Drawing.Size(424, 177)
        Me.pnlScripts.TabIndex = 0
        '
        'tabScripts
        '
        Me.tabScripts.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabScripts.Name = "tabScripts"
        Me.tabScripts.SelectedIndex = 0
        Me.tabScripts.Size = New System.Drawing.Size(424, 177)
        Me.tabScripts.TabIndex = 0
        '
        'splitWarnings
        '
        Me.splitWarnings.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.splitWarnings.Location = New System.Drawing.Point(2, 179)
        Me.splitWarnings.Name = "splitWarnings"
        Me.splitWarnings.Size = New System.Drawing.Size(424, 4)
        Me.splitWarnings.TabIndex = 1
        Me.splitWarnings.TabStop = False
        Me.splitWarnings.Visible = False
        '
        'pnlWarnings
        '
        Me.pnlWarnings.Controls.AddRange(New System.Windows.Forms.Control() {Me.pnlWarningsList, Me.Splitter2, Me.pnlCallStack})
        Me.pnlWarnings.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlWarnings.Location = New System.Drawing.Point(2, 183)
        Me.pnlWarnings.Name = "pnlWarnings"
        Me.pnlWarnings.Size = New System.Drawing.Size(424, 120)
        Me.pnlWarnings.TabIndex = 2
        Me.pnlWarnings.Visible = False
        '
        'pnlWarningsList
        '
        Me.pnlWarningsList.Controls.AddRange(New System.Windows.Forms.Control() {Me.trvWarnings})
        Me.pnlWarningsList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlWarningsList.Location = New System.Drawing.Point(0, 54)
        Me.pnlWarningsList.Name = "pnlWarningsList"
        Me.pnlWarningsList.Size = New System.Drawing.Size(424, 66)
        Me.pnlWarningsList.TabIndex = 1
        '
        'trvWarnings
        '
        Me.trvWarnings.Dock = System.Windows.Forms.DockStyle.Fill
        Me.trvWarnings.FullRowSelect = True
        Me.trvWarnings.HideSelection = False
        Me.trvWarnings.ImageList = Me.imlIcons
        Me.trvWarnings.Name = "trvWarnings"
        Me.trvWarnings.ShowLines = False
        Me.trvWarnings.ShowPlusMinus = False
        Me.trvWarnings.ShowRootLines = False
        Me.trvWarnings.Size = New System.Drawing.Size(424, 66)
        Me.trvWarnings.TabIndex = 0
        '
        'imlIcons
        '
        Me.imlIcons.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.imlIcons.ImageSize = New System.Drawing.Size(16, 16)
        Me.imlIcons.ImageStream = CType(resources.GetObject("imlIcons.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlIcons.TransparentColor = System.Drawing.Color.Transparent
        '
        'Splitter2
        '
        Me.Splitter2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter2.Location = New System.Drawing.Point(0, 50)
        Me.Splitter2.Name = "Splitter2"
        Me.Splitter2.Size = New System.Drawing.Size(424, 4)
        Me.Splitter2.TabIndex = 0
        Me.Splitter2.TabStop = False
        '
        'pnlCallStack
        '
        Me.pnlCallStack.Controls.AddRange(New System.Windows.Forms.Control() {Me.trvCallStack})
        Me.pnlCallStack.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlCallStack.Name = "pnlCallStack"
        Me.pnlCallStack.Size = New System.Drawing.Size(424, 50)
        Me.pnlCallStack.TabIndex = 5
        '
        'trvCallStack
        '
        Me.trvCallStack.Dock = System.Windows.Forms.DockStyle.Fill
        Me.trvCallStack.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.trvCallStack.FullRowSelect = True
        Me.trvCallStack.HideSelection = False
        Me.trvCallStack.ImageList = Me.imlIcons
        Me.trvCallStack.Name = "trvCallStack"
        Me.trvCallStack.ShowPlusMinus = False
        Me.trvCallStack.ShowRootLines = False
        Me.trvCallStack.Size = New System.Drawing.Size(424, 50)
        Me.trvCallStack.TabIndex = 0
        '
        'pnlBottomButtons
        '
        Me.pnlBottomButtons.Controls.AddRange(New System.Windows.Forms.Control() {Me.cmdShowSource, Me.chkShowWarnings, Me.cmdClose})
        Me.pnlBottomButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottomButtons.Location = New System.Drawing.Point(2, 303)
        Me.pnlBottomButtons.Name = "pnlBottomButtons"
        Me.pnlBottomButtons.Size = New System.Drawing.Size(424, 28)
        Me.pnlBottomButtons.TabIndex = 3
        '
        'cmdShowSource
        '
        Me.cmdShowSource.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdShowSource.Enabled = False
        Me.cmdShowSource.Location = New System.Drawing.Point(116, 4)
        Me.cmdShowSource.Name = "cmdShowSource"
        Me.cmdShowSource.Size = New System.Drawing.Size(96, 24)
        Me.cmdShowSource.TabIndex = 1
        Me.cmdShowSource.Text = "Show Source..."
        '
        'chkShowWarnings
        '
        Me.chkShowWarnings.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkShowWarnings.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkShowWarnings.Location = New System.Drawing.Point(0, 4)
        Me.chkShowWarnings.Name = "chkShowWarnings"
        Me.chkShowWarnings.Size = New System.Drawing.Size(112, 24)
        Me.chkShowWarnings.TabIndex = 0
        Me.chkShowWarnings.Text = "&Warnings / Errors"
        Me.chkShowWarnings.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdClose.Location = New System.Drawing.Point(356, 4)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(68, 24)
        Me.cmdClose.TabIndex = 2
        Me.cmdClose.Text = "&Close"
        '
        'mmnuMain
        '
        Me.mmnuMain.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFile})
        '
        'mnuFile
        '
        Me.mnuFile.Index = 0
        Me.mnuFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem3, Me.mnuSaveAllGen})
        Me.mnuFile.MergeOrder = 35
        Me.mnuFile.MergeType = System.Windows.Forms.MenuMerge.MergeItems
        Me.mnuFile.Text = "&Output"
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 0
        Me.MenuItem3.MergeOrder = 59
        Me.MenuItem3.Text = "-"
        '
        'mnuSaveAllGen
        '
        Me.mnuSaveAllGen.Index = 1
        Me.mnuSaveAllGen.MergeOrder = 62
        Me.mnuSaveAllGen.Text = "Save All &Generated Scripts"
        '
        'dlgSave
        '
        Me.dlgSave.DefaultExt = "txt"
        Me.dlgSave.FileName = "doc1"
        Me.dlgSave.Filter = "Text Files|*.txt|All Files|*.*"
        '
        'frmDefaultOutputViewer
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(428, 333)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.pnlWhole})
        Me.HelpProvider1.SetHelpKeyword(Me, "Concepts_StandardScriptViewer.html")
        Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmDefaultOutputViewer"
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.Text = "frmDefaultOutputViewer"
        Me.pnlWhole.ResumeLayout(False)
        Me.pnlScripts.ResumeLayout(False)
        Me.pnlWarnings.ResumeLayout(False)
        Me.pnlWarningsList.ResumeLayout(False)
        Me.pnlCallStack.ResumeLayout(False)
        Me.pnlBottomButtons.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region
End Class
