<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucTableDesign
    Inherits System.Windows.Forms.UserControl

    'ucTableDesign overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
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

    Friend WithEvents dgTable As FENVEVIK.VisualScribe.Extensions.Database.DataGridSchema
    Friend WithEvents tabSchema As System.Windows.Forms.TabPage
    Friend WithEvents tabConstraint As System.Windows.Forms.TabPage
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents cmdWarning As System.Windows.Forms.Button
    Friend WithEvents pnlTableName As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtTableName As System.Windows.Forms.TextBox
    Friend WithEvents lstFields As System.Windows.Forms.CheckedListBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents cmdNewConstraint As System.Windows.Forms.Button
    Friend WithEvents cmbConstraints As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents pnlExistingTableTop As System.Windows.Forms.Panel
    Friend WithEvents tabsMain As System.Windows.Forms.TabControl
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtConstraintName As System.Windows.Forms.TextBox
    Friend WithEvents pnlConstraint As System.Windows.Forms.Panel
    Friend WithEvents cmdDelConstraint As System.Windows.Forms.Button
    Friend WithEvents tmrWarning As System.Windows.Forms.Timer
    Friend WithEvents tabImport As System.Windows.Forms.TabControl
    Friend WithEvents tbTables As System.Windows.Forms.TabPage
    Friend WithEvents ucImpTable As FENVEVIK.VisualScribe.Extensions.Database.ucImportSingleTable
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents uExtProperties As FENVEVIK.VisualScribe.Extensions.Database.ucTableExtProperties
    Friend WithEvents tbViews As System.Windows.Forms.TabPage
    Friend WithEvents ucImpView As FENVEVIK.VisualScribe.Extensions.Database.ucImportSingleTable
    Friend WithEvents UcDBName As FENVEVIK.VisualScribe.Extensions.Database.ucOptionalText
    Friend WithEvents ucOwnerName As FENVEVIK.VisualScribe.Extensions.Database.ucOptionalText
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucTableDesign))
        Me.tabsMain = New System.Windows.Forms.TabControl
        Me.tabSchema = New System.Windows.Forms.TabPage
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.dgTable = New FENVEVIK.VisualScribe.Extensions.Database.DataGridSchema
        Me.uExtProperties = New FENVEVIK.VisualScribe.Extensions.Database.ucTableExtProperties
        Me.pnlTableName = New System.Windows.Forms.Panel
        Me.ucOwnerName = New FENVEVIK.VisualScribe.Extensions.Database.ucOptionalText
        Me.UcDBName = New FENVEVIK.VisualScribe.Extensions.Database.ucOptionalText
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtTableName = New System.Windows.Forms.TextBox
        Me.pnlExistingTableTop = New System.Windows.Forms.Panel
        Me.cmdWarning = New System.Windows.Forms.Button
        Me.tabImport = New System.Windows.Forms.TabControl
        Me.tbTables = New System.Windows.Forms.TabPage
        Me.ucImpTable = New FENVEVIK.VisualScribe.Extensions.Database.ucImportSingleTable
        Me.tbViews = New System.Windows.Forms.TabPage
        Me.ucImpView = New FENVEVIK.VisualScribe.Extensions.Database.ucImportSingleTable
        Me.tabConstraint = New System.Windows.Forms.TabPage
        Me.pnlConstraint = New System.Windows.Forms.Panel
        Me.lstFields = New System.Windows.Forms.CheckedListBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.pnlType = New System.Windows.Forms.Panel
        Me.radIndex = New System.Windows.Forms.RadioButton
        Me.radPrimary = New System.Windows.Forms.RadioButton
        Me.radUnique = New System.Windows.Forms.RadioButton
        Me.txtConstraintName = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.cmdNewConstraint = New System.Windows.Forms.Button
        Me.cmbConstraints = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.cmdDelConstraint = New System.Windows.Forms.Button
        Me.tmrWarning = New System.Windows.Forms.Timer(Me.components)
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.tabsMain.SuspendLayout()
        Me.tabSchema.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.dgTable, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlTableName.SuspendLayout()
        Me.pnlExistingTableTop.SuspendLayout()
        Me.tabImport.SuspendLayout()
        Me.tbTables.SuspendLayout()
        Me.tbViews.SuspendLayout()
        Me.tabConstraint.SuspendLayout()
        Me.pnlConstraint.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.pnlType.SuspendLayout()
        Me.Panel3.SuspendLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tabsMain
        '
        Me.tabsMain.Controls.Add(Me.tabSchema)
        Me.tabsMain.Controls.Add(Me.tabConstraint)
        Me.tabsMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabsMain.Location = New System.Drawing.Point(0, 0)
        Me.tabsMain.Name = "tabsMain"
        Me.tabsMain.SelectedIndex = 0
        Me.tabsMain.Size = New System.Drawing.Size(532, 348)
        Me.tabsMain.TabIndex = 0
        '
        'tabSchema
        '
        Me.tabSchema.Controls.Add(Me.Panel1)
        Me.tabSchema.Controls.Add(Me.pnlExistingTableTop)
        Me.tabSchema.Location = New System.Drawing.Point(4, 22)
        Me.tabSchema.Name = "tabSchema"
        Me.tabSchema.Padding = New System.Windows.Forms.Padding(3)
        Me.tabSchema.Size = New System.Drawing.Size(524, 322)
        Me.tabSchema.TabIndex = 0
        Me.tabSchema.Text = "Schema"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.SplitContainer1)
        Me.Panel1.Controls.Add(Me.pnlTableName)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(3, 81)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(518, 238)
        Me.Panel1.TabIndex = 1
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 72)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.dgTable)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.uExtProperties)
        Me.SplitContainer1.Panel2.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.SplitContainer1.Size = New System.Drawing.Size(518, 166)
        Me.SplitContainer1.SplitterDistance = 120
        Me.SplitContainer1.TabIndex = 2
        '
        'dgTable
        '
        Me.dgTable.AllowUserToResizeRows = False
        Me.dgTable.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dgTable.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgTable.Location = New System.Drawing.Point(0, 0)
        Me.dgTable.Name = "dgTable"
        Me.dgTable.ShowPrimaryKey = True
        Me.dgTable.Size = New System.Drawing.Size(518, 120)
        Me.dgTable.TabIndex = 1
        Me.dgTable.Table = Nothing
        '
        'uExtProperties
        '
        Me.uExtProperties.Dock = System.Windows.Forms.DockStyle.Fill
        Me.uExtProperties.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.uExtProperties.Location = New System.Drawing.Point(0, 0)
        Me.uExtProperties.Name = "uExtProperties"
        Me.uExtProperties.Size = New System.Drawing.Size(518, 42)
        Me.uExtProperties.TabIndex = 2
        '
        'pnlTableName
        '
        Me.pnlTableName.Controls.Add(Me.ucOwnerName)
        Me.pnlTableName.Controls.Add(Me.UcDBName)
        Me.pnlTableName.Controls.Add(Me.Label2)
        Me.pnlTableName.Controls.Add(Me.txtTableName)
        Me.pnlTableName.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTableName.Location = New System.Drawing.Point(0, 0)
        Me.pnlTableName.Name = "pnlTableName"
        Me.pnlTableName.Size = New System.Drawing.Size(518, 72)
        Me.pnlTableName.TabIndex = 0
        '
        'ucOwnerName
        '
        Me.ucOwnerName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ucOwnerName.Caption = "Include the Owner Name"
        Me.ucOwnerName.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ucOwnerName.Location = New System.Drawing.Point(80, 48)
        Me.ucOwnerName.Name = "ucOwnerName"
        Me.ucOwnerName.OptionChecked = False
        Me.ucOwnerName.Size = New System.Drawing.Size(430, 20)
        Me.ucOwnerName.TabIndex = 3
        Me.ucOwnerName.TextValue = ""
        '
        'UcDBName
        '
        Me.UcDBName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UcDBName.Caption = "Include the Database Name"
        Me.UcDBName.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UcDBName.Location = New System.Drawing.Point(80, 28)
        Me.UcDBName.Name = "UcDBName"
        Me.UcDBName.OptionChecked = False
        Me.UcDBName.Size = New System.Drawing.Size(430, 20)
        Me.UcDBName.TabIndex = 2
        Me.UcDBName.TextValue = ""
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(72, 16)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Table Name:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtTableName
        '
        Me.txtTableName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtTableName.Location = New System.Drawing.Point(80, 4)
        Me.txtTableName.Name = "txtTableName"
        Me.txtTableName.Size = New System.Drawing.Size(430, 20)
        Me.txtTableName.TabIndex = 1
        '
        'pnlExistingTableTop
        '
        Me.pnlExistingTableTop.Controls.Add(Me.cmdWarning)
        Me.pnlExistingTableTop.Controls.Add(Me.tabImport)
        Me.pnlExistingTableTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlExistingTableTop.Location = New System.Drawing.Point(3, 3)
        Me.pnlExistingTableTop.Name = "pnlExistingTableTop"
        Me.pnlExistingTableTop.Size = New System.Drawing.Size(518, 78)
        Me.pnlExistingTableTop.TabIndex = 0
        '
        'cmdWarning
        '
        Me.cmdWarning.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdWarning.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdWarning.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdWarning.Image = CType(resources.GetObject("cmdWarning.Image"), System.Drawing.Image)
        Me.cmdWarning.Location = New System.Drawing.Point(494, 0)
        Me.cmdWarning.Name = "cmdWarning"
        Me.cmdWarning.Size = New System.Drawing.Size(24, 20)
        Me.cmdWarning.TabIndex = 1
        Me.cmdWarning.Visible = False
        '
        'tabImport
        '
        Me.tabImport.Controls.Add(Me.tbTables)
        Me.tabImport.Controls.Add(Me.tbViews)
        Me.tabImport.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabImport.Location = New System.Drawing.Point(0, 0)
        Me.tabImport.Name = "tabImport"
        Me.tabImport.SelectedIndex = 0
        Me.tabImport.Size = New System.Drawing.Size(518, 78)
        Me.tabImport.TabIndex = 0
        '
        'tbTables
        '
        Me.tbTables.Controls.Add(Me.ucImpTable)
        Me.tbTables.Location = New System.Drawing.Point(4, 22)
        Me.tbTables.Name = "tbTables"
        Me.tbTables.Size = New System.Drawing.Size(510, 52)
        Me.tbTables.TabIndex = 0
        Me.tbTables.Text = "Tables"
        '
        'ucImpTable
        '
        Me.ucImpTable.Caption = "Import the schema of an existing table by selecting from the list below, then clic" & _
            "k 'Import'."
        Me.ucImpTable.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ucImpTable.Location = New System.Drawing.Point(0, 0)
        Me.ucImpTable.Name = "ucImpTable"
        Me.ucImpTable.Size = New System.Drawing.Size(510, 52)
        Me.ucImpTable.TabIndex = 0
        '
        'tbViews
        '
        Me.tbViews.Controls.Add(Me.ucImpView)
        Me.tbViews.Location = New System.Drawing.Point(4, 22)
        Me.tbViews.Name = "tbViews"
        Me.tbViews.Size = New System.Drawing.Size(510, 52)
        Me.tbViews.TabIndex = 1
        Me.tbViews.Text = "Views"
        '
        'ucImpView
        '
        Me.ucImpView.Caption = "Import the schema of an existing view by selecting from the list below, then clic" & _
            "k 'Import'."
        Me.ucImpView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ucImpView.Location = New System.Drawing.Point(0, 0)
        Me.ucImpView.Name = "ucImpView"
        Me.ucImpView.Size = New System.Drawing.Size(510, 52)
        Me.ucImpView.TabIndex = 1
        '
        'tabConstraint
        '
        Me.tabConstraint.Controls.Add(Me.pnlConstraint)
        Me.tabConstraint.Controls.Add(Me.Panel3)
        Me.tabConstraint.Location = New System.Drawing.Point(4, 22)
        Me.tabConstraint.Name = "tabConstraint"
        Me.tabConstraint.Padding = New System.Windows.Forms.Padding(3)
        Me.tabConstraint.Size = New System.Drawing.Size(524, 322)
        Me.tabConstraint.TabIndex = 1
        Me.tabConstraint.Text = "Constraints / Indexes"
        '
        'pnlConstraint
        '
        Me.pnlConstraint.Controls.Add(Me.lstFields)
        Me.pnlConstraint.Controls.Add(Me.Label4)
        Me.pnlConstraint.Controls.Add(Me.Panel4)
        Me.pnlConstraint.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlConstraint.Location = New System.Drawing.Point(3, 71)
        Me.pnlConstraint.Name = "pnlConstraint"
        Me.pnlConstraint.Size = New System.Drawing.Size(518, 248)
        Me.pnlConstraint.TabIndex = 6
        Me.pnlConstraint.Visible = False
        '
        'lstFields
        '
        Me.lstFields.CheckOnClick = True
        Me.lstFields.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstFields.IntegralHeight = False
        Me.lstFields.Location = New System.Drawing.Point(0, 92)
        Me.lstFields.Name = "lstFields"
        Me.lstFields.Size = New System.Drawing.Size(518, 156)
        Me.lstFields.TabIndex = 2
        '
        'Label4
        '
        Me.Label4.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label4.Location = New System.Drawing.Point(0, 60)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(518, 32)
        Me.Label4.TabIndex = 1
        Me.Label4.Text = "Check the column(s) that will participate in the currently selected constraint / " & _
            "index:"
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.pnlType)
        Me.Panel4.Controls.Add(Me.txtConstraintName)
        Me.Panel4.Controls.Add(Me.Label5)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel4.Location = New System.Drawing.Point(0, 0)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(518, 60)
        Me.Panel4.TabIndex = 0
        '
        'pnlType
        '
        Me.pnlType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlType.Controls.Add(Me.radIndex)
        Me.pnlType.Controls.Add(Me.radPrimary)
        Me.pnlType.Controls.Add(Me.radUnique)
        Me.pnlType.Location = New System.Drawing.Point(100, 26)
        Me.pnlType.Name = "pnlType"
        Me.pnlType.Size = New System.Drawing.Size(418, 30)
        Me.pnlType.TabIndex = 2
        '
        'radIndex
        '
        Me.radIndex.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.radIndex.AutoSize = True
        Me.radIndex.Location = New System.Drawing.Point(364, 0)
        Me.radIndex.Name = "radIndex"
        Me.radIndex.Size = New System.Drawing.Size(51, 17)
        Me.radIndex.TabIndex = 2
        Me.radIndex.Text = "Index"
        Me.radIndex.UseVisualStyleBackColor = True
        '
        'radPrimary
        '
        Me.radPrimary.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.radPrimary.AutoSize = True
        Me.radPrimary.Location = New System.Drawing.Point(173, 0)
        Me.radPrimary.Name = "radPrimary"
        Me.radPrimary.Size = New System.Drawing.Size(80, 17)
        Me.radPrimary.TabIndex = 1
        Me.radPrimary.Text = "Primary Key"
        Me.radPrimary.UseVisualStyleBackColor = True
        '
        'radUnique
        '
        Me.radUnique.AutoSize = True
        Me.radUnique.Checked = True
        Me.radUnique.Location = New System.Drawing.Point(0, 0)
        Me.radUnique.Name = "radUnique"
        Me.radUnique.Size = New System.Drawing.Size(80, 17)
        Me.radUnique.TabIndex = 0
        Me.radUnique.TabStop = True
        Me.radUnique.Text = "Unique Key"
        Me.radUnique.UseVisualStyleBackColor = True
        '
        'txtConstraintName
        '
        Me.txtConstraintName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtConstraintName.Location = New System.Drawing.Point(100, 0)
        Me.txtConstraintName.Name = "txtConstraintName"
        Me.txtConstraintName.Size = New System.Drawing.Size(418, 20)
        Me.txtConstraintName.TabIndex = 1
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(58, 4)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(38, 20)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "Name:"
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.cmdNewConstraint)
        Me.Panel3.Controls.Add(Me.cmbConstraints)
        Me.Panel3.Controls.Add(Me.Label3)
        Me.Panel3.Controls.Add(Me.cmdDelConstraint)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Location = New System.Drawing.Point(3, 3)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(518, 68)
        Me.Panel3.TabIndex = 0
        '
        'cmdNewConstraint
        '
        Me.cmdNewConstraint.Location = New System.Drawing.Point(100, 40)
        Me.cmdNewConstraint.Name = "cmdNewConstraint"
        Me.cmdNewConstraint.Size = New System.Drawing.Size(48, 20)
        Me.cmdNewConstraint.TabIndex = 2
        Me.cmdNewConstraint.Text = "New"
        '
        'cmbConstraints
        '
        Me.cmbConstraints.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbConstraints.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbConstraints.Location = New System.Drawing.Point(100, 16)
        Me.cmbConstraints.Name = "cmbConstraints"
        Me.cmbConstraints.Size = New System.Drawing.Size(418, 21)
        Me.cmbConstraints.TabIndex = 1
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(4, 20)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(100, 16)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Constraint / Index:"
        '
        'cmdDelConstraint
        '
        Me.cmdDelConstraint.Enabled = False
        Me.cmdDelConstraint.Location = New System.Drawing.Point(156, 40)
        Me.cmdDelConstraint.Name = "cmdDelConstraint"
        Me.cmdDelConstraint.Size = New System.Drawing.Size(48, 20)
        Me.cmdDelConstraint.TabIndex = 3
        Me.cmdDelConstraint.Text = "Delete"
        '
        'tmrWarning
        '
        Me.tmrWarning.Interval = 500
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'ucTableDesign
        '
        Me.Controls.Add(Me.tabsMain)
        Me.Name = "ucTableDesign"
        Me.Size = New System.Drawing.Size(532, 348)
        Me.tabsMain.ResumeLayout(False)
        Me.tabSchema.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.dgTable, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlTableName.ResumeLayout(False)
        Me.pnlTableName.PerformLayout()
        Me.pnlExistingTableTop.ResumeLayout(False)
        Me.tabImport.ResumeLayout(False)
        Me.tbTables.ResumeLayout(False)
        Me.tbViews.ResumeLayout(False)
        Me.tabConstraint.ResumeLayout(False)
        Me.pnlConstraint.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.pnlType.ResumeLayout(False)
        Me.pnlType.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents pnlType As System.Windows.Forms.Panel
    Friend WithEvents radIndex As System.Windows.Forms.RadioButton
    Friend WithEvents radPrimary As System.Windows.Forms.RadioButton
    Friend WithEvents radUnique As System.Windows.Forms.RadioButton

End Class
