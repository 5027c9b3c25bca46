Partial Class frmLibraries
	Inherits System.Windows.Forms.Form

	Private components As System.ComponentModel.IContainer

	'Form overrides dispose to clean up the component list.
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not (components Is Nothing) Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub
	Friend WithEvents Panel1 As System.Windows.Forms.Panel
	Friend WithEvents cmdClose As System.Windows.Forms.Button
	Friend WithEvents Panel2 As System.Windows.Forms.Panel
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents trvAvail As System.Windows.Forms.TreeView
	Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
	Friend WithEvents Panel3 As System.Windows.Forms.Panel
	Friend WithEvents prgLib As System.Windows.Forms.PropertyGrid
	Friend WithEvents txtError As System.Windows.Forms.TextBox
	Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
	Friend WithEvents cmdAvailAdd As System.Windows.Forms.Button
	Friend WithEvents cmdAvailRemove As System.Windows.Forms.Button
	Friend WithEvents dlgFileFind As System.Windows.Forms.OpenFileDialog
	Friend WithEvents cmdCreate As System.Windows.Forms.Button
	Friend WithEvents dlgSave As System.Windows.Forms.SaveFileDialog
	Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
	
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Me.Panel1 = New System.Windows.Forms.Panel
		Me.cmdClose = New System.Windows.Forms.Button
		Me.Panel3 = New System.Windows.Forms.Panel
		Me.txtError = New System.Windows.Forms.TextBox
		Me.prgLib = New System.Windows.Forms.PropertyGrid
		Me.Panel2 = New System.Windows.Forms.Panel
		Me.trvAvail = New System.Windows.Forms.TreeView
		Me.Label1 = New System.Windows.Forms.Label
		Me.GroupBox2 = New System.Windows.Forms.GroupBox
		Me.cmdCreate = New System.Windows.Forms.Button
		Me.cmdAvailRemove = New System.Windows.Forms.Button
		Me.cmdAvailAdd = New System.Windows.Forms.Button
		Me.Splitter1 = New System.Windows.Forms.Splitter
		Me.dlgFileFind = New System.Windows.Forms.OpenFileDialog
		Me.dlgSave = New System.Windows.Forms.SaveFileDialog
		Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
		Me.Panel1.SuspendLayout()
		Me.Panel3.SuspendLayout()
		Me.Panel2.SuspendLayout()
		Me.GroupBox2.SuspendLayout()
		Me.SuspendLayout()
		'
		'Panel1
		'
		Me.Panel1.Controls.AddRange(New System.Windows.Forms.Control() {Me.cmdClose, Me.Panel3})
		Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
		Me.Panel1.Location = New System.Drawing.Point(0, 161)
		Me.Panel1.Name = "Panel1"
		Me.Panel1.Size = New System.Drawing.Size(444, 148)
		Me.Panel1.TabIndex = 2
		'
		'cmdClose
		'
		Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdClose.Location = New System.Drawing.Point(328, 120)
		Me.cmdClose.Name = "cmdClose"
		Me.cmdClose.Size = New System.Drawing.Size(112, 24)
		Me.cmdClose.TabIndex = 1
		Me.cmdClose.Text = "&Close"
		'
		'Panel3
		'
		Me.Panel3.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
					Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.Panel3.Controls.AddRange(New System.Windows.Forms.Control() {Me.txtError, Me.prgLib})
		Me.Panel3.Location = New System.Drawing.Point(4, 0)
		Me.Panel3.Name = "Panel3"
		Me.Panel3.Size = New System.Drawing.Size(312, 148)
		Me.Panel3.TabIndex = 0
		'
		'txtError
		'
		Me.txtError.BackColor = System.Drawing.SystemColors.Control
		Me.txtError.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.txtError.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtError.ForeColor = System.Drawing.Color.Red
		Me.txtError.Location = New System.Drawing.Point(80, 32)
		Me.txtError.Multiline = True
		Me.txtError.Name = "txtError"
		Me.txtError.Size = New System.Drawing.Size(40, 24)
		Me.txtError.TabIndex = 1
		Me.txtError.Text = "TextBox1"
		Me.txtError.Visible = False
		'
		'prgLib
		'
		Me.prgLib.CommandsVisibleIfAvailable = True
		Me.prgLib.LargeButtons = False
		Me.prgLib.LineColor = System.Drawing.SystemColors.ScrollBar
		Me.prgLib.Location = New System.Drawing.Point(140, 8)
		Me.prgLib.Name = "prgLib"
		Me.prgLib.PropertySort = System.Windows.Forms.PropertySort.Alphabetical
		Me.prgLib.Size = New System.Drawing.Size(96, 100)
		Me.prgLib.TabIndex = 0
		Me.prgLib.Text = "prgLibs"
		Me.prgLib.ToolbarVisible = False
		Me.prgLib.ViewBackColor = System.Drawing.SystemColors.Window
		Me.prgLib.ViewForeColor = System.Drawing.SystemColors.WindowText
		Me.prgLib.Visible = False
		'
		'Panel2
		'
		Me.Panel2.Controls.AddRange(New System.Windows.Forms.Control() {Me.trvAvail, Me.Label1, Me.GroupBox2})
		Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
		Me.Panel2.Name = "Panel2"
		Me.Panel2.Size = New System.Drawing.Size(444, 157)
		Me.Panel2.TabIndex = 0
		'
		'trvAvail
		'
		Me.trvAvail.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
					Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.trvAvail.FullRowSelect = True
		Me.trvAvail.HideSelection = False
		Me.trvAvail.ImageIndex = -1
		Me.trvAvail.Location = New System.Drawing.Point(4, 24)
		Me.trvAvail.Name = "trvAvail"
		Me.trvAvail.SelectedImageIndex = -1
		Me.trvAvail.ShowLines = False
		Me.trvAvail.ShowPlusMinus = False
		Me.trvAvail.ShowRootLines = False
		Me.trvAvail.Size = New System.Drawing.Size(312, 133)
		Me.trvAvail.Sorted = True
		Me.trvAvail.TabIndex = 1
		'
		'Label1
		'
		Me.Label1.Location = New System.Drawing.Point(4, 4)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(108, 16)
		Me.Label1.TabIndex = 0
		Me.Label1.Text = "Available libraries"
		'
		'GroupBox2
		'
		Me.GroupBox2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.GroupBox2.Controls.AddRange(New System.Windows.Forms.Control() {Me.cmdCreate, Me.cmdAvailRemove, Me.cmdAvailAdd})
		Me.GroupBox2.Location = New System.Drawing.Point(320, 20)
		Me.GroupBox2.Name = "GroupBox2"
		Me.GroupBox2.Size = New System.Drawing.Size(120, 108)
		Me.GroupBox2.TabIndex = 2
		Me.GroupBox2.TabStop = False
		Me.GroupBox2.Text = "Add / Remove:"
		'
		'cmdCreate
		'
		Me.cmdCreate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdCreate.Location = New System.Drawing.Point(8, 46)
		Me.cmdCreate.Name = "cmdCreate"
		Me.cmdCreate.Size = New System.Drawing.Size(104, 24)
		Me.cmdCreate.TabIndex = 1
		Me.cmdCreate.Text = "&Create..."
		'
		'cmdAvailRemove
		'
		Me.cmdAvailRemove.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdAvailRemove.Enabled = False
		Me.cmdAvailRemove.Location = New System.Drawing.Point(8, 76)
		Me.cmdAvailRemove.Name = "cmdAvailRemove"
		Me.cmdAvailRemove.Size = New System.Drawing.Size(104, 24)
		Me.cmdAvailRemove.TabIndex = 2
		Me.cmdAvailRemove.Text = "&Remove"
		'
		'cmdAvailAdd
		'
		Me.cmdAvailAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdAvailAdd.Location = New System.Drawing.Point(8, 16)
		Me.cmdAvailAdd.Name = "cmdAvailAdd"
		Me.cmdAvailAdd.Size = New System.Drawing.Size(104, 24)
		Me.cmdAvailAdd.TabIndex = 0
		Me.cmdAvailAdd.Text = "&Browse..."
		'
		'Splitter1
		'
		Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Bottom
		Me.Splitter1.Location = New System.Drawing.Point(0, 157)
		Me.Splitter1.Name = "Splitter1"
		Me.Splitter1.Size = New System.Drawing.Size(444, 4)
		Me.Splitter1.TabIndex = 1
		Me.Splitter1.TabStop = False
		'
		'dlgFileFind
		'
		Me.dlgFileFind.Filter = "Visual Scribe Libraries (*.vslib)|*.vslib|All files|*.*"
		Me.dlgFileFind.Title = "Browse for New Library"
		'
		'dlgSave
		'
		Me.dlgSave.DefaultExt = "vslib"
		Me.dlgSave.FileName = "doc1"
		Me.dlgSave.Filter = "Visual Scribe Libraries (*.vslib)|*.vslib|All files|*.*"
		Me.dlgSave.Title = "Enter a filename for the new Library"
		'
		'frmLibraries
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.ClientSize = New System.Drawing.Size(444, 309)
		Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Panel2, Me.Splitter1, Me.Panel1})
		Me.HelpProvider1.SetHelpKeyword(Me, "Concepts_ManageLibrariesWindow.html")
		Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
		Me.Name = "frmLibraries"
		Me.HelpProvider1.SetShowHelp(Me, True)
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "Manage Libraries"
		Me.Panel1.ResumeLayout(False)
		Me.Panel3.ResumeLayout(False)
		Me.Panel2.ResumeLayout(False)
		Me.GroupBox2.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub

End Class
