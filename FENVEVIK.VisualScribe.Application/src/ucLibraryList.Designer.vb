Partial Class ucLibraryList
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

    Friend WithEvents trvTempByLib As System.Windows.Forms.TreeView
    Friend WithEvents cmLibraryRtClick As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuLibNew As System.Windows.Forms.MenuItem
    Friend WithEvents mnuLibNewTemplate As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEditOutputMap As System.Windows.Forms.MenuItem
    Friend WithEvents cmTemplateRtClick As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuTmpEdit As System.Windows.Forms.MenuItem
    Friend WithEvents mnuRemoveFromProject As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEditRefName As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents toolHelp As System.Windows.Forms.ToolTip
    Friend WithEvents cmTemplatesRtClick As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuTemplatesNew As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTmpDelete As System.Windows.Forms.MenuItem
    Friend WithEvents mnuLibSave As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTmpHelp As System.Windows.Forms.MenuItem
    Friend WithEvents TIcons As FENVEVIK.VisualScribe.Utility.TreeIcons
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents cmnPropDefRtClick As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuPropDefEdit As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPropDefDelete As System.Windows.Forms.MenuItem
    Friend WithEvents mnuLibNewPredefProjProperty As System.Windows.Forms.MenuItem
    Friend WithEvents cmnPredefPropertiesRtClick As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuPredefPropsNew As System.Windows.Forms.MenuItem
    Friend WithEvents cmnProjPropertiesRtClick As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuEditProjectProperties As System.Windows.Forms.MenuItem
    Friend WithEvents mnuLibNewProjectProperty As System.Windows.Forms.MenuItem
    Friend WithEvents mnuNewProjectProperties As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTmpCopy As System.Windows.Forms.MenuItem
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.trvTempByLib = New System.Windows.Forms.TreeView
        Me.cmLibraryRtClick = New System.Windows.Forms.ContextMenu
        Me.mnuLibNew = New System.Windows.Forms.MenuItem
        Me.mnuLibNewTemplate = New System.Windows.Forms.MenuItem
        Me.mnuLibNewPredefProjProperty = New System.Windows.Forms.MenuItem
        Me.mnuLibNewProjectProperty = New System.Windows.Forms.MenuItem
        Me.mnuLibSave = New System.Windows.Forms.MenuItem
        Me.MenuItem4 = New System.Windows.Forms.MenuItem
        Me.mnuEditOutputMap = New System.Windows.Forms.MenuItem
        Me.mnuEditRefName = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.mnuRemoveFromProject = New System.Windows.Forms.MenuItem
        Me.cmTemplateRtClick = New System.Windows.Forms.ContextMenu
        Me.mnuTmpHelp = New System.Windows.Forms.MenuItem
        Me.mnuTmpEdit = New System.Windows.Forms.MenuItem
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.mnuTmpDelete = New System.Windows.Forms.MenuItem
        Me.toolHelp = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmTemplatesRtClick = New System.Windows.Forms.ContextMenu
        Me.mnuTemplatesNew = New System.Windows.Forms.MenuItem
        Me.TIcons = New FENVEVIK.VisualScribe.Utility.TreeIcons
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.cmnPropDefRtClick = New System.Windows.Forms.ContextMenu
        Me.mnuPropDefEdit = New System.Windows.Forms.MenuItem
        Me.MenuItem5 = New System.Windows.Forms.MenuItem
        Me.mnuPropDefDelete = New System.Windows.Forms.MenuItem
        Me.cmnPredefPropertiesRtClick = New System.Windows.Forms.ContextMenu
        Me.mnuPredefPropsNew = New System.Windows.Forms.MenuItem
        Me.cmnProjPropertiesRtClick = New System.Windows.Forms.ContextMenu
        Me.mnuEditProjectProperties = New System.Windows.Forms.MenuItem
        Me.mnuNewProjectProperties = New System.Windows.Forms.MenuItem
        Me.mnuTmpCopy = New System.Windows.Forms.MenuItem
        Me.SuspendLayout()
        '
        'trvTempByLib
        '
        Me.trvTempByLib.Dock = System.Windows.Forms.DockStyle.Fill
        Me.trvTempByLib.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.trvTempByLib.FullRowSelect = True
        Me.trvTempByLib.HideSelection = False
        Me.trvTempByLib.ImageIndex = -1
        Me.trvTempByLib.Indent = 14
        Me.trvTempByLib.ItemHeight = 16
        Me.trvTempByLib.Name = "trvTempByLib"
        Me.trvTempByLib.SelectedImageIndex = -1
        Me.trvTempByLib.Size = New System.Drawing.Size(248, 150)
        Me.trvTempByLib.TabIndex = 1
        '
        'cmLibraryRtClick
        '
        Me.cmLibraryRtClick.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuLibNew, Me.mnuLibSave, Me.MenuItem4, Me.mnuEditOutputMap, Me.mnuEditRefName, Me.MenuItem3, Me.mnuRemoveFromProject})
        '
        'mnuLibNew
        '
        Me.mnuLibNew.Index = 0
        Me.mnuLibNew.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuLibNewTemplate, Me.mnuLibNewPredefProjProperty, Me.mnuLibNewProjectProperty})
        Me.mnuLibNew.Text = "&New"
        '
        'mnuLibNewTemplate
        '
        Me.mnuLibNewTemplate.Index = 0
        Me.mnuLibNewTemplate.Text = "&Template"
        '
        'mnuLibNewPredefProjProperty
        '
        Me.mnuLibNewPredefProjProperty.Index = 1
        Me.mnuLibNewPredefProjProperty.Text = "&Predefined Project Property"
        '
        'mnuLibNewProjectProperty
        '
        Me.mnuLibNewProjectProperty.Index = 2
        Me.mnuLibNewProjectProperty.Text = "&Project Property"
        '
        'mnuLibSave
        '
        Me.mnuLibSave.Index = 1
        Me.mnuLibSave.Text = "&Save"
        '
        'MenuItem4
        '
        Me.MenuItem4.Index = 2
        Me.MenuItem4.Text = "-"
        '
        'mnuEditOutputMap
        '
        Me.mnuEditOutputMap.Index = 3
        Me.mnuEditOutputMap.Text = "Edit &Output Map..."
        '
        'mnuEditRefName
        '
        Me.mnuEditRefName.Index = 4
        Me.mnuEditRefName.Text = "Edit Reference Name..."
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 5
        Me.MenuItem3.Text = "-"
        '
        'mnuRemoveFromProject
        '
        Me.mnuRemoveFromProject.Index = 6
        Me.mnuRemoveFromProject.Text = "&Remove From Project"
        '
        'cmTemplateRtClick
        '
        Me.cmTemplateRtClick.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuTmpHelp, Me.mnuTmpEdit, Me.MenuItem1, Me.mnuTmpCopy, Me.mnuTmpDelete})
        '
        'mnuTmpHelp
        '
        Me.mnuTmpHelp.Index = 0
        Me.mnuTmpHelp.Text = "&Help..."
        '
        'mnuTmpEdit
        '
        Me.mnuTmpEdit.Index = 1
        Me.mnuTmpEdit.Text = "&Edit..."
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 2
        Me.MenuItem1.Text = "-"
        '
        'mnuTmpDelete
        '
        Me.mnuTmpDelete.Index = 4
        Me.mnuTmpDelete.Text = "&Delete"
        '
        'toolHelp
        '
        Me.toolHelp.AutoPopDelay = 5000
        Me.toolHelp.InitialDelay = 100
        Me.toolHelp.ReshowDelay = 20
        '
        'cmTemplatesRtClick
        '
        Me.cmTemplatesRtClick.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuTemplatesNew})
        '
        'mnuTemplatesNew
        '
        Me.mnuTemplatesNew.Index = 0
        Me.mnuTemplatesNew.Text = "&New"
        '
        'TIcons
        '
        Me.TIcons.Location = New System.Drawing.Point(180, 60)
        Me.TIcons.Name = "TIcons"
        Me.TIcons.Size = New System.Drawing.Size(36, 44)
        Me.TIcons.TabIndex = 2
        Me.TIcons.Visible = False
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = -1
        Me.MenuItem2.Text = "&Help..."
        '
        'cmnPropDefRtClick
        '
        Me.cmnPropDefRtClick.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuPropDefEdit, Me.MenuItem5, Me.mnuPropDefDelete})
        '
        'mnuPropDefEdit
        '
        Me.mnuPropDefEdit.Index = 0
        Me.mnuPropDefEdit.Text = "&Edit..."
        '
        'MenuItem5
        '
        Me.MenuItem5.Index = 1
        Me.MenuItem5.Text = "-"
        '
        'mnuPropDefDelete
        '
        Me.mnuPropDefDelete.Index = 2
        Me.mnuPropDefDelete.Text = "&Delete"
        '
        'cmnPredefPropertiesRtClick
        '
        Me.cmnPredefPropertiesRtClick.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuPredefPropsNew})
        '
        'mnuPredefPropsNew
        '
        Me.mnuPredefPropsNew.Index = 0
        Me.mnuPredefPropsNew.Text = "&New..."
        '
        'cmnProjPropertiesRtClick
        '
        Me.cmnProjPropertiesRtClick.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuEditProjectProperties, Me.mnuNewProjectProperties})
        '
        'mnuEditProjectProperties
        '
        Me.mnuEditProjectProperties.Index = 0
        Me.mnuEditProjectProperties.Text = "&Edit / Set ..."
        '
        'mnuNewProjectProperties
        '
        Me.mnuNewProjectProperties.Index = 1
        Me.mnuNewProjectProperties.Text = "New..."
        '
        'mnuTmpCopy
        '
        Me.mnuTmpCopy.Index = 3
        Me.mnuTmpCopy.Text = "&Create Copy"
        '
        'ucLibraryList
        '
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.TIcons, Me.trvTempByLib})
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ucLibraryList"
        Me.Size = New System.Drawing.Size(248, 150)
        Me.ResumeLayout(False)

    End Sub

End Class
