Partial Class frmQueryBuilder
    Inherits FENVEVIK.VisualScribe.Utility.PositionSavableForm

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents pnlLayout As System.Windows.Forms.Panel
    Friend WithEvents pnlTop As System.Windows.Forms.Panel
    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Friend WithEvents pnlGrid As System.Windows.Forms.Panel
    Friend WithEvents ucEditTables As FENVEVIK.VisualScribe.Extensions.Database.ucTablesLayout
    Friend WithEvents dgWhere As FENVEVIK.VisualScribe.Extensions.Database.WhereGrid
    Friend WithEvents cmdAdd As System.Windows.Forms.Button
    Friend WithEvents cmdRemove As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents chkGroupBy As System.Windows.Forms.CheckBox
    Friend WithEvents pnlQueryPreview As System.Windows.Forms.Panel
    Friend WithEvents splitAboveGrid As System.Windows.Forms.Splitter
    Friend WithEvents txtSQL As System.Windows.Forms.TextBox
    Friend WithEvents splitAboveSQL As System.Windows.Forms.Splitter
    Friend WithEvents tmrShowSQL As System.Windows.Forms.Timer
    Friend WithEvents dgPreview As System.Windows.Forms.DataGrid
    Friend WithEvents cmnuTable As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuTableRemove As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuFK As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuFKRemove As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFKEdit As System.Windows.Forms.MenuItem
    Friend WithEvents chkShowSQL As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowTables As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowGrid As System.Windows.Forms.CheckBox
    Friend WithEvents tipAll As System.Windows.Forms.ToolTip
    Friend WithEvents cmnuWorkArea As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuAddTables As System.Windows.Forms.MenuItem
    Friend WithEvents cmdRemoveAllTables As System.Windows.Forms.Button
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuRemoveAll As System.Windows.Forms.MenuItem
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents cmdRefreshSQL As System.Windows.Forms.Button
    Friend WithEvents cmnuPrevGrid As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuPrevGridCopy As System.Windows.Forms.MenuItem
    Friend WithEvents chkSelDistinct As System.Windows.Forms.CheckBox
    Friend WithEvents pnlSelDistinct As System.Windows.Forms.Panel
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents pnlDBSelection As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents radSQL As System.Windows.Forms.RadioButton
    Friend WithEvents pnlSQL As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents radData As System.Windows.Forms.RadioButton
    Friend WithEvents pnlData As System.Windows.Forms.Panel
    Friend WithEvents cmbDB As System.Windows.Forms.ComboBox
    Friend WithEvents lblDataError As System.Windows.Forms.Label
    Friend WithEvents pnlDataPreview As System.Windows.Forms.Panel
    Friend WithEvents pnlRefreshRight As System.Windows.Forms.Panel
    Friend WithEvents cmdDataRefresh As System.Windows.Forms.Button
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents lblRowsRestricted As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmQueryBuilder))
        Me.pnlLayout = New System.Windows.Forms.Panel
        Me.pnlTop = New System.Windows.Forms.Panel
        Me.cmdRemoveAllTables = New System.Windows.Forms.Button
        Me.chkShowSQL = New System.Windows.Forms.CheckBox
        Me.chkGroupBy = New System.Windows.Forms.CheckBox
        Me.cmdAdd = New System.Windows.Forms.Button
        Me.cmdRemove = New System.Windows.Forms.Button
        Me.chkShowTables = New System.Windows.Forms.CheckBox
        Me.chkShowGrid = New System.Windows.Forms.CheckBox
        Me.pnlBottom = New System.Windows.Forms.Panel
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.pnlGrid = New System.Windows.Forms.Panel
        Me.pnlSelDistinct = New System.Windows.Forms.Panel
        Me.chkSelDistinct = New System.Windows.Forms.CheckBox
        Me.lblDataError = New System.Windows.Forms.Label
        Me.pnlDataPreview = New System.Windows.Forms.Panel
        Me.dgPreview = New System.Windows.Forms.DataGrid
        Me.pnlRefreshRight = New System.Windows.Forms.Panel
        Me.lblRowsRestricted = New System.Windows.Forms.Label
        Me.cmdDataRefresh = New System.Windows.Forms.Button
        Me.splitAboveGrid = New System.Windows.Forms.Splitter
        Me.pnlQueryPreview = New System.Windows.Forms.Panel
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.pnlSQL = New System.Windows.Forms.Panel
        Me.txtSQL = New System.Windows.Forms.TextBox
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.cmdRefreshSQL = New System.Windows.Forms.Button
        Me.pnlData = New System.Windows.Forms.Panel
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.radData = New System.Windows.Forms.RadioButton
        Me.radSQL = New System.Windows.Forms.RadioButton
        Me.pnlDBSelection = New System.Windows.Forms.Panel
        Me.cmbDB = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.splitAboveSQL = New System.Windows.Forms.Splitter
        Me.tmrShowSQL = New System.Windows.Forms.Timer(Me.components)
        Me.cmnuTable = New System.Windows.Forms.ContextMenu
        Me.mnuTableRemove = New System.Windows.Forms.MenuItem
        Me.cmnuFK = New System.Windows.Forms.ContextMenu
        Me.mnuFKEdit = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.mnuFKRemove = New System.Windows.Forms.MenuItem
        Me.tipAll = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmnuWorkArea = New System.Windows.Forms.ContextMenu
        Me.mnuAddTables = New System.Windows.Forms.MenuItem
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.mnuRemoveAll = New System.Windows.Forms.MenuItem
        Me.cmnuPrevGrid = New System.Windows.Forms.ContextMenu
        Me.mnuPrevGridCopy = New System.Windows.Forms.MenuItem
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.ucEditTables = New FENVEVIK.VisualScribe.Extensions.Database.ucTablesLayout
        Me.dgWhere = New FENVEVIK.VisualScribe.Extensions.Database.WhereGrid
        Me.pnlLayout.SuspendLayout()
        Me.pnlTop.SuspendLayout()
        Me.pnlBottom.SuspendLayout()
        Me.pnlGrid.SuspendLayout()
        Me.pnlSelDistinct.SuspendLayout()
        Me.pnlDataPreview.SuspendLayout()
        CType(Me.dgPreview, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlRefreshRight.SuspendLayout()
        Me.pnlQueryPreview.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.pnlSQL.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.pnlData.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.pnlDBSelection.SuspendLayout()
        CType(Me.dgWhere, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlLayout
        '
        Me.pnlLayout.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlLayout.Controls.Add(Me.ucEditTables)
        Me.pnlLayout.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlLayout.Location = New System.Drawing.Point(0, 32)
        Me.pnlLayout.Name = "pnlLayout"
        Me.pnlLayout.Size = New System.Drawing.Size(600, 33)
        Me.pnlLayout.TabIndex = 1
        '
        'pnlTop
        '
        Me.pnlTop.Controls.Add(Me.cmdRemoveAllTables)
        Me.pnlTop.Controls.Add(Me.chkShowSQL)
        Me.pnlTop.Controls.Add(Me.chkGroupBy)
        Me.pnlTop.Controls.Add(Me.cmdAdd)
        Me.pnlTop.Controls.Add(Me.cmdRemove)
        Me.pnlTop.Controls.Add(Me.chkShowTables)
        Me.pnlTop.Controls.Add(Me.chkShowGrid)
        Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(600, 32)
        Me.pnlTop.TabIndex = 0
        '
        'cmdRemoveAllTables
        '
        Me.cmdRemoveAllTables.Image = CType(resources.GetObject("cmdRemoveAllTables.Image"), System.Drawing.Image)
        Me.cmdRemoveAllTables.Location = New System.Drawing.Point(72, 4)
        Me.cmdRemoveAllTables.Name = "cmdRemoveAllTables"
        Me.cmdRemoveAllTables.Size = New System.Drawing.Size(28, 24)
        Me.cmdRemoveAllTables.TabIndex = 2
        Me.tipAll.SetToolTip(Me.cmdRemoveAllTables, "Remove all table(s) ")
        '
        'chkShowSQL
        '
        Me.chkShowSQL.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkShowSQL.Checked = True
        Me.chkShowSQL.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkShowSQL.Image = CType(resources.GetObject("chkShowSQL.Image"), System.Drawing.Image)
        Me.chkShowSQL.Location = New System.Drawing.Point(180, 4)
        Me.chkShowSQL.Name = "chkShowSQL"
        Me.chkShowSQL.Size = New System.Drawing.Size(28, 24)
        Me.chkShowSQL.TabIndex = 5
        Me.tipAll.SetToolTip(Me.chkShowSQL, "Show SQL Preview")
        '
        'chkGroupBy
        '
        Me.chkGroupBy.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkGroupBy.Image = CType(resources.GetObject("chkGroupBy.Image"), System.Drawing.Image)
        Me.chkGroupBy.Location = New System.Drawing.Point(220, 4)
        Me.chkGroupBy.Name = "chkGroupBy"
        Me.chkGroupBy.Size = New System.Drawing.Size(28, 24)
        Me.chkGroupBy.TabIndex = 6
        Me.tipAll.SetToolTip(Me.chkGroupBy, "Aggregate, or GROUP BY query")
        '
        'cmdAdd
        '
        Me.cmdAdd.Image = CType(resources.GetObject("cmdAdd.Image"), System.Drawing.Image)
        Me.cmdAdd.Location = New System.Drawing.Point(4, 4)
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.Size = New System.Drawing.Size(28, 24)
        Me.cmdAdd.TabIndex = 0
        Me.tipAll.SetToolTip(Me.cmdAdd, "Add Table(s)")
        '
        'cmdRemove
        '
        Me.cmdRemove.Enabled = False
        Me.cmdRemove.Image = CType(resources.GetObject("cmdRemove.Image"), System.Drawing.Image)
        Me.cmdRemove.Location = New System.Drawing.Point(40, 4)
        Me.cmdRemove.Name = "cmdRemove"
        Me.cmdRemove.Size = New System.Drawing.Size(28, 24)
        Me.cmdRemove.TabIndex = 1
        Me.tipAll.SetToolTip(Me.cmdRemove, "Remove Selected Table")
        '
        'chkShowTables
        '
        Me.chkShowTables.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkShowTables.Checked = True
        Me.chkShowTables.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkShowTables.Image = CType(resources.GetObject("chkShowTables.Image"), System.Drawing.Image)
        Me.chkShowTables.Location = New System.Drawing.Point(116, 4)
        Me.chkShowTables.Name = "chkShowTables"
        Me.chkShowTables.Size = New System.Drawing.Size(28, 24)
        Me.chkShowTables.TabIndex = 3
        Me.tipAll.SetToolTip(Me.chkShowTables, "Show Tables")
        Me.chkShowTables.Visible = False
        '
        'chkShowGrid
        '
        Me.chkShowGrid.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkShowGrid.Checked = True
        Me.chkShowGrid.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkShowGrid.Image = CType(resources.GetObject("chkShowGrid.Image"), System.Drawing.Image)
        Me.chkShowGrid.Location = New System.Drawing.Point(148, 4)
        Me.chkShowGrid.Name = "chkShowGrid"
        Me.chkShowGrid.Size = New System.Drawing.Size(28, 24)
        Me.chkShowGrid.TabIndex = 4
        Me.tipAll.SetToolTip(Me.chkShowGrid, "Show Grid")
        '
        'pnlBottom
        '
        Me.pnlBottom.Controls.Add(Me.cmdCancel)
        Me.pnlBottom.Controls.Add(Me.cmdOK)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottom.Location = New System.Drawing.Point(0, 365)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(600, 32)
        Me.pnlBottom.TabIndex = 5
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(540, 4)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(56, 24)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = "Cancel"
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.Location = New System.Drawing.Point(480, 4)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(56, 24)
        Me.cmdOK.TabIndex = 0
        Me.cmdOK.Text = "OK"
        '
        'pnlGrid
        '
        Me.pnlGrid.Controls.Add(Me.dgWhere)
        Me.pnlGrid.Controls.Add(Me.pnlSelDistinct)
        Me.pnlGrid.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlGrid.Location = New System.Drawing.Point(0, 69)
        Me.pnlGrid.Name = "pnlGrid"
        Me.pnlGrid.Size = New System.Drawing.Size(600, 152)
        Me.pnlGrid.TabIndex = 3
        '
        'pnlSelDistinct
        '
        Me.pnlSelDistinct.Controls.Add(Me.chkSelDistinct)
        Me.pnlSelDistinct.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlSelDistinct.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pnlSelDistinct.Location = New System.Drawing.Point(526, 0)
        Me.pnlSelDistinct.Name = "pnlSelDistinct"
        Me.pnlSelDistinct.Size = New System.Drawing.Size(74, 152)
        Me.pnlSelDistinct.TabIndex = 1
        Me.pnlSelDistinct.Visible = False
        '
        'chkSelDistinct
        '
        Me.chkSelDistinct.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkSelDistinct.Location = New System.Drawing.Point(0, 0)
        Me.chkSelDistinct.Name = "chkSelDistinct"
        Me.chkSelDistinct.Padding = New System.Windows.Forms.Padding(4, 0, 0, 0)
        Me.chkSelDistinct.Size = New System.Drawing.Size(74, 52)
        Me.chkSelDistinct.TabIndex = 0
        Me.chkSelDistinct.Text = "Select DISTINCT"
        '
        'lblDataError
        '
        Me.lblDataError.ForeColor = System.Drawing.Color.Red
        Me.lblDataError.Location = New System.Drawing.Point(364, 16)
        Me.lblDataError.Name = "lblDataError"
        Me.lblDataError.Size = New System.Drawing.Size(236, 56)
        Me.lblDataError.TabIndex = 1
        Me.lblDataError.Text = "Label1"
        Me.lblDataError.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblDataError.Visible = False
        '
        'pnlDataPreview
        '
        Me.pnlDataPreview.Controls.Add(Me.dgPreview)
        Me.pnlDataPreview.Controls.Add(Me.pnlRefreshRight)
        Me.pnlDataPreview.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlDataPreview.Location = New System.Drawing.Point(0, 0)
        Me.pnlDataPreview.Name = "pnlDataPreview"
        Me.pnlDataPreview.Size = New System.Drawing.Size(535, 47)
        Me.pnlDataPreview.TabIndex = 2
        Me.pnlDataPreview.Visible = False
        '
        'dgPreview
        '
        Me.dgPreview.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgPreview.CaptionVisible = False
        Me.dgPreview.DataMember = ""
        Me.dgPreview.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgPreview.FlatMode = True
        Me.dgPreview.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dgPreview.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.dgPreview.Location = New System.Drawing.Point(0, 0)
        Me.dgPreview.Name = "dgPreview"
        Me.dgPreview.ReadOnly = True
        Me.dgPreview.Size = New System.Drawing.Size(487, 47)
        Me.dgPreview.TabIndex = 0
        '
        'pnlRefreshRight
        '
        Me.pnlRefreshRight.Controls.Add(Me.lblRowsRestricted)
        Me.pnlRefreshRight.Controls.Add(Me.cmdDataRefresh)
        Me.pnlRefreshRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlRefreshRight.Location = New System.Drawing.Point(487, 0)
        Me.pnlRefreshRight.Name = "pnlRefreshRight"
        Me.pnlRefreshRight.Size = New System.Drawing.Size(48, 47)
        Me.pnlRefreshRight.TabIndex = 1
        '
        'lblRowsRestricted
        '
        Me.lblRowsRestricted.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblRowsRestricted.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRowsRestricted.Location = New System.Drawing.Point(0, 20)
        Me.lblRowsRestricted.Name = "lblRowsRestricted"
        Me.lblRowsRestricted.Size = New System.Drawing.Size(48, 27)
        Me.lblRowsRestricted.TabIndex = 1
        Me.lblRowsRestricted.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cmdDataRefresh
        '
        Me.cmdDataRefresh.Dock = System.Windows.Forms.DockStyle.Top
        Me.cmdDataRefresh.Enabled = False
        Me.cmdDataRefresh.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdDataRefresh.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDataRefresh.Location = New System.Drawing.Point(0, 0)
        Me.cmdDataRefresh.Name = "cmdDataRefresh"
        Me.cmdDataRefresh.Size = New System.Drawing.Size(48, 20)
        Me.cmdDataRefresh.TabIndex = 0
        Me.cmdDataRefresh.Tag = ""
        Me.cmdDataRefresh.Text = "Refresh"
        '
        'splitAboveGrid
        '
        Me.splitAboveGrid.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.splitAboveGrid.Location = New System.Drawing.Point(0, 65)
        Me.splitAboveGrid.Name = "splitAboveGrid"
        Me.splitAboveGrid.Size = New System.Drawing.Size(600, 4)
        Me.splitAboveGrid.TabIndex = 2
        Me.splitAboveGrid.TabStop = False
        '
        'pnlQueryPreview
        '
        Me.pnlQueryPreview.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlQueryPreview.Controls.Add(Me.Panel3)
        Me.pnlQueryPreview.Controls.Add(Me.Panel2)
        Me.pnlQueryPreview.Controls.Add(Me.pnlDBSelection)
        Me.pnlQueryPreview.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlQueryPreview.Location = New System.Drawing.Point(0, 225)
        Me.pnlQueryPreview.Name = "pnlQueryPreview"
        Me.pnlQueryPreview.Size = New System.Drawing.Size(600, 140)
        Me.pnlQueryPreview.TabIndex = 4
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.pnlSQL)
        Me.Panel3.Controls.Add(Me.pnlData)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(45, 24)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(551, 112)
        Me.Panel3.TabIndex = 2
        '
        'pnlSQL
        '
        Me.pnlSQL.Controls.Add(Me.txtSQL)
        Me.pnlSQL.Controls.Add(Me.Panel1)
        Me.pnlSQL.Location = New System.Drawing.Point(6, 4)
        Me.pnlSQL.Name = "pnlSQL"
        Me.pnlSQL.Size = New System.Drawing.Size(535, 51)
        Me.pnlSQL.TabIndex = 4
        '
        'txtSQL
        '
        Me.txtSQL.BackColor = System.Drawing.Color.White
        Me.txtSQL.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtSQL.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtSQL.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSQL.Location = New System.Drawing.Point(0, 0)
        Me.txtSQL.Multiline = True
        Me.txtSQL.Name = "txtSQL"
        Me.txtSQL.ReadOnly = True
        Me.txtSQL.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtSQL.Size = New System.Drawing.Size(487, 51)
        Me.txtSQL.TabIndex = 0
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.cmdRefreshSQL)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel1.Location = New System.Drawing.Point(487, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(48, 51)
        Me.Panel1.TabIndex = 2
        '
        'cmdRefreshSQL
        '
        Me.cmdRefreshSQL.Dock = System.Windows.Forms.DockStyle.Top
        Me.cmdRefreshSQL.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdRefreshSQL.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdRefreshSQL.Location = New System.Drawing.Point(0, 0)
        Me.cmdRefreshSQL.Name = "cmdRefreshSQL"
        Me.cmdRefreshSQL.Size = New System.Drawing.Size(48, 20)
        Me.cmdRefreshSQL.TabIndex = 0
        Me.cmdRefreshSQL.Tag = ""
        Me.cmdRefreshSQL.Text = "Refresh"
        '
        'pnlData
        '
        Me.pnlData.Controls.Add(Me.pnlDataPreview)
        Me.pnlData.Controls.Add(Me.lblDataError)
        Me.pnlData.Location = New System.Drawing.Point(6, 61)
        Me.pnlData.Name = "pnlData"
        Me.pnlData.Size = New System.Drawing.Size(535, 47)
        Me.pnlData.TabIndex = 5
        Me.pnlData.Visible = False
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.radData)
        Me.Panel2.Controls.Add(Me.radSQL)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel2.Location = New System.Drawing.Point(0, 24)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(45, 112)
        Me.Panel2.TabIndex = 3
        '
        'radData
        '
        Me.radData.Appearance = System.Windows.Forms.Appearance.Button
        Me.radData.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.radData.FlatAppearance.CheckedBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.radData.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.radData.Location = New System.Drawing.Point(2, 28)
        Me.radData.Name = "radData"
        Me.radData.Size = New System.Drawing.Size(40, 23)
        Me.radData.TabIndex = 3
        Me.radData.Text = "Data"
        Me.radData.UseVisualStyleBackColor = True
        '
        'radSQL
        '
        Me.radSQL.Appearance = System.Windows.Forms.Appearance.Button
        Me.radSQL.Checked = True
        Me.radSQL.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.radSQL.FlatAppearance.CheckedBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.radSQL.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.radSQL.Location = New System.Drawing.Point(2, 0)
        Me.radSQL.Name = "radSQL"
        Me.radSQL.Size = New System.Drawing.Size(40, 23)
        Me.radSQL.TabIndex = 2
        Me.radSQL.TabStop = True
        Me.radSQL.Text = "SQL"
        Me.radSQL.UseVisualStyleBackColor = True
        '
        'pnlDBSelection
        '
        Me.pnlDBSelection.Controls.Add(Me.cmbDB)
        Me.pnlDBSelection.Controls.Add(Me.Label1)
        Me.pnlDBSelection.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlDBSelection.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pnlDBSelection.Location = New System.Drawing.Point(0, 0)
        Me.pnlDBSelection.Name = "pnlDBSelection"
        Me.pnlDBSelection.Size = New System.Drawing.Size(596, 24)
        Me.pnlDBSelection.TabIndex = 1
        '
        'cmbDB
        '
        Me.cmbDB.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbDB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDB.Location = New System.Drawing.Point(120, 2)
        Me.cmbDB.Name = "cmbDB"
        Me.cmbDB.Size = New System.Drawing.Size(428, 20)
        Me.cmbDB.Sorted = True
        Me.cmbDB.TabIndex = 1
        Me.tipAll.SetToolTip(Me.cmbDB, "Select the Database to execute the query in the 'SQL' tab against.")
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(4, 4)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(116, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Execute against Database:"
        '
        'splitAboveSQL
        '
        Me.splitAboveSQL.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.splitAboveSQL.Location = New System.Drawing.Point(0, 221)
        Me.splitAboveSQL.Name = "splitAboveSQL"
        Me.splitAboveSQL.Size = New System.Drawing.Size(600, 4)
        Me.splitAboveSQL.TabIndex = 4
        Me.splitAboveSQL.TabStop = False
        '
        'tmrShowSQL
        '
        Me.tmrShowSQL.Enabled = True
        Me.tmrShowSQL.Interval = 500
        '
        'cmnuTable
        '
        Me.cmnuTable.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuTableRemove})
        '
        'mnuTableRemove
        '
        Me.mnuTableRemove.Index = 0
        Me.mnuTableRemove.Text = "Remove Table"
        '
        'cmnuFK
        '
        Me.cmnuFK.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFKEdit, Me.MenuItem2, Me.mnuFKRemove})
        '
        'mnuFKEdit
        '
        Me.mnuFKEdit.Index = 0
        Me.mnuFKEdit.Text = "Edit Join..."
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 1
        Me.MenuItem2.Text = "-"
        '
        'mnuFKRemove
        '
        Me.mnuFKRemove.Index = 2
        Me.mnuFKRemove.Text = "&Remove Join"
        '
        'cmnuWorkArea
        '
        Me.cmnuWorkArea.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuAddTables, Me.MenuItem1, Me.mnuRemoveAll})
        '
        'mnuAddTables
        '
        Me.mnuAddTables.Index = 0
        Me.mnuAddTables.Text = "Add Table(s)..."
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 1
        Me.MenuItem1.Text = "-"
        '
        'mnuRemoveAll
        '
        Me.mnuRemoveAll.Index = 2
        Me.mnuRemoveAll.Text = "Remove All Tables..."
        '
        'cmnuPrevGrid
        '
        Me.cmnuPrevGrid.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuPrevGridCopy})
        '
        'mnuPrevGridCopy
        '
        Me.mnuPrevGridCopy.Index = 0
        Me.mnuPrevGridCopy.Text = "Copy"
        '
        'HelpProvider1
        '
        Me.HelpProvider1.HelpNamespace = ""
        '
        'ucEditTables
        '
        Me.ucEditTables.AllowColumnDrop = True
        Me.ucEditTables.AllowColumnSelectMulti = True
        Me.ucEditTables.AllowDrop = True
        Me.ucEditTables.AutoScroll = True
        Me.ucEditTables.Database = Nothing
        Me.ucEditTables.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ucEditTables.Location = New System.Drawing.Point(0, 0)
        Me.ucEditTables.Name = "ucEditTables"
        Me.ucEditTables.ShowAllFieldsStar = True
        Me.ucEditTables.Size = New System.Drawing.Size(596, 29)
        Me.ucEditTables.TabIndex = 0
        '
        'dgWhere
        '
        Me.dgWhere.AliasVisible = True
        Me.dgWhere.AllowDrop = True
        Me.dgWhere.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dgWhere.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgWhere.FromTables = Nothing
        Me.dgWhere.Location = New System.Drawing.Point(0, 0)
        Me.dgWhere.Name = "dgWhere"
        Me.dgWhere.OrAllowed = True
        Me.dgWhere.ShowVisible = True
        Me.dgWhere.Size = New System.Drawing.Size(526, 152)
        Me.dgWhere.SortVisible = True
        Me.dgWhere.TabIndex = 0
        '
        'frmQueryBuilder
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(600, 397)
        Me.Controls.Add(Me.pnlLayout)
        Me.Controls.Add(Me.splitAboveGrid)
        Me.Controls.Add(Me.pnlGrid)
        Me.Controls.Add(Me.pnlTop)
        Me.Controls.Add(Me.splitAboveSQL)
        Me.Controls.Add(Me.pnlQueryPreview)
        Me.Controls.Add(Me.pnlBottom)
        Me.HelpProvider1.SetHelpKeyword(Me, "Parser_queryb_GUI.htm")
        Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.HelpProvider1.SetHelpString(Me, "")
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmQueryBuilder"
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.ShowInTaskbar = False
        Me.Text = "frmQueryBuilder"
        Me.pnlLayout.ResumeLayout(False)
        Me.pnlTop.ResumeLayout(False)
        Me.pnlBottom.ResumeLayout(False)
        Me.pnlGrid.ResumeLayout(False)
        Me.pnlSelDistinct.ResumeLayout(False)
        Me.pnlDataPreview.ResumeLayout(False)
        CType(Me.dgPreview, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlRefreshRight.ResumeLayout(False)
        Me.pnlQueryPreview.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.pnlSQL.ResumeLayout(False)
        Me.pnlSQL.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.pnlData.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.pnlDBSelection.ResumeLayout(False)
        CType(Me.dgWhere, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
