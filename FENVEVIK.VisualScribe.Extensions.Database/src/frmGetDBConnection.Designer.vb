Partial Class frmGetDBConnection
#Region " Windows Form Designer generated code "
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents cmdNew As System.Windows.Forms.Button
    Friend WithEvents cmdManual As System.Windows.Forms.Button
    Friend WithEvents lvConnection As System.Windows.Forms.ListView
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents colName As System.Windows.Forms.ColumnHeader
    Friend WithEvents colConStr As System.Windows.Forms.ColumnHeader
    Friend WithEvents cmnRightClick As System.Windows.Forms.ContextMenu
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuLargeIcons As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSmallIcons As System.Windows.Forms.MenuItem
    Friend WithEvents mnuList As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDetails As System.Windows.Forms.MenuItem
    Friend WithEvents imlIcons As System.Windows.Forms.ImageList
    Friend WithEvents imlLarge As System.Windows.Forms.ImageList
    Friend WithEvents cmdDelete As System.Windows.Forms.Button
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents cmnConRightClick As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuDBOpen As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDBDelete As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDBCopy As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDBEdit As System.Windows.Forms.MenuItem
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmGetDBConnection))
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.lvConnection = New System.Windows.Forms.ListView()
        Me.colName = New System.Windows.Forms.ColumnHeader()
        Me.colConStr = New System.Windows.Forms.ColumnHeader()
        Me.imlLarge = New System.Windows.Forms.ImageList(Me.components)
        Me.imlIcons = New System.Windows.Forms.ImageList(Me.components)
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.cmdDelete = New System.Windows.Forms.Button()
        Me.cmdNew = New System.Windows.Forms.Button()
        Me.cmdManual = New System.Windows.Forms.Button()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.cmnRightClick = New System.Windows.Forms.ContextMenu()
        Me.MenuItem1 = New System.Windows.Forms.MenuItem()
        Me.mnuLargeIcons = New System.Windows.Forms.MenuItem()
        Me.mnuSmallIcons = New System.Windows.Forms.MenuItem()
        Me.mnuList = New System.Windows.Forms.MenuItem()
        Me.mnuDetails = New System.Windows.Forms.MenuItem()
        Me.cmnConRightClick = New System.Windows.Forms.ContextMenu()
        Me.mnuDBOpen = New System.Windows.Forms.MenuItem()
        Me.mnuDBDelete = New System.Windows.Forms.MenuItem()
        Me.mnuDBCopy = New System.Windows.Forms.MenuItem()
        Me.mnuDBEdit = New System.Windows.Forms.MenuItem()
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.cmdCancel)
        Me.Panel1.Controls.Add(Me.cmdOK)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 229)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(476, 36)
        Me.Panel1.TabIndex = 3
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(408, 8)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(64, 24)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = "&Cancel"
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.Enabled = False
        Me.cmdOK.Location = New System.Drawing.Point(336, 8)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(64, 24)
        Me.cmdOK.TabIndex = 0
        Me.cmdOK.Text = "&OK"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.Label1)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(476, 36)
        Me.Panel2.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(4, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(536, 28)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Please double click on the database connection you want to use below."
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.lvConnection)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(0, 36)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(340, 193)
        Me.Panel3.TabIndex = 1
        '
        'lvConnection
        '
        Me.lvConnection.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colName, Me.colConStr})
        Me.lvConnection.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvConnection.HideSelection = False
        Me.lvConnection.LabelEdit = True
        Me.lvConnection.LargeImageList = Me.imlLarge
        Me.lvConnection.Location = New System.Drawing.Point(0, 0)
        Me.lvConnection.MultiSelect = False
        Me.lvConnection.Name = "lvConnection"
        Me.lvConnection.Size = New System.Drawing.Size(340, 193)
        Me.lvConnection.SmallImageList = Me.imlIcons
        Me.lvConnection.TabIndex = 0
        Me.lvConnection.UseCompatibleStateImageBehavior = False
        '
        'colName
        '
        Me.colName.Text = "Name"
        Me.colName.Width = 120
        '
        'colConStr
        '
        Me.colConStr.Text = "Connection String"
        Me.colConStr.Width = 200
        '
        'imlLarge
        '
        Me.imlLarge.ImageStream = CType(resources.GetObject("imlLarge.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlLarge.TransparentColor = System.Drawing.Color.Transparent
        ' The image stream is not shipped: two blank images stand in for it.
        Me.imlLarge.Images.AddStrip(New System.Drawing.Bitmap(32, 16))
        Me.imlLarge.Images.SetKeyName(0, "")
        Me.imlLarge.Images.SetKeyName(1, "")
        '
        'imlIcons
        '
        Me.imlIcons.ImageStream = CType(resources.GetObject("imlIcons.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlIcons.TransparentColor = System.Drawing.Color.Transparent
        ' The image stream is not shipped: two blank images stand in for it.
        Me.imlIcons.Images.AddStrip(New System.Drawing.Bitmap(32, 16))
        Me.imlIcons.Images.SetKeyName(0, "")
        Me.imlIcons.Images.SetKeyName(1, "")
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.cmdDelete)
        Me.Panel4.Controls.Add(Me.cmdNew)
        Me.Panel4.Controls.Add(Me.cmdManual)
        Me.Panel4.Controls.Add(Me.cmdHelp)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel4.Location = New System.Drawing.Point(340, 36)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(136, 193)
        Me.Panel4.TabIndex = 2
        '
        'cmdDelete
        '
        Me.cmdDelete.Enabled = False
        Me.cmdDelete.Image = CType(resources.GetObject("cmdDelete.Image"), System.Drawing.Image)
        Me.cmdDelete.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdDelete.Location = New System.Drawing.Point(8, 134)
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.Size = New System.Drawing.Size(124, 32)
        Me.cmdDelete.TabIndex = 3
        Me.cmdDelete.Text = "Delete Connection"
        Me.cmdDelete.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cmdNew
        '
        Me.cmdNew.Image = CType(resources.GetObject("cmdNew.Image"), System.Drawing.Image)
        Me.cmdNew.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdNew.Location = New System.Drawing.Point(8, 4)
        Me.cmdNew.Name = "cmdNew"
        Me.cmdNew.Size = New System.Drawing.Size(124, 32)
        Me.cmdNew.TabIndex = 0
        Me.cmdNew.Text = "New Connection..."
        Me.cmdNew.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cmdManual
        '
        Me.cmdManual.Image = CType(resources.GetObject("cmdManual.Image"), System.Drawing.Image)
        Me.cmdManual.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdManual.Location = New System.Drawing.Point(8, 96)
        Me.cmdManual.Name = "cmdManual"
        Me.cmdManual.Size = New System.Drawing.Size(124, 32)
        Me.cmdManual.TabIndex = 2
        Me.cmdManual.Text = "Manual Connect..."
        Me.cmdManual.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cmdHelp
        '
        Me.cmdHelp.Image = CType(resources.GetObject("cmdHelp.Image"), System.Drawing.Image)
        Me.cmdHelp.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdHelp.Location = New System.Drawing.Point(8, 42)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(124, 32)
        Me.cmdHelp.TabIndex = 1
        Me.cmdHelp.Text = "Connection Help..."
        Me.cmdHelp.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cmnRightClick
        '
        Me.cmnRightClick.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem1})
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 0
        Me.MenuItem1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuLargeIcons, Me.mnuSmallIcons, Me.mnuList, Me.mnuDetails})
        Me.MenuItem1.Text = "&View"
        '
        'mnuLargeIcons
        '
        Me.mnuLargeIcons.Index = 0
        Me.mnuLargeIcons.Text = "&Large Icons"
        '
        'mnuSmallIcons
        '
        Me.mnuSmallIcons.Index = 1
        Me.mnuSmallIcons.Text = "&Small Icons"
        '
        'mnuList
        '
        Me.mnuList.Index = 2
        Me.mnuList.Text = "L&ist"
        '
        'mnuDetails
        '
        Me.mnuDetails.Index = 3
        Me.mnuDetails.Text = "&Details"
        '
        'cmnConRightClick
        '
        Me.cmnConRightClick.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuDBOpen, Me.mnuDBEdit, Me.mnuDBDelete, Me.mnuDBCopy})
        '
        'mnuDBOpen
        '
        Me.mnuDBOpen.Index = 0
        Me.mnuDBOpen.Text = "Open"
        '
        'mnuDBDelete
        '
        Me.mnuDBDelete.Index = 2
        Me.mnuDBDelete.Text = "Delete"
        '
        'mnuDBCopy
        '
        Me.mnuDBCopy.Index = 3
        Me.mnuDBCopy.Text = "Copy"
        '
        'mnuDBEdit
        '
        Me.mnuDBEdit.Index = 1
        Me.mnuDBEdit.Text = "Edit..."
        '
        'frmGetDBConnection
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(476, 265)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.Panel4)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.HelpProvider1.SetHelpKeyword(Me, "Parser_db_GUI.htm")
        Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.HelpProvider1.SetHelpString(Me, "")
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmGetDBConnection"
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Database Connection"
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
