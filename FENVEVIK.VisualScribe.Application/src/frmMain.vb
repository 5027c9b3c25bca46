' Declares the main window's child controls, menus, dialogs and timers, along with the private
' state the rest of the frmMain partial class works with. The constructor builds the base
' PositionSavableForm, then runs the designer's InitializeComponent, and only then pFormInit.
' Dispose releases the designer's component container before handing off to the base form. Every
' control field is declared WithEvents so that handlers elsewhere in the class can bind to it with
' Handles clauses.
Imports FENVEVIK.VisualScribe.Engine


Partial Friend Class frmMain
    Inherits FENVEVIK.VisualScribe.Utility.PositionSavableForm


#Region " Windows Form Designer generated code "

    Public Sub New()
        ' Runs the PositionSavableForm constructor first, so base-class setup is in place before
        ' any of this form's own initialization.
        MyBase.New()

        InitializeComponent()

        ' Must stay after InitializeComponent: until the designer code has run, the WithEvents
        ' control fields below are still Nothing, and any setup that touches them would fail.
        pFormInit()
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The container can be Nothing when the designer registered no components. When disposing
        ' is False the call comes from finalization, and managed objects must not be touched then.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' Called on both paths, including finalization, so the base form always gets the chance to
        ' release its own resources.
        MyBase.Dispose(disposing)
    End Sub

    ''' <summary>
    ''' Assigning a new object to a WithEvents field detaches handlers from the old object and
    ''' attaches them to the new one.
    ''' </summary>
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileOpen As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileSave As System.Windows.Forms.MenuItem
    Friend WithEvents pnlLeft As System.Windows.Forms.Panel
    Friend WithEvents imlToolbar As System.Windows.Forms.ImageList
    Friend WithEvents pnlLibraries As System.Windows.Forms.Panel
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
    Friend WithEvents splitMDILeft As System.Windows.Forms.Splitter
    Friend WithEvents mnuFileNew As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileExit As System.Windows.Forms.MenuItem
    Friend WithEvents dlgOpen As System.Windows.Forms.OpenFileDialog
    Friend WithEvents mnuFileSaveAll As System.Windows.Forms.MenuItem
    Friend WithEvents imlStatusBar As System.Windows.Forms.ImageList
    Friend WithEvents pnlMessageHistory As System.Windows.Forms.Panel
    Friend WithEvents splitMessageHistory As System.Windows.Forms.Splitter
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents prgNode As System.Windows.Forms.PropertyGrid
    Friend WithEvents pnlDataDisplay As System.Windows.Forms.Panel
    Friend WithEvents mnuFileClose As System.Windows.Forms.MenuItem
    Friend WithEvents mnuWindow As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileLibs As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileAddLib As System.Windows.Forms.MenuItem
    Friend WithEvents ucLibList As FENVEVIK.VisualScribe.Application.ucLibraryList
    Friend WithEvents trvMessages As System.Windows.Forms.TreeView
    ''' <summary>
    ''' Typed as DebugMainMenu rather than the plain MainMenu, so members specific to that class are
    ''' reachable through this field.
    ''' </summary>
    Friend WithEvents mmnuMain As FENVEVIK.VisualScribe.Application.DebugMainMenu
    Friend WithEvents dlgSave As System.Windows.Forms.SaveFileDialog
    Friend WithEvents mnuFileSaveAs As System.Windows.Forms.MenuItem
    Friend WithEvents mnuProject As System.Windows.Forms.MenuItem
    Friend WithEvents mnuProjectProperties As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents cmdClear As System.Windows.Forms.Button
    Friend WithEvents mnuWindowCascade As System.Windows.Forms.MenuItem
    Friend WithEvents mnuWindowHoriz As System.Windows.Forms.MenuItem
    Friend WithEvents mnuWindowVert As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEdit As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEditUndo As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' Despite the lbl prefix, this is a HeaderShadePanel, not a Label.
    ''' </summary>
    Friend WithEvents lblPropertiesHeader As FENVEVIK.VisualScribe.Application.HeaderShadePanel
    Friend WithEvents pnlMenuClick As System.Windows.Forms.Panel
    Friend WithEvents mnuGenerateGenerate As System.Windows.Forms.MenuItem
    Friend WithEvents mnuGenerate As System.Windows.Forms.MenuItem
    Friend WithEvents pnlRight As System.Windows.Forms.Panel
    Friend WithEvents splitDMIRight As System.Windows.Forms.Splitter
    Friend WithEvents pnlProperties As System.Windows.Forms.Panel
    Friend WithEvents splitUnderProperties As System.Windows.Forms.Splitter
    Friend WithEvents pnlData As System.Windows.Forms.Panel
    Friend WithEvents pnlShowTemplates As FENVEVIK.VisualScribe.Application.HeaderShadePanel
    Friend WithEvents lblTemplatesHeading As FENVEVIK.VisualScribe.Application.HeaderShadePanel
    Friend WithEvents cmdTemplatesHide As System.Windows.Forms.Button
    Friend WithEvents cmdTemplatesShow As System.Windows.Forms.Button
    ''' <summary>
    ''' A Windows Forms Timer raises Tick on the UI thread, so its handlers can update controls
    ''' directly without marshalling.
    ''' </summary>
    Friend WithEvents tmrHide As System.Windows.Forms.Timer
    Friend WithEvents pnlPropertiesTop As System.Windows.Forms.Panel
    Friend WithEvents cmdPropertiesExpand As System.Windows.Forms.Button
    Friend WithEvents splitPropertiesTop As System.Windows.Forms.Splitter
    Friend WithEvents cmdPropertiesRestore As System.Windows.Forms.Button
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuGenSendTo As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents pnlShowMessageHistory As System.Windows.Forms.Panel
    Friend WithEvents lblMessageHistory2 As FENVEVIK.VisualScribe.Application.HeaderShadePanel
    Friend WithEvents cmdShowMessageHistory As System.Windows.Forms.Button
    Friend WithEvents lblMessageHistory1 As FENVEVIK.VisualScribe.Application.HeaderShadePanel
    Friend WithEvents pnlMessageHistoryHeader As System.Windows.Forms.Panel
    Friend WithEvents pnlProgressBar As System.Windows.Forms.Panel
    Friend WithEvents prgGen As System.Windows.Forms.ProgressBar
    Friend WithEvents pnlStatus As System.Windows.Forms.Panel
    Friend WithEvents lblStatus As FENVEVIK.VisualScribe.Application.ShadePanel
    Friend WithEvents picStatus As System.Windows.Forms.PictureBox
    Friend WithEvents cmdHideMessageHistory As System.Windows.Forms.Button
    Friend WithEvents imgFlash As System.Windows.Forms.PictureBox
    Friend WithEvents tmrFlash As System.Windows.Forms.Timer
    Friend WithEvents mnuHelp As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHelpAbout As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem8 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHelpRegister As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHelpVisualScribe As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem11 As System.Windows.Forms.MenuItem
    Friend WithEvents lblData As FENVEVIK.VisualScribe.Application.HeaderShadePanel


#End Region

    ''' <summary>
    ''' A Visual Basic Collection, indexed from 1. It is created with the form, so it is never
    ''' Nothing before first use.
    ''' </summary>
    Private mcolfrmElement As New Collection
    Private mucDataView As System.Windows.Forms.Control
    ''' <summary>
    ''' Created when the form is constructed and declared WithEvents, so browser events can be
    ''' handled by Handles clauses.
    ''' </summary>
    Private WithEvents wbbHelp As New WebBrowser
    Private moCurUndoForm As IUndoForm
    Private moCurrentMenu As Menu
    Private moLastMerged As MenuItem
    Private TEMPLastEvent As MenuItem  'For the new Menu handlers

    Private msOpenFile As String = ""
    Private mbPropertiesExpanded As Boolean = False
    ''' <summary>
    ''' Unlike mcolfrmElement, this collection is not created here and stays Nothing until something
    ''' assigns it.
    ''' </summary>
    Private mcolSnapShotLibs As Collection

    Private mbReinitTemplates As Boolean = False  'Used to save some time when initializing templates

    ''' <summary>
    ''' Also Nothing until assigned, as is mcolSendToOptions below.
    ''' </summary>
    Private mcolSendto As Collection
    Private mnFlashCount As Integer = 0
    ''' <summary>
    ''' Holds the default value of its type until assigned.
    ''' </summary>
    Private mnFlashImage As Document.DocMessageType
    Private mcolSendToOptions As Collection

    Private moAppSettings As clsAppSettings
    Private moProductIdentity As FENVEVIK.VisualScribe.Overlay.IProductIdentity
    ''' <summary>
    ''' Starts True, so the first activation can be told apart from later ones.
    ''' </summary>
    Private mbFirstActivation As Boolean = True
    Private mcolHelpMenu As Collection
    Private moCustomMenu As ContextMenu
    ''' <summary>
    ''' Explicitly Nothing at start; its event handlers become active only once a form is assigned.
    ''' </summary>
    Private WithEvents mfrmRootElement As frmElements = Nothing

    ''' <summary>
    ''' Both extensions are stored without a leading dot.
    ''' </summary>
    Private Const EXT_PROJECT_FILE As String = "vsdoc"
    Private Const EXT_LIBRARY_FILE As String = "vslib"


End Class
