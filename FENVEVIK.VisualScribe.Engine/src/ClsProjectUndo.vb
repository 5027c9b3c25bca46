Option Explicit On
Imports System.ComponentModel

''' <summary>
''' Maintains a collection of project state snapshots which can be used to implement 'Undo' functionality.
''' </summary>
<Description("Maintains a collection of project state snapshots which can be used to implement 'Undo' functionality.")> _
Public Class ProjectUndo

    Private mcolSnapshot As New Collection
    Private moDoc As Document
    Private moLastValidated As ProjectSnapShot
    Private mbAutoRemoving As Boolean

    ''' <summary>
    ''' Fired after all snapshots in the collection are cleared
    ''' </summary>
    <Description("Fired after all snapshots in the collection are cleared")> _
    Public Event SnapshotsCleared(ByVal sender As Object, ByVal e As EventArgs)
    ''' <summary>
    ''' Fired when a snapshot is added to the collection
    ''' </summary>
    <Description("Fired when a snapshot is added to the collection")> _
    Public Event SnapShotAdded(ByVal sender As Object, ByVal e As UndoEventArgs)
    ''' <summary>
    ''' Fired when a snapshot is removed from the collection
    ''' </summary>
    <Description("Fired when a snapshot is removed from the collection")> _
    Public Event SnapShotRemoved(ByVal sender As Object, ByVal e As UndoEventArgs)
    ''' <summary>
    ''' Fired when the project is rolled back to a particular snapshot
    ''' </summary>
    <Description("Fired when the project is rolled back to a particular snapshot")> _
    Public Event SnapShotRolledBack(ByVal sender As Object, ByVal e As UndoEventArgs)
    ''' <summary>
    ''' Fired when the number of validated snapshots changes
    ''' </summary>
    <Description("Fired when the number of validated snapshots changes")> _
    Public Event ValidCountChanged(ByVal sender As Object, ByVal e As EventArgs)
    ''' <summary>
    ''' Fired when a particular Undo operation completes
    ''' </summary>
    <Description("Fired when a particular Undo operation completes")> _
    Public Event UndoComplete(ByVal sender As Object, ByVal e As EventArgs)

    ''' <summary>
    ''' Fires the ValidCountChanged event
    ''' </summary>
    <Description("Fires the ValidCountChanged event")> _
    Protected Overridable Sub OnValidCountChanged(ByVal e As EventArgs)
        RaiseEvent ValidCountChanged(Me, e)
    End Sub

    ''' <summary>
    ''' Fires the SnapShotAdded event
    ''' </summary>
    <Description("Fires the SnapShotAdded event")> _
    Protected Overridable Sub OnSnapShotAdded(ByVal e As UndoEventArgs)
        RaiseEvent SnapShotAdded(Me, e)
    End Sub

    ''' <summary>
    ''' Fires the SnapShotRemoved event
    ''' </summary>
    <Description("Fires the SnapShotRemoved event")> _
    Protected Overridable Sub OnSnapShotRemoved(ByVal e As UndoEventArgs)
        RaiseEvent SnapShotRemoved(Me, e)
    End Sub

    ''' <summary>
    ''' Fires the SnapShotRolledBack event
    ''' </summary>
    <Description("Fires the SnapShotRolledBack event")> _
    Protected Overridable Sub OnSnapShotRolledBack(ByVal e As UndoEventArgs)
        RaiseEvent SnapShotRolledBack(Me, e)
    End Sub

    ''' <summary>
    ''' Fires the UndoComplete event
    ''' </summary>
    <Description("Fires the UndoComplete event")> _
    Protected Overridable Sub OnUndoComplete(ByVal e As System.EventArgs)
        RaiseEvent UndoComplete(Me, e)
    End Sub

    ''' <summary>
    ''' Fires the SnapshotsCleared event
    ''' </summary>
    <Description("Fires the SnapshotsCleared event")> _
    Protected Overridable Sub OnSnapshotsCleared(ByVal e As System.EventArgs)
        RaiseEvent SnapshotsCleared(Me, e)
    End Sub

    ''' <summary>
    ''' Specifies which part of an Element is encapsulated in a Snapshot.
    ''' </summary>
    <Description("Specifies which part of an Element is encapsulated in a Snapshot.")> _
    Public Enum ElementSnapShotType
        ''' <summary>
        ''' The whole element is encapsulated.
        ''' </summary>
        <Description("The whole element is encapsulated.")> _
        WholeElement
        ''' <summary>
        ''' Only the Properties of the element are encapsulated.
        ''' </summary>
        <Description("Only the Properties of the element are encapsulated.")> _
        Properties
        ''' <summary>
        ''' Only the Element name is encapsulated.
        ''' </summary>
        <Description("Only the Element name is encapsulated.")> _
        Name
    End Enum

    ''' <summary>
    ''' Creates a new instance
    ''' </summary>
    ''' <param name="voDoc">The document object for which to peform Undo functionality.</param>
    <Description("Creates a new instance")> _
    Public Sub New(<Description("The document object for which to peform Undo functionality")> ByVal voDoc As Document)
        moDoc = voDoc
    End Sub

    Private Sub pValidCountClear()
        mnValidCount = 0
        OnValidCountChanged(EventArgs.Empty)
    End Sub

    Private Sub pValidCountDec()
        mnValidCount = mnValidCount - 1
        OnValidCountChanged(EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' ValidCount is a running counter kept by these three methods, not recounted from the
    ''' collection. Each change raises ValidCountChanged.
    ''' </summary>
    Friend Sub fValidCountInc()
        mnValidCount = mnValidCount + 1
        OnValidCountChanged(EventArgs.Empty)
    End Sub

    Friend Property LastValidated() As ProjectSnapShot
        Get
            LastValidated = moLastValidated
        End Get
        Set(ByVal Value As ProjectSnapShot)
            moLastValidated = Value
        End Set
    End Property

    ''' <summary>
    ''' Creates a snapshot of the state of the specified library
    ''' </summary>
    ''' <param name="voLibrary">The Library of which to take a snapshot.</param>
    ''' <returns>The new Snapshot object</returns>
    <Description("Creates a snapshot of the state of the specified library")> _
    Public Function GetSnapShot(<Description("The Library of which to take a snapshot")> ByVal voLibrary As Library) As ProjectSnapShot
        pCheckDoc(voLibrary.Document)
        Return poInitSnapShot(New ProjectSnapShot(voLibrary, Me))
    End Function

    ''' <summary>
    ''' Creates a snapshot of the state of the specified Elements collection
    ''' </summary>
    ''' <param name="voElements">The Elements collection of which to take a snapshot.</param>
    ''' <returns>The new Snapshot object</returns>
    <Description("Creates a snapshot of the state of the specified Elements collection")> _
    Public Function GetSnapShot(<Description("The Elements collection of which to take a snapshot")> ByVal voElements As Elements) As ProjectSnapShot
        pCheckDoc(voElements.Document)
        Return poInitSnapShot(New ProjectSnapShot(voElements, Me))
    End Function

    ''' <summary>
    ''' Creates a snapshot of the state of the specified element
    ''' </summary>
    ''' <param name="voElement">The Element of which to take a snapshot.</param>
    ''' <param name="vnType">the part of the Element to take a snapshot of</param>
    ''' <returns>The new Snapshot object</returns>
    <Description("Creates a snapshot of the state of the specified element")> _
    Public Function GetSnapShot(<Description("The Element of which to take a snapshot")> ByVal voElement As Element, <Description("the part of the Element to take a snapshot of")> ByVal vnType As ElementSnapShotType) As ProjectSnapShot
        pCheckDoc(voElement.Document)
        Return poInitSnapShot(New ProjectSnapShot(voElement, vnType, Me))
    End Function

    ''' <summary>
    ''' Creates a snapshot of the state of the specified document
    ''' </summary>
    ''' <param name="voDocument">The Document of which to take a snapshot.</param>
    ''' <returns>The new Snapshot object</returns>
    <Description("Creates a snapshot of the state of the specified document")> _
    Public Function GetSnapShot(<Description("The Document of which to take a snapshot")> ByVal voDocument As Document) As ProjectSnapShot
        pCheckDoc(voDocument)
        Return poInitSnapShot(New ProjectSnapShot(voDocument, Me))
    End Function

    ''' <summary>
    ''' Creates a snapshot of the state of the specified variable definition
    ''' </summary>
    ''' <param name="voVarDef">The Variable definition of which to take a snapshot.</param>
    ''' <returns>The new Snapshot object.</returns>
    <Description("Creates a snapshot of the state of the specified variable definition")> _
    Public Function GetSnapShot(<Description("The Variable definition of which to take a snapshot")> ByVal voVarDef As VarDefinition) As ProjectSnapShot
        ' A variable definition's document is reached through its template and library.
        pCheckDoc(voVarDef.VarDefinitions.Template.Templates.Library.Document)
        Return poInitSnapShot(New ProjectSnapShot(voVarDef, Me))
    End Function

    ''' <summary>
    ''' Creates a snapshot of the state of the specified script template
    ''' </summary>
    ''' <param name="voTemplate">The Script template of which to take a snapshot.</param>
    ''' <returns>The new Snapshot object</returns>
    <Description("Creates a snapshot of the state of the specified script template")> _
    Public Function GetSnapShot(<Description("The Script template of which to take a snapshot")> ByVal voTemplate As ScriptTemplate) As ProjectSnapShot
        pCheckDoc(voTemplate.Templates.Library.Document)
        Return poInitSnapShot(New ProjectSnapShot(voTemplate, Me))
    End Function

    Private Function poInitSnapShot(ByVal voSnapShot As ProjectSnapShot) As ProjectSnapShot
        ' sKey is the collection key; a duplicate key makes Add throw before SnapShotAdded is
        ' raised.
        mcolSnapshot.Add(voSnapShot, voSnapShot.sKey)
        OnSnapShotAdded(New UndoEventArgs(voSnapShot))
        Return voSnapShot
    End Function

    ''' <summary>
    ''' Returns the first validated snapshot in the list that can be 'undone'.
    ''' </summary>
    ''' <returns>The snapshot object</returns>
    ''' <remarks>This method is not used internally.</remarks>
    <Description("Returns the first validated snapshot in the list that can be 'undone'.")> _
    Public Function DefaultUndo() As ProjectSnapShot
        Dim nIdx As Integer
        Dim oChk As ProjectSnapShot
        ' Searches newest first. oChk is reset on each unvalidated item, so Nothing is returned
        ' when no validated snapshot exists, including for an empty collection.
        For nIdx = mcolSnapshot.Count To 1 Step -1
            oChk = CType(mcolSnapshot(nIdx), ProjectSnapShot)
            If oChk.Validated Then Exit For
            oChk = Nothing
        Next
        DefaultUndo = oChk
    End Function

    ''' <summary>
    ''' Called before a snapshot is validated. The unvalidated snapshots taken before it, back to
    ''' the previous validated one, are discarded. Nothing is removed if the snapshot is not in this
    ''' collection.
    ''' </summary>
    Friend Sub fAboutToValidate(ByVal voSnapShot As ProjectSnapShot)
        Dim colToRemove As New Collection
        If voSnapShot.ProjectUndo Is Me Then
            Dim nIdx As Integer
            Dim nIdx2 As Integer
            Dim oChk As ProjectSnapShot
            For nIdx = mcolSnapshot.Count To 1 Step -1
                oChk = CType(mcolSnapshot(nIdx), ProjectSnapShot)
                If oChk Is voSnapShot Then Exit For
            Next
            If oChk Is voSnapShot Then
                ' Candidates are gathered first because removing while indexing would shift the
                ' positions still to be read.
                For nIdx2 = nIdx - 1 To 1 Step -1
                    oChk = CType(mcolSnapshot.Item(nIdx2), ProjectSnapShot)
                    If oChk.Validated Then Exit For
                    colToRemove.Add(oChk)
                Next
                For Each oChk In colToRemove
                    Try
                        mbAutoRemoving = True
                        oChk.fOnBeforeAutoRemove()
                        ' Validated is checked again after fOnBeforeAutoRemove, so a snapshot
                        ' validated during that call is kept.
                        If Not oChk.Validated Then pRemove(oChk, True)
                        mbAutoRemoving = False
                    Catch ex As Exception
                        mbAutoRemoving = False
                        Throw ex
                    End Try
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Removes the specified Snapshot from the collection.
    ''' </summary>
    ''' <param name="voSnapShot">The Snapshot to be removed.</param>
    <Description("Removes the specified Snapshot from the collection.")> _
    Public Sub Remove(<Description("The Snapshot to be removed.")> ByVal voSnapShot As ProjectSnapShot)
        Dim bOwned As Boolean = voSnapShot.ProjectUndo Is Me
        pRemove(voSnapShot, False)
        ' The valid count only moves for validated snapshots owned by this list.
        If bOwned And voSnapShot.Validated Then pValidCountDec()
    End Sub

    Private Sub pRemove(ByVal voSnapShot As ProjectSnapShot, ByVal vbForce As Boolean)
        If voSnapShot.ProjectUndo Is Me Then
            ' Only forced removals may run while an automatic removal is in progress, so a public
            ' Remove from inside a removal callback throws here.
            If Not vbForce And mbAutoRemoving Then
                Throw New ApplicationException("Unable to Remove a SnapShot while Creating a new Snapshot")
            End If
            ' Errors are ignored, so removing a key no longer in the collection is silent.
            ' Comparing counts makes SnapShotRemoved fire only when something was actually
            ' removed.
            On Error Resume Next
            Dim nCount As Integer
            nCount = mcolSnapshot.Count
            mcolSnapshot.Remove(voSnapShot.sKey)
            ' With ownership cleared, later pRemove calls with this snapshot do nothing and Undo
            ' refuses it.
            voSnapShot.fProjectUndo = Nothing
            On Error GoTo 0
            If nCount > mcolSnapshot.Count Then
                OnSnapShotRemoved(New UndoEventArgs(voSnapShot))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Clears the collection of all SnapShots.
    ''' </summary>
    <Description("Clears the collection of all SnapShots.")> _
    Public Sub Clear()
        Dim colToRemove As New Collection
        Dim oItem As ProjectSnapShot
        ' Copied first because the removal loop below changes mcolSnapshot, which cannot be
        ' enumerated while it is modified.
        For Each oItem In mcolSnapshot
            colToRemove.Add(oItem)
        Next
        For Each oItem In colToRemove
            ' Forced removal bypasses the mbAutoRemoving guard.
            oItem.fOnBeforeAutoRemove()
            pRemove(oItem, True)
        Next
        moLastValidated = Nothing
        ' The count is reset outright rather than decremented per snapshot.
        pValidCountClear()
        OnSnapshotsCleared(New System.EventArgs)
    End Sub

    Private mnValidCount As Integer = 0

    ''' <summary>
    ''' Returns the number of validated snapshot objects in the current collection
    ''' </summary>
    ''' <value>The number of validated snapshot objects in the current collection</value>
    <Description("Returns the number of validated snapshot objects in the current collection")> _
    Public ReadOnly Property ValidCount()
        Get
            ValidCount = mnValidCount
        End Get
    End Property

    ''' <summary>
    ''' Returns the number of snapshot objects in the current collection
    ''' </summary>
    ''' <value>The number of snapshot objects in the current collection</value>
    <Description("Returns the number of snapshot objects in the current collection")> _
    Public ReadOnly Property Count() As Integer
        Get
            Count = mcolSnapshot.Count
        End Get
    End Property

    ''' <summary>
    ''' Returns the specified SnapShot in the collection.
    ''' </summary>
    ''' <param name="vnIndex">The (1-based) index into the collection.</param>
    <Description("Returns the specified SnapShot in the collection.")> _
    Public Function Item(<Description("The (1-based) index into the collection.")> ByVal vnIndex As Integer) As ProjectSnapShot
        ' The index is 1-based, as with the Visual Basic Collection.
        Item = CType(mcolSnapshot.Item(vnIndex), ProjectSnapShot)
    End Function

    Private Sub pCheckDoc(ByVal voDoc As Document)
        ' Snapshots can only be taken of items whose owning document is the one given to the
        ' constructor.
        If voDoc IsNot moDoc Then
            Err.Raise(-2147221504, , "Item does not belong to this Document")
        End If
    End Sub

    ''' <summary>
    ''' Rolls back any changes made after the specified SnapShot was taken.
    ''' </summary>
    ''' <param name="voSnapShot">The Snapshot to roll back to.</param>
    <Description("Rolls back any changes made after the specified SnapShot was taken.")> _
    Public Sub Undo(<Description("The Snapshot to roll back to.")> ByVal voSnapShot As ProjectSnapShot)
        Dim colUndo As New Collection
        ' Cleared before the checks, so it is reset even when the undo is refused.
        moLastValidated = Nothing
        If Not voSnapShot.Validated Then
            Throw New ApplicationException("Unable to undo - Project Snapshot not validated")
        ElseIf voSnapShot.ProjectUndo IsNot Me Then
            Throw New ApplicationException("Unable to undo - Project Snapshot does not belong to this project")
        End If
        Dim nIdx As Integer
        Dim nIdx2 As Integer
        Dim oChk As ProjectSnapShot
        Dim oChk2 As ProjectSnapShot
        Dim oChk3 As ProjectSnapShot
        ' Walks from the newest snapshot back to the target, collecting validated snapshots newest
        ' first. Unvalidated snapshots are never rolled back themselves, but are still removed
        ' below.
        For nIdx = mcolSnapshot.Count To 1 Step -1
            oChk3 = CType(mcolSnapshot(nIdx), ProjectSnapShot)
            If oChk3.Validated Then
                Select Case oChk3.Info.Type
                    ' An older whole-document snapshot restores everything the newer ones would,
                    ' so the collected list is discarded and restarted with it.
                    Case SnapShotType.Document
                        colUndo = New Collection
                    Case Else
                        nIdx2 = 1
                        While nIdx2 <= colUndo.Count
                            oChk = CType(colUndo(nIdx2), ProjectSnapShot)
                            ' A newer collected snapshot is dropped when this older one's rollback
                            ' already covers it, so each state is restored once, from the oldest
                            ' covering snapshot.
                            If oChk3.Info.WillAlsoUndo(oChk.Info, moDoc) Then
                                colUndo.Remove(nIdx2)
                                ' Collection.Remove shifts later items down by one; stepping back
                                ' keeps the next item from being skipped.
                                nIdx2 = nIdx2 - 1
                            End If
                            nIdx2 = nIdx2 + 1
                        End While
                End Select
                colUndo.Add(oChk3, oChk3.sKey)
            End If
            ' The target is collected before the loop stops, so it is always the last snapshot
            ' rolled back.
            If voSnapShot Is oChk3 Then Exit For
        Next
        Dim coltoRemove As Collection
        While colUndo.Count > 0
            oChk3 = CType(colUndo(1), ProjectSnapShot)
            colUndo.Remove(1)
            ' Snapshots are rolled back newest first, so each later, older rollback overwrites the
            ' state left by the one before.
            oChk3.Rollback()
            nIdx = mcolSnapshot.Count
            coltoRemove = New Collection
            ' Every snapshot from the newest down to and including the one just rolled back is
            ' dropped. They are gathered first so removal does not shift the indexes still being
            ' read.
            Do
                oChk2 = CType(mcolSnapshot(nIdx), ProjectSnapShot)
                coltoRemove.Add(oChk2)
                nIdx = nIdx - 1
            Loop Until oChk2 Is oChk3
            For Each oChk2 In colToRemove
                ' While set, any non-forced Remove issued from fOnBeforeAutoRemove throws instead
                ' of altering the collection mid-loop. It is cleared again before an exception is
                ' rethrown.
                mbAutoRemoving = True
                Try
                    oChk2.fOnBeforeAutoRemove()
                    pRemove(oChk2, True)
                    mbAutoRemoving = False
                Catch ex As Exception
                    mbAutoRemoving = False
                    Throw ex
                End Try
                ' ValidCount drops by one for each validated snapshot removed here.
                If oChk2.Validated Then pValidCountDec()
            Next
            moLastValidated = Nothing
            OnSnapShotRolledBack(New UndoEventArgs(oChk3))
        End While
        ' Runs once after all rollbacks, so root properties and the refresh reflect only the final
        ' state.
        moDoc.fSyncRootProperties()
        moDoc.Refresh()
        OnUndoComplete(EventArgs.Empty)
    End Sub

End Class

''' <summary>
''' Provides information about a particular snapshot during an Undo event.
''' </summary>
<Description("Provides information about a particular snapshot during an Undo event.")> _
Public Class UndoEventArgs
    Inherits System.EventArgs

    ''' <summary>
    ''' The snapshot involved in the Undo operation.
    ''' </summary>
    <Description("The snapshot involved in the Undo operation.")> _
    Public SnapShot As ProjectSnapShot

    ''' <summary>
    ''' Creates a new instance.
    ''' </summary>
    ''' <param name="voSnapshot">The snapshot involved in the Undo operation.</param>
    <Description("Creates a new instance.")> _
    Public Sub New(<Description("The snapshot involved in the Undo operation.")> ByVal voSnapshot As ProjectSnapShot)
        SnapShot = voSnapshot
    End Sub
End Class
