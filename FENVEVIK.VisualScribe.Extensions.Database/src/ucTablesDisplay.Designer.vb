Partial Class ucTablesDisplay
	Inherits System.Windows.Forms.UserControl

	'UserControl overrides dispose to clean up the component list.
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

	Friend WithEvents imlIcons As System.Windows.Forms.ImageList
	Friend WithEvents trvTables As System.Windows.Forms.TreeView
	Friend WithEvents lstSort As System.Windows.Forms.ListBox
	Friend WithEvents pnlTop As System.Windows.Forms.Panel
	Friend WithEvents ucTable As FENVEVIK.VisualScribe.Extensions.Database.ucTableDisplay
	Friend WithEvents splitTable As System.Windows.Forms.Splitter
	Friend WithEvents pnlBottom As System.Windows.Forms.Panel
	Friend WithEvents lblTableError As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(ucTablesDisplay))
		Me.trvTables = New System.Windows.Forms.TreeView
		Me.imlIcons = New System.Windows.Forms.ImageList(Me.components)
		Me.lstSort = New System.Windows.Forms.ListBox
		Me.pnlBottom = New System.Windows.Forms.Panel
		Me.ucTable = New FENVEVIK.VisualScribe.Extensions.Database.ucTableDisplay
		Me.pnlTop = New System.Windows.Forms.Panel
		Me.splitTable = New System.Windows.Forms.Splitter
		Me.lblTableError = New System.Windows.Forms.Label
		Me.pnlBottom.SuspendLayout()
		Me.pnlTop.SuspendLayout()
		Me.SuspendLayout()
		'
		'trvTables
		'
		Me.trvTables.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.trvTables.Dock = System.Windows.Forms.DockStyle.Fill
		Me.trvTables.FullRowSelect = True
		Me.trvTables.HideSelection = False
		Me.trvTables.ImageList = Me.imlIcons
		Me.trvTables.Name = "trvTables"
		Me.trvTables.ShowLines = False
		Me.trvTables.ShowPlusMinus = False
		Me.trvTables.ShowRootLines = False
		Me.trvTables.Size = New System.Drawing.Size(312, 236)
		Me.trvTables.TabIndex = 1
		'
		'imlIcons
		'
		Me.imlIcons.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
		Me.imlIcons.ImageSize = New System.Drawing.Size(16, 16)
		Me.imlIcons.ImageStream = CType(resources.GetObject("imlIcons.ImageStream"), System.Windows.Forms.ImageListStreamer)
		Me.imlIcons.TransparentColor = System.Drawing.Color.Transparent
		'
		'lstSort
		'
		Me.lstSort.Location = New System.Drawing.Point(188, 92)
		Me.lstSort.Name = "lstSort"
		Me.lstSort.Size = New System.Drawing.Size(92, 95)
		Me.lstSort.Sorted = True
		Me.lstSort.TabIndex = 2
		Me.lstSort.Visible = False
		'
		'pnlBottom
		'
		Me.pnlBottom.Controls.AddRange(New System.Windows.Forms.Control() {Me.ucTable, Me.lblTableError})
		Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
		Me.pnlBottom.Location = New System.Drawing.Point(0, 240)
		Me.pnlBottom.Name = "pnlBottom"
		Me.pnlBottom.Size = New System.Drawing.Size(312, 128)
		Me.pnlBottom.TabIndex = 3
		'
		'ucTable
		'
		Me.ucTable.Dock = System.Windows.Forms.DockStyle.Fill
		Me.ucTable.Name = "ucTable"
		Me.ucTable.Size = New System.Drawing.Size(312, 128)
		Me.ucTable.TabIndex = 0
		'
		'pnlTop
		'
		Me.pnlTop.Controls.AddRange(New System.Windows.Forms.Control() {Me.trvTables})
		Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Fill
		Me.pnlTop.Name = "pnlTop"
		Me.pnlTop.Size = New System.Drawing.Size(312, 236)
		Me.pnlTop.TabIndex = 4
		'
		'splitTable
		'
		Me.splitTable.BackColor = System.Drawing.SystemColors.ControlLight
		Me.splitTable.Dock = System.Windows.Forms.DockStyle.Bottom
		Me.splitTable.Location = New System.Drawing.Point(0, 236)
		Me.splitTable.Name = "splitTable"
		Me.splitTable.Size = New System.Drawing.Size(312, 4)
		Me.splitTable.TabIndex = 5
		Me.splitTable.TabStop = False
		'
		'lblTableError
		'
		Me.lblTableError.Dock = System.Windows.Forms.DockStyle.Fill
		Me.lblTableError.Name = "lblTableError"
		Me.lblTableError.Size = New System.Drawing.Size(312, 128)
		Me.lblTableError.TabIndex = 1
		Me.lblTableError.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.lblTableError.Visible = False
		'
		'ucTablesDisplay
		'
		Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.pnlTop, Me.splitTable, Me.pnlBottom, Me.lstSort})
		Me.Name = "ucTablesDisplay"
		Me.Size = New System.Drawing.Size(312, 368)
		Me.pnlBottom.ResumeLayout(False)
		Me.pnlTop.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub

End Class
