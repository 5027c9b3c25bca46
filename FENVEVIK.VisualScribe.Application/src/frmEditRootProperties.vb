' Runs a modal dialog that edits the project-level properties of one script template. It adds and
' deletes property definitions, and it passes edits made in the ucEditProp control through the
' project's undo history. A snapshot of the template is opened before the dialog shows. After each
' change, pValidateSnapshot records that snapshot under a description and opens a fresh one. When
' an undo rolls back past this form's snapshot, the rollback handler sets mbInitRequired. The
' undo-complete handler then re-finds the template and reloads the editor, or closes the dialog if
' the template no longer resolves.
Imports FENVEVIK.VisualScribe.Engine
Imports System.Windows.Forms

Friend Class frmEditRootProperties
    Inherits System.Windows.Forms.Form
    Private moTemplate As FENVEVIK.VisualScribe.Engine.ScriptTemplate
    Private moSelectedPropVarDef As FENVEVIK.VisualScribe.Engine.VarDefinition

    ''' <summary>
    ''' WithEvents ties BeforeAutoRemove to whichever snapshot is currently assigned, so reassigning
    ''' this field moves the subscription to the new snapshot.
    ''' </summary>
    Private WithEvents moSnapShot As FENVEVIK.VisualScribe.Engine.ProjectSnapShot
    Private WithEvents moUndo As FENVEVIK.VisualScribe.Engine.ProjectUndo

    ''' <summary>
    ''' Set in SnapShotRolledBack and consumed in UndoComplete, because the template can only be
    ''' looked up again once the whole undo has finished.
    ''' </summary>
    Private mbInitRequired As Boolean = False
    Private mimlIcons As System.Windows.Forms.ImageList

    ''' <summary>
    ''' ShowDialog blocks until the form closes. Clearing the two WithEvents fields afterwards
    ''' detaches their handlers, so later undo activity no longer reaches this closed form.
    ''' </summary>
    Public Sub ShowForm(ByVal voTemplate As ScriptTemplate, ByVal voParent As Form, ByVal voUndo As ProjectUndo, ByVal vimlIcons As ImageList)
        Me.mimlIcons = vimlIcons
        modMainGUI.SetFormIcon(Me, vimlIcons, 7)

        moTemplate = voTemplate
        moUndo = voUndo
        moSnapShot = voUndo.GetSnapShot(voTemplate)

        pRefreshProperties()

        Me.ShowDialog(voParent)

        moSnapShot = Nothing
        moUndo = Nothing
    End Sub

    Private Sub cmdNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdNew.Click
        Try
            Dim oVarDef As VarDefinition = modMainGUI.AddNewVarDef(moTemplate.Properties(), "PROJECTPROP", "Project Property")
            pValidateSnapShot("Adding Project Properties")
            pRefreshProperties(oVarDef.Name)
        Catch ex As Exception
            modError.ShowError(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Turns the current snapshot into an undo step named vsDesc, then opens a new snapshot of the
    ''' template so the next change gets its own step. The snapshot returned by Validate is replaced
    ''' straight away.
    ''' </summary>
    Private Sub pValidateSnapShot(ByVal vsDesc As String)
        moSnapShot = moSnapShot.Validate(vsDesc, False)
        moSnapShot = moUndo.GetSnapShot(moTemplate)
    End Sub

    ''' <summary>
    ''' Init rebuilds the property list, so the old selection is dropped and Delete is disabled
    ''' until a property is picked again. vsHighlight names the property to mark, for example the
    ''' one just added by cmdNew.
    ''' </summary>
    Private Sub pRefreshProperties(Optional ByVal vsHighlight As String = "")
        Me.cmdDel.Enabled = False
        moSelectedPropVarDef = Nothing
        Me.ucEditProp.Init(moTemplate.Properties(), moSnapShot.ProjectUndo(), mimlIcons, vsHighlight)
    End Sub

    Private Sub cmdDel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdDel.Click
        Try
            If Not moSelectedPropVarDef Is Nothing AndAlso _
                modMainGUI.MsgBox("Deleting a property means that any Element relying on this property may not function correctly. " & vbCrLf & _
                       "Adding a new property with the same name at a later stage will not recover any Element data set for this property" & vbCrLf & vbCrLf & _
                       "Are you sure you want to delete this property?", MsgBoxStyle.OkCancel Or MsgBoxStyle.Critical, _
                       "Delete Property") = MsgBoxResult.Ok Then

                ' Removes the property by name from the collection that owns the selected
                ' definition, which is not necessarily moTemplate's own list.
                moSelectedPropVarDef.VarDefinitions.Remove(moSelectedPropVarDef.Name)
                pValidateSnapShot("Deleting Project Properties")
                pRefreshProperties()
            End If
        Catch ex As Exception
            modError.ShowError(ex)
        End Try
    End Sub

    Private Sub ucEditProp_evPropertySelected(ByVal voVarDef As FENVEVIK.VisualScribe.Engine.VarDefinition) Handles ucEditProp.evPropertySelected
        moSelectedPropVarDef = voVarDef
        ' Delete stays disabled when nothing is selected and for linked definitions.
        Me.cmdDel.Enabled = Not moSelectedPropVarDef Is Nothing AndAlso Not (TypeOf moSelectedPropVarDef Is VarDefinitionLinked)
    End Sub

    Private Sub moSnapShot_BeforeAutoRemove(ByVal sender As Object, ByVal e As System.EventArgs) Handles moSnapShot.BeforeAutoRemove
        Try
            ' Replaces the snapshot that is about to be removed, so later edits still have an open
            ' snapshot to validate.
            moSnapShot = moUndo.GetSnapShot(moTemplate)
        Catch ex As Exception
            modError.ShowError(ex)
        End Try
    End Sub

    Private Sub ucEditProp_evPropertyEdited(ByVal sender As Object, ByVal e As PropertiesEditedArgs) Handles ucEditProp.evPropertyEdited
        pValidateSnapShot(e.Action)
    End Sub

    Private Sub moUndo_SnapShotRolledBack(ByVal sender As Object, ByVal e As FENVEVIK.VisualScribe.Engine.UndoEventArgs) Handles moUndo.SnapShotRolledBack
        Try
            ' Only a rollback that also undoes this form's snapshot makes the held template
            ' possibly stale. A lookup failure is treated the same way.
            If e.SnapShot.Info.WillAlsoUndo(moSnapShot.Info, moTemplate.Templates.Library.Document) Then
                mbInitRequired = True
            End If
        Catch ex As Exception
            ' Item is probably gone
            mbInitRequired = True
        End Try
    End Sub
    Private Sub moUndo_UndoComplete(ByVal sender As Object, ByVal e As System.EventArgs) Handles moUndo.UndoComplete
        Try
            If mbInitRequired Then
                mbInitRequired = False
                Try
                    ' Resolves the template again through the snapshot's info. If that fails, the
                    ' template no longer exists, so the dialog closes and skips the refresh.
                    moTemplate = CType(moSnapShot.Info.FindItem(moTemplate.Templates.Library.Document), ScriptTemplate)
                Catch ex As Exception
                    ' Template must have been removed
                    Me.Close()
                    Exit Sub
                End Try
                pRefreshProperties()
            End If
            ' Runs after every undo, not only after a reinit, so the form always holds a snapshot
            ' taken after the undo.
            moSnapShot = moSnapShot.ProjectUndo.GetSnapShot(moTemplate)
        Catch ex As Exception
            modError.ShowError(ex)
        End Try
    End Sub

    Private Sub frmEditRootProperties_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.HelpProvider1.HelpNamespace = modMainGUI.VsGUIHelpFile
    End Sub
End Class
