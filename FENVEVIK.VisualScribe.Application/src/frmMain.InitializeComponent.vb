Partial Class frmMain
    Inherits FENVEVIK.VisualScribe.Utility.PositionSavableForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.imlToolbar = New System.Windows.Forms.ImageList(Me.components)
        Me.pnlLeft = New System.Windows.Forms.Panel
        Me.pnlLibraries = New System.Windows.Forms.Panel
        Me.ucLibList = New FENVEVIK.VisualScribe.Application.ucLibraryList
        Me.cmdTemplatesHide = New System.Windows.Forms.Button
        Me.lblTemplatesHeading = New FENVEVIK.VisualScribe.Application.HeaderShadePanel
        Me.pnlProgressBar = New System.Windows.Forms.Panel
        Me.prgGen = New System.Windows.Forms.ProgressBar
        Me.prgNode = New System.Windows.Forms.PropertyGrid
        Me.lblPropertiesHeader = New FENVEVIK.VisualScribe.Application.HeaderShadePanel
        Me.pnlDataDisplay = New System.Windows.Forms.Panel
        Me.splitMDILeft = New System.Windows.Forms.Splitter
        Me.mmnuMain = New FENVEVIK.VisualScribe.Application.DebugMainMenu
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.mnuFileNew = New System.Windows.Forms.MenuItem
        Me.mnuFileOpen = New System.Windows.Forms.MenuItem
        Me.mnuFileSave = New System.Windows.Forms.MenuItem
        Me.mnuFileSaveAs = New System.Windows.Forms.MenuItem
        Me.mnuFileSaveAll = New System.Windows.Forms.MenuItem
        Me.mnuFileClose = New System.Windows.Forms.MenuItem
        Me.MenuItem5 = New System.Windows.Forms.MenuItem
        Me.mnuFileLibs = New System.Windows.Forms.MenuItem
        Me.MenuItem6 = New System.Windows.Forms.MenuItem
        Me.mnuFileExit = New System.Windows.Forms.MenuItem
        Me.mnuEdit = New System.Windows.Forms.MenuItem
        Me.mnuEditUndo = New System.Windows.Forms.MenuItem
        Me.mnuProject = New System.Windows.Forms.MenuItem
        Me.mnuProjectProperties = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.mnuFileAddLib = New System.Windows.Forms.MenuItem
        Me.MenuItem10 = New System.Windows.Forms.MenuItem
        Me.mnuProjectTemplateManage = New System.Windows.Forms.MenuItem
        Me.mnuGenerate = New System.Windows.Forms.MenuItem
        Me.mnuGenerateGenerate = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.mnuGenSendTo = New System.Windows.Forms.MenuItem
        Me.MenuItem4 = New System.Windows.Forms.MenuItem
        Me.mnuWindow = New System.Windows.Forms.MenuItem
        Me.mnuWindowCascade = New System.Windows.Forms.MenuItem
        Me.mnuWindowHoriz = New System.Windows.Forms.MenuItem
        Me.mnuWindowVert = New System.Windows.Forms.MenuItem
        Me.mnuHelp = New System.Windows.Forms.MenuItem
        Me.mnuHelpVisualScribe = New System.Windows.Forms.MenuItem
        Me.MenuItem11 = New System.Windows.Forms.MenuItem
        Me.mnuHelpGettingStarted = New System.Windows.Forms.MenuItem
        Me.mnuHelpShowGettingStarted = New System.Windows.Forms.MenuItem
        Me.MenuItem9 = New System.Windows.Forms.MenuItem
        Me.mnuHelpRegtrial = New System.Windows.Forms.MenuItem
        Me.mnuHelpRegister = New System.Windows.Forms.MenuItem
        Me.MenuItem8 = New System.Windows.Forms.MenuItem
        Me.mnuHelpAbout = New System.Windows.Forms.MenuItem
        Me.dlgOpen = New System.Windows.Forms.OpenFileDialog
        Me.imlStatusBar = New System.Windows.Forms.ImageList(Me.components)
        Me.pnlMessageHistory = New System.Windows.Forms.Panel
        Me.trvMessages = New System.Windows.Forms.TreeView
        Me.pnlMessageHistoryHeader = New System.Windows.Forms.Panel
        Me.cmdHideMessageHistory = New System.Windows.Forms.Button
        Me.cmdClear = New System.Windows.Forms.Button
        Me.lblMessageHistory1 = New FENVEVIK.VisualScribe.Application.HeaderShadePanel
        Me.splitMessageHistory = New System.Windows.Forms.Splitter
        Me.dlgSave = New System.Windows.Forms.SaveFileDialog
        Me.pnlMenuClick = New System.Windows.Forms.Panel
        Me.pnlRight = New System.Windows.Forms.Panel
        Me.pnlData = New System.Windows.Forms.Panel
        Me.lblData = New FENVEVIK.VisualScribe.Application.HeaderShadePanel
        Me.pnlShowMessageHistory = New System.Windows.Forms.Panel
        Me.lblMessageHistory2 = New FENVEVIK.VisualScribe.Application.HeaderShadePanel
        Me.splitUnderProperties = New System.Windows.Forms.Splitter
        Me.pnlProperties = New System.Windows.Forms.Panel
        Me.cmdPropertiesRestore = New System.Windows.Forms.Button
        Me.cmdPropertiesExpand = New System.Windows.Forms.Button
        Me.splitDMIRight = New System.Windows.Forms.Splitter
        Me.pnlShowTemplates = New FENVEVIK.VisualScribe.Application.HeaderShadePanel
        Me.cmdTemplatesShow = New System.Windows.Forms.Button
        Me.tmrHide = New System.Windows.Forms.Timer(Me.components)
        Me.pnlPropertiesTop = New System.Windows.Forms.Panel
        Me.splitPropertiesTop = New System.Windows.Forms.Splitter
        Me.pnlStatus = New System.Windows.Forms.Panel
        Me.lblStatus = New FENVEVIK.VisualScribe.Application.ShadePanel
        Me.imgFlash = New System.Windows.Forms.PictureBox
        Me.pnlStatusLeft = New FENVEVIK.VisualScribe.Application.ShadePanel
        Me.picStatus = New System.Windows.Forms.PictureBox
        Me.cmdShowMessageHistory = New System.Windows.Forms.Button
        Me.tmrFlash = New System.Windows.Forms.Timer(Me.components)
        Me.pnlToolBarMain = New System.Windows.Forms.Panel
        Me.pnlToolBarLeft = New System.Windows.Forms.Panel
        Me.tlbMain = New FENVEVIK.VisualScribe.Application.ucToolBar
        Me.tbNew = New System.Windows.Forms.ToolBarButton
        Me.tbOpen = New System.Windows.Forms.ToolBarButton
        Me.tbSave = New System.Windows.Forms.ToolBarButton
        Me.tbSaveAll = New System.Windows.Forms.ToolBarButton
        Me.tbAddRemoveLib = New System.Windows.Forms.ToolBarButton
        Me.tbGenerate = New System.Windows.Forms.ToolBarButton
        Me.tbUndo = New System.Windows.Forms.ToolBarButton
        Me.tbZoomIn = New System.Windows.Forms.ToolBarButton
        Me.tbZoomOut = New System.Windows.Forms.ToolBarButton
        Me.tbCustomMenu = New System.Windows.Forms.ToolBarButton
        Me.tbDivider = New System.Windows.Forms.ToolBarButton
        Me.ucWindowList = New FENVEVIK.VisualScribe.Application.ucWindowListBar
        Me.cmProjectPropertiesRoot = New System.Windows.Forms.ContextMenu
        Me.mnuProjectPopertiesDivider = New System.Windows.Forms.MenuItem
        Me.mnuProjectPropertiesAll = New System.Windows.Forms.MenuItem
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.ShadePanel1 = New FENVEVIK.VisualScribe.Application.ShadePanel
        Me.spToolstrip = New FENVEVIK.VisualScribe.Application.ShadePanel
        Me.tlsMain = New System.Windows.Forms.ToolStrip
        Me.tsbNew = New System.Windows.Forms.ToolStripButton
        Me.tsbOpen = New System.Windows.Forms.ToolStripButton
        Me.tsbSave = New System.Windows.Forms.ToolStripButton
        Me.tsbSaveAll = New System.Windows.Forms.ToolStripButton
        Me.tsbAddLibrary = New System.Windows.Forms.ToolStripButton
        Me.tsbGenerate = New System.Windows.Forms.ToolStripButton
        Me.tsbUndo = New System.Windows.Forms.ToolStripSplitButton
        Me.tsbZoomIn = New System.Windows.Forms.ToolStripButton
        Me.tsbZoomOut = New System.Windows.Forms.ToolStripButton
        Me.tsbProperties = New System.Windows.Forms.ToolStripDropDownButton
        Me.pnlShowTemplatesContainer = New System.Windows.Forms.Panel
        Me.pnlLeft.SuspendLayout()
        Me.pnlLibraries.SuspendLayout()
        Me.pnlProgressBar.SuspendLayout()
        Me.pnlMessageHistory.SuspendLayout()
        Me.pnlMessageHistoryHeader.SuspendLayout()
        Me.pnlRight.SuspendLayout()
        Me.pnlData.SuspendLayout()
        Me.pnlShowMessageHistory.SuspendLayout()
        Me.pnlProperties.SuspendLayout()
        Me.pnlStatus.SuspendLayout()
        Me.lblStatus.SuspendLayout()
        CType(Me.imgFlash, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlStatusLeft.SuspendLayout()
        CType(Me.picStatus, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlToolBarMain.SuspendLayout()
        Me.pnlToolBarLeft.SuspendLayout()
        Me.ShadePanel1.SuspendLayout()
        Me.spToolstrip.SuspendLayout()
        Me.tlsMain.SuspendLayout()
        Me.pnlShowTemplatesContainer.SuspendLayout()
        Me.SuspendLayout()
        '
        'imlToolbar
        '
        Me.imlToolbar.ImageStream = CType(resources.GetObject("imlToolbar.ImageStream"), System.Windows.Forms.ImageListStreamer)
        ' The image stream is not shipped: eleven blank images stand in for it.
        Me.imlToolbar.Images.AddStrip(New System.Drawing.Bitmap(176, 16))
        Me.imlToolbar.TransparentColor = System.Drawing.Color.Transparent
        Me.imlToolbar.Images.SetKeyName(0, "")
        Me.imlToolbar.Images.SetKeyName(1, "")
        Me.imlToolbar.Images.SetKeyName(2, "")
        Me.imlToolbar.Images.SetKeyName(3, "")
        Me.imlToolbar.Images.SetKeyName(4, "")
        Me.imlToolbar.Images.SetKeyName(5, "")
        Me.imlToolbar.Images.SetKeyName(6, "")
        Me.imlToolbar.Images.SetKeyName(7, "")
        Me.imlToolbar.Images.SetKeyName(8, "")
        Me.imlToolbar.Images.SetKeyName(9, "")
        Me.imlToolbar.Images.SetKeyName(10, "")
        '
        'pnlLeft
        '
        Me.pnlLeft.Controls.Add(Me.pnlLibraries)
        Me.pnlLeft.Controls.Add(Me.pnlProgressBar)
        Me.pnlLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlLeft.Location = New System.Drawing.Point(0, 50)
        Me.pnlLeft.Name = "pnlLeft"
        Me.pnlLeft.Size = New System.Drawing.Size(224, 341)
        Me.pnlLeft.TabIndex = 1
        '
        'pnlLibraries
        '
        Me.pnlLibraries.Controls.Add(Me.ucLibList)
        Me.pnlLibraries.Controls.Add(Me.cmdTemplatesHide)
        Me.pnlLibraries.Controls.Add(Me.lblTemplatesHeading)
        Me.pnlLibraries.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlLibraries.Location = New System.Drawing.Point(0, 0)
        Me.pnlLibraries.Name = "pnlLibraries"
        Me.pnlLibraries.Size = New System.Drawing.Size(224, 325)
        Me.pnlLibraries.TabIndex = 0
        '
        'ucLibList
        '
        Me.ucLibList.bShowRtClick = True
        Me.ucLibList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ucLibList.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HelpProvider1.SetHelpKeyword(Me.ucLibList, "Concepts_TemplatesWindow.html")
        Me.HelpProvider1.SetHelpNavigator(Me.ucLibList, System.Windows.Forms.HelpNavigator.Topic)
        Me.ucLibList.Location = New System.Drawing.Point(0, 16)
        Me.ucLibList.Name = "ucLibList"
        Me.HelpProvider1.SetShowHelp(Me.ucLibList, True)
        Me.ucLibList.Size = New System.Drawing.Size(224, 309)
        Me.ucLibList.TabIndex = 2
        '
        'cmdTemplatesHide
        '
        Me.cmdTemplatesHide.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdTemplatesHide.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(78, Byte), Integer), CType(CType(152, Byte), Integer))
        Me.cmdTemplatesHide.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdTemplatesHide.Font = New System.Drawing.Font("Wingdings", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.cmdTemplatesHide.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.cmdTemplatesHide.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdTemplatesHide.Location = New System.Drawing.Point(208, 0)
        Me.cmdTemplatesHide.Name = "cmdTemplatesHide"
        Me.cmdTemplatesHide.Size = New System.Drawing.Size(16, 16)
        Me.cmdTemplatesHide.TabIndex = 1
        Me.cmdTemplatesHide.Text = "ç"
        Me.cmdTemplatesHide.UseVisualStyleBackColor = False
        '
        'lblTemplatesHeading
        '
        Me.lblTemplatesHeading.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(78, Byte), Integer), CType(CType(152, Byte), Integer))
        Me.lblTemplatesHeading.Border3DStyle = System.Windows.Forms.Border3DStyle.Raised
        Me.lblTemplatesHeading.BorderColor = System.Drawing.Color.Black
        Me.lblTemplatesHeading.Caption = "Project Components"
        Me.lblTemplatesHeading.CaptionAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblTemplatesHeading.Color1 = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(78, Byte), Integer), CType(CType(230, Byte), Integer))
        Me.lblTemplatesHeading.Color2 = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(78, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.lblTemplatesHeading.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblTemplatesHeading.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTemplatesHeading.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.lblTemplatesHeading.GradientMode = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.lblTemplatesHeading.Location = New System.Drawing.Point(0, 0)
        Me.lblTemplatesHeading.Name = "lblTemplatesHeading"
        Me.lblTemplatesHeading.Picture = Nothing
        Me.lblTemplatesHeading.PictureSize = FENVEVIK.VisualScribe.Application.ShadePanel.enumPictureSize.None
        Me.lblTemplatesHeading.Size = New System.Drawing.Size(224, 16)
        Me.lblTemplatesHeading.TabIndex = 0
        '
        'pnlProgressBar
        '
        Me.pnlProgressBar.Controls.Add(Me.prgGen)
        Me.pnlProgressBar.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlProgressBar.Location = New System.Drawing.Point(0, 325)
        Me.pnlProgressBar.Name = "pnlProgressBar"
        Me.pnlProgressBar.Size = New System.Drawing.Size(224, 16)
        Me.pnlProgressBar.TabIndex = 1
        Me.pnlProgressBar.Visible = False
        '
        'prgGen
        '
        Me.prgGen.Dock = System.Windows.Forms.DockStyle.Fill
        Me.prgGen.Location = New System.Drawing.Point(0, 0)
        Me.prgGen.Name = "prgGen"
        Me.prgGen.Size = New System.Drawing.Size(224, 16)
        Me.prgGen.TabIndex = 0
        '
        'prgNode
        '
        Me.prgNode.BackColor = System.Drawing.SystemColors.Window
        Me.prgNode.CommandsBackColor = System.Drawing.SystemColors.Window
        Me.prgNode.Dock = System.Windows.Forms.DockStyle.Fill
        Me.prgNode.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.prgNode.HelpVisible = False
        Me.prgNode.LineColor = System.Drawing.SystemColors.ScrollBar
        Me.prgNode.Location = New System.Drawing.Point(0, 16)
        Me.prgNode.Name = "prgNode"
        Me.prgNode.PropertySort = System.Windows.Forms.PropertySort.NoSort
        Me.prgNode.Size = New System.Drawing.Size(156, 80)
        Me.prgNode.TabIndex = 2
        Me.prgNode.ToolbarVisible = False
        Me.prgNode.Visible = False
        '
        'lblPropertiesHeader
        '
        Me.lblPropertiesHeader.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(78, Byte), Integer), CType(CType(152, Byte), Integer))
        Me.lblPropertiesHeader.Border3DStyle = System.Windows.Forms.Border3DStyle.Raised
        Me.lblPropertiesHeader.BorderColor = System.Drawing.Color.Black
        Me.lblPropertiesHeader.Caption = "Properties"
        Me.lblPropertiesHeader.CaptionAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblPropertiesHeader.Color1 = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(78, Byte), Integer), CType(CType(230, Byte), Integer))
        Me.lblPropertiesHeader.Color2 = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(78, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.lblPropertiesHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblPropertiesHeader.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPropertiesHeader.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.lblPropertiesHeader.GradientMode = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.lblPropertiesHeader.Location = New System.Drawing.Point(0, 0)
        Me.lblPropertiesHeader.Name = "lblPropertiesHeader"
        Me.lblPropertiesHeader.Picture = Nothing
        Me.lblPropertiesHeader.PictureSize = FENVEVIK.VisualScribe.Application.ShadePanel.enumPictureSize.None
        Me.lblPropertiesHeader.Size = New System.Drawing.Size(156, 16)
        Me.lblPropertiesHeader.TabIndex = 0
        '
        'pnlDataDisplay
        '
        Me.pnlDataDisplay.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlDataDisplay.Location = New System.Drawing.Point(0, 16)
        Me.pnlDataDisplay.Name = "pnlDataDisplay"
        Me.pnlDataDisplay.Size = New System.Drawing.Size(156, 209)
        Me.pnlDataDisplay.TabIndex = 1
        '
        'splitMDILeft
        '
        Me.splitMDILeft.BackColor = System.Drawing.SystemColors.Control
        Me.splitMDILeft.Location = New System.Drawing.Point(224, 50)
        Me.splitMDILeft.Name = "splitMDILeft"
        Me.splitMDILeft.Size = New System.Drawing.Size(4, 325)
        Me.splitMDILeft.TabIndex = 0
        Me.splitMDILeft.TabStop = False
        '
        'mmnuMain
        '
        Me.mmnuMain.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem1, Me.mnuEdit, Me.mnuProject, Me.mnuGenerate, Me.mnuWindow, Me.mnuHelp})
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 0
        Me.MenuItem1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFileNew, Me.mnuFileOpen, Me.mnuFileSave, Me.mnuFileSaveAs, Me.mnuFileSaveAll, Me.mnuFileClose, Me.MenuItem5, Me.mnuFileLibs, Me.MenuItem6, Me.mnuFileExit})
        Me.MenuItem1.MergeType = System.Windows.Forms.MenuMerge.MergeItems
        Me.MenuItem1.Text = "&File"
        '
        'mnuFileNew
        '
        Me.mnuFileNew.Index = 0
        Me.mnuFileNew.Text = "&New"
        '
        'mnuFileOpen
        '
        Me.mnuFileOpen.Index = 1
        Me.mnuFileOpen.Text = "&Open..."
        '
        'mnuFileSave
        '
        Me.mnuFileSave.Enabled = False
        Me.mnuFileSave.Index = 2
        Me.mnuFileSave.Shortcut = System.Windows.Forms.Shortcut.CtrlS
        Me.mnuFileSave.Text = "&Save Project"
        '
        'mnuFileSaveAs
        '
        Me.mnuFileSaveAs.Enabled = False
        Me.mnuFileSaveAs.Index = 3
        Me.mnuFileSaveAs.Text = "Save Project &As..."
        '
        'mnuFileSaveAll
        '
        Me.mnuFileSaveAll.Enabled = False
        Me.mnuFileSaveAll.Index = 4
        Me.mnuFileSaveAll.Text = "Sa&ve All"
        '
        'mnuFileClose
        '
        Me.mnuFileClose.Enabled = False
        Me.mnuFileClose.Index = 5
        Me.mnuFileClose.Text = "&Close Project"
        '
        'MenuItem5
        '
        Me.MenuItem5.Index = 6
        Me.MenuItem5.MergeOrder = 100
        Me.MenuItem5.Text = "-"
        '
        'mnuFileLibs
        '
        Me.mnuFileLibs.Index = 7
        Me.mnuFileLibs.MergeOrder = 100
        Me.mnuFileLibs.Text = "&Manage Libraries..."
        '
        'MenuItem6
        '
        Me.MenuItem6.Index = 8
        Me.MenuItem6.MergeOrder = 100
        Me.MenuItem6.Text = "-"
        '
        'mnuFileExit
        '
        Me.mnuFileExit.Index = 9
        Me.mnuFileExit.MergeOrder = 110
        Me.mnuFileExit.Text = "E&xit"
        '
        'mnuEdit
        '
        Me.mnuEdit.Enabled = False
        Me.mnuEdit.Index = 1
        Me.mnuEdit.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuEditUndo})
        Me.mnuEdit.MergeOrder = 10
        Me.mnuEdit.MergeType = System.Windows.Forms.MenuMerge.MergeItems
        Me.mnuEdit.Text = "&Edit"
        '
        'mnuEditUndo
        '
        Me.mnuEditUndo.Enabled = False
        Me.mnuEditUndo.Index = 0
        Me.mnuEditUndo.Text = "(Can't Undo)"
        '
        'mnuProject
        '
        Me.mnuProject.Enabled = False
        Me.mnuProject.Index = 2
        Me.mnuProject.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuProjectProperties, Me.MenuItem2, Me.mnuFileAddLib, Me.MenuItem10, Me.mnuProjectTemplateManage})
        Me.mnuProject.MergeOrder = 20
        Me.mnuProject.MergeType = System.Windows.Forms.MenuMerge.MergeItems
        Me.mnuProject.Text = "&Project"
        '
        'mnuProjectProperties
        '
        Me.mnuProjectProperties.Index = 0
        Me.mnuProjectProperties.MergeOrder = 100
        Me.mnuProjectProperties.Text = "&Property Settings..."
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 1
        Me.MenuItem2.MergeOrder = 105
        Me.MenuItem2.Text = "-"
        '
        'mnuFileAddLib
        '
        Me.mnuFileAddLib.Index = 2
        Me.mnuFileAddLib.MergeOrder = 110
        Me.mnuFileAddLib.Text = "&Add/Remove Library..."
        '
        'MenuItem10
        '
        Me.MenuItem10.Index = 3
        Me.MenuItem10.MergeOrder = 115
        Me.MenuItem10.Text = "-"
        '
        'mnuProjectTemplateManage
        '
        Me.mnuProjectTemplateManage.Index = 4
        Me.mnuProjectTemplateManage.MergeOrder = 120
        Me.mnuProjectTemplateManage.Text = "Manage Script Templates..."
        '
        'mnuGenerate
        '
        Me.mnuGenerate.Enabled = False
        Me.mnuGenerate.Index = 3
        Me.mnuGenerate.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuGenerateGenerate, Me.MenuItem3, Me.mnuGenSendTo, Me.MenuItem4})
        Me.mnuGenerate.MergeOrder = 30
        Me.mnuGenerate.MergeType = System.Windows.Forms.MenuMerge.MergeItems
        Me.mnuGenerate.Text = "&Generate"
        '
        'mnuGenerateGenerate
        '
        Me.mnuGenerateGenerate.Index = 0
        Me.mnuGenerateGenerate.Text = "&Generate Script"
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 1
        Me.MenuItem3.Text = "-"
        '
        'mnuGenSendTo
        '
        Me.mnuGenSendTo.Index = 2
        Me.mnuGenSendTo.MergeOrder = 100
        Me.mnuGenSendTo.Text = "Send Result To"
        '
        'MenuItem4
        '
        Me.MenuItem4.Index = 3
        Me.MenuItem4.MergeOrder = 100
        Me.MenuItem4.Text = "-"
        '
        'mnuWindow
        '
        Me.mnuWindow.Enabled = False
        Me.mnuWindow.Index = 4
        Me.mnuWindow.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuWindowCascade, Me.mnuWindowHoriz, Me.mnuWindowVert})
        Me.mnuWindow.MergeOrder = 100
        Me.mnuWindow.Text = "&Window"
        '
        'mnuWindowCascade
        '
        Me.mnuWindowCascade.Index = 0
        Me.mnuWindowCascade.Text = "Ca&scade Windows"
        '
        'mnuWindowHoriz
        '
        Me.mnuWindowHoriz.Index = 1
        Me.mnuWindowHoriz.Text = "Tile Windows &Horizontally"
        '
        'mnuWindowVert
        '
        Me.mnuWindowVert.Index = 2
        Me.mnuWindowVert.Text = "Tile Windows &Vertically"
        '
        'mnuHelp
        '
        Me.mnuHelp.Index = 5
        Me.mnuHelp.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuHelpVisualScribe, Me.MenuItem11, Me.mnuHelpGettingStarted, Me.mnuHelpShowGettingStarted, Me.MenuItem9, Me.mnuHelpRegtrial, Me.mnuHelpRegister, Me.MenuItem8, Me.mnuHelpAbout})
        Me.mnuHelp.MergeOrder = 1000
        Me.mnuHelp.Text = "&Help"
        '
        'mnuHelpVisualScribe
        '
        Me.mnuHelpVisualScribe.Index = 0
        Me.mnuHelpVisualScribe.Text = "&Visual Scribe"
        '
        'MenuItem11
        '
        Me.MenuItem11.Index = 1
        Me.MenuItem11.MergeOrder = 100
        Me.MenuItem11.Text = "-"
        '
        'mnuHelpGettingStarted
        '
        Me.mnuHelpGettingStarted.Index = 2
        Me.mnuHelpGettingStarted.MergeOrder = 100
        Me.mnuHelpGettingStarted.Text = "&Getting Started"
        '
        'mnuHelpShowGettingStarted
        '
        Me.mnuHelpShowGettingStarted.Index = 3
        Me.mnuHelpShowGettingStarted.MergeOrder = 100
        Me.mnuHelpShowGettingStarted.Text = "Show Getting Started at Startup"
        '
        'MenuItem9
        '
        Me.MenuItem9.Index = 4
        Me.MenuItem9.MergeOrder = 100
        Me.MenuItem9.Text = "-"
        '
        'mnuHelpRegtrial
        '
        Me.mnuHelpRegtrial.Index = 5
        Me.mnuHelpRegtrial.Text = "&Register for Trialling Information..."
        '
        'mnuHelpRegister
        '
        Me.mnuHelpRegister.Index = 6
        Me.mnuHelpRegister.MergeOrder = 100
        Me.mnuHelpRegister.Text = "Licence..."
        '
        'MenuItem8
        '
        Me.MenuItem8.Index = 7
        Me.MenuItem8.MergeOrder = 100
        Me.MenuItem8.Text = "-"
        '
        'mnuHelpAbout
        '
        Me.mnuHelpAbout.Index = 8
        Me.mnuHelpAbout.MergeOrder = 100
        Me.mnuHelpAbout.Text = "About..."
        '
        'imlStatusBar
        '
        Me.imlStatusBar.ImageStream = CType(resources.GetObject("imlStatusBar.ImageStream"), System.Windows.Forms.ImageListStreamer)
        ' The image stream is not shipped: the four message icons (none, information, warning,
        ' error) that the message list indexes are filled in here.
        Me.imlStatusBar.Images.AddRange(New System.Drawing.Image() {New System.Drawing.Bitmap(16, 16), System.Drawing.SystemIcons.Information.ToBitmap, System.Drawing.SystemIcons.Warning.ToBitmap, System.Drawing.SystemIcons.Error.ToBitmap})
        Me.imlStatusBar.TransparentColor = System.Drawing.Color.Transparent
        Me.imlStatusBar.Images.SetKeyName(0, "")
        Me.imlStatusBar.Images.SetKeyName(1, "")
        Me.imlStatusBar.Images.SetKeyName(2, "")
        Me.imlStatusBar.Images.SetKeyName(3, "")
        '
        'pnlMessageHistory
        '
        Me.pnlMessageHistory.Controls.Add(Me.trvMessages)
        Me.pnlMessageHistory.Controls.Add(Me.pnlMessageHistoryHeader)
        Me.pnlMessageHistory.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlMessageHistory.Location = New System.Drawing.Point(244, 295)
        Me.pnlMessageHistory.Name = "pnlMessageHistory"
        Me.pnlMessageHistory.Size = New System.Drawing.Size(302, 80)
        Me.pnlMessageHistory.TabIndex = 7
        Me.pnlMessageHistory.Visible = False
        '
        'trvMessages
        '
        Me.trvMessages.Dock = System.Windows.Forms.DockStyle.Fill
        Me.trvMessages.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.trvMessages.FullRowSelect = True
        Me.trvMessages.ImageIndex = 0
        Me.trvMessages.ImageList = Me.imlStatusBar
        Me.trvMessages.Location = New System.Drawing.Point(0, 16)
        Me.trvMessages.Name = "trvMessages"
        Me.trvMessages.SelectedImageIndex = 0
        Me.trvMessages.ShowLines = False
        Me.trvMessages.ShowPlusMinus = False
        Me.trvMessages.ShowRootLines = False
        Me.trvMessages.Size = New System.Drawing.Size(302, 64)
        Me.trvMessages.TabIndex = 0
        '
        'pnlMessageHistoryHeader
        '
        Me.pnlMessageHistoryHeader.BackColor = System.Drawing.SystemColors.Desktop
        Me.pnlMessageHistoryHeader.Controls.Add(Me.cmdHideMessageHistory)
        Me.pnlMessageHistoryHeader.Controls.Add(Me.cmdClear)
        Me.pnlMessageHistoryHeader.Controls.Add(Me.lblMessageHistory1)
        Me.pnlMessageHistoryHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlMessageHistoryHeader.Location = New System.Drawing.Point(0, 0)
        Me.pnlMessageHistoryHeader.Name = "pnlMessageHistoryHeader"
        Me.pnlMessageHistoryHeader.Size = New System.Drawing.Size(302, 16)
        Me.pnlMessageHistoryHeader.TabIndex = 0
        '
        'cmdHideMessageHistory
        '
        Me.cmdHideMessageHistory.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(78, Byte), Integer), CType(CType(152, Byte), Integer))
        Me.cmdHideMessageHistory.Dock = System.Windows.Forms.DockStyle.Right
        Me.cmdHideMessageHistory.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdHideMessageHistory.Font = New System.Drawing.Font("Wingdings", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.cmdHideMessageHistory.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.cmdHideMessageHistory.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdHideMessageHistory.Location = New System.Drawing.Point(286, 0)
        Me.cmdHideMessageHistory.Name = "cmdHideMessageHistory"
        Me.cmdHideMessageHistory.Size = New System.Drawing.Size(16, 16)
        Me.cmdHideMessageHistory.TabIndex = 2
        Me.cmdHideMessageHistory.Text = "ê"
        Me.cmdHideMessageHistory.UseVisualStyleBackColor = False
        '
        'cmdClear
        '
        Me.cmdClear.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClear.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdClear.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClear.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.cmdClear.Location = New System.Drawing.Point(246, 0)
        Me.cmdClear.Name = "cmdClear"
        Me.cmdClear.Size = New System.Drawing.Size(36, 16)
        Me.cmdClear.TabIndex = 1
        Me.cmdClear.Text = "Clear"
        '
        'lblMessageHistory1
        '
        Me.lblMessageHistory1.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(78, Byte), Integer), CType(CType(152, Byte), Integer))
        Me.lblMessageHistory1.Border3DStyle = System.Windows.Forms.Border3DStyle.Raised
        Me.lblMessageHistory1.BorderColor = System.Drawing.Color.Black
        Me.lblMessageHistory1.Caption = "Message History"
        Me.lblMessageHistory1.CaptionAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblMessageHistory1.Color1 = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(78, Byte), Integer), CType(CType(230, Byte), Integer))
        Me.lblMessageHistory1.Color2 = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(78, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.lblMessageHistory1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblMessageHistory1.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMessageHistory1.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.lblMessageHistory1.GradientMode = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.lblMessageHistory1.Location = New System.Drawing.Point(0, 0)
        Me.lblMessageHistory1.Name = "lblMessageHistory1"
        Me.lblMessageHistory1.Picture = Nothing
        Me.lblMessageHistory1.PictureSize = FENVEVIK.VisualScribe.Application.ShadePanel.enumPictureSize.None
        Me.lblMessageHistory1.Size = New System.Drawing.Size(302, 16)
        Me.lblMessageHistory1.TabIndex = 0
        '
        'splitMessageHistory
        '
        Me.splitMessageHistory.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.splitMessageHistory.Location = New System.Drawing.Point(244, 291)
        Me.splitMessageHistory.Name = "splitMessageHistory"
        Me.splitMessageHistory.Size = New System.Drawing.Size(298, 4)
        Me.splitMessageHistory.TabIndex = 6
        Me.splitMessageHistory.TabStop = False
        '
        'dlgSave
        '
        Me.dlgSave.DefaultExt = "sdoc"
        Me.dlgSave.FileName = "doc1"
        Me.dlgSave.Filter = "FENVEVIK.VisualScribe.Engine files|*.sdoc|All files|*.*"
        Me.dlgSave.Title = "Save Project As"
        '
        'pnlMenuClick
        '
        Me.pnlMenuClick.Location = New System.Drawing.Point(268, 92)
        Me.pnlMenuClick.Name = "pnlMenuClick"
        Me.pnlMenuClick.Size = New System.Drawing.Size(176, 64)
        Me.pnlMenuClick.TabIndex = 5
        Me.pnlMenuClick.Visible = False
        '
        'pnlRight
        '
        Me.pnlRight.Controls.Add(Me.pnlData)
        Me.pnlRight.Controls.Add(Me.pnlShowMessageHistory)
        Me.pnlRight.Controls.Add(Me.splitUnderProperties)
        Me.pnlRight.Controls.Add(Me.pnlProperties)
        Me.pnlRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlRight.Location = New System.Drawing.Point(546, 50)
        Me.pnlRight.Name = "pnlRight"
        Me.pnlRight.Size = New System.Drawing.Size(156, 341)
        Me.pnlRight.TabIndex = 8
        Me.pnlRight.Visible = False
        '
        'pnlData
        '
        Me.pnlData.BackColor = System.Drawing.SystemColors.Window
        Me.pnlData.Controls.Add(Me.pnlDataDisplay)
        Me.pnlData.Controls.Add(Me.lblData)
        Me.pnlData.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HelpProvider1.SetHelpKeyword(Me.pnlData, "Concepts_DataWindow.html")
        Me.HelpProvider1.SetHelpNavigator(Me.pnlData, System.Windows.Forms.HelpNavigator.Topic)
        Me.pnlData.Location = New System.Drawing.Point(0, 100)
        Me.pnlData.Name = "pnlData"
        Me.HelpProvider1.SetShowHelp(Me.pnlData, True)
        Me.pnlData.Size = New System.Drawing.Size(156, 225)
        Me.pnlData.TabIndex = 3
        '
        'lblData
        '
        Me.lblData.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(78, Byte), Integer), CType(CType(152, Byte), Integer))
        Me.lblData.Border3DStyle = System.Windows.Forms.Border3DStyle.Raised
        Me.lblData.BorderColor = System.Drawing.Color.Black
        Me.lblData.Caption = "Data"
        Me.lblData.CaptionAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblData.Color1 = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(78, Byte), Integer), CType(CType(230, Byte), Integer))
        Me.lblData.Color2 = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(78, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.lblData.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblData.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblData.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.lblData.GradientMode = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.lblData.Location = New System.Drawing.Point(0, 0)
        Me.lblData.Name = "lblData"
        Me.lblData.Picture = Nothing
        Me.lblData.PictureSize = FENVEVIK.VisualScribe.Application.ShadePanel.enumPictureSize.None
        Me.lblData.Size = New System.Drawing.Size(156, 16)
        Me.lblData.TabIndex = 0
        '
        'pnlShowMessageHistory
        '
        Me.pnlShowMessageHistory.Controls.Add(Me.lblMessageHistory2)
        Me.pnlShowMessageHistory.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlShowMessageHistory.Location = New System.Drawing.Point(0, 325)
        Me.pnlShowMessageHistory.Name = "pnlShowMessageHistory"
        Me.pnlShowMessageHistory.Size = New System.Drawing.Size(156, 16)
        Me.pnlShowMessageHistory.TabIndex = 21
        '
        'lblMessageHistory2
        '
        Me.lblMessageHistory2.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(78, Byte), Integer), CType(CType(152, Byte), Integer))
        Me.lblMessageHistory2.Border3DStyle = System.Windows.Forms.Border3DStyle.Raised
        Me.lblMessageHistory2.BorderColor = System.Drawing.Color.Black
        Me.lblMessageHistory2.Caption = "Message History"
        Me.lblMessageHistory2.CaptionAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblMessageHistory2.Color1 = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(78, Byte), Integer), CType(CType(230, Byte), Integer))
        Me.lblMessageHistory2.Color2 = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(78, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.lblMessageHistory2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblMessageHistory2.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMessageHistory2.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.lblMessageHistory2.GradientMode = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.lblMessageHistory2.Location = New System.Drawing.Point(0, 0)
        Me.lblMessageHistory2.Name = "lblMessageHistory2"
        Me.lblMessageHistory2.Picture = Nothing
        Me.lblMessageHistory2.PictureSize = FENVEVIK.VisualScribe.Application.ShadePanel.enumPictureSize.None
        Me.lblMessageHistory2.Size = New System.Drawing.Size(156, 16)
        Me.lblMessageHistory2.TabIndex = 0
        '
        'splitUnderProperties
        '
        Me.splitUnderProperties.Dock = System.Windows.Forms.DockStyle.Top
        Me.splitUnderProperties.Location = New System.Drawing.Point(0, 96)
        Me.splitUnderProperties.Name = "splitUnderProperties"
        Me.splitUnderProperties.Size = New System.Drawing.Size(156, 4)
        Me.splitUnderProperties.TabIndex = 2
        Me.splitUnderProperties.TabStop = False
        '
        'pnlProperties
        '
        Me.pnlProperties.BackColor = System.Drawing.SystemColors.Window
        Me.pnlProperties.Controls.Add(Me.cmdPropertiesRestore)
        Me.pnlProperties.Controls.Add(Me.cmdPropertiesExpand)
        Me.pnlProperties.Controls.Add(Me.prgNode)
        Me.pnlProperties.Controls.Add(Me.lblPropertiesHeader)
        Me.pnlProperties.Dock = System.Windows.Forms.DockStyle.Top
        Me.HelpProvider1.SetHelpKeyword(Me.pnlProperties, "Concepts_PropertiesWindow.html")
        Me.HelpProvider1.SetHelpNavigator(Me.pnlProperties, System.Windows.Forms.HelpNavigator.Topic)
        Me.pnlProperties.Location = New System.Drawing.Point(0, 0)
        Me.pnlProperties.Name = "pnlProperties"
        Me.HelpProvider1.SetShowHelp(Me.pnlProperties, True)
        Me.pnlProperties.Size = New System.Drawing.Size(156, 96)
        Me.pnlProperties.TabIndex = 0
        '
        'cmdPropertiesRestore
        '
        Me.cmdPropertiesRestore.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdPropertiesRestore.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(78, Byte), Integer), CType(CType(152, Byte), Integer))
        Me.cmdPropertiesRestore.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdPropertiesRestore.Font = New System.Drawing.Font("Wingdings", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.cmdPropertiesRestore.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.cmdPropertiesRestore.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdPropertiesRestore.Location = New System.Drawing.Point(140, 0)
        Me.cmdPropertiesRestore.Name = "cmdPropertiesRestore"
        Me.cmdPropertiesRestore.Size = New System.Drawing.Size(16, 16)
        Me.cmdPropertiesRestore.TabIndex = 1
        Me.cmdPropertiesRestore.Text = "è"
        Me.cmdPropertiesRestore.UseVisualStyleBackColor = False
        Me.cmdPropertiesRestore.Visible = False
        '
        'cmdPropertiesExpand
        '
        Me.cmdPropertiesExpand.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdPropertiesExpand.BackColor = System.Drawing.SystemColors.Desktop
        Me.cmdPropertiesExpand.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdPropertiesExpand.Font = New System.Drawing.Font("Wingdings", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.cmdPropertiesExpand.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.cmdPropertiesExpand.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdPropertiesExpand.Location = New System.Drawing.Point(140, 0)
        Me.cmdPropertiesExpand.Name = "cmdPropertiesExpand"
        Me.cmdPropertiesExpand.Size = New System.Drawing.Size(16, 16)
        Me.cmdPropertiesExpand.TabIndex = 24
        Me.cmdPropertiesExpand.Text = "ç"
        Me.cmdPropertiesExpand.UseVisualStyleBackColor = False
        '
        'splitDMIRight
        '
        Me.splitDMIRight.BackColor = System.Drawing.SystemColors.Control
        Me.splitDMIRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.splitDMIRight.Location = New System.Drawing.Point(542, 94)
        Me.splitDMIRight.Name = "splitDMIRight"
        Me.splitDMIRight.Size = New System.Drawing.Size(4, 201)
        Me.splitDMIRight.TabIndex = 7
        Me.splitDMIRight.TabStop = False
        '
        'pnlShowTemplates
        '
        Me.pnlShowTemplates.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(78, Byte), Integer), CType(CType(152, Byte), Integer))
        Me.pnlShowTemplates.Border3DStyle = System.Windows.Forms.Border3DStyle.Raised
        Me.pnlShowTemplates.BorderColor = System.Drawing.Color.Black
        Me.pnlShowTemplates.Caption = "Project Components"
        Me.pnlShowTemplates.CaptionAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.pnlShowTemplates.Color1 = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(78, Byte), Integer), CType(CType(230, Byte), Integer))
        Me.pnlShowTemplates.Color2 = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(78, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.pnlShowTemplates.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlShowTemplates.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!)
        Me.pnlShowTemplates.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.pnlShowTemplates.GradientMode = System.Drawing.Drawing2D.LinearGradientMode.Horizontal
        Me.pnlShowTemplates.Location = New System.Drawing.Point(0, 16)
        Me.pnlShowTemplates.Name = "pnlShowTemplates"
        Me.pnlShowTemplates.Picture = Nothing
        Me.pnlShowTemplates.PictureSize = FENVEVIK.VisualScribe.Application.ShadePanel.enumPictureSize.None
        Me.pnlShowTemplates.Size = New System.Drawing.Size(16, 309)
        Me.pnlShowTemplates.TabIndex = 2
        Me.pnlShowTemplates.TextDirectionHorizontal = False
        '
        'cmdTemplatesShow
        '
        Me.cmdTemplatesShow.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(78, Byte), Integer), CType(CType(152, Byte), Integer))
        Me.cmdTemplatesShow.Dock = System.Windows.Forms.DockStyle.Top
        Me.cmdTemplatesShow.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdTemplatesShow.Font = New System.Drawing.Font("Wingdings", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.cmdTemplatesShow.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.cmdTemplatesShow.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdTemplatesShow.Location = New System.Drawing.Point(0, 0)
        Me.cmdTemplatesShow.Name = "cmdTemplatesShow"
        Me.cmdTemplatesShow.Size = New System.Drawing.Size(16, 16)
        Me.cmdTemplatesShow.TabIndex = 0
        Me.cmdTemplatesShow.Text = "è"
        Me.cmdTemplatesShow.UseVisualStyleBackColor = False
        '
        'pnlPropertiesTop
        '
        Me.pnlPropertiesTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlPropertiesTop.Location = New System.Drawing.Point(244, 50)
        Me.pnlPropertiesTop.Name = "pnlPropertiesTop"
        Me.pnlPropertiesTop.Size = New System.Drawing.Size(302, 40)
        Me.pnlPropertiesTop.TabIndex = 3
        Me.pnlPropertiesTop.Visible = False
        '
        'splitPropertiesTop
        '
        Me.splitPropertiesTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.splitPropertiesTop.Location = New System.Drawing.Point(244, 90)
        Me.splitPropertiesTop.Name = "splitPropertiesTop"
        Me.splitPropertiesTop.Size = New System.Drawing.Size(302, 4)
        Me.splitPropertiesTop.TabIndex = 4
        Me.splitPropertiesTop.TabStop = False
        Me.splitPropertiesTop.Visible = False
        '
        'pnlStatus
        '
        Me.pnlStatus.Controls.Add(Me.lblStatus)
        Me.pnlStatus.Controls.Add(Me.pnlStatusLeft)
        Me.pnlStatus.Controls.Add(Me.cmdShowMessageHistory)
        Me.pnlStatus.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pnlStatus.Location = New System.Drawing.Point(224, 375)
        Me.pnlStatus.Name = "pnlStatus"
        Me.pnlStatus.Size = New System.Drawing.Size(322, 16)
        Me.pnlStatus.TabIndex = 8
        '
        'lblStatus
        '
        Me.lblStatus.Border3DStyle = System.Windows.Forms.Border3DStyle.Raised
        Me.lblStatus.BorderColor = System.Drawing.Color.Black
        Me.lblStatus.Caption = ""
        Me.lblStatus.CaptionAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblStatus.Color1 = System.Drawing.Color.FromArgb(CType(CType(241, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(226, Byte), Integer))
        Me.lblStatus.Color2 = System.Drawing.Color.FromArgb(CType(CType(172, Byte), Integer), CType(CType(168, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.lblStatus.Controls.Add(Me.imgFlash)
        Me.lblStatus.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblStatus.GradientMode = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.lblStatus.Location = New System.Drawing.Point(20, 0)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Picture = Nothing
        Me.lblStatus.PictureSize = FENVEVIK.VisualScribe.Application.ShadePanel.enumPictureSize.None
        Me.lblStatus.Size = New System.Drawing.Size(286, 16)
        Me.lblStatus.TabIndex = 0
        '
        'imgFlash
        '
        Me.imgFlash.BackColor = System.Drawing.Color.Transparent
        Me.imgFlash.Dock = System.Windows.Forms.DockStyle.Right
        Me.imgFlash.Location = New System.Drawing.Point(270, 0)
        Me.imgFlash.Name = "imgFlash"
        Me.imgFlash.Size = New System.Drawing.Size(16, 16)
        Me.imgFlash.TabIndex = 25
        Me.imgFlash.TabStop = False
        '
        'pnlStatusLeft
        '
        Me.pnlStatusLeft.Border3DStyle = System.Windows.Forms.Border3DStyle.Raised
        Me.pnlStatusLeft.BorderColor = System.Drawing.Color.Black
        Me.pnlStatusLeft.Caption = ""
        Me.pnlStatusLeft.CaptionAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.pnlStatusLeft.Color1 = System.Drawing.Color.FromArgb(CType(CType(241, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(226, Byte), Integer))
        Me.pnlStatusLeft.Color2 = System.Drawing.Color.FromArgb(CType(CType(172, Byte), Integer), CType(CType(168, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.pnlStatusLeft.Controls.Add(Me.picStatus)
        Me.pnlStatusLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlStatusLeft.GradientMode = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.pnlStatusLeft.Location = New System.Drawing.Point(0, 0)
        Me.pnlStatusLeft.Name = "pnlStatusLeft"
        Me.pnlStatusLeft.Picture = Nothing
        Me.pnlStatusLeft.PictureSize = FENVEVIK.VisualScribe.Application.ShadePanel.enumPictureSize.None
        Me.pnlStatusLeft.Size = New System.Drawing.Size(20, 16)
        Me.pnlStatusLeft.TabIndex = 25
        '
        'picStatus
        '
        Me.picStatus.BackColor = System.Drawing.Color.Transparent
        Me.picStatus.Dock = System.Windows.Forms.DockStyle.Left
        Me.picStatus.Location = New System.Drawing.Point(0, 0)
        Me.picStatus.Name = "picStatus"
        Me.picStatus.Size = New System.Drawing.Size(16, 16)
        Me.picStatus.TabIndex = 24
        Me.picStatus.TabStop = False
        '
        'cmdShowMessageHistory
        '
        Me.cmdShowMessageHistory.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(78, Byte), Integer), CType(CType(152, Byte), Integer))
        Me.cmdShowMessageHistory.Dock = System.Windows.Forms.DockStyle.Right
        Me.cmdShowMessageHistory.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdShowMessageHistory.Font = New System.Drawing.Font("Wingdings", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.cmdShowMessageHistory.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.cmdShowMessageHistory.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdShowMessageHistory.Location = New System.Drawing.Point(306, 0)
        Me.cmdShowMessageHistory.Name = "cmdShowMessageHistory"
        Me.cmdShowMessageHistory.Size = New System.Drawing.Size(16, 16)
        Me.cmdShowMessageHistory.TabIndex = 1
        Me.cmdShowMessageHistory.Text = "é"
        Me.cmdShowMessageHistory.UseVisualStyleBackColor = False
        '
        'tmrFlash
        '
        Me.tmrFlash.Interval = 400
        '
        'pnlToolBarMain
        '
        Me.pnlToolBarMain.Controls.Add(Me.pnlToolBarLeft)
        Me.pnlToolBarMain.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlToolBarMain.Location = New System.Drawing.Point(0, 25)
        Me.pnlToolBarMain.Name = "pnlToolBarMain"
        Me.pnlToolBarMain.Size = New System.Drawing.Size(702, 25)
        Me.pnlToolBarMain.TabIndex = 0
        Me.pnlToolBarMain.Visible = False
        '
        'pnlToolBarLeft
        '
        Me.pnlToolBarLeft.Controls.Add(Me.tlbMain)
        Me.pnlToolBarLeft.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlToolBarLeft.Location = New System.Drawing.Point(0, 0)
        Me.pnlToolBarLeft.Name = "pnlToolBarLeft"
        Me.pnlToolBarLeft.Size = New System.Drawing.Size(702, 25)
        Me.pnlToolBarLeft.TabIndex = 0
        Me.pnlToolBarLeft.Visible = False
        '
        'tlbMain
        '
        Me.tlbMain.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.tlbMain.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.tbNew, Me.tbOpen, Me.tbSave, Me.tbSaveAll, Me.tbAddRemoveLib, Me.tbGenerate, Me.tbUndo, Me.tbZoomIn, Me.tbZoomOut, Me.tbCustomMenu, Me.tbDivider})
        Me.tlbMain.DropDownArrows = True
        Me.tlbMain.ImageList = Me.imlToolbar
        Me.tlbMain.Location = New System.Drawing.Point(0, 0)
        Me.tlbMain.Name = "tlbMain"
        Me.tlbMain.ShowToolTips = True
        Me.tlbMain.Size = New System.Drawing.Size(702, 28)
        Me.tlbMain.TabIndex = 0
        '
        'tbNew
        '
        Me.tbNew.ImageIndex = 1
        Me.tbNew.Name = "tbNew"
        Me.tbNew.ToolTipText = "New Project"
        '
        'tbOpen
        '
        Me.tbOpen.ImageIndex = 2
        Me.tbOpen.Name = "tbOpen"
        Me.tbOpen.ToolTipText = "Open Project"
        '
        'tbSave
        '
        Me.tbSave.ImageIndex = 3
        Me.tbSave.Name = "tbSave"
        Me.tbSave.ToolTipText = "Save Project"
        '
        'tbSaveAll
        '
        Me.tbSaveAll.ImageIndex = 4
        Me.tbSaveAll.Name = "tbSaveAll"
        Me.tbSaveAll.ToolTipText = "Save All"
        '
        'tbAddRemoveLib
        '
        Me.tbAddRemoveLib.ImageIndex = 8
        Me.tbAddRemoveLib.Name = "tbAddRemoveLib"
        Me.tbAddRemoveLib.ToolTipText = "Add / Remove Libraries"
        '
        'tbGenerate
        '
        Me.tbGenerate.ImageIndex = 7
        Me.tbGenerate.Name = "tbGenerate"
        Me.tbGenerate.ToolTipText = "Generate Script"
        '
        'tbUndo
        '
        Me.tbUndo.Enabled = False
        Me.tbUndo.ImageIndex = 0
        Me.tbUndo.Name = "tbUndo"
        Me.tbUndo.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton
        '
        'tbZoomIn
        '
        Me.tbZoomIn.ImageIndex = 5
        Me.tbZoomIn.Name = "tbZoomIn"
        Me.tbZoomIn.ToolTipText = "Zoom In"
        '
        'tbZoomOut
        '
        Me.tbZoomOut.ImageIndex = 6
        Me.tbZoomOut.Name = "tbZoomOut"
        Me.tbZoomOut.ToolTipText = "Zoom Out"
        '
        'tbCustomMenu
        '
        Me.tbCustomMenu.ImageIndex = 10
        Me.tbCustomMenu.Name = "tbCustomMenu"
        Me.tbCustomMenu.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton
        Me.tbCustomMenu.ToolTipText = "Project Properties"
        '
        'tbDivider
        '
        Me.tbDivider.Name = "tbDivider"
        Me.tbDivider.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'ucWindowList
        '
        Me.ucWindowList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ucWindowList.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ucWindowList.Location = New System.Drawing.Point(255, 0)
        Me.ucWindowList.Name = "ucWindowList"
        Me.ucWindowList.Size = New System.Drawing.Size(447, 25)
        Me.ucWindowList.TabIndex = 1
        '
        'cmProjectPropertiesRoot
        '
        Me.cmProjectPropertiesRoot.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuProjectPopertiesDivider, Me.mnuProjectPropertiesAll})
        '
        'mnuProjectPopertiesDivider
        '
        Me.mnuProjectPopertiesDivider.Index = 0
        Me.mnuProjectPopertiesDivider.MergeOrder = 99
        Me.mnuProjectPopertiesDivider.Text = "-"
        '
        'mnuProjectPropertiesAll
        '
        Me.mnuProjectPropertiesAll.Index = 1
        Me.mnuProjectPropertiesAll.MergeOrder = 100
        Me.mnuProjectPropertiesAll.Text = "All Project Properties..."
        '
        'ShadePanel1
        '
        Me.ShadePanel1.Border3DStyle = System.Windows.Forms.Border3DStyle.Raised
        Me.ShadePanel1.BorderColor = System.Drawing.Color.Black
        Me.ShadePanel1.Caption = ""
        Me.ShadePanel1.CaptionAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ShadePanel1.Color1 = System.Drawing.SystemColors.Control
        Me.ShadePanel1.Color2 = System.Drawing.SystemColors.Control
        Me.ShadePanel1.Controls.Add(Me.ucWindowList)
        Me.ShadePanel1.Controls.Add(Me.spToolstrip)
        Me.ShadePanel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.ShadePanel1.GradientMode = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.ShadePanel1.Location = New System.Drawing.Point(0, 0)
        Me.ShadePanel1.Name = "ShadePanel1"
        Me.ShadePanel1.Picture = Nothing
        Me.ShadePanel1.PictureSize = FENVEVIK.VisualScribe.Application.ShadePanel.enumPictureSize.None
        Me.ShadePanel1.Size = New System.Drawing.Size(702, 25)
        Me.ShadePanel1.TabIndex = 10
        '
        'spToolstrip
        '
        Me.spToolstrip.Border3DStyle = System.Windows.Forms.Border3DStyle.Raised
        Me.spToolstrip.BorderColor = System.Drawing.Color.Black
        Me.spToolstrip.Caption = ""
        Me.spToolstrip.CaptionAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.spToolstrip.Color1 = System.Drawing.SystemColors.Control
        Me.spToolstrip.Color2 = System.Drawing.SystemColors.Control
        Me.spToolstrip.Controls.Add(Me.tlsMain)
        Me.spToolstrip.Dock = System.Windows.Forms.DockStyle.Left
        Me.spToolstrip.GradientMode = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.spToolstrip.Location = New System.Drawing.Point(0, 0)
        Me.spToolstrip.Name = "spToolstrip"
        Me.spToolstrip.Picture = Nothing
        Me.spToolstrip.PictureSize = FENVEVIK.VisualScribe.Application.ShadePanel.enumPictureSize.None
        Me.spToolstrip.Size = New System.Drawing.Size(255, 25)
        Me.spToolstrip.TabIndex = 5
        '
        'tlsMain
        '
        Me.tlsMain.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tlsMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbNew, Me.tsbOpen, Me.tsbSave, Me.tsbSaveAll, Me.tsbAddLibrary, Me.tsbGenerate, Me.tsbUndo, Me.tsbZoomIn, Me.tsbZoomOut, Me.tsbProperties})
        Me.tlsMain.Location = New System.Drawing.Point(0, 0)
        Me.tlsMain.Name = "tlsMain"
        Me.tlsMain.Size = New System.Drawing.Size(255, 25)
        Me.tlsMain.TabIndex = 3
        Me.tlsMain.Text = "ToolStrip1"
        '
        'tsbNew
        '
        Me.tsbNew.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbNew.Image = CType(resources.GetObject("tsbNew.Image"), System.Drawing.Image)
        Me.tsbNew.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbNew.Name = "tsbNew"
        Me.tsbNew.Size = New System.Drawing.Size(23, 22)
        Me.tsbNew.Text = "New Project"
        '
        'tsbOpen
        '
        Me.tsbOpen.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbOpen.Image = CType(resources.GetObject("tsbOpen.Image"), System.Drawing.Image)
        Me.tsbOpen.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbOpen.Name = "tsbOpen"
        Me.tsbOpen.Size = New System.Drawing.Size(23, 22)
        Me.tsbOpen.Text = "Open Project"
        '
        'tsbSave
        '
        Me.tsbSave.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbSave.Image = CType(resources.GetObject("tsbSave.Image"), System.Drawing.Image)
        Me.tsbSave.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbSave.Name = "tsbSave"
        Me.tsbSave.Size = New System.Drawing.Size(23, 22)
        Me.tsbSave.Text = "Save Project"
        '
        'tsbSaveAll
        '
        Me.tsbSaveAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbSaveAll.Image = CType(resources.GetObject("tsbSaveAll.Image"), System.Drawing.Image)
        Me.tsbSaveAll.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbSaveAll.Name = "tsbSaveAll"
        Me.tsbSaveAll.Size = New System.Drawing.Size(23, 22)
        Me.tsbSaveAll.Text = "Save All"
        '
        'tsbAddLibrary
        '
        Me.tsbAddLibrary.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbAddLibrary.Image = CType(resources.GetObject("tsbAddLibrary.Image"), System.Drawing.Image)
        Me.tsbAddLibrary.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbAddLibrary.Name = "tsbAddLibrary"
        Me.tsbAddLibrary.Size = New System.Drawing.Size(23, 22)
        Me.tsbAddLibrary.Text = "Add / Remove Libraries"
        '
        'tsbGenerate
        '
        Me.tsbGenerate.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbGenerate.Image = CType(resources.GetObject("tsbGenerate.Image"), System.Drawing.Image)
        Me.tsbGenerate.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbGenerate.Name = "tsbGenerate"
        Me.tsbGenerate.Size = New System.Drawing.Size(23, 22)
        Me.tsbGenerate.Text = "Generate Output"
        '
        'tsbUndo
        '
        Me.tsbUndo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbUndo.Image = CType(resources.GetObject("tsbUndo.Image"), System.Drawing.Image)
        Me.tsbUndo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbUndo.Name = "tsbUndo"
        Me.tsbUndo.Size = New System.Drawing.Size(32, 22)
        Me.tsbUndo.Text = "Undo"
        '
        'tsbZoomIn
        '
        Me.tsbZoomIn.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbZoomIn.Image = CType(resources.GetObject("tsbZoomIn.Image"), System.Drawing.Image)
        Me.tsbZoomIn.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbZoomIn.Name = "tsbZoomIn"
        Me.tsbZoomIn.Size = New System.Drawing.Size(23, 22)
        Me.tsbZoomIn.Text = "Zoom In"
        '
        'tsbZoomOut
        '
        Me.tsbZoomOut.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbZoomOut.Image = CType(resources.GetObject("tsbZoomOut.Image"), System.Drawing.Image)
        Me.tsbZoomOut.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbZoomOut.Name = "tsbZoomOut"
        Me.tsbZoomOut.Size = New System.Drawing.Size(23, 22)
        Me.tsbZoomOut.Text = "Zoom Out"
        '
        'tsbProperties
        '
        Me.tsbProperties.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbProperties.Image = CType(resources.GetObject("tsbProperties.Image"), System.Drawing.Image)
        Me.tsbProperties.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbProperties.Name = "tsbProperties"
        Me.tsbProperties.Size = New System.Drawing.Size(29, 22)
        Me.tsbProperties.Text = "Modify Project Properties"
        '
        'pnlShowTemplatesContainer
        '
        Me.pnlShowTemplatesContainer.Controls.Add(Me.pnlShowTemplates)
        Me.pnlShowTemplatesContainer.Controls.Add(Me.cmdTemplatesShow)
        Me.pnlShowTemplatesContainer.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlShowTemplatesContainer.Location = New System.Drawing.Point(228, 50)
        Me.pnlShowTemplatesContainer.Name = "pnlShowTemplatesContainer"
        Me.pnlShowTemplatesContainer.Size = New System.Drawing.Size(16, 325)
        Me.pnlShowTemplatesContainer.TabIndex = 12
        Me.pnlShowTemplatesContainer.Visible = False
        '
        'frmMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(702, 391)
        Me.Controls.Add(Me.splitMessageHistory)
        Me.Controls.Add(Me.splitDMIRight)
        Me.Controls.Add(Me.pnlMessageHistory)
        Me.Controls.Add(Me.splitPropertiesTop)
        Me.Controls.Add(Me.pnlPropertiesTop)
        Me.Controls.Add(Me.pnlShowTemplatesContainer)
        Me.Controls.Add(Me.pnlMenuClick)
        Me.Controls.Add(Me.splitMDILeft)
        Me.Controls.Add(Me.pnlStatus)
        Me.Controls.Add(Me.pnlRight)
        Me.Controls.Add(Me.pnlLeft)
        Me.Controls.Add(Me.pnlToolBarMain)
        Me.Controls.Add(Me.ShadePanel1)
        Me.HelpProvider1.SetHelpKeyword(Me, "Using_MainScreen.html")
        Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.IsMdiContainer = True
        Me.KeyPreview = True
        Me.Menu = Me.mmnuMain
        Me.Name = "frmMain"
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.pnlLeft.ResumeLayout(False)
        Me.pnlLibraries.ResumeLayout(False)
        Me.pnlProgressBar.ResumeLayout(False)
        Me.pnlMessageHistory.ResumeLayout(False)
        Me.pnlMessageHistoryHeader.ResumeLayout(False)
        Me.pnlRight.ResumeLayout(False)
        Me.pnlData.ResumeLayout(False)
        Me.pnlShowMessageHistory.ResumeLayout(False)
        Me.pnlProperties.ResumeLayout(False)
        Me.pnlStatus.ResumeLayout(False)
        Me.lblStatus.ResumeLayout(False)
        CType(Me.imgFlash, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlStatusLeft.ResumeLayout(False)
        CType(Me.picStatus, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlToolBarMain.ResumeLayout(False)
        Me.pnlToolBarLeft.ResumeLayout(False)
        Me.pnlToolBarLeft.PerformLayout()
        Me.ShadePanel1.ResumeLayout(False)
        Me.spToolstrip.ResumeLayout(False)
        Me.spToolstrip.PerformLayout()
        Me.tlsMain.ResumeLayout(False)
        Me.tlsMain.PerformLayout()
        Me.pnlShowTemplatesContainer.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
