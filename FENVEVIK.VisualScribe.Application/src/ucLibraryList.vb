' A user control that shows a document's libraries as a tree: a Project root, tagged with the
' internal library, holds the project property rows, and a Libraries node holds one child per
' library, each with Templates and Predefined Project Properties branches. Init stores the
' document, hooks its root element and root property definitions, and builds the tree through
' pPopulateList. After that, engine events reach handlers that call RefreshBranch, which rebuilds
' only the affected branch. On each selection, pGetNodeType and pGetDataFromMenu work out the
' selected node type and objects from the node's Tag; these drive the context menus, and
' selections and menu clicks are raised as events for the host to act on. Fixed branches are found
' by their caption text, and Init must run before RefreshBranch or any menu, since they read the
' stored document.
Option Explicit On 
Imports System.IO

Friend Class ucLibraryList

    ''' <summary>
    ''' Kinds of action reported to the host through evLibraryEvent, evPropDefEvent and
    ''' evProjectPropertiesEvent; the same member, such as Edit, means different things depending on
    ''' which event carries it.
    ''' </summary>
    Friend Enum LibListEventType
        EditOutputMap
        LibrarySelected
        RemoveFromProject
        EditRefName
        Save
        Edit
        Delete
        Selected
        [New]
    End Enum

    ''' <summary>
    ''' Carries moSelectedLib, so its value is whatever the last selection or pGetDataFromMenu call
    ''' stored.
    ''' </summary>
    Public Event evLibraryEvent(ByVal sender As Object, ByVal voLibrary As FENVEVIK.VisualScribe.Engine.Library, ByVal vnEventType As LibListEventType)
    Public Event evTemplateSelected(ByVal sender As Object, ByVal e As TemplateEventArgs)
	''' <summary>
	''' vsType is the display text of the template-type menu item that was clicked, taken from the
	''' Finder's template type DisplayName.
	''' </summary>
	Public Event evNewTemplate(ByVal sender As Object, ByVal voLibrary As FENVEVIK.VisualScribe.Engine.Library, ByVal vsType As String)
    Public Event evEditTemplate(ByVal sender As Object, ByVal e As TemplateEventArgs)
    Public Event evItemSelected(ByVal sender As Object, ByVal vnNodeType As FENVEVIK.VisualScribe.Utility.TreeNodeTag.NodeType)
	Public Event evDeleteTemplate(ByVal sender As Object, ByVal e As TemplateEventArgs)
    Public Event evCopyTemplate(ByVal sender As Object, ByVal e As TemplateEventArgs)
    Public Event evHelpTemplate(ByVal sender As Object, ByVal e As TemplateHelpEventArgs)
    Public Event evNodeItemSelected(ByVal sender As Object, ByVal e As TreeViewEventArgs)
    Public Event evNodeItemRightClick(ByVal sender As Object, ByVal e As TreeViewEventArgs)
    ''' <summary>
    ''' Raised with Selected when a predefined property definition node is selected, and with Edit
    ''' or Delete from its context menu.
    ''' </summary>
    Public Event evPropDefEvent(ByVal sender As Object, ByVal voPropDef As Engine.VarDefinition, ByVal e As LibListEventType)
    Public Event evNewPredefProperty(ByVal sender As Object, ByVal voLibrary As FENVEVIK.VisualScribe.Engine.Library)
	Public Event evProjectPropertiesEvent(ByVal sender As Object, ByVal e As LibListEventType)
	''' <summary>
	''' Declared WithEvents so moRootElement_PropertyNodeValueChanged follows value changes;
	''' reassigning it in Init moves the handler to the new document's element.
	''' </summary>
	Private WithEvents moRootElement As FENVEVIK.VisualScribe.Engine.Element
	''' <summary>
	''' Root template property definitions; its DefAdded, DefDeleted and DefRenamed handlers rebuild
	''' the whole Project Properties branch.
	''' </summary>
	Private WithEvents moRootPropDefs As FENVEVIK.VisualScribe.Engine.VarDefinitions
    ''' <summary>
    ''' Selection state written by pGetDataFromMenu and read by menu clicks, tooltips, drag start
    ''' and raised events.
    ''' </summary>
    Private moSelectedTemplate As FENVEVIK.VisualScribe.Engine.ScriptTemplate
    Private moSelectedLib As FENVEVIK.VisualScribe.Engine.Library
    Private moSelectedPropDef As FENVEVIK.VisualScribe.Engine.VarDefinition
	Private moDoc As FENVEVIK.VisualScribe.Engine.Document
	Private moImageReference As FENVEVIK.VisualScribe.Utility.ImageReference
	''' <summary>
	''' Type of the current selection, set from a TreeNodeTag or inferred from the Tag object;
	''' pDeselect sets it to Unknown.
	''' </summary>
	Private mnSelectedNodeType As FENVEVIK.VisualScribe.Utility.TreeNodeTag.NodeType
	''' <summary>
	''' Project root node, returned by poGetLibraryNode for the key "." and used as the parent for
	''' the internal library's branches.
	''' </summary>
	Private moProjectRootNode As TreeNode
	Private mbShowRtClick As Boolean = True
	''' <summary>
	''' Every ScriptTemplates whose Reloaded event is hooked, kept so pCleanUpTemplates can unhook
	''' them; pShowTemplates adds on each call, so one collection may appear more than once.
	''' </summary>
	Private mcolTemplates As New Collection
	''' <summary>
	''' Templates branch node per library, keyed by library name and maintained by
	''' poGetTemplatesNode.
	''' </summary>
	Private mcolTemplateNodes As New Collection
	''' <summary>
	''' Editor controls created for project property rows, keyed by VarDefinition key; this control
	''' adds them to its Controls and disposes them when they are replaced or cleared.
	''' </summary>
	Private mcolPPControl As New Collection
	''' <summary>
	''' Hidden ListBox whose Sorted property orders template items before they become tree nodes.
	''' </summary>
	Private mlstSort As ListBox
	''' <summary>
	''' Licence flag for library editing, set in Init and used to enable edit menus on each
	''' right-click.
	''' </summary>
	Private mbEditLibs As Boolean
	''' <summary>
	''' Help file path resolved when the template menu opens; empty when the file does not exist.
	''' </summary>
	Private msHelpFile As String
	''' <summary>
	''' Display switches read while branches are built; changing one affects only the next rebuild.
	''' </summary>
	Public DisplayTemplates As Boolean = True
	Public DisplayContainersOnly As Boolean = False
	Public DisplayProjectProperties As Boolean = True
	Public DisplayProjectPropertyDefs As Boolean = True

    ''' <summary>
    ''' InitializeComponent must run first, because pInit reads TIcons, which it creates.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        pInit()
    End Sub

	Public Property bShowRtClick() As Boolean
		Get
			Return mbShowRtClick
		End Get
		Set(ByVal Value As Boolean)
			mbShowRtClick = Value
		End Set
	End Property
	''' <summary>
	''' Empties the tree only; stored document, selection and event hooks are left as they are.
	''' </summary>
	Sub Clear()
		trvTempByLib.Nodes.Clear()
	End Sub
    ''' <summary>
    ''' Order matters: the document and WithEvents fields are set before pPopulateList reads them,
    ''' and licence gating of the menus is applied after the tree is built.
    ''' </summary>
    Public Sub Init(ByVal voDoc As FENVEVIK.VisualScribe.Engine.Document)
		moDoc = voDoc
		moRootElement = moDoc.DocumentElement
		moRootPropDefs = moRootElement.Template.Properties
		pPopulateList()
        ' Editing menus are enabled only when the licence allows library editing; the same flag is
        ' used again for the right-click menus.
        mbEditLibs = moDoc.LicenceInfo().IsEnabled(FENVEVIK.VisualScribe.Engine.LicenceInfo.Mode.EditLibraries)
        mnuLibNew.Enabled = mbEditLibs
        mnuTmpEdit.Enabled = mbEditLibs
        mnuTmpDelete.Enabled = mbEditLibs
        mnuLibSave.Enabled = mbEditLibs
        mnuEditRefName.Enabled = mbEditLibs
        mnuEditOutputMap.Enabled = mbEditLibs
        mnuTemplatesNew.Enabled = mbEditLibs
	End Sub
    ''' <summary>
    ''' vsItemKey is usually a library name ("." for the Project root) and vsItemKey2 a template or
    ''' definition key; for Property it is the definition key. Types not handled here fall back to a
    ''' full Init. BeginUpdate and SuspendLayout are paired with calls in Finally.
    ''' </summary>
    Public Sub RefreshBranch(ByVal vnItemType As FENVEVIK.VisualScribe.Utility.TreeNodeTag.NodeType, Optional ByVal vsItemKey As String = "", Optional ByVal vsItemKey2 As String = "")
		trvTempByLib.BeginUpdate()
		trvTempByLib.SuspendLayout()
		Try
            Select Case vnItemType
                Case FENVEVIK.VisualScribe.Utility.TreeNodeTag.NodeType.Library
                    Dim loNode As TreeNode = poGetLibraryNode(vsItemKey)
                    If loNode IsNot Nothing Then
                        Dim loLib As FENVEVIK.VisualScribe.Engine.Library = CType(loNode.Tag, FENVEVIK.VisualScribe.Engine.Library)
                        ' The internal library's node is the Project root, whose caption stays
                        ' "Project".
                        If loLib IsNot moDoc.Libraries.InternalLibrary Then
                            loNode.Text = loLib.DisplayName
                        End If
                        If DisplayTemplates Then
                            pShowLibrary(loLib, loNode)
                        End If
                    End If
                Case FENVEVIK.VisualScribe.Utility.TreeNodeTag.NodeType.Libraries
                    pShowLibraries()
                Case FENVEVIK.VisualScribe.Utility.TreeNodeTag.NodeType.Template
                    Dim loLibNode As TreeNode = poGetLibraryNode(vsItemKey)
                    If loLibNode IsNot Nothing Then
                        Dim loLib As FENVEVIK.VisualScribe.Engine.Library = CType(loLibNode.Tag, FENVEVIK.VisualScribe.Engine.Library)
                        ' poGetTemplatesNode creates the Templates node if it is missing and
                        ' records it in mcolTemplateNodes.
                        Dim loTempNode As TreeNode = poGetTemplatesNode(loLibNode, loLib)
                        ' Only the one matching template node has its icon, tag and text reset;
                        ' sibling order is not recomputed.
                        Dim loTemplate As FENVEVIK.VisualScribe.Engine.ScriptTemplate = loLib.Templates.Item(vsItemKey2)
                        If loTemplate IsNot Nothing Then
                            Dim loNode As TreeNode
                            For Each loNode In loTempNode.Nodes
                                If loNode.Tag Is loTemplate Then
                                    pInitTemplateNode(loNode, loTemplate)
                                    Exit For
                                End If
                            Next
                        End If
                    End If
                Case FENVEVIK.VisualScribe.Utility.TreeNodeTag.NodeType.Templates
                    Dim loLibNode As TreeNode = poGetLibraryNode(vsItemKey)
                    If loLibNode IsNot Nothing Then
                        Dim loLib As FENVEVIK.VisualScribe.Engine.Library = CType(loLibNode.Tag, FENVEVIK.VisualScribe.Engine.Library)
                        Dim loTempTempsNode As TreeNode = poGetTemplatesNode(loLibNode, loLib)
                        If DisplayTemplates Then
                            pShowTemplates(loLib.Templates, loTempTempsNode)
                        End If
                    End If

                Case FENVEVIK.VisualScribe.Utility.TreeNodeTag.NodeType.ProjectProperties
                    ' The Project root is found by its caption, so renaming that caption in
                    ' pShowProject would break this lookup.
                    Dim voProjectNode As TreeNode = poFindNode(trvTempByLib.Nodes, "Project")
                    pShowProjectProperties(voProjectNode, True)
                Case FENVEVIK.VisualScribe.Utility.TreeNodeTag.NodeType.Property
                    ' Refreshes a single property row in place. The casts assume each child of
                    ' Project Properties carries a TreeNodeTag wrapping an engine Node, as
                    ' pInitProjectProperty sets.
                    Dim voProjPropsNode As TreeNode = poFindNode(poFindNode(trvTempByLib.Nodes, "Project").Nodes, "Project Properties")
                    Dim voOneTreeNode As TreeNode
                    Dim voVarDef As Engine.VarDefinition = moDoc.DocumentElement.Template.Properties.ItemFromKey(vsItemKey)
                    If voVarDef IsNot Nothing Then
                        Dim voNewProj As Engine.Node = moDoc.DocumentElement.PropertyNode(voVarDef.Name)
                        For Each voOneTreeNode In voProjPropsNode.Nodes
                            If CType(CType(voOneTreeNode.Tag, FENVEVIK.VisualScribe.Utility.TreeNodeTag).Value, Engine.Node).NodeOfVarDef Is voVarDef Then
                                ' Rebuilds the editor and text of the matching row; pAddControl
                                ' disposes the row's previous control.
                                pConfigureProjectProperty(voOneTreeNode, voNewProj)
                            End If
                        Next
                    End If

                Case FENVEVIK.VisualScribe.Utility.TreeNodeTag.NodeType.PredefPropertyDefs
                    ' Rebuilds the library's whole predefined definitions branch, or removes it
                    ' when the library has none.
                    Dim voLibNode As TreeNode = poGetLibraryNode(vsItemKey)
                    If voLibNode IsNot Nothing Then
                        Dim voLib As FENVEVIK.VisualScribe.Engine.Library = CType(voLibNode.Tag, FENVEVIK.VisualScribe.Engine.Library)
                        Dim voPredefNode As TreeNode = poShowPredefProjPropertyDefs(voLibNode, voLib)
                    End If
                Case FENVEVIK.VisualScribe.Utility.TreeNodeTag.NodeType.PropertyDef
                    Dim voLibNode As TreeNode = poGetLibraryNode(vsItemKey)
                    ' The definition is looked up in the root template's properties and then
                    ' compared by reference against the predefined nodes' tags.
                    Dim voPropDef As Engine.VarDefinition = moDoc.DocumentElement.Template.Properties.ItemFromKey(vsItemKey2)
                    If voLibNode IsNot Nothing Then
                        Dim voLib As FENVEVIK.VisualScribe.Engine.Library = CType(voLibNode.Tag, FENVEVIK.VisualScribe.Engine.Library)
                        Dim voPredefNode As TreeNode = poGetPredefPropsNode(voLibNode, voLib.PreDefinedProjectProperties)
                        If voPredefNode IsNot Nothing Then
                            Dim loNode As TreeNode
                            For Each loNode In voPredefNode.Nodes
                                If loNode.Tag Is voPropDef Then
                                    pInitProperyDefNode(loNode, voPropDef)
                                End If
                            Next
                        End If
                    End If
                ' Any other node type rebuilds the whole tree through Init, which also reapplies
                ' licence gating to the menus.
                Case Else
                    Me.Init(moDoc)
            End Select
        Catch ex As Exception
            modError.LogAndThrow(ex)
		Finally

			' Runs even when an error is thrown, so the tree always resumes drawing after
			' BeginUpdate.
			trvTempByLib.ResumeLayout()
			trvTempByLib.EndUpdate()
		End Try


	End Sub
	''' <summary>
	''' Creates the sorting list box and the image reference passed to property tree items in
	''' pInitProjectProperty.
	''' </summary>
	Private Sub pInit()
		mlstSort = New ListBox
		mlstSort.Sorted = True
		moImageReference = New FENVEVIK.VisualScribe.Utility.ImageReference(Me.TIcons.ImageList)
	End Sub
	''' <summary>
	''' Full rebuild: clears the nodes, unhooks Reloaded handlers and resets the Templates node map
	''' before anything is added again.
	''' </summary>
	Private Sub pPopulateList()
		trvTempByLib.BeginUpdate()
		Try
            Me.trvTempByLib.Nodes.Clear()

            pCleanUpTemplates()
			mcolTemplateNodes = New Collection

			' The image list is assigned before the document check, so the tree has icons even
			' when no document is loaded.
			Me.trvTempByLib.ImageList = Me.TIcons.ImageList
			' Exiting inside Try still runs Finally, so EndUpdate is called even with no document.
			If moDoc Is Nothing Then
				Exit Sub
			End If
			' The Project root must exist before pShowLibraries, which attaches the internal
			' library's branches to moProjectRootNode.
			pShowProject(False)
			pShowLibraries()
		Catch ex As Exception
            modError.LogAndThrow(ex)
        Finally
            trvTempByLib.EndUpdate()
        End Try
	End Sub
	''' <summary>
	''' The root is tagged with the internal library, so selecting it is read as a Library selection
	''' and gets the library menu.
	''' </summary>
	Private Sub pShowProject(ByVal vbRefresh As Boolean)
		Dim loNode As New TreeNode()
		loNode.ImageIndex = FENVEVIK.VisualScribe.Utility.TreeIcons.ImageIndex.Project
		loNode.SelectedImageIndex = loNode.ImageIndex
		loNode.Text = "Project"
		loNode.Tag = moDoc.Libraries.InternalLibrary
		Me.trvTempByLib.Nodes.Add(loNode)
		moProjectRootNode = loNode
		pShowProjectProperties(loNode, False)
	End Sub
	''' <summary>
	''' Reuses or creates the "Project Properties" node, unhooks the old rows' definition events,
	''' disposes their editor controls, and then adds one row per root template property.
	''' </summary>
	Private Sub pShowProjectProperties(ByVal voFromNode As TreeNode, ByVal vbRefresh As Boolean)
		If Not DisplayProjectProperties Then Exit Sub
        Dim voProjPropsNode As TreeNode = poGetOrAddNode(voFromNode.Nodes, "Project Properties")
        ' pGetDataFromMenu maps a RootElement tag to the ProjectProperties node type.
        voProjPropsNode.Tag = moDoc.DocumentElement
        voProjPropsNode.ImageIndex = FENVEVIK.VisualScribe.Utility.TreeIcons.ImageIndex.ProjectProperties
        voProjPropsNode.SelectedImageIndex = voProjPropsNode.ImageIndex
        Dim nCounter As Integer
		Dim loTmpDef As FENVEVIK.VisualScribe.Engine.VarDefinition
        ' Rows are removed one at a time so each row's definition handlers can be detached first.
        ' A row whose tag cannot be read as a Node is still removed, because the Try swallows the
        ' cast failure.
        While Not voProjPropsNode.FirstNode Is Nothing
            Try
                Dim voOldNode As FENVEVIK.VisualScribe.Engine.Node = CType(CType(voProjPropsNode.FirstNode.Tag, FENVEVIK.VisualScribe.Utility.TreeNodeTag).Value, FENVEVIK.VisualScribe.Engine.Node)
                loTmpDef = voOldNode.NodeOfVarDef
                RemoveHandler loTmpDef.DataTypeChanged, AddressOf ProjPropertyDef_Changed
                RemoveHandler loTmpDef.DescriptionChanged, AddressOf ProjPropertyDef_Changed
                RemoveHandler loTmpDef.NameChanged, AddressOf ProjPropertyDef_Changed
                voOldNode = Nothing
            Catch ex As Exception
				'do nothing
			End Try
            voProjPropsNode.FirstNode.Remove()
        End While

        voProjPropsNode.Nodes.Clear()
        ' Disposes the editor controls of the old rows; pConfigureProjectProperty creates new ones
        ' for the rebuilt rows.
        pClearControls()

        Dim voElement As Engine.Element = moDoc.DocumentElement
        ' Engine collections are indexed from 1 to Count.
        For nCounter = 1 To voElement.Template.Properties.Count
            Dim voNewProj As Engine.Node = voElement.PropertyNode(voElement.Template.Properties.Item(nCounter).Name)
            pAddProjectProperty(voProjPropsNode, voNewProj)
        Next
        voProjPropsNode.EnsureVisible()
        voProjPropsNode.Expand()

	End Sub
	''' <summary>
	''' Adds the new editor hidden and registers it under the definition key, replacing any earlier
	''' one. On a first add, Item raises because no control exists under the key; On Error Resume
	''' Next skips the failing remove and dispose steps, and the final Add still runs.
	''' </summary>
	Private Sub pAddControl(ByVal voControl As Control, ByVal voForVarDef As Engine.VarDefinition)
		voControl.Visible = False
		Me.Controls.Add(voControl)
		On Error Resume Next
		Dim voOldControl As Control = CType(mcolPPControl.Item(voForVarDef.Key), Control)
		Me.Controls.Remove(voOldControl)
		mcolPPControl.Remove(voForVarDef.Key)
		voOldControl.Dispose()
		mcolPPControl.Add(voControl, voForVarDef.Key)
	End Sub
	''' <summary>
	''' Collection indices start at 1, so index 1 is removed repeatedly until the collection is
	''' empty, disposing each control after taking it out of Controls.
	''' </summary>
	Private Sub pClearControls()
		While mcolPPControl.Count > 0
			Dim voControl As Control = CType(mcolPPControl.Item(1), Control)
			Me.Controls.Remove(voControl)
			mcolPPControl.Remove(1)
			voControl.Dispose()
		End While
	End Sub
	''' <summary>
	''' Returns the first direct child with the given caption, creating and appending one when none
	''' exists.
	''' </summary>
	Private Function poGetOrAddNode(ByVal voToNodes As TreeNodeCollection, ByVal vsText As String) As TreeNode
		Dim voNode As TreeNode = poFindNode(voToNodes, vsText)
		If voNode Is Nothing Then
			voNode = New TreeNode(vsText)
			voToNodes.Add(voNode)
		End If
		Return voNode
	End Function
	''' <summary>
	''' Searches only the given collection, not descendants, and returns Nothing when no caption
	''' matches.
	''' </summary>
	Private Function poFindNode(ByVal voFromNodes As TreeNodeCollection, ByVal vsText As String) As TreeNode
		Dim voFound As TreeNode = Nothing
		Dim voTmpNode As TreeNode
		For Each voTmpNode In voFromNodes
			If voTmpNode.Text = vsText Then
				voFound = voTmpNode
				Exit For
			End If
		Next
		Return voFound
	End Function
	''' <summary>
	''' The row starts with the definition name; pConfigureProjectProperty then replaces the text
	''' with the Description. These three handlers are removed again in pShowProjectProperties
	''' before the row is discarded.
	''' </summary>
	Private Sub pAddProjectProperty(ByVal voToNode As TreeNode, ByVal voProp As Engine.Node)
		Dim voPropNode As New TreeNode(voProp.NodeOfVarDef.Name)
		voToNode.Nodes.Add(voPropNode)
		pConfigureProjectProperty(voPropNode, voProp)
		AddHandler voProp.NodeOfVarDef.DataTypeChanged, AddressOf ProjPropertyDef_Changed
		AddHandler voProp.NodeOfVarDef.DescriptionChanged, AddressOf ProjPropertyDef_Changed
		AddHandler voProp.NodeOfVarDef.NameChanged, AddressOf ProjPropertyDef_Changed
	End Sub
	''' <summary>
	''' Finds the parser registered for the definition's data type and builds an instance of its
	''' edit type by reflection. If the parser is missing or creation fails, the row has no editor;
	''' if the instance is a Control, it is parked hidden in this control.
	''' </summary>
	Private Sub pConfigureProjectProperty(ByVal voPropNode As TreeNode, ByVal voProp As Engine.Node)
		Dim voAction As Object
		voPropNode.ImageIndex = FENVEVIK.VisualScribe.Utility.TreeIcons.ImageIndex.ProjectProperties
		voPropNode.SelectedImageIndex = voPropNode.ImageIndex
		Dim voAuto As Engine.ParserBaseClass = CType(voProp.NodeOfElement.Document.Finder.Item(Engine.FindObjectType.fotParser, voProp.NodeOfVarDef.DataType), Engine.ParserBaseClass)
		' Reset so that a failed lookup or creation leaves the row without an action object.
		voAction = Nothing
		If voAuto IsNot Nothing Then
			Try
				voAction = Activator.CreateInstance(oGetType(voAuto.EditDataTypeName))
			Catch ex As Exception

			End Try
		End If
		If TypeOf voAction Is Control Then
			pAddControl(CType(voAction, Control), voProp.NodeOfVarDef)
		End If
        pInitProjectProperty(voAction, voProp, voPropNode)
	End Sub
	''' <summary>
	''' The TreeNodeTag wraps the engine Node and its action with the Property type, so pGetNodeType
	''' reads the type straight from the tag. The two interface checks are independent, so one
	''' action can implement both.
	''' </summary>
	Private Sub pInitProjectProperty(ByVal voAction As Object, ByVal voProp As Engine.Node, ByVal voPropNode As TreeNode)
        voPropNode.Tag = New FENVEVIK.VisualScribe.Utility.TreeNodeTag(voProp, voAction, FENVEVIK.VisualScribe.Utility.TreeNodeTag.NodeType.Property)
        voPropNode.Text = voProp.NodeOfVarDef.Description
        If TypeOf voAction Is FENVEVIK.VisualScribe.Utility.IUserProperty Then
            Dim voUser As FENVEVIK.VisualScribe.Utility.IUserProperty = CType(voAction, FENVEVIK.VisualScribe.Utility.IUserProperty)
            ' Binds the editor to the element and the property name, so it reads and writes that
            ' element's value.
            voUser.Init(voProp.NodeOfElement, voProp.NodeOfVarDef.Name)
            voUser = Nothing
        End If
        If TypeOf voAction Is FENVEVIK.VisualScribe.Utility.IProjectPropertyTreeItem Then
            Dim voTreeItem As FENVEVIK.VisualScribe.Utility.IProjectPropertyTreeItem = CType(voAction, FENVEVIK.VisualScribe.Utility.IProjectPropertyTreeItem)
            ' Lets the action shape its own tree row, given the node and the shared image
            ' reference.
            voTreeItem.Init(voPropNode, moImageReference)
            voTreeItem = Nothing
        End If
	End Sub
	''' <summary>
	''' RemoveHandler on a collection that is no longer hooked has no effect, so duplicates in
	''' mcolTemplates cause no error.
	''' </summary>
	Private Sub pCleanUpTemplates()
		Dim voTemplates As FENVEVIK.VisualScribe.Engine.ScriptTemplates
		For Each voTemplates In mcolTemplates
			RemoveHandler voTemplates.Reloaded, AddressOf Templates_Reload
		Next
		mcolTemplates = New Collection
	End Sub
	''' <summary>
	''' Exposes the tree's icon list so the host can show the same images.
	''' </summary>
	Function ImageList() As ImageList
		Return TIcons.ImageList
	End Function
	''' <summary>
	''' "." maps to the Project root. Any other key is looked up in the document's libraries, and
	''' the Libraries node's children are compared by reference to that library; Nothing when no
	''' child matches.
	''' </summary>
	Private Function poGetLibraryNode(ByVal vsLibKey As String) As TreeNode
		Dim voLibNode As TreeNode
		Dim voLib As FENVEVIK.VisualScribe.Engine.Library
	  
		voLib = moDoc.Libraries.Item(vsLibKey)

		If vsLibKey = "." Then
			Return moProjectRootNode
		End If
		voLibNode = poFindNode(trvTempByLib.Nodes, "Libraries")
		Dim tmpNode As TreeNode
		For Each tmpNode In voLibNode.Nodes
			If tmpNode.Tag Is voLib Then
				Return tmpNode
			End If
		Next
		Return Nothing
	End Function
	''' <summary>
	''' Reuses or creates the "Libraries" node and clears its children. The internal library is
	''' shown under the Project root, and then each library gets its own child node.
	''' </summary>
	Private Sub pShowLibraries()
		Dim voLibrariesNode As TreeNode = poGetOrAddNode(trvTempByLib.Nodes, "Libraries")
		voLibrariesNode.ImageIndex = FENVEVIK.VisualScribe.Utility.TreeIcons.ImageIndex.Libraries
		voLibrariesNode.SelectedImageIndex = FENVEVIK.VisualScribe.Utility.TreeIcons.ImageIndex.LibrariesSelected
		voLibrariesNode.Tag = moDoc.Libraries
		voLibrariesNode.Nodes.Clear()
		' The internal library's Templates and Predefined branches hang under the Project root,
		' not under Libraries.
		pShowLibrary(moDoc.Libraries.InternalLibrary, moProjectRootNode)

		Dim nCounter As Short
		Dim voLib As FENVEVIK.VisualScribe.Engine.Library
        With moDoc.Libraries
            For nCounter = 1 To .Count()
                voLib = .Item(nCounter)
                Dim voNewNode As TreeNode = poAddLibNodeToNode(voLibrariesNode, voLib)
                pShowLibrary(voLib, voNewNode)
            Next
        End With
	End Sub
	''' <summary>
	''' The library object is stored as the node's Tag, which pGetDataFromMenu later reads to set
	''' the Library type and moSelectedLib.
	''' </summary>
	Private Function poAddLibNodeToNode(ByVal voToNode As TreeNode, ByVal voLib As FENVEVIK.VisualScribe.Engine.Library) As TreeNode
		Dim voNewNode As New TreeNode()
		voNewNode.ImageIndex = FENVEVIK.VisualScribe.Utility.TreeIcons.ImageIndex.Library
		voNewNode.SelectedImageIndex = FENVEVIK.VisualScribe.Utility.TreeIcons.ImageIndex.LibrarySelected
		voNewNode.Text = voLib.DisplayName
		voNewNode.Tag = voLib
		voToNode.Nodes.Add(voNewNode)
		pCheckSelected(voNewNode)
		Return voNewNode
	End Function
	''' <summary>
	''' The internal library's first template is never listed (pShowTemplates starts at 2 for it),
	''' so its Templates branch appears only from two templates up. For example, an internal library
	''' with 1 template gives 1 &gt; 1, false, so the branch is removed; another library with 1
	''' template gives 1 &gt; 0, so it is shown.
	''' </summary>
	Private Sub pShowLibrary(ByVal voLibrary As FENVEVIK.VisualScribe.Engine.Library, ByVal voLibNode As TreeNode)
		Dim loTempNode As TreeNode
		If voLibrary.Templates.Count > IIf(voLibrary.IsInternalLibrary, 1, 0) Then

            loTempNode = poGetTemplatesNode(voLibNode, voLibrary)
            loTempNode.Nodes.Clear()
            pCheckSelected(loTempNode)
            If DisplayTemplates Then
                pShowTemplates(voLibrary.Templates, loTempNode)
            End If
        Else
            loTempNode = poFindNode(voLibNode.Nodes, "Templates")
			If loTempNode IsNot Nothing Then
				loTempNode.Remove()
			End If
		End If
        ' Rebuilds or removes the predefined definitions branch after the templates branch.
        Dim loTemp As TreeNode = poShowPredefProjPropertyDefs(voLibNode, voLibrary)
		' Keeps the current selection scrolled into view after the rebuild.
		If trvTempByLib.SelectedNode IsNot Nothing Then
			trvTempByLib.SelectedNode.EnsureVisible()
		End If

	End Sub
	''' <summary>
	''' Skipped for the internal library or when definition display is off. Handlers are removed
	''' before being added, so repeated rebuilds leave one subscription per event. Returns the
	''' branch node, or Nothing when it was removed or skipped.
	''' </summary>
	Private Function poShowPredefProjPropertyDefs(ByVal voLibNode As TreeNode, ByVal voLib As Engine.Library) As TreeNode
		If DisplayProjectPropertyDefs AndAlso voLib IsNot voLib.Document.Libraries.InternalLibrary Then
			Dim loPredefs As TreeNode
			RemoveHandler voLib.PreDefinedProjectProperties.DefAdded, AddressOf PropDefs_DefAdded
			RemoveHandler voLib.PreDefinedProjectProperties.DefDeleted, AddressOf PropDefs_DefDeleted
			RemoveHandler voLib.PreDefinedProjectProperties.DefRenamed, AddressOf PropDefs_DefRenamed
			RemoveHandler voLib.PreDefinedProjectProperties.DefDataTypeChanged, AddressOf PropDefs_DefDataTypeChanged
			AddHandler voLib.PreDefinedProjectProperties.DefAdded, AddressOf PropDefs_DefAdded
			AddHandler voLib.PreDefinedProjectProperties.DefDeleted, AddressOf PropDefs_DefDeleted
			AddHandler voLib.PreDefinedProjectProperties.DefRenamed, AddressOf PropDefs_DefRenamed
			AddHandler voLib.PreDefinedProjectProperties.DefDataTypeChanged, AddressOf PropDefs_DefDataTypeChanged
			' An empty definition set removes the branch instead of showing an empty node.
			If voLib.PreDefinedProjectProperties.Count > 0 Then
				Dim voPropsNode As TreeNode = poGetPredefPropsNode(voLibNode, voLib.PreDefinedProjectProperties)
				voPropsNode.Nodes.Clear()
				Dim nCounter As Integer
				Dim loNode As TreeNode
				Dim voPropDef As FENVEVIK.VisualScribe.Engine.VarDefinition
				For nCounter = 1 To voLib.PreDefinedProjectProperties.Count
					voPropDef = voLib.PreDefinedProjectProperties.Item(nCounter)
					loNode = New TreeNode(voPropDef.Name)
					pInitProperyDefNode(loNode, voPropDef)
					voPropsNode.Nodes.Add(loNode)
				Next
				Return voPropsNode
			Else
				loPredefs = poFindNode(voLibNode.Nodes, "Predefined Project Properties")
				If loPredefs IsNot Nothing Then
					loPredefs.Remove()
				End If
			End If
		End If
		Return Nothing
	End Function
	''' <summary>
	''' The VarDefinitions Tag makes pGetDataFromMenu read this node as PredefPropertyDefs and find
	''' its library.
	''' </summary>
	Private Function poGetPredefPropsNode(ByVal voLibNode As TreeNode, ByVal voPredefs As Engine.VarDefinitions) As TreeNode
			Dim voNode As TreeNode = poGetOrAddNode(voLibNode.Nodes, "Predefined Project Properties")
			voNode.ImageIndex = FENVEVIK.VisualScribe.Utility.TreeIcons.ImageIndex.PredefProperties
            voNode.SelectedImageIndex = voNode.ImageIndex
            voNode.Tag = voPredefs
            Return voNode
    End Function
	''' <summary>
	''' The caption is the name plus the parser's display name in brackets. For example, a
	''' definition "Author" whose parser shows "Text" becomes "Author (Text)"; with no data type or
	''' no matching parser it becomes "Author (Not Defined)".
	''' </summary>
	Private Sub pInitProperyDefNode(ByVal voPropNode As TreeNode, ByVal voVarDef As Engine.VarDefinition)
        Dim voIcon As FENVEVIK.VisualScribe.Utility.TreeIcons.ImageIndex = FENVEVIK.VisualScribe.Utility.TreeIcons.ImageIndex.PropertyDef
		voPropNode.ImageIndex = voIcon
		voPropNode.SelectedImageIndex = voIcon
        voPropNode.Tag = voVarDef
		Dim tmpDataType As String = ""
		If voVarDef.DataType <> "" Then
            Dim voParser As Engine.ParserBaseClass = CType(moDoc.Finder.Item(FENVEVIK.VisualScribe.Engine.FindObjectType.fotParser, voVarDef.DataType), Engine.ParserBaseClass)
			If voParser IsNot Nothing Then
				tmpDataType = "(" & voParser.DisplayName & ")"
			End If
		End If
		If tmpDataType = "" Then
			tmpDataType = "(Not Defined)"
		End If
		voPropNode.Text = voVarDef.Name & " " & tmpDataType
	End Sub
	''' <summary>
	''' Reuses or creates the "Templates" child and records it in mcolTemplateNodes by library name.
	''' </summary>
	Private Function poGetTemplatesNode(ByVal voLibNode As TreeNode, ByVal voLib As FENVEVIK.VisualScribe.Engine.Library) As TreeNode
		Dim voTempNode As TreeNode = poGetOrAddNode(voLibNode.Nodes, "Templates")

		voTempNode.ImageIndex = FENVEVIK.VisualScribe.Utility.TreeIcons.ImageIndex.Templates
		voTempNode.SelectedImageIndex = FENVEVIK.VisualScribe.Utility.TreeIcons.ImageIndex.TemplatesSelected
		voTempNode.Tag = voLib.Templates
		Try
			' Removing first, inside a Try that ignores a missing key, lets Add replace an
			' existing entry instead of failing on a duplicate key.
			mcolTemplateNodes.Remove(voLib.Name)
		Catch
		End Try
		mcolTemplateNodes.Add(voTempNode, voLib.Name)
		Return voTempNode
	End Function
	''' <summary>
	''' Hooks the collection's Reloaded event (removed first so it is attached once), sorts its
	''' templates by name through mlstSort, and rebuilds the branch. When DisplayContainersOnly is
	''' set, only container template types are kept, and the selection is restored to
	''' moSelectedTemplate if it is still listed.
	''' </summary>
	Private Sub pShowTemplates(ByVal voTemplates As FENVEVIK.VisualScribe.Engine.ScriptTemplates, ByVal voTemplatesNode As TreeNode)
		mcolTemplates.Add(voTemplates)
		RemoveHandler voTemplates.Reloaded, AddressOf Templates_Reload
		AddHandler voTemplates.Reloaded, AddressOf Templates_Reload
		mlstSort.Items.Clear()
		' Index 1 of the internal library is skipped, matching the count threshold in
		' pShowLibrary.
		Dim nStart As Integer = CInt(IIf(voTemplates.Library.IsInternalLibrary, 2, 1))
		Dim nCounter, nCount As Integer
		Dim voItem As Utility.GenericListItem
        Dim bDisplay As Boolean
        Dim voTemplate As Engine.ScriptTemplate
		For nCounter = nStart To voTemplates.Count
            voTemplate = voTemplates.Item(nCounter)
            If DisplayContainersOnly Then
                ' The template's type object is looked up through the document's Finder, and its
                ' IsContainer decides whether the template is shown.
                bDisplay = CType(voTemplate.Templates.Library.Document.Finder.Item(Engine.FindObjectType.fotScriptTemplateType, voTemplate.TemplateType), Engine.TemplateTypeBaseClass).IsContainer
            Else
                bDisplay = True
            End If
            If bDisplay Then
                voItem = New Utility.GenericListItem(voTemplate.Name, voTemplate)
                mlstSort.Items.Add(voItem)
            End If
        Next

		' Nodes are added in the list box's sorted order, not collection order.
		voTemplatesNode.Nodes.Clear()
		Dim loTempNode As TreeNode
		For Each voItem In mlstSort.Items
			loTempNode = New TreeNode
			voTemplatesNode.Nodes.Add(loTempNode)
            pInitTemplateNode(loTempNode, CType(voItem.Value, FENVEVIK.VisualScribe.Engine.ScriptTemplate))
            If voItem.Value Is moSelectedTemplate Then
                ' Setting SelectedNode raises AfterSelect, so restoring the selection during a
                ' rebuild raises the selection events to the host again.
                trvTempByLib.SelectedNode = loTempNode
            End If
            pCheckSelected(loTempNode)
		Next
		' Cleared so the sort list does not keep template references between rebuilds.
		mlstSort.Items.Clear()
	End Sub
	Private Sub pCheckSelected(ByVal voTreeNode As TreeNode)
	End Sub
	''' <summary>
	''' The ScriptTemplate Tag is what pGetDataFromMenu reads to set the Template type; the template
	''' type is looked up through the Finder to choose the icon.
	''' </summary>
	Private Sub pInitTemplateNode(ByVal voTempNode As TreeNode, ByVal voTemp As FENVEVIK.VisualScribe.Engine.ScriptTemplate)
		Dim nIconType As FENVEVIK.VisualScribe.Utility.TreeIcons.ImageIndex = FENVEVIK.VisualScribe.Utility.TreeIcons.ImageIndex.Template
        If CType(moDoc.Finder.Item(FENVEVIK.VisualScribe.Engine.FindObjectType.fotScriptTemplateType, voTemp.TemplateType), Engine.TemplateTypeBaseClass).IsContainer Then nIconType = FENVEVIK.VisualScribe.Utility.TreeIcons.ImageIndex.Template

		voTempNode.ImageIndex = nIconType
		voTempNode.SelectedImageIndex = nIconType
		voTempNode.Tag = voTemp
		voTempNode.Text = voTemp.Name
	End Sub
	''' <summary>
	''' Rebuilds the Templates branch of the library that owns the reloaded collection; any
	''' exception is swallowed, so a failed refresh does not reach the code that raised Reloaded.
	''' </summary>
	Private Sub Templates_Reload(ByVal sender As Object, ByVal e As EventArgs)
		Try

			Dim voTemps As Engine.ScriptTemplates = CType(sender, FENVEVIK.VisualScribe.Engine.ScriptTemplates)
            RefreshBranch(FENVEVIK.VisualScribe.Utility.TreeNodeTag.NodeType.Templates, voTemps.Library.Name)
		Catch
		End Try
	End Sub
	''' <summary>
	''' Selects the first node, searching depth-first, whose Tag is the item or whose TreeNodeTag
	''' wraps it; nothing changes when no node matches.
	''' </summary>
	Sub SelectItem(ByVal voItem As Object)
		pbSelItem(trvTempByLib.Nodes, voItem)
	End Sub
	''' <summary>
	''' Only nodes whose Tag is neither the item nor a TreeNodeTag are descended into, so children
	''' of TreeNodeTag rows are not searched.
	''' </summary>
	Private Function pbSelItem(ByVal voNodes As TreeNodeCollection, ByVal voItem As Object) As Boolean
		Dim voNode As TreeNode
		Dim voVal As Object
		For Each voNode In voNodes
			voVal = voNode.Tag
			If voVal Is voItem Then
				trvTempByLib.SelectedNode = voNode
				Return True
			ElseIf TypeOf voVal Is FENVEVIK.VisualScribe.Utility.TreeNodeTag Then
				If CType(voVal, FENVEVIK.VisualScribe.Utility.TreeNodeTag).Value Is voItem Then
					trvTempByLib.SelectedNode = voNode
					Return True
				End If
			Else
				If pbSelItem(voNode.Nodes, voItem) Then Return True
			End If
		Next
		Return False
	End Function
	''' <summary>
	''' Selects the node under the pointer first, or deselects on empty space, so the node type is
	''' current before either button is handled. A left press starts a drag; a right press chooses
	''' the context menu that will show.
	''' </summary>
	Private Sub trvTempByLib_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles trvTempByLib.MouseDown
		Try
            Dim loPoint As Point = New Point(e.X, e.Y)
			Dim voNode As TreeNode
			' Changing SelectedNode raises AfterSelect, which updates mnSelectedNodeType and the
			' selected objects.
			pGetNodeFromPoint(loPoint)

			Select Case e.Button
				Case MouseButtons.Left
                    If mnSelectedNodeType = FENVEVIK.VisualScribe.Utility.TreeNodeTag.NodeType.Template Then
                        ' Templates are dragged as text made of the "NEW_ELEM:" prefix and the
                        ' template key, with Copy as the only allowed effect.
                        trvTempByLib.DoDragDrop("NEW_ELEM:" & moSelectedTemplate.Key, DragDropEffects.Copy)
                    Else
                        voNode = trvTempByLib.SelectedNode
                        If voNode IsNot Nothing AndAlso TypeOf voNode.Tag Is FENVEVIK.VisualScribe.Utility.TreeNodeTag Then
                            Dim oAction As Object = CType(voNode.Tag, FENVEVIK.VisualScribe.Utility.TreeNodeTag).Action
                            If TypeOf oAction Is FENVEVIK.VisualScribe.Utility.ITreeAction Then
                                Dim voAction As FENVEVIK.VisualScribe.Utility.ITreeAction = CType(oAction, FENVEVIK.VisualScribe.Utility.ITreeAction)
                                ' Other tagged rows are dragged as their TreeNodeTag, but only
                                ' when the row's action agrees through DragOK.
                                If voAction.DragOK Then
                                    trvTempByLib.DoDragDrop(voNode.Tag, DragDropEffects.Copy)
                                End If
                                voAction = Nothing
                            End If
                        End If
                    End If
                Case MouseButtons.Right
                    If mbShowRtClick AndAlso trvTempByLib.SelectedNode IsNot Nothing Then
                        Select Case mnSelectedNodeType
                            Case FENVEVIK.VisualScribe.Utility.TreeNodeTag.NodeType.Library
                                ' The internal library cannot be renamed or removed and offers a
                                ' new project property instead of a predefined one; other
                                ' libraries offer predefined definitions when their display is on.
                                If moSelectedLib Is moSelectedLib.Document.Libraries.InternalLibrary Then
                                    mnuEditRefName.Enabled = False
                                    mnuLibNewPredefProjProperty.Visible = False
                                    mnuLibNewProjectProperty.Visible = True
                                Else
                                    mnuEditRefName.Enabled = True
                                    mnuLibNewPredefProjProperty.Visible = DisplayProjectPropertyDefs
                                    mnuLibNewProjectProperty.Visible = False
                                End If
                                ' Remove from project follows the rename rule, so both are off
                                ' only for the internal library.
                                mnuRemoveFromProject.Enabled = mnuEditRefName.Enabled
                                mnuLibNewTemplate.Visible = DisplayTemplates
                                ' The New submenu shows when templates or predefined definitions
                                ' can be added.
                                mnuLibNew.Visible = DisplayTemplates Or DisplayProjectPropertyDefs
                                trvTempByLib.ContextMenu = cmLibraryRtClick
                            Case FENVEVIK.VisualScribe.Utility.TreeNodeTag.NodeType.Template
                                trvTempByLib.ContextMenu = cmTemplateRtClick
                                mnuTmpCopy.Enabled = mbEditLibs
                            Case FENVEVIK.VisualScribe.Utility.TreeNodeTag.NodeType.Templates
                                trvTempByLib.ContextMenu = cmTemplatesRtClick
                            Case FENVEVIK.VisualScribe.Utility.TreeNodeTag.NodeType.PropertyDef
                                trvTempByLib.ContextMenu = cmnPropDefRtClick
                                mnuPropDefDelete.Enabled = mbEditLibs
                                mnuPropDefEdit.Enabled = mbEditLibs
                            Case FENVEVIK.VisualScribe.Utility.TreeNodeTag.NodeType.PredefPropertyDefs
                                trvTempByLib.ContextMenu = cmnPredefPropertiesRtClick
                                mnuPredefPropsNew.Enabled = mbEditLibs
                            Case FENVEVIK.VisualScribe.Utility.TreeNodeTag.NodeType.ProjectProperties
                                trvTempByLib.ContextMenu = cmnProjPropertiesRtClick
                            ' Property item rows take their menu from their own action's
                            ' RightClickMenu, or get no menu.
                            Case FENVEVIK.VisualScribe.Utility.TreeNodeTag.NodeType.PropertyItem
                                trvTempByLib.ContextMenu = Nothing
                                If TypeOf trvTempByLib.SelectedNode.Tag Is FENVEVIK.VisualScribe.Utility.TreeNodeTag AndAlso (mnSelectedNodeType <> FENVEVIK.VisualScribe.Utility.TreeNodeTag.NodeType.Unknown) Then
                                    Dim voProp As FENVEVIK.VisualScribe.Utility.TreeNodeTag = CType(trvTempByLib.SelectedNode.Tag, FENVEVIK.VisualScribe.Utility.TreeNodeTag)
                                    If TypeOf voProp.Action Is FENVEVIK.VisualScribe.Utility.ITreeAction Then
                                        trvTempByLib.ContextMenu = CType(voProp.Action, FENVEVIK.VisualScribe.Utility.ITreeAction).RightClickMenu
                                    End If
                                End If
                            ' For other rows the host gets evNodeItemRightClick when the row
                            ' carries a TreeNodeTag, and no built-in menu is shown.
                            Case Else
                                trvTempByLib.ContextMenu = Nothing
                                If TypeOf trvTempByLib.SelectedNode.Tag Is FENVEVIK.VisualScribe.Utility.TreeNodeTag Then
                                    RaiseEvent evNodeItemRightClick(Me, New TreeViewEventArgs(trvTempByLib.SelectedNode))
                                End If
                        End Select
                    Else
                        ' No menu when right-click menus are turned off or the click did not land
                        ' on a node.
                        trvTempByLib.ContextMenu = Nothing
                    End If
            End Select
        Catch ex As Exception
            modError.ShowError(ex, "")
		End Try
	End Sub

	''' <summary>
	''' Both context menus are cleared first so a menu chosen for the previous node cannot show for
	''' this one. evItemSelected is always raised; then either the generic TreeNodeTag event or the
	''' type-specific event follows.
	''' </summary>
	Private Sub trvTempByLib_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles trvTempByLib.AfterSelect
		trvTempByLib.ContextMenu = Nothing
		Me.ContextMenu = Nothing
		Try
			If e.Node IsNot Nothing Then
				' Recomputes the node type and selected objects before any event reads them.
				pGetNodeType(e.Node)
				RaiseEvent evItemSelected(Me, mnSelectedNodeType)
				If TypeOf e.Node.Tag Is FENVEVIK.VisualScribe.Utility.TreeNodeTag Then
					RaiseEvent evNodeItemSelected(Me, e)
				Else
					Select Case mnSelectedNodeType
						Case FENVEVIK.VisualScribe.Utility.TreeNodeTag.NodeType.Library
							RaiseEvent evLibraryEvent(Me, moSelectedLib, LibListEventType.LibrarySelected)
						Case FENVEVIK.VisualScribe.Utility.TreeNodeTag.NodeType.Template
							RaiseEvent evTemplateSelected(Me, New TemplateEventArgs(moSelectedTemplate))
						Case FENVEVIK.VisualScribe.Utility.TreeNodeTag.NodeType.PropertyDef
							RaiseEvent evPropDefEvent(Me, moSelectedPropDef, LibListEventType.Selected)
					End Select
				End If
				pSetToolTip()
			Else
				toolHelp.SetToolTip(Me.trvTempByLib, "")
			End If
		Catch ex As Exception
            modError.ShowError(ex, "")
		End Try
	End Sub
	''' <summary>
	''' Builds the tooltip for the selected node type. For example, template "Header" with
	''' description "Page top" gives "Header:", a line break, then "Page top". A definition adds a
	''' "Data Type:" line when a parser is registered for its type.
	''' </summary>
	Private Sub pSetToolTip()
		toolHelp.SetToolTip(Me.trvTempByLib, "")
		Dim tmpToolTip As String
		Select Case mnSelectedNodeType
			Case FENVEVIK.VisualScribe.Utility.TreeNodeTag.NodeType.Library
				toolHelp.SetToolTip(Me.trvTempByLib, moSelectedLib.Description)
			Case FENVEVIK.VisualScribe.Utility.TreeNodeTag.NodeType.Template
				tmpToolTip = moSelectedTemplate.Name & ":" & vbCrLf & moSelectedTemplate.Description
				toolHelp.SetToolTip(Me.trvTempByLib, tmpToolTip)
			Case FENVEVIK.VisualScribe.Utility.TreeNodeTag.NodeType.PropertyDef
				tmpToolTip = moSelectedPropDef.Name & ": " & moSelectedPropDef.Description
                Dim voAuto As Engine.ParserBaseClass = CType(moDoc.Finder.Item(FENVEVIK.VisualScribe.Engine.FindObjectType.fotParser, moSelectedPropDef.DataType), Engine.ParserBaseClass)
                If voAuto IsNot Nothing Then
					tmpToolTip = tmpToolTip & vbCrLf & "Data Type: " & voAuto.DisplayName
				End If
				toolHelp.SetToolTip(Me.trvTempByLib, tmpToolTip)
			Case Else
				toolHelp.SetToolTip(Me.trvTempByLib, "")
		End Select
	End Sub

	''' <summary>
	''' The host handles output map editing when it receives this library event.
	''' </summary>
	Private Sub mnuEditOutputMap_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditOutputMap.Click
		Dim voFrm As frmEditMap = New frmEditMap()
        RaiseEvent evLibraryEvent(Me, moSelectedLib, LibListEventType.EditOutputMap)
	End Sub
	''' <summary>
	''' A click on empty space clears the selection and all stored selection state through
	''' pDeselect.
	''' </summary>
	Private Sub pGetNodeFromPoint(ByVal voPos As Point)
		Dim voThisNode As TreeNode
		voThisNode = trvTempByLib.GetNodeAt(voPos)
		If voThisNode Is Nothing Then
			pDeselect()
		Else
			trvTempByLib.SelectedNode = voThisNode
		End If
	End Sub
	''' <summary>
	''' A TreeNodeTag gives the type directly; any other tag is classified by pGetDataFromMenu from
	''' the type of the tag object.
	''' </summary>
	Private Sub pGetNodeType(ByVal voNode As TreeNode)
		If TypeOf voNode.Tag Is FENVEVIK.VisualScribe.Utility.TreeNodeTag Then
            mnSelectedNodeType = CType(voNode.Tag, FENVEVIK.VisualScribe.Utility.TreeNodeTag).Type
		Else
			pGetDataFromMenu(voNode, True)
			Select Case mnSelectedNodeType
				Case FENVEVIK.VisualScribe.Utility.TreeNodeTag.NodeType.Library
				Case FENVEVIK.VisualScribe.Utility.TreeNodeTag.NodeType.Template
					pGetDataFromMenu(voNode.Parent.Parent, False)
				Case FENVEVIK.VisualScribe.Utility.TreeNodeTag.NodeType.Templates
					pGetDataFromMenu(voNode.Parent, False)
			End Select
		End If
	End Sub
	''' <summary>
	''' With vbGetType set, the Tag's runtime type decides the node type and which selection field
	''' is stored; a missing node, a missing tag or an unrecognised tag deselects.
	''' </summary>
	Private Sub pGetDataFromMenu(ByVal voNode As TreeNode, ByVal vbGetType As Boolean)
		If voNode IsNot Nothing Then
			Dim voObj As Object
			voObj = voNode.Tag
			If voObj IsNot Nothing Then
				If vbGetType Then
                    Select Case True
                        Case TypeOf voObj Is FENVEVIK.VisualScribe.Engine.ScriptTemplate
                            mnSelectedNodeType = FENVEVIK.VisualScribe.Utility.TreeNodeTag.NodeType.Template
                            moSelectedTemplate = CType(voObj, FENVEVIK.VisualScribe.Engine.ScriptTemplate)
                        Case TypeOf voObj Is FENVEVIK.VisualScribe.Engine.ScriptTemplates
                            ' Recursing into the parent library node first sets moSelectedLib (and
                            ' the type Library); the type is then overwritten with Templates.
                            ' Reversing the two lines would leave the type as Library.
                            pGetDataFromMenu(voNode.Parent, True)
                            mnSelectedNodeType = FENVEVIK.VisualScribe.Utility.TreeNodeTag.NodeType.Templates
                        Case TypeOf voObj Is FENVEVIK.VisualScribe.Engine.Library
                            mnSelectedNodeType = FENVEVIK.VisualScribe.Utility.TreeNodeTag.NodeType.Library
                            moSelectedLib = CType(voObj, FENVEVIK.VisualScribe.Engine.Library)
                        Case TypeOf voObj Is FENVEVIK.VisualScribe.Engine.VarDefinition
                            mnSelectedNodeType = FENVEVIK.VisualScribe.Utility.TreeNodeTag.NodeType.PropertyDef
                            moSelectedPropDef = CType(voObj, FENVEVIK.VisualScribe.Engine.VarDefinition)
                            ' The owning library is reached through the definition's collection,
                            ' its template and that template's library.
                            moSelectedLib = moSelectedPropDef.VarDefinitions.Template.Templates.Library
                        Case TypeOf voObj Is FENVEVIK.VisualScribe.Engine.VarDefinitions
                            mnSelectedNodeType = FENVEVIK.VisualScribe.Utility.TreeNodeTag.NodeType.PredefPropertyDefs
                            moSelectedLib = CType(voObj, FENVEVIK.VisualScribe.Engine.VarDefinitions).Template.Templates.Library
                        ' The Project Properties node is tagged with the document element, which
                        ' maps to ProjectProperties.
                        Case TypeOf voObj Is FENVEVIK.VisualScribe.Engine.RootElement
                            mnSelectedNodeType = FENVEVIK.VisualScribe.Utility.TreeNodeTag.NodeType.ProjectProperties
                        ' TreeNodeTag rows keep the type already read from the tag.
                        Case TypeOf voObj Is FENVEVIK.VisualScribe.Utility.TreeNodeTag
                            'just let it go
                        Case Else
                            pDeselect()
                    End Select
                End If
            Else
				If vbGetType Then
					pDeselect()
				End If
			End If
		Else
			If vbGetType Then
				pDeselect()
			End If
		End If
	End Sub
	Private Sub pDeselect()
        trvTempByLib.SelectedNode = Nothing
		moSelectedLib = Nothing
		moSelectedTemplate = Nothing
		mnSelectedNodeType = FENVEVIK.VisualScribe.Utility.TreeNodeTag.NodeType.Unknown
	End Sub
	''' <summary>
	''' The submenu is rebuilt on every popup, so it lists the template types known to the Finder at
	''' that moment.
	''' </summary>
	Private Sub cmLibraryRtClick_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmLibraryRtClick.Popup
		Try
            pAddTemplateTypesToMenu(mnuLibNewTemplate.MenuItems)
		Catch ex As Exception
            modError.ShowError(ex, "")
		End Try
	End Sub
	Private Sub cmTemplatesRtClick_Popup(ByVal sender As Object, ByVal e As EventArgs) Handles cmTemplatesRtClick.Popup
		Try
            pAddTemplateTypesToMenu(mnuTemplatesNew.MenuItems)
		Catch ex As Exception
            modError.ShowError(ex, "")
		End Try
	End Sub
    ''' <summary>
    ''' Clears the menu and adds one item per registered template type; each item's click goes to
    ''' mnuLibNewTemplate_Click, which passes the item's text on as the type.
    ''' </summary>
    Private Sub pAddTemplateTypesToMenu(ByVal vmnuMain As Menu.MenuItemCollection)
        Dim mnu As MenuItem
        Dim oTemplateType As Engine.TemplateTypeBaseClass
        Dim nCount, nCounter As Integer
        vmnuMain.Clear()
        With moDoc.Finder()
            For nCounter = 1 To .Count(FENVEVIK.VisualScribe.Engine.FindObjectType.fotScriptTemplateType)
                oTemplateType = CType(.Item(FENVEVIK.VisualScribe.Engine.FindObjectType.fotScriptTemplateType, nCounter), Engine.TemplateTypeBaseClass)
                mnu = New MenuItem(oTemplateType.DisplayName, AddressOf mnuLibNewTemplate_Click)
                vmnuMain.Add(mnu)
            Next
        End With
    End Sub

    ''' <summary>
    ''' The host handles evNewTemplate before RaiseEvent returns, so the library branch refresh
    ''' afterwards shows any template it added.
    ''' </summary>
    Private Sub mnuLibNewTemplate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuLibNewTemplate.Click
        Dim voMnu As MenuItem = CType(sender, MenuItem)
        RaiseEvent evNewTemplate(Me, moSelectedLib, voMnu.Text)
        RefreshBranch(FENVEVIK.VisualScribe.Utility.TreeNodeTag.NodeType.Library, moSelectedLib.Name)
	End Sub

	Private Sub mnuPropDefEdit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuPropDefEdit.Click
        RaiseEvent evPropDefEvent(Me, moSelectedPropDef, LibListEventType.Edit)
	End Sub
	Private Sub mnuPropDefDelete_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuPropDefDelete.Click
        RaiseEvent evPropDefEvent(Me, moSelectedPropDef, LibListEventType.Delete)
	End Sub
	Private Sub mnuTmpEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTmpEdit.Click
		RaiseEvent evEditTemplate(Me, New TemplateEventArgs(moSelectedTemplate))
	End Sub
	Private Sub mnuEditRefName_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditRefName.Click
        RaiseEvent evLibraryEvent(Me, moSelectedLib, LibListEventType.EditRefName)
	End Sub

    Private Sub mnuRemoveFromProject_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRemoveFromProject.Click
        RaiseEvent evLibraryEvent(Me, moSelectedLib, LibListEventType.RemoveFromProject)
	End Sub
	Private Sub mnuTmpDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTmpDelete.Click
		RaiseEvent evDeleteTemplate(Me, New TemplateEventArgs(moSelectedTemplate))
	End Sub
	Private Sub mnuLibSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuLibSave.Click
        RaiseEvent evLibraryEvent(Me, moSelectedLib, LibListEventType.Save)
	End Sub
	''' <summary>
	''' The help path is resolved when the menu opens, and Help is enabled only if that file exists;
	''' the path is kept for mnuTmpHelp_Click.
	''' </summary>
	Private Sub cmTemplateRtClick_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmTemplateRtClick.Popup
		Try
            msHelpFile = modMainGUI.TemplateHelpFile(moSelectedTemplate)

			If File.Exists(msHelpFile) Then
				mnuTmpHelp.Enabled = True
			Else
				msHelpFile = ""
				mnuTmpHelp.Enabled = False
			End If
		Catch ex As Exception
            modError.ShowError(ex, "")
		End Try
	End Sub
	Private Sub mnuTmpHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTmpHelp.Click
		' Sends the path found at popup time, not a freshly resolved one.
		RaiseEvent evHelpTemplate(Me, New TemplateHelpEventArgs(moSelectedTemplate, msHelpFile))
	End Sub

    ''' <summary>
    ''' Refreshes just the row of the property whose value changed, keyed by its definition key;
    ''' failures are ignored so a refresh error does not reach the element raising the event.
    ''' </summary>
    Private Sub moRootElement_PropertyNodeValueChanged(ByVal sender As Object, ByVal e As FENVEVIK.VisualScribe.Engine.Element.NodeEventArgs) Handles moRootElement.PropertyNodeValueChanged
        Try
            Dim voNode As Engine.Node = moRootElement.PropertyNode(e.PropertyName)
            If voNode IsNot Nothing Then
                RefreshBranch(FENVEVIK.VisualScribe.Utility.TreeNodeTag.NodeType.Property, voNode.NodeOfVarDef.Key)
            End If
        Catch
            'do nothing
        End Try
    End Sub
	Private Sub pRefreshProjProperties()
        RefreshBranch(FENVEVIK.VisualScribe.Utility.TreeNodeTag.NodeType.ProjectProperties)
    End Sub
	''' <summary>
	''' The library name is reached through the definitions' template and that template's library,
	''' then used as the RefreshBranch key.
	''' </summary>
	Private Sub pRefreshPredefProperties(ByVal voVarDefs As Engine.VarDefinitions)
        RefreshBranch(FENVEVIK.VisualScribe.Utility.TreeNodeTag.NodeType.PredefPropertyDefs, voVarDefs.Template.Templates.Library.Name)
    End Sub
	''' <summary>
	''' Any add, delete or rename in the root definitions rebuilds the whole Project Properties
	''' branch.
	''' </summary>
	Private Sub moRootPropDefs_DefAdded(ByVal sender As Object, ByVal e As FENVEVIK.VisualScribe.Engine.VarDefinitions.VarDefNewNameEventArgs) Handles moRootPropDefs.DefAdded
		pRefreshProjProperties()
	End Sub
	Private Sub moRootPropDefs_DefDeleted(ByVal sender As Object, ByVal e As FENVEVIK.VisualScribe.Engine.VarDefinitions.VarDefOldNameEventArgs) Handles moRootPropDefs.DefDeleted
		pRefreshProjProperties()
	End Sub
	Private Sub moRootPropDefs_DefRenamed(ByVal sender As Object, ByVal e As FENVEVIK.VisualScribe.Engine.VarDefinitions.VarDefRenameEventArgs) Handles moRootPropDefs.DefRenamed
		pRefreshProjProperties()
	End Sub
	''' <summary>
	''' Attached per library in poShowPredefProjPropertyDefs; sender is the library's
	''' VarDefinitions, used to find which branch to rebuild.
	''' </summary>
	Private Sub PropDefs_DefAdded(ByVal sender As Object, ByVal e As FENVEVIK.VisualScribe.Engine.VarDefinitions.VarDefNewNameEventArgs)
		pRefreshPredefProperties(CType(sender, FENVEVIK.VisualScribe.Engine.VarDefinitions))
	End Sub
	Private Sub PropDefs_DefDeleted(ByVal sender As Object, ByVal e As FENVEVIK.VisualScribe.Engine.VarDefinitions.VarDefOldNameEventArgs)
		pRefreshPredefProperties(CType(sender, FENVEVIK.VisualScribe.Engine.VarDefinitions))
	End Sub
	Private Sub PropDefs_DefRenamed(ByVal sender As Object, ByVal e As FENVEVIK.VisualScribe.Engine.VarDefinitions.VarDefRenameEventArgs)
		pRefreshPredefProperties(CType(sender, FENVEVIK.VisualScribe.Engine.VarDefinitions))
	End Sub
	''' <summary>
	''' Hooked on the collection's DefDataTypeChanged, so sender is the VarDefinitions even though
	''' the argument type belongs to VarDefinition.
	''' </summary>
	Private Sub PropDefs_DefDataTypeChanged(ByVal sender As Object, ByVal e As FENVEVIK.VisualScribe.Engine.VarDefinition.VarDefArgs)
		pRefreshPredefProperties(CType(sender, FENVEVIK.VisualScribe.Engine.VarDefinitions))
	End Sub
	''' <summary>
	''' Attached to each project property definition in pAddProjectProperty; sender is the
	''' VarDefinition, whose key selects the row to refresh.
	''' </summary>
	Private Sub ProjPropertyDef_Changed(ByVal sender As Object, ByVal e As EventArgs)
        RefreshBranch(FENVEVIK.VisualScribe.Utility.TreeNodeTag.NodeType.Property, CType(sender, Engine.VarDefinition).Key)
    End Sub

	''' <summary>
	''' Shared by the predefined-branch menu and the library menu; both raise the event for
	''' moSelectedLib.
	''' </summary>
	Private Sub mnuPredefPropsNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPredefPropsNew.Click, mnuLibNewPredefProjProperty.Click
		RaiseEvent evNewPredefProperty(Me, moSelectedLib)
	End Sub

	Private Sub mnuEditProjectProperties_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditProjectProperties.Click
		RaiseEvent evProjectPropertiesEvent(Me, LibListEventType.Edit)
	End Sub

	''' <summary>
	''' Shared by the library menu and the Project Properties menu; both ask the host for a new
	''' project property.
	''' </summary>
	Private Sub mnuLibNewProjectProperty_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuLibNewProjectProperty.Click, mnuNewProjectProperties.Click
		RaiseEvent evProjectPropertiesEvent(Me, LibListEventType.New)
	End Sub

    ''' <summary>
    ''' Raised with the last selected template; the host performs the copy.
    ''' </summary>
    Private Sub mnuTmpCopy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuTmpCopy.Click
        RaiseEvent evCopyTemplate(Me, New TemplateEventArgs(moSelectedTemplate))
    End Sub
End Class
