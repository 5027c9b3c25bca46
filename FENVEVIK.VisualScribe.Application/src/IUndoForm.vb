''' <summary>
''' Exposes a read-only project snapshot and creates one from an undo object.
''' </summary>
Friend Interface IUndoForm
    ReadOnly Property Snapshot() As Engine.ProjectSnapShot

    Sub CreateSnapshot(ByVal voUndo As Engine.ProjectUndo)
End Interface 'IUndoForm
