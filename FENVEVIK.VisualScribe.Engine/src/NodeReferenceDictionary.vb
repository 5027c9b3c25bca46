' Holds one NodeReference for each key of a VarDefinitionReferenceDictionary, and every reference
' belongs to the same value object. The first constructor wraps the existing definition
' references. The ItemAdded and ItemRemoved handlers then keep the two dictionaries in step. Add
' links each reference back to this dictionary through fParentCollection, which NodeReference uses
' to find the owner's variable definition, and removal clears that link.
Imports System


<System.ComponentModel.Description("Provides a dictionary of Node Reference objects.")> _
Public Class NodeReferenceDictionary
    Inherits DictionaryBase

    Private WithEvents moVarDefs As VarDefinitionReferenceDictionary
    Private moBelongsTo As ParserValueObject

    Friend Sub New(ByVal voVarDefDictionary As VarDefinitionReferenceDictionary, ByVal voBelongsTo As ParserValueObject)
        Dim loEnum As System.Collections.IDictionaryEnumerator
        Dim loDict As DictionaryEntry
        Dim loNode As NodeReference

        moBelongsTo = voBelongsTo
        moVarDefs = voVarDefDictionary

        ' A Nothing dictionary produces an empty collection with no event subscription.
        If voVarDefDictionary IsNot Nothing Then
            loEnum = voVarDefDictionary.GetEnumerator
            While loEnum.MoveNext
                loDict = loEnum.Current
                loNode = New NodeReference(CType(loDict.Value, VarDefinitionReference), voBelongsTo)
                Me.Add(loNode, CStr(loDict.Key))
            End While
        End If
    End Sub

    Friend Sub New(ByVal voBelongsTo As ParserValueObject)
        moBelongsTo = voBelongsTo
    End Sub

    Friend Function foBelongsTo() As ParserValueObject
        Return moBelongsTo
    End Function

    <System.ComponentModel.Description("Adds a Node Reference to the dictionary.")> _
    Public Sub Add( _
                <System.ComponentModel.Description("The Node Reference to add.")> _
                ByVal voNodeRef As NodeReference, _
                <System.ComponentModel.Description("The key to store against.")> _
                    ByVal vsKey As String)

        ' A NodeReference can belong to at most one dictionary; Clone provides an unlinked copy
        ' that can be added elsewhere.
        If voNodeRef.fParentCollection IsNot Nothing Then
            Throw New AlreadyInCollectionException("Node Reference is already a member of a Node Reference collection")
        End If

        ' Assigning through Item replaces an existing entry for the same key instead of throwing.
        Me.Dictionary.Item(vsKey) = voNodeRef
        ' Set variableRef's parent collection
        voNodeRef.fParentCollection = Me
    End Sub

    <System.ComponentModel.Description("Returns an Node Reference from the dictionary.")> _
    Public Function Item( _
                        <System.ComponentModel.Description("The key identifying the Node reference.")> _
                               ByVal vsKey As String) As NodeReference
        Return CType(Me.Dictionary.Item(vsKey), NodeReference)
    End Function

    Private Sub moVarDefs_ItemAdded(ByVal sender As Object, ByVal e As VarDefinitionReferenceDictionary.VarDefRefEventArgs) Handles moVarDefs.ItemAdded
        ' VarDefinitionReferenceDictionary raises ItemAdded after storing the item, so the new
        ' definition reference can already be fetched by its key here.
        Dim loNodeRef As New NodeReference(moVarDefs.Item(e.Key), moBelongsTo)
        Add(loNodeRef, e.Key)
    End Sub

    Private Sub moVarDefs_ItemRemoved(ByVal sender As Object, ByVal e As VarDefinitionReferenceDictionary.VarDefRefEventArgs) Handles moVarDefs.ItemRemoved
        pRemove(e.Key)
    End Sub

    Private Sub pRemove(ByVal vsKey As String)
        Dim loNodeRef As NodeReference
        ' Hashtable-backed Item returns Nothing for an unknown key, so removing a key that is not
        ' present does nothing.
        loNodeRef = CType(Me.Dictionary.Item(vsKey), NodeReference)
        If loNodeRef IsNot Nothing Then
            Me.Dictionary.Remove(vsKey)
            loNodeRef.fParentCollection = Nothing
        End If
    End Sub

End Class
