''' <summary>
''' Lets the user choose which predefined project properties a script template requires, and lets
''' them create, edit or delete those property definitions. ShowForm captures an undo snapshot of
''' the template, fills the tree and shows the form modally. The tree lists the template's current
''' required properties and every predefined property from the document's libraries, each shown
''' once. Each change to the template or a definition is recorded through pValidDateSnapshot, which
''' commits the pending snapshot with a description and then takes a fresh one, so every undo step
''' starts from the state left by the previous step.
''' </summary>
Friend Class frmAddReqProperty
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private moDoc As Engine.Document
    Private moCurTemplate As Engine.ScriptTemplate
    ''' <summary>
    ''' Holds the pending undo baseline for the template; it is only set while the dialog is open,
    ''' so handlers that use it rely on ShowForm having run first.
    ''' </summary>
    Private moSnapshot As Engine.ProjectSnapShot
    Private mimlIcons As System.Windows.Forms.ImageList
    Private moUndo As Engine.ProjectUndo

    Public Sub ShowForm(ByVal voParent As Form, ByVal voCurTemplate As Engine.ScriptTemplate, ByVal voUndo As Engine.ProjectUndo, ByVal vimlIcons As System.Windows.Forms.ImageList)
        mimlIcons = vimlIcons
        moDoc = voCurTemplate.Templates.Library.Document

        moCurTemplate = voCurTemplate

        trvReqProp.ImageList = vimlIcons

        ' The snapshot must be taken before any handler can change the template, because each
        ' recorded step compares against it.
        moSnapshot = voUndo.GetSnapShot(voCurTemplate)
        moUndo = voUndo

        Call pPopulateList()

        ShowDialog(voParent)

        ' ShowDialog blocks until the form closes, so the snapshot is dropped only after all edits
        ' are done.
        moSnapshot = Nothing
    End Sub

    Private Sub pValidDateSnapshot(ByVal vsValText As String)
        ' The commit replaces the snapshot, and a new snapshot is then taken straight away so the
        ' next change is recorded against this new state rather than the old baseline.
        moSnapshot = moSnapshot.Validate(vsValText, False)
        moSnapshot = moUndo.GetSnapShot(moCurTemplate)
    End Sub

    ''' <summary>
    ''' Rebuilds the tree from scratch: it first collects the template's required properties by Key,
    ''' then adds the template's own library, followed by every other library in the document.
    ''' </summary>
    Private Sub pPopulateList()
        Dim colAdded As New Collection
        Dim colExisting As New Collection
        Dim lngTemplateIdx As Int32
        Dim loLib As Engine.Library
        Dim loVarDef As Engine.VarDefinition

        With moCurTemplate.RequiredItems
            For lngTemplateIdx = 1 To .PredefinedPropertyCount
                ' Required items whose library is not loaded or whose reference is broken are
                ' skipped, so they are neither marked as present nor counted.
                Try
                    loVarDef = .PredefinedPropertyItem(lngTemplateIdx)
                    colExisting.Add(loVarDef, loVarDef.Key)
                Catch ex As Engine.LibNotLoadedException
                Catch ex As Engine.BadReferenceException

                End Try
            Next
        End With

        trvReqProp.Nodes.Clear()

        ' The template's own library goes first, so when two libraries share a Key, its definition
        ' is the one that appears in the tree.
        pPopulateForLibrary(moCurTemplate.Templates.Library.PreDefinedProjectProperties, colExisting, colAdded)
        'add the other project fields
        For lngTemplateIdx = 1 To moDoc.Libraries.Count
            loLib = moDoc.Libraries.Item(lngTemplateIdx)
            If (Not (loLib Is moCurTemplate.Templates.Library)) Then
                pPopulateForLibrary(loLib.PreDefinedProjectProperties, colExisting, colAdded)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Both collections are shared across the calls for all libraries. vcolExisting decides the
    ''' "already present" mark, and vcolAdded keeps a Key from being listed twice. VB
    ''' Collection.Item throws when a key is missing, which is why the lookups are wrapped in Try.
    ''' </summary>
    Private Sub pPopulateForLibrary(ByVal voAvailItems As Engine.VarDefinitions, ByVal vcolExisting As Collection, ByVal vcolAdded As Collection)
        Dim llngFeatureIdx As Int32
        Dim loVardef As Engine.VarDefinition
        Dim loVardefInList As Engine.VarDefinition
        Dim lbExists As Boolean
        Dim loPLI As PropertyListItem
        Dim loNode As TreeNode


        For llngFeatureIdx = 1 To voAvailItems.Count
            loVardef = voAvailItems.Item(llngFeatureIdx)
            loVardefInList = Nothing
            Try
                lbExists = True
                loVardefInList = vcolExisting.Item(loVardef.Key)
            Catch
                lbExists = False
            End Try
            loPLI = New PropertyListItem(loVardef)
            If lbExists = True Then
                loPLI.MarkAsAlreadyPresent(True)
            Else
                ' Once a Key has been seen, it goes into vcolExisting; a later library with the
                ' same Key finds it there, but vcolAdded has it too, so that later definition is
                ' never shown.
                vcolExisting.Add(loVardef, loVardef.Key)
            End If
            Try
                loVardefInList = Nothing
                loVardefInList = vcolAdded.Item(loVardef.Key)
            Catch
                'not in existing collection
            End Try

            ' A node is added only for the first definition seen with each Key. Image index 8
            ' marks entries the template already requires and 7 marks the others.
            If loVardefInList Is Nothing Then
                loNode = trvReqProp.Nodes.Add(loPLI.ToString)
                loNode.Tag = loPLI
                If loPLI.AlreadyPresent Then
                    loNode.ImageIndex = 8
                Else
                    loNode.ImageIndex = 7
                End If
                loNode.SelectedImageIndex = loNode.ImageIndex

                vcolAdded.Add(loVardef, loVardef.Key)
            End If
        Next

        ' Runs after each library pass so that the property grid and buttons match the current
        ' selection, even once the tree has been cleared.
        pSelectItem()
    End Sub

    Private Sub trvReqProp_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles trvReqProp.AfterSelect
        Try
            pSelectItem()
        Catch ex As Exception
            modError.ShowError(ex, "")
        End Try
    End Sub

    Private Sub pSelectItem()
        Dim loNode As TreeNode = trvReqProp.SelectedNode
        Dim loPLI As PropertyListItem

        If loNode Is Nothing Then
            prgVarDef.Visible = False

            cmdAdd.Enabled = False
            cmdDelete.Enabled = False
            cmdEdit.Enabled = False
        Else
            loPLI = loNode.Tag
            prgVarDef.SelectedObject = loPLI
            prgVarDef.Visible = True

            ' A property the template already requires cannot be added again or deleted here; it
            ' can still be edited.
            cmdAdd.Enabled = (Not (loPLI.AlreadyPresent))
            cmdDelete.Enabled = (Not (loPLI.AlreadyPresent))
            cmdEdit.Enabled = True
        End If
    End Sub

    Private Sub cmdAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdd.Click
        Try
            Dim loNode As TreeNode = trvReqProp.SelectedNode
            Dim loPLI As PropertyListItem

            If Not (loNode Is Nothing) Then
                loPLI = loNode.Tag
                If Not (loPLI Is Nothing) Then
                    ' The node is updated in place rather than rebuilding the tree, so the
                    ' selection stays put, and pSelectItem then disables Add for it.
                    moCurTemplate.RequiredItems.PredefinedPropertyAdd(loPLI.fVarDef)
                    pValidDateSnapshot("Adding Required Project Properties for Template '" & moCurTemplate.Name & "'")
                    loPLI.MarkAsAlreadyPresent(True)
                    loNode.ImageIndex = 8
                    loNode.SelectedImageIndex = loNode.ImageIndex
                    pSelectItem()
                End If
            End If
        Catch ex As Exception
            modError.ShowError(ex, "")
        End Try
    End Sub

    Private Sub cmdEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEdit.Click
        Try
            Dim loNode As TreeNode = trvReqProp.SelectedNode
            Dim loPLI As PropertyListItem
            If Not (loNode Is Nothing) Then
                loPLI = loNode.Tag
                If Not (loPLI Is Nothing) Then
                    pEditVarDef(loPLI.fVarDef)
                End If
            End If
        Catch ex As Exception
            modError.ShowError(ex, "")
        End Try
    End Sub

    Private Sub pEditVarDef(ByVal voVarDef As Engine.VarDefinition)
        Dim loFrm As New frmEditSingleProperty
        ' The editor records its own changes through the same ProjectUndo. Afterwards the tree is
        ' rebuilt, because a name may have changed, and the baseline is taken again so later steps
        ' do not include the editor's changes a second time.
        loFrm.ShowForm(Me, voVarDef, moSnapshot.ProjectUndo, mimlIcons)
        Call pPopulateList()
        moSnapshot = moUndo.GetSnapShot(moCurTemplate)
    End Sub

    Private Sub cmdCreate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCreate.Click
        Dim llngId As Int32 = 0
        Dim loNewVarDef As Engine.VarDefinition

        Try
            ' The new definition goes into the template's own library. Its creation is recorded
            ' before the editor opens, so creating it and editing it become separate undo steps.
            loNewVarDef = AddNewVarDef(moCurTemplate.Templates.Library.PreDefinedProjectProperties, "PREDEF", "Predefined Property")
            pValidDateSnapshot("Creating Required Project Properties for Template '" & moCurTemplate.Name & "'")
            pEditVarDef(loNewVarDef)
        Catch ex As Exception
            modError.ShowError(ex, "")
        End Try
    End Sub

    Private Sub cmdDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdDelete.Click
        Try
            Dim loNode As TreeNode = trvReqProp.SelectedNode
            Dim loPLI As PropertyListItem

            If Not (loNode Is Nothing) Then
                loPLI = loNode.Tag
                If Not (loPLI Is Nothing) Then
                    ' Removes the definition by Name from the VarDefinitions collection that owns
                    ' it, then rebuilds the tree so the deleted entry disappears.
                    loPLI.fVarDef.VarDefinitions.Remove(loPLI.fVarDef.Name)
                    pValidDateSnapshot("Deleting Required Project Properties for Template '" & moCurTemplate.Name & "'")
                    pPopulateList()
                End If
            End If
        Catch ex As Exception
            modError.ShowError(ex, "")
        End Try
    End Sub
End Class
