Partial Class frmManageTemplates

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents pnlLeft As System.Windows.Forms.Panel
    Friend WithEvents pnlsourceLib As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmbSource As System.Windows.Forms.ComboBox
    Friend WithEvents imlIcons As System.Windows.Forms.ImageList
    Friend WithEvents lvSource As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents pnlRight As System.Windows.Forms.Panel
    Friend WithEvents lvDest As System.Windows.Forms.ListView
    Friend WithEvents pnlDestLib As System.Windows.Forms.Panel
    Friend WithEvents cmbDest As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents pnlMiddle As System.Windows.Forms.Panel
    Friend WithEvents pnlMain As System.Windows.Forms.Panel
    Friend WithEvents cmdCreate As System.Windows.Forms.Button
    Friend WithEvents cmdMove As System.Windows.Forms.Button
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents lblSourceCount As System.Windows.Forms.Label
    Friend WithEvents cmdDelSource As System.Windows.Forms.Button
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents cmdDelDest As System.Windows.Forms.Button
    Friend WithEvents lblDestCount As System.Windows.Forms.Label
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmManageTemplates))
        Me.pnlLeft = New System.Windows.Forms.Panel
        Me.lvSource = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.imlIcons = New System.Windows.Forms.ImageList(Me.components)
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.cmdDelSource = New System.Windows.Forms.Button
        Me.lblSourceCount = New System.Windows.Forms.Label
        Me.pnlsourceLib = New System.Windows.Forms.Panel
        Me.cmbSource = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.pnlRight = New System.Windows.Forms.Panel
        Me.lvDest = New System.Windows.Forms.ListView
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.cmdDelDest = New System.Windows.Forms.Button
        Me.lblDestCount = New System.Windows.Forms.Label
        Me.pnlDestLib = New System.Windows.Forms.Panel
        Me.cmbDest = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.cmdClose = New System.Windows.Forms.Button
        Me.pnlMiddle = New System.Windows.Forms.Panel
        Me.cmdMove = New System.Windows.Forms.Button
        Me.cmdCreate = New System.Windows.Forms.Button
        Me.pnlMain = New System.Windows.Forms.Panel
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.pnlLeft.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.pnlsourceLib.SuspendLayout()
        Me.pnlRight.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.pnlDestLib.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.pnlMiddle.SuspendLayout()
        Me.pnlMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlLeft
        '
        Me.pnlLeft.Controls.AddRange(New System.Windows.Forms.Control() {Me.lvSource, Me.Panel2, Me.pnlsourceLib})
        Me.pnlLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlLeft.Name = "pnlLeft"
        Me.pnlLeft.Size = New System.Drawing.Size(212, 325)
        Me.pnlLeft.TabIndex = 0
        '
        'lvSource
        '
        Me.lvSource.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.lvSource.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvSource.FullRowSelect = True
        Me.lvSource.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lvSource.HideSelection = False
        Me.lvSource.Location = New System.Drawing.Point(0, 52)
        Me.lvSource.Name = "lvSource"
        Me.lvSource.Size = New System.Drawing.Size(212, 233)
        Me.lvSource.SmallImageList = Me.imlIcons
        Me.lvSource.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lvSource.TabIndex = 1
        Me.lvSource.View = System.Windows.Forms.View.Details
        '
        'imlIcons
        '
        Me.imlIcons.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.imlIcons.ImageSize = New System.Drawing.Size(16, 16)
        Me.imlIcons.ImageStream = CType(resources.GetObject("imlIcons.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlIcons.TransparentColor = System.Drawing.Color.Transparent
        '
        'Panel2
        '
        Me.Panel2.Controls.AddRange(New System.Windows.Forms.Control() {Me.cmdDelSource, Me.lblSourceCount})
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel2.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Panel2.Location = New System.Drawing.Point(0, 285)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(212, 40)
        Me.Panel2.TabIndex = 2
        '
        'cmdDelSource
        '
        Me.cmdDelSource.Location = New System.Drawing.Point(0, 16)
        Me.cmdDelSource.Name = "cmdDelSource"
        Me.cmdDelSource.Size = New System.Drawing.Size(84, 24)
        Me.cmdDelSource.TabIndex = 1
        Me.cmdDelSource.Text = "Delete Selected"
        '
        'lblSourceCount
        '
        Me.lblSourceCount.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblSourceCount.Name = "lblSourceCount"
        Me.lblSourceCount.Size = New System.Drawing.Size(212, 12)
        Me.lblSourceCount.TabIndex = 0
        Me.lblSourceCount.Text = "0 items selected"
        '
        'pnlsourceLib
        '
        Me.pnlsourceLib.Controls.AddRange(New System.Windows.Forms.Control() {Me.cmbSource, Me.Label1})
        Me.pnlsourceLib.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlsourceLib.Name = "pnlsourceLib"
        Me.pnlsourceLib.Size = New System.Drawing.Size(212, 52)
        Me.pnlsourceLib.TabIndex = 0
        '
        'cmbSource
        '
        Me.cmbSource.Dock = System.Windows.Forms.DockStyle.Top
        Me.cmbSource.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSource.Location = New System.Drawing.Point(0, 24)
        Me.cmbSource.Name = "cmbSource"
        Me.cmbSource.Size = New System.Drawing.Size(212, 21)
        Me.cmbSource.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(212, 24)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "The Source Library"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'pnlRight
        '
        Me.pnlRight.Controls.AddRange(New System.Windows.Forms.Control() {Me.lvDest, Me.Panel3, Me.pnlDestLib})
        Me.pnlRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlRight.Location = New System.Drawing.Point(384, 0)
        Me.pnlRight.Name = "pnlRight"
        Me.pnlRight.Size = New System.Drawing.Size(152, 325)
        Me.pnlRight.TabIndex = 2
        '
        'lvDest
        '
        Me.lvDest.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader2})
        Me.lvDest.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvDest.FullRowSelect = True
        Me.lvDest.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lvDest.HideSelection = False
        Me.lvDest.Location = New System.Drawing.Point(0, 52)
        Me.lvDest.Name = "lvDest"
        Me.lvDest.Size = New System.Drawing.Size(152, 233)
        Me.lvDest.SmallImageList = Me.imlIcons
        Me.lvDest.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lvDest.TabIndex = 1
        Me.lvDest.View = System.Windows.Forms.View.Details
        '
        'Panel3
        '
        Me.Panel3.Controls.AddRange(New System.Windows.Forms.Control() {Me.cmdDelDest, Me.lblDestCount})
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel3.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Panel3.Location = New System.Drawing.Point(0, 285)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(152, 40)
        Me.Panel3.TabIndex = 3
        '
        'cmdDelDest
        '
        Me.cmdDelDest.Location = New System.Drawing.Point(0, 16)
        Me.cmdDelDest.Name = "cmdDelDest"
        Me.cmdDelDest.Size = New System.Drawing.Size(84, 24)
        Me.cmdDelDest.TabIndex = 1
        Me.cmdDelDest.Text = "Delete Selected"
        '
        'lblDestCount
        '
        Me.lblDestCount.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblDestCount.Name = "lblDestCount"
        Me.lblDestCount.Size = New System.Drawing.Size(152, 12)
        Me.lblDestCount.TabIndex = 0
        Me.lblDestCount.Text = "0 items selected"
        '
        'pnlDestLib
        '
        Me.pnlDestLib.Controls.AddRange(New System.Windows.Forms.Control() {Me.cmbDest, Me.Label2})
        Me.pnlDestLib.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlDestLib.Name = "pnlDestLib"
        Me.pnlDestLib.Size = New System.Drawing.Size(152, 52)
        Me.pnlDestLib.TabIndex = 0
        '
        'cmbDest
        '
        Me.cmbDest.Dock = System.Windows.Forms.DockStyle.Top
        Me.cmbDest.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDest.Location = New System.Drawing.Point(0, 24)
        Me.cmbDest.Name = "cmbDest"
        Me.cmbDest.Size = New System.Drawing.Size(152, 21)
        Me.cmbDest.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(152, 24)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "The Destination Library"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Panel1
        '
        Me.Panel1.Controls.AddRange(New System.Windows.Forms.Control() {Me.cmdClose})
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 325)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(536, 40)
        Me.Panel1.TabIndex = 1
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdClose.Location = New System.Drawing.Point(464, 8)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(68, 28)
        Me.cmdClose.TabIndex = 0
        Me.cmdClose.Text = "Close"
        '
        'pnlMiddle
        '
        Me.pnlMiddle.Controls.AddRange(New System.Windows.Forms.Control() {Me.cmdMove, Me.cmdCreate})
        Me.pnlMiddle.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlMiddle.Location = New System.Drawing.Point(212, 0)
        Me.pnlMiddle.Name = "pnlMiddle"
        Me.pnlMiddle.Size = New System.Drawing.Size(132, 325)
        Me.pnlMiddle.TabIndex = 1
        '
        'cmdMove
        '
        Me.cmdMove.Enabled = False
        Me.cmdMove.Location = New System.Drawing.Point(16, 112)
        Me.cmdMove.Name = "cmdMove"
        Me.cmdMove.Size = New System.Drawing.Size(104, 32)
        Me.cmdMove.TabIndex = 1
        Me.cmdMove.Text = "Move >>"
        '
        'cmdCreate
        '
        Me.cmdCreate.Enabled = False
        Me.cmdCreate.Location = New System.Drawing.Point(16, 68)
        Me.cmdCreate.Name = "cmdCreate"
        Me.cmdCreate.Size = New System.Drawing.Size(104, 32)
        Me.cmdCreate.TabIndex = 0
        Me.cmdCreate.Text = "Copy >>"
        '
        'pnlMain
        '
        Me.pnlMain.Controls.AddRange(New System.Windows.Forms.Control() {Me.pnlMiddle, Me.pnlRight, Me.pnlLeft})
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Size = New System.Drawing.Size(536, 325)
        Me.pnlMain.TabIndex = 0
        '
        'frmManageTemplates
        '
        Me.AcceptButton = Me.cmdClose
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.cmdClose
        Me.ClientSize = New System.Drawing.Size(536, 365)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.pnlMain, Me.Panel1})
        Me.HelpProvider1.SetHelpKeyword(Me, "Using_TemplateManagement.html")
        Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmManageTemplates"
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Script Template Management"

        Me.pnlLeft.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.pnlsourceLib.ResumeLayout(False)
        Me.pnlRight.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.pnlDestLib.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.pnlMiddle.ResumeLayout(False)
        Me.pnlMain.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
