Partial Class frmDatabaseTablesDefine
    Inherits FENVEVIK.VisualScribe.Utility.PositionSavableForm

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Friend WithEvents ucEditTables As FENVEVIK.VisualScribe.Extensions.Database.ucTablesLayout
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents cmdAdd As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents pnlMain As System.Windows.Forms.Panel
    Friend WithEvents cmdRemove As System.Windows.Forms.Button
    Friend WithEvents tipAll As System.Windows.Forms.ToolTip
    Friend WithEvents cmdRemoveAllTables As System.Windows.Forms.Button
    Friend WithEvents pnlSchema As System.Windows.Forms.Panel
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents ucTDisplay As FENVEVIK.VisualScribe.Extensions.Database.ucTableDisplay
    Friend WithEvents cmnuTable As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuTableRemove As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuFK As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuFKRemove As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFKEdit As System.Windows.Forms.MenuItem
    Friend WithEvents cmdAddManual As System.Windows.Forms.Button
    Friend WithEvents mnuTableEdit As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuWorkArea As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuAddTables As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAddTableMan As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuRemoveAll As System.Windows.Forms.MenuItem
    Friend WithEvents cmdWarning As System.Windows.Forms.Button
    Friend WithEvents tmrWarning As System.Windows.Forms.Timer
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents pgTable As System.Windows.Forms.PropertyGrid
    Friend WithEvents cmdEditDBName As System.Windows.Forms.Button
    Friend WithEvents pnlDBSelection As System.Windows.Forms.Panel
    Friend WithEvents cmbDB As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents mnuTableRefresh As System.Windows.Forms.MenuItem
    Friend WithEvents cmdRefreshTables As System.Windows.Forms.Button
    Friend WithEvents mnuTableShowData As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents pnlTableContentsShow As System.Windows.Forms.Panel
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents lblTableContentsName As System.Windows.Forms.Label
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents cmdContentsRefresh As System.Windows.Forms.Button
    Friend WithEvents cmdHideTableContents As System.Windows.Forms.Button
    Friend WithEvents splitTableContents As System.Windows.Forms.Splitter
    Friend WithEvents dgResults As System.Windows.Forms.DataGrid
    Friend WithEvents lblError As System.Windows.Forms.Label
    Friend WithEvents cmdShowContents As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = _
         New System.ComponentModel.ComponentResourceManager(GetType(frmDatabaseTablesDefine))
        Me.ucEditTables = New FENVEVIK.VisualScribe.Extensions.Database.ucTablesLayout
        Me.pnlBottom = New System.Windows.Forms.Panel
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.pnlDBSelection = New System.Windows.Forms.Panel
        Me.cmbDB = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.cmdShowContents = New System.Windows.Forms.Button
        Me.cmdRemove = New System.Windows.Forms.Button
        Me.cmdEditDBName = New System.Windows.Forms.Button
        Me.cmdAdd = New System.Windows.Forms.Button
        Me.cmdWarning = New System.Windows.Forms.Button
        Me.cmdAddManual = New System.Windows.Forms.Button
        Me.cmdRemoveAllTables = New System.Windows.Forms.Button
        Me.cmdRefreshTables = New System.Windows.Forms.Button
        Me.pnlMain = New System.Windows.Forms.Panel
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.pnlSchema = New System.Windows.Forms.Panel
        Me.ucTDisplay = New FENVEVIK.VisualScribe.Extensions.Database.ucTableDisplay
        Me.pgTable = New System.Windows.Forms.PropertyGrid
        Me.tipAll = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmnuTable = New System.Windows.Forms.ContextMenu
        Me.mnuTableEdit = New System.Windows.Forms.MenuItem
        Me.mnuTableRefresh = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.mnuTableShowData = New System.Windows.Forms.MenuItem
        Me.MenuItem5 = New System.Windows.Forms.MenuItem
        Me.mnuTableRemove = New System.Windows.Forms.MenuItem
        Me.cmnuFK = New System.Windows.Forms.ContextMenu
        Me.mnuFKEdit = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.mnuFKRemove = New System.Windows.Forms.MenuItem
        Me.cmnuWorkArea = New System.Windows.Forms.ContextMenu
        Me.mnuAddTables = New System.Windows.Forms.MenuItem
        Me.mnuAddTableMan = New System.Windows.Forms.MenuItem
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.mnuRemoveAll = New System.Windows.Forms.MenuItem
        Me.tmrWarning = New System.Windows.Forms.Timer(Me.components)
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.pnlTableContentsShow = New System.Windows.Forms.Panel
        Me.dgResults = New System.Windows.Forms.DataGrid
        Me.Panel5 = New System.Windows.Forms.Panel
        Me.cmdContentsRefresh = New System.Windows.Forms.Button
        Me.lblTableContentsName = New System.Windows.Forms.Label
        Me.Panel6 = New System.Windows.Forms.Panel
        Me.cmdHideTableContents = New System.Windows.Forms.Button
        Me.lblError = New System.Windows.Forms.Label
        Me.splitTableContents = New System.Windows.Forms.Splitter
        Me.pnlBottom.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.pnlDBSelection.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.pnlMain.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.pnlSchema.SuspendLayout()
        Me.pnlTableContentsShow.SuspendLayout()
        CType(Me.dgResults, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel5.SuspendLayout()
        Me.SuspendLayout()
        '
        'ucEditTables
        '
        Me.ucEditTables.AllowColumnDrop = True
        Me.ucEditTables.AllowColumnSelectMulti = False
        Me.ucEditTables.AllowDrop = True
        Me.ucEditTables.AutoScroll = True
        Me.ucEditTables.Database = Nothing
        Me.ucEditTables.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ucEditTables.Location = New System.Drawing.Point(0, 0)
        Me.ucEditTables.Name = "ucEditTables"
        Me.ucEditTables.ShowAllFieldsStar = False
        Me.ucEditTables.Size = New System.Drawing.Size(436, 213)
        Me.ucEditTables.TabIndex = 0
        '
        'pnlBottom
        '
        Me.pnlBottom.Controls.Add(Me.cmdCancel)
        Me.pnlBottom.Controls.Add(Me.cmdOK)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottom.Location = New System.Drawing.Point(0, 313)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(572, 28)
        Me.pnlBottom.TabIndex = 2
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.cmdCancel.Location = New System.Drawing.Point(512, 4)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(60, 24)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = "Cancel"
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.cmdOK.Location = New System.Drawing.Point(448, 4)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(60, 24)
        Me.cmdOK.TabIndex = 0
        Me.cmdOK.Text = "OK"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.pnlDBSelection)
        Me.Panel1.Controls.Add(Me.Panel3)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(572, 32)
        Me.Panel1.TabIndex = 0
        '
        'pnlDBSelection
        '
        Me.pnlDBSelection.Controls.Add(Me.cmbDB)
        Me.pnlDBSelection.Controls.Add(Me.Label1)
        Me.pnlDBSelection.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlDBSelection.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pnlDBSelection.Location = New System.Drawing.Point(280, 0)
        Me.pnlDBSelection.Name = "pnlDBSelection"
        Me.pnlDBSelection.Size = New System.Drawing.Size(264, 32)
        Me.pnlDBSelection.TabIndex = 6
        '
        'cmbDB
        '
        Me.cmbDB.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbDB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDB.Location = New System.Drawing.Point(104, 8)
        Me.cmbDB.Name = "cmbDB"
        Me.cmbDB.Size = New System.Drawing.Size(160, 20)
        Me.cmbDB.Sorted = True
        Me.cmbDB.TabIndex = 1
        Me.tipAll.SetToolTip(Me.cmbDB, "Select the Database to execute the query in the 'SQL' tab against.")
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(4, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(116, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Import from Database:"
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.cmdShowContents)
        Me.Panel3.Controls.Add(Me.cmdRemove)
        Me.Panel3.Controls.Add(Me.cmdEditDBName)
        Me.Panel3.Controls.Add(Me.cmdAdd)
        Me.Panel3.Controls.Add(Me.cmdWarning)
        Me.Panel3.Controls.Add(Me.cmdAddManual)
        Me.Panel3.Controls.Add(Me.cmdRemoveAllTables)
        Me.Panel3.Controls.Add(Me.cmdRefreshTables)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel3.Location = New System.Drawing.Point(0, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(280, 32)
        Me.Panel3.TabIndex = 0
        '
        'cmdShowContents
        '
        Me.cmdShowContents.Image = CType(resources.GetObject("cmdShowContents.Image"), System.Drawing.Image)
        Me.cmdShowContents.Location = New System.Drawing.Point(140, 4)
        Me.cmdShowContents.Name = "cmdShowContents"
        Me.cmdShowContents.Size = New System.Drawing.Size(28, 24)
        Me.cmdShowContents.TabIndex = 6
        Me.tipAll.SetToolTip(Me.cmdShowContents, "Show Contents of Table")
        '
        'cmdRemove
        '
        Me.cmdRemove.Enabled = False
        Me.cmdRemove.Image = CType(resources.GetObject("cmdRemove.Image"), System.Drawing.Image)
        Me.cmdRemove.Location = New System.Drawing.Point(76, 4)
        Me.cmdRemove.Name = "cmdRemove"
        Me.cmdRemove.Size = New System.Drawing.Size(28, 24)
        Me.cmdRemove.TabIndex = 2
        Me.tipAll.SetToolTip(Me.cmdRemove, "Remove Table")
        '
        'cmdEditDBName
        '
        Me.cmdEditDBName.Image = CType(resources.GetObject("cmdEditDBName.Image"), System.Drawing.Image)
        Me.cmdEditDBName.Location = New System.Drawing.Point(172, 4)
        Me.cmdEditDBName.Name = "cmdEditDBName"
        Me.cmdEditDBName.Size = New System.Drawing.Size(28, 24)
        Me.cmdEditDBName.TabIndex = 5
        Me.tipAll.SetToolTip(Me.cmdEditDBName, "Change the DB Name / Owner for all Tables")
        '
        'cmdAdd
        '
        Me.cmdAdd.Image = CType(resources.GetObject("cmdAdd.Image"), System.Drawing.Image)
        Me.cmdAdd.Location = New System.Drawing.Point(8, 4)
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.Size = New System.Drawing.Size(28, 24)
        Me.cmdAdd.TabIndex = 0
        Me.tipAll.SetToolTip(Me.cmdAdd, "Add table(s) from Database")
        '
        'cmdWarning
        '
        Me.cmdWarning.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdWarning.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdWarning.Image = CType(resources.GetObject("cmdWarning.Image"), System.Drawing.Image)
        Me.cmdWarning.Location = New System.Drawing.Point(240, 8)
        Me.cmdWarning.Name = "cmdWarning"
        Me.cmdWarning.Size = New System.Drawing.Size(24, 20)
        Me.cmdWarning.TabIndex = 4
        Me.cmdWarning.Visible = False
        '
        'cmdAddManual
        '
        Me.cmdAddManual.Image = CType(resources.GetObject("cmdAddManual.Image"), System.Drawing.Image)
        Me.cmdAddManual.Location = New System.Drawing.Point(40, 4)
        Me.cmdAddManual.Name = "cmdAddManual"
        Me.cmdAddManual.Size = New System.Drawing.Size(28, 24)
        Me.cmdAddManual.TabIndex = 1
        Me.tipAll.SetToolTip(Me.cmdAddManual, "Add Table manually")
        '
        'cmdRemoveAllTables
        '
        Me.cmdRemoveAllTables.Image = CType(resources.GetObject("cmdRemoveAllTables.Image"), System.Drawing.Image)
        Me.cmdRemoveAllTables.Location = New System.Drawing.Point(108, 4)
        Me.cmdRemoveAllTables.Name = "cmdRemoveAllTables"
        Me.cmdRemoveAllTables.Size = New System.Drawing.Size(28, 24)
        Me.cmdRemoveAllTables.TabIndex = 3
        Me.tipAll.SetToolTip(Me.cmdRemoveAllTables, "Remove all table(s) ")
        '
        'cmdRefreshTables
        '
        Me.cmdRefreshTables.Image = CType(resources.GetObject("cmdRefreshTables.Image"), System.Drawing.Image)
        Me.cmdRefreshTables.Location = New System.Drawing.Point(204, 4)
        Me.cmdRefreshTables.Name = "cmdRefreshTables"
        Me.cmdRefreshTables.Size = New System.Drawing.Size(28, 24)
        Me.cmdRefreshTables.TabIndex = 5
        Me.tipAll.SetToolTip(Me.cmdRefreshTables, "Refresh all tables from the Database")
        '
        'pnlMain
        '
        Me.pnlMain.Controls.Add(Me.Panel2)
        Me.pnlMain.Controls.Add(Me.Splitter1)
        Me.pnlMain.Controls.Add(Me.pnlSchema)
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMain.Location = New System.Drawing.Point(0, 32)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Size = New System.Drawing.Size(572, 217)
        Me.pnlMain.TabIndex = 1
        '
        'Panel2
        '
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel2.Controls.Add(Me.ucEditTables)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(440, 217)
        Me.Panel2.TabIndex = 0
        '
        'Splitter1
        '
        Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Right
        Me.Splitter1.Location = New System.Drawing.Point(440, 0)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(4, 217)
        Me.Splitter1.TabIndex = 1
        Me.Splitter1.TabStop = False
        '
        'pnlSchema
        '
        Me.pnlSchema.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlSchema.Controls.Add(Me.ucTDisplay)
        Me.pnlSchema.Controls.Add(Me.pgTable)
        Me.pnlSchema.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlSchema.Location = New System.Drawing.Point(444, 0)
        Me.pnlSchema.Name = "pnlSchema"
        Me.pnlSchema.Size = New System.Drawing.Size(128, 217)
        Me.pnlSchema.TabIndex = 2
        '
        'ucTDisplay
        '
        Me.ucTDisplay.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ucTDisplay.Location = New System.Drawing.Point(0, 124)
        Me.ucTDisplay.Name = "ucTDisplay"
        Me.ucTDisplay.Size = New System.Drawing.Size(124, 89)
        Me.ucTDisplay.TabIndex = 0
        Me.ucTDisplay.Visible = False
        '
        'pgTable
        '
        Me.pgTable.Dock = System.Windows.Forms.DockStyle.Top
        Me.pgTable.LineColor = System.Drawing.SystemColors.ScrollBar
        Me.pgTable.Location = New System.Drawing.Point(0, 0)
        Me.pgTable.Name = "pgTable"
        Me.pgTable.PropertySort = System.Windows.Forms.PropertySort.NoSort
        Me.pgTable.Size = New System.Drawing.Size(124, 124)
        Me.pgTable.TabIndex = 1
        Me.pgTable.ToolbarVisible = False
        Me.tipAll.SetToolTip(Me.pgTable, "Edit the Table name or Database Name of the currently selected table")
        Me.pgTable.Visible = False
        '
        'cmnuTable
        '
        Me.cmnuTable.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuTableEdit, Me.mnuTableRefresh, Me.MenuItem3, Me.mnuTableShowData, Me.MenuItem5, Me.mnuTableRemove})
        '
        'mnuTableEdit
        '
        Me.mnuTableEdit.Index = 0
        Me.mnuTableEdit.Text = "&Edit Table..."
        '
        'mnuTableRefresh
        '
        Me.mnuTableRefresh.Index = 1
        Me.mnuTableRefresh.Text = "Re&fresh from Source"
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 2
        Me.MenuItem3.Text = "-"
        '
        'mnuTableShowData
        '
        Me.mnuTableShowData.Index = 3
        Me.mnuTableShowData.Text = "&Show Contents..."
        '
        'MenuItem5
        '
        Me.MenuItem5.Index = 4
        Me.MenuItem5.Text = "-"
        '
        'mnuTableRemove
        '
        Me.mnuTableRemove.Index = 5
        Me.mnuTableRemove.Text = "&Remove Table"
        '
        'cmnuFK
        '
        Me.cmnuFK.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFKEdit, Me.MenuItem2, Me.mnuFKRemove})
        '
        'mnuFKEdit
        '
        Me.mnuFKEdit.Index = 0
        Me.mnuFKEdit.Text = "&Edit Foreign Key..."
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 1
        Me.MenuItem2.Text = "-"
        '
        'mnuFKRemove
        '
        Me.mnuFKRemove.Index = 2
        Me.mnuFKRemove.Text = "&Remove Foreign Key"
        '
        'cmnuWorkArea
        '
        Me.cmnuWorkArea.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuAddTables, Me.mnuAddTableMan, Me.MenuItem1, Me.mnuRemoveAll})
        '
        'mnuAddTables
        '
        Me.mnuAddTables.Index = 0
        Me.mnuAddTables.Text = "Add Table(s) from Database..."
        '
        'mnuAddTableMan
        '
        Me.mnuAddTableMan.Index = 1
        Me.mnuAddTableMan.Text = "Add Table manually..."
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 2
        Me.MenuItem1.Text = "-"
        '
        'mnuRemoveAll
        '
        Me.mnuRemoveAll.Index = 3
        Me.mnuRemoveAll.Text = "Remove All Tables"
        '
        'tmrWarning
        '
        Me.tmrWarning.Interval = 500
        '
        'pnlTableContentsShow
        '
        Me.pnlTableContentsShow.Controls.Add(Me.dgResults)
        Me.pnlTableContentsShow.Controls.Add(Me.Panel5)
        Me.pnlTableContentsShow.Controls.Add(Me.lblError)
        Me.pnlTableContentsShow.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlTableContentsShow.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pnlTableContentsShow.Location = New System.Drawing.Point(0, 253)
        Me.pnlTableContentsShow.Name = "pnlTableContentsShow"
        Me.pnlTableContentsShow.Size = New System.Drawing.Size(572, 60)
        Me.pnlTableContentsShow.TabIndex = 7
        Me.pnlTableContentsShow.Visible = False
        '
        'dgResults
        '
        Me.dgResults.CaptionVisible = False
        Me.dgResults.DataMember = ""
        Me.dgResults.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgResults.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.dgResults.Location = New System.Drawing.Point(0, 16)
        Me.dgResults.Name = "dgResults"
        Me.dgResults.Size = New System.Drawing.Size(572, 44)
        Me.dgResults.TabIndex = 0
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.cmdContentsRefresh)
        Me.Panel5.Controls.Add(Me.lblTableContentsName)
        Me.Panel5.Controls.Add(Me.Panel6)
        Me.Panel5.Controls.Add(Me.cmdHideTableContents)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel5.Location = New System.Drawing.Point(0, 0)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(572, 16)
        Me.Panel5.TabIndex = 6
        '
        'cmdContentsRefresh
        '
        Me.cmdContentsRefresh.BackColor = System.Drawing.SystemColors.Desktop
        Me.cmdContentsRefresh.Dock = System.Windows.Forms.DockStyle.Right
        Me.cmdContentsRefresh.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdContentsRefresh.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdContentsRefresh.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.cmdContentsRefresh.Location = New System.Drawing.Point(508, 0)
        Me.cmdContentsRefresh.Name = "cmdContentsRefresh"
        Me.cmdContentsRefresh.Size = New System.Drawing.Size(44, 16)
        Me.cmdContentsRefresh.TabIndex = 1
        Me.cmdContentsRefresh.Text = "Refresh"
        Me.cmdContentsRefresh.UseVisualStyleBackColor = False
        '
        'lblTableContentsName
        '
        Me.lblTableContentsName.BackColor = System.Drawing.SystemColors.Desktop
        Me.lblTableContentsName.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblTableContentsName.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTableContentsName.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.lblTableContentsName.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblTableContentsName.Location = New System.Drawing.Point(0, 0)
        Me.lblTableContentsName.Name = "lblTableContentsName"
        Me.lblTableContentsName.Size = New System.Drawing.Size(552, 16)
        Me.lblTableContentsName.TabIndex = 0
        Me.lblTableContentsName.Text = "Table Contents"
        Me.lblTableContentsName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Panel6
        '
        Me.Panel6.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel6.Location = New System.Drawing.Point(552, 0)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(4, 16)
        Me.Panel6.TabIndex = 2
        '
        'cmdHideTableContents
        '
        Me.cmdHideTableContents.BackColor = System.Drawing.SystemColors.Desktop
        Me.cmdHideTableContents.Dock = System.Windows.Forms.DockStyle.Right
        Me.cmdHideTableContents.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdHideTableContents.Font = New System.Drawing.Font("Wingdings", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.cmdHideTableContents.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.cmdHideTableContents.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdHideTableContents.Location = New System.Drawing.Point(556, 0)
        Me.cmdHideTableContents.Name = "cmdHideTableContents"
        Me.cmdHideTableContents.Size = New System.Drawing.Size(16, 16)
        Me.cmdHideTableContents.TabIndex = 4
        Me.cmdHideTableContents.Text = "ê"
        Me.cmdHideTableContents.UseVisualStyleBackColor = False
        '
        'lblError
        '
        Me.lblError.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblError.Location = New System.Drawing.Point(0, 0)
        Me.lblError.Name = "lblError"
        Me.lblError.Size = New System.Drawing.Size(572, 60)
        Me.lblError.TabIndex = 8
        Me.lblError.Text = "Label2"
        Me.lblError.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'splitTableContents
        '
        Me.splitTableContents.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.splitTableContents.Location = New System.Drawing.Point(0, 249)
        Me.splitTableContents.Name = "splitTableContents"
        Me.splitTableContents.Size = New System.Drawing.Size(572, 4)
        Me.splitTableContents.TabIndex = 1
        Me.splitTableContents.TabStop = False
        Me.splitTableContents.Visible = False
        '
        'frmDatabaseTablesDefine
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(572, 341)
        Me.Controls.Add(Me.pnlMain)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.splitTableContents)
        Me.Controls.Add(Me.pnlTableContentsShow)
        Me.Controls.Add(Me.pnlBottom)
        Me.HelpProvider1.SetHelpKeyword(Me, "Parser_dbtables_GUI.htm")
        Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmDatabaseTablesDefine"
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "frmDatabaseTablesDefine"
        Me.pnlBottom.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.pnlDBSelection.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.pnlMain.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.pnlSchema.ResumeLayout(False)
        Me.pnlTableContentsShow.ResumeLayout(False)
        CType(Me.dgResults, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel5.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
