Partial Class frmMain
    Inherits FENVEVIK.VisualScribe.Utility.PositionSavableForm

    Friend WithEvents mnuHelpGettingStarted As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem9 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHelpShowGettingStarted As System.Windows.Forms.MenuItem
    Friend WithEvents pnlToolBarMain As System.Windows.Forms.Panel
    Friend WithEvents pnlToolBarLeft As System.Windows.Forms.Panel
    Friend WithEvents tlbMain As ucToolBar
    Friend WithEvents tbNew As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbOpen As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbSave As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbSaveAll As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbAddRemoveLib As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbGenerate As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbUndo As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbZoomIn As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbZoomOut As System.Windows.Forms.ToolBarButton
    Friend WithEvents ucWindowList As ucWindowListBar
    Friend WithEvents tbCustomMenu As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbDivider As System.Windows.Forms.ToolBarButton
    Friend WithEvents cmProjectPropertiesRoot As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuProjectPropertiesAll As System.Windows.Forms.MenuItem
    Friend WithEvents mnuProjectPopertiesDivider As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHelpRegtrial As System.Windows.Forms.MenuItem
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents MenuItem10 As System.Windows.Forms.MenuItem
    Friend WithEvents ShadePanel1 As FENVEVIK.VisualScribe.Application.ShadePanel
    Friend WithEvents tlsMain As System.Windows.Forms.ToolStrip
    Friend WithEvents tsbNew As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbOpen As System.Windows.Forms.ToolStripButton
    Friend WithEvents spToolstrip As FENVEVIK.VisualScribe.Application.ShadePanel
    Friend WithEvents tsbSave As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbSaveAll As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbAddLibrary As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbGenerate As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbUndo As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents tsbZoomIn As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbZoomOut As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbProperties As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents pnlShowTemplatesContainer As System.Windows.Forms.Panel
    Friend WithEvents pnlStatusLeft As ShadePanel
    Friend WithEvents mnuProjectTemplateManage As System.Windows.Forms.MenuItem
End Class
