' Runs a modal dialog that edits one property definition through the ucEditProp control and
' records each edit as an undo step. While the dialog is open, a snapshot of the definition is
' kept open. Each edit validates that snapshot and opens another one. A rollback past this
' snapshot makes the undo-complete handler look the definition up again, or close the form if the
' definition cannot be found.
Imports FENVEVIK.VisualScribe.Engine

Friend Class frmEditSingleProperty
    Inherits System.Windows.Forms.Form

    Private moVarDef As VarDefinition
    Private WithEvents moUndo As ProjectUndo
    Private WithEvents moSnapShot As ProjectSnapShot

    Private mbInitRequired As Boolean = False
    Private mimlIcons As System.Windows.Forms.ImageList

    ''' <summary>
    ''' The title is built from the definition's name, so a property named Colour gives "Property
    ''' 'Colour'". Clearing the fields after ShowDialog detaches the WithEvents handlers.
    ''' </summary>
    Public Sub ShowForm(ByVal voParent As Form, ByVal voVarDef As VarDefinition, ByVal voUndo As ProjectUndo, ByVal vimlIcons As ImageList)
        Me.mimlIcons = vimlIcons
        modMainGUI.SetFormIcon(Me, vimlIcons, 7)

        Me.Text = "Property '" & voVarDef.Name & "'"
        moVarDef = voVarDef
        moUndo = voUndo
        moSnapShot = moUndo.GetSnapShot(moVarDef)
        pRefreshProperties()
        Me.ShowDialog(voParent)
        moSnapShot = Nothing
        moUndo = Nothing
    End Sub

    Private Sub pRefreshProperties()
        ucEditProp.Init(moVarDef, moUndo, mimlIcons)
    End Sub
    ''' <summary>
    ''' Validate's return value is not kept here, and the field is immediately replaced by a new
    ''' snapshot of the definition.
    ''' </summary>
    Private Sub pValidateSnapShot(ByVal vsDesc As String)
        moSnapShot.Validate(vsDesc, False)
        moSnapShot = moUndo.GetSnapShot(moVarDef)
    End Sub

    Private Sub ucEditProp_evPropertyEdited(ByVal sender As Object, ByVal e As PropertiesEditedArgs) Handles ucEditProp.evPropertyEdited
        pValidateSnapShot(e.Action)
    End Sub

    Private Sub moUndo_SnapShotRolledBack(ByVal sender As Object, ByVal e As FENVEVIK.VisualScribe.Engine.UndoEventArgs) Handles moUndo.SnapShotRolledBack
        Try
            ' The document is reached through the definition's owning collection and template. If
            ' the definition was detached, this chain can throw, and the catch then forces a
            ' reinit.
            If e.SnapShot.Info.WillAlsoUndo(moSnapShot.Info, moVarDef.VarDefinitions.Template.Templates.Library.Document) Then
                mbInitRequired = True
            End If
        Catch ex As Exception
            ' VarDef is probably gone
            mbInitRequired = True
        End Try
    End Sub
    Private Sub moSnapShot_BeforeAutoRemove(ByVal sender As Object, ByVal e As System.EventArgs) Handles moSnapShot.BeforeAutoRemove
        Try
            moSnapShot = moUndo.GetSnapShot(moVarDef)
        Catch ex As Exception
            modError.ShowError(ex)
        End Try
    End Sub
    Private Sub moUndo_UndoComplete(ByVal sender As Object, ByVal e As System.EventArgs) Handles moUndo.UndoComplete
        Try
            If mbInitRequired Then
                mbInitRequired = False
                Try
                    ' When the definition cannot be resolved after the undo, the dialog closes and
                    ' skips both the refresh and the new snapshot.
                    moVarDef = CType(moSnapShot.Info.FindItem(moVarDef.VarDefinitions.Template.Templates.Library.Document), VarDefinition)
                Catch ex As Exception
                    Me.Close()
                    Exit Sub
                End Try
                pRefreshProperties()
            End If
            moSnapShot = moSnapShot.ProjectUndo.GetSnapShot(moVarDef)
        Catch ex As Exception
            modError.ShowError(ex)
        End Try
    End Sub
End Class
