Partial Class frmEditMap
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cmdInputAdd As System.Windows.Forms.Button
    Friend WithEvents cmdInputRemove As System.Windows.Forms.Button
    Friend WithEvents pnlInputName As System.Windows.Forms.Panel
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtInpName As System.Windows.Forms.TextBox
    Friend WithEvents cmdOutputRemove As System.Windows.Forms.Button
    Friend WithEvents cmdOutputAdd As System.Windows.Forms.Button
    Friend WithEvents pnlOutputName As System.Windows.Forms.Panel
    Friend WithEvents txtOutputName As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents lvInputName As System.Windows.Forms.ListView
    Friend WithEvents lvOutputName As System.Windows.Forms.ListView
    Friend WithEvents trvMap As System.Windows.Forms.TreeView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents tabMain As System.Windows.Forms.TabControl
    Friend WithEvents tpMapping As System.Windows.Forms.TabPage
    Friend WithEvents lblDrag As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmEditMap))
        Me.cmdClose = New System.Windows.Forms.Button
        Me.tabMain = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.pnlInputName = New System.Windows.Forms.Panel
        Me.txtInpName = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.cmdInputRemove = New System.Windows.Forms.Button
        Me.cmdInputAdd = New System.Windows.Forms.Button
        Me.pnlInputs = New System.Windows.Forms.Panel
        Me.lvInputName = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.imlIcons = New System.Windows.Forms.ImageList(Me.components)
        Me.Label5 = New System.Windows.Forms.Label
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.pnlOutputName = New System.Windows.Forms.Panel
        Me.txtOutputName = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.cmdOutputRemove = New System.Windows.Forms.Button
        Me.cmdOutputAdd = New System.Windows.Forms.Button
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.lvOutputName = New System.Windows.Forms.ListView
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.Label4 = New System.Windows.Forms.Label
        Me.tpMapping = New System.Windows.Forms.TabPage
        Me.lblDrag = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.trvMap = New System.Windows.Forms.TreeView
        Me.tabMain.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.pnlInputName.SuspendLayout()
        Me.pnlInputs.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.pnlOutputName.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.tpMapping.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdClose.Location = New System.Drawing.Point(212, 234)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(64, 24)
        Me.cmdClose.TabIndex = 1
        Me.cmdClose.Text = "&Close"
        '
        'tabMain
        '
        Me.tabMain.Controls.AddRange(New System.Windows.Forms.Control() {Me.TabPage1, Me.TabPage2, Me.tpMapping})
        Me.tabMain.ImageList = Me.imlIcons
        Me.tabMain.Location = New System.Drawing.Point(4, 4)
        Me.tabMain.Name = "tabMain"
        Me.tabMain.SelectedIndex = 0
        Me.tabMain.Size = New System.Drawing.Size(272, 224)
        Me.tabMain.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.AddRange(New System.Windows.Forms.Control() {Me.pnlInputName, Me.cmdInputRemove, Me.cmdInputAdd, Me.pnlInputs})
        Me.TabPage1.Location = New System.Drawing.Point(4, 23)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(264, 197)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Input Scripts"
        '
        'pnlInputName
        '
        Me.pnlInputName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlInputName.Controls.AddRange(New System.Windows.Forms.Control() {Me.txtInpName, Me.Label6})
        Me.pnlInputName.Location = New System.Drawing.Point(0, 160)
        Me.pnlInputName.Name = "pnlInputName"
        Me.pnlInputName.Size = New System.Drawing.Size(264, 36)
        Me.pnlInputName.TabIndex = 3
        Me.pnlInputName.Visible = False
        '
        'txtInpName
        '
        Me.txtInpName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtInpName.Location = New System.Drawing.Point(88, 4)
        Me.txtInpName.Name = "txtInpName"
        Me.txtInpName.Size = New System.Drawing.Size(176, 20)
        Me.txtInpName.TabIndex = 1
        Me.txtInpName.Text = ""
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(12, 8)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(68, 12)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "Input Name:"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cmdInputRemove
        '
        Me.cmdInputRemove.Enabled = False
        Me.cmdInputRemove.Location = New System.Drawing.Point(60, 132)
        Me.cmdInputRemove.Name = "cmdInputRemove"
        Me.cmdInputRemove.Size = New System.Drawing.Size(56, 24)
        Me.cmdInputRemove.TabIndex = 2
        Me.cmdInputRemove.Text = "&Remove"
        '
        'cmdInputAdd
        '
        Me.cmdInputAdd.Location = New System.Drawing.Point(0, 132)
        Me.cmdInputAdd.Name = "cmdInputAdd"
        Me.cmdInputAdd.Size = New System.Drawing.Size(56, 24)
        Me.cmdInputAdd.TabIndex = 1
        Me.cmdInputAdd.Text = "&Add"
        '
        'pnlInputs
        '
        Me.pnlInputs.Controls.AddRange(New System.Windows.Forms.Control() {Me.lvInputName, Me.Label5})
        Me.pnlInputs.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlInputs.Name = "pnlInputs"
        Me.pnlInputs.Size = New System.Drawing.Size(264, 128)
        Me.pnlInputs.TabIndex = 0
        '
        'lvInputName
        '
        Me.lvInputName.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.lvInputName.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvInputName.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lvInputName.HideSelection = False
        Me.lvInputName.LargeImageList = Me.imlIcons
        Me.lvInputName.Location = New System.Drawing.Point(0, 16)
        Me.lvInputName.MultiSelect = False
        Me.lvInputName.Name = "lvInputName"
        Me.lvInputName.Size = New System.Drawing.Size(264, 112)
        Me.lvInputName.SmallImageList = Me.imlIcons
        Me.lvInputName.TabIndex = 1
        Me.lvInputName.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Name"
        Me.ColumnHeader1.Width = 260
        '
        'imlIcons
        '
        Me.imlIcons.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.imlIcons.ImageSize = New System.Drawing.Size(16, 16)
        Me.imlIcons.ImageStream = CType(resources.GetObject("imlIcons.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlIcons.TransparentColor = System.Drawing.Color.Transparent
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.Desktop
        Me.Label5.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label5.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.Label5.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(264, 16)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "Inputs"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TabPage2
        '
        Me.TabPage2.Controls.AddRange(New System.Windows.Forms.Control() {Me.pnlOutputName, Me.cmdOutputRemove, Me.cmdOutputAdd, Me.Panel4})
        Me.TabPage2.Location = New System.Drawing.Point(4, 23)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(264, 197)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Output Scripts"
        '
        'pnlOutputName
        '
        Me.pnlOutputName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlOutputName.Controls.AddRange(New System.Windows.Forms.Control() {Me.txtOutputName, Me.Label7})
        Me.pnlOutputName.Location = New System.Drawing.Point(0, 160)
        Me.pnlOutputName.Name = "pnlOutputName"
        Me.pnlOutputName.Size = New System.Drawing.Size(264, 36)
        Me.pnlOutputName.TabIndex = 20
        Me.pnlOutputName.Visible = False
        '
        'txtOutputName
        '
        Me.txtOutputName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtOutputName.Location = New System.Drawing.Point(88, 4)
        Me.txtOutputName.Name = "txtOutputName"
        Me.txtOutputName.Size = New System.Drawing.Size(176, 20)
        Me.txtOutputName.TabIndex = 1
        Me.txtOutputName.Text = ""
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(12, 8)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(76, 12)
        Me.Label7.TabIndex = 0
        Me.Label7.Text = "Output Name:"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cmdOutputRemove
        '
        Me.cmdOutputRemove.Enabled = False
        Me.cmdOutputRemove.Location = New System.Drawing.Point(60, 132)
        Me.cmdOutputRemove.Name = "cmdOutputRemove"
        Me.cmdOutputRemove.Size = New System.Drawing.Size(56, 24)
        Me.cmdOutputRemove.TabIndex = 19
        Me.cmdOutputRemove.Text = "&Remove"
        '
        'cmdOutputAdd
        '
        Me.cmdOutputAdd.Location = New System.Drawing.Point(0, 132)
        Me.cmdOutputAdd.Name = "cmdOutputAdd"
        Me.cmdOutputAdd.Size = New System.Drawing.Size(56, 24)
        Me.cmdOutputAdd.TabIndex = 18
        Me.cmdOutputAdd.Text = "&Add"
        '
        'Panel4
        '
        Me.Panel4.Controls.AddRange(New System.Windows.Forms.Control() {Me.lvOutputName, Me.Label4})
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(264, 128)
        Me.Panel4.TabIndex = 15
        '
        'lvOutputName
        '
        Me.lvOutputName.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader2})
        Me.lvOutputName.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvOutputName.FullRowSelect = True
        Me.lvOutputName.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lvOutputName.HideSelection = False
        Me.lvOutputName.LargeImageList = Me.imlIcons
        Me.lvOutputName.Location = New System.Drawing.Point(0, 16)
        Me.lvOutputName.MultiSelect = False
        Me.lvOutputName.Name = "lvOutputName"
        Me.lvOutputName.Size = New System.Drawing.Size(264, 112)
        Me.lvOutputName.SmallImageList = Me.imlIcons
        Me.lvOutputName.TabIndex = 7
        Me.lvOutputName.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Name"
        Me.ColumnHeader2.Width = 260
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Desktop
        Me.Label4.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label4.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.Label4.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(264, 16)
        Me.Label4.TabIndex = 1
        Me.Label4.Text = "Outputs"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tpMapping
        '
        Me.tpMapping.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblDrag, Me.Label8, Me.trvMap})
        Me.tpMapping.Location = New System.Drawing.Point(4, 23)
        Me.tpMapping.Name = "tpMapping"
        Me.tpMapping.Size = New System.Drawing.Size(264, 197)
        Me.tpMapping.TabIndex = 2
        Me.tpMapping.Text = "Output Mapping"
        '
        'lblDrag
        '
        Me.lblDrag.Location = New System.Drawing.Point(212, 180)
        Me.lblDrag.Name = "lblDrag"
        Me.lblDrag.Size = New System.Drawing.Size(20, 16)
        Me.lblDrag.TabIndex = 2
        Me.lblDrag.Text = "Label1"
        Me.lblDrag.Visible = False
        '
        'Label8
        '
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.SystemColors.ControlDark
        Me.Label8.Location = New System.Drawing.Point(8, 152)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(252, 44)
        Me.Label8.TabIndex = 1
        Me.Label8.Text = "Drag and Drop the Input Scripts onto the Output Scripts to indicate the compositi" & _
            "on of the Output Script."
        '
        'trvMap
        '
        Me.trvMap.AllowDrop = True
        Me.trvMap.HideSelection = False
        Me.trvMap.ImageList = Me.imlIcons
        Me.trvMap.Location = New System.Drawing.Point(4, 4)
        Me.trvMap.Name = "trvMap"
        Me.trvMap.ShowPlusMinus = False
        Me.trvMap.ShowRootLines = False
        Me.trvMap.Size = New System.Drawing.Size(256, 144)
        Me.trvMap.TabIndex = 0
        '
        'frmEditMap
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(280, 259)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.tabMain, Me.cmdClose})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmEditMap"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Output Map Editing"
        Me.tabMain.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.pnlInputName.ResumeLayout(False)
        Me.pnlInputs.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.pnlOutputName.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.tpMapping.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents imlIcons As System.Windows.Forms.ImageList
    Friend WithEvents pnlInputs As System.Windows.Forms.Panel
End Class
