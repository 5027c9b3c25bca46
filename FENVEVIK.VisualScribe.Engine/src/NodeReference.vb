' Resolves a variable-definition reference to a concrete Node relative to an element, and caches
' each result by the key of the element it was resolved against. FindNodeRef picks a starting
' element, and poGetNodeRef either returns the cached Node or searches with the element's
' FindNode. That search can be narrowed by a type node taken from the variable definition of the
' dictionary that holds this reference. When the wrapped reference's key changes, RefKeyChanged
' clears the cache, so later lookups search again.
Imports System

<System.ComponentModel.Description("Provides a reference to a Node.")> _
Public Class NodeReference

    Private WithEvents moVarRef As VarDefinitionReference
    Private moBelongsTo As ParserValueObject
    ''' <summary>
    ''' Cache of resolved Nodes keyed by the context element's Key, holding at most one entry for
    ''' each element this reference has been resolved against.
    ''' </summary>
    Private mcolNodes As New Collection
    ''' <summary>
    ''' Assigned by NodeReferenceDictionary.Add and cleared when the entry is removed; poGetNodeRef
    ''' reads its owner's variable definition to narrow the search.
    ''' </summary>
    Private mcolParentCollection As NodeReferenceDictionary

    Friend Sub New(ByVal voVarRef As VarDefinitionReference, ByVal voBelongsTo As ParserValueObject)
        Me.moVarRef = voVarRef
        Me.moBelongsTo = voBelongsTo
    End Sub

    <System.ComponentModel.Description("Creates a null NodeReference object.")> _
    Public Shared Function Empty( _
                             <System.ComponentModel.Description("The display name of the new object.")> ByVal vsDisplayName As String, _
                             <System.ComponentModel.Description("The Value object to which this NodeReference belongs.")> ByVal voBelongsTo As ParserValueObject) As NodeReference
        ' With an empty reference key, any lookup that misses the cache throws
        ' NullReferenceException until a key is set on the reference.
        Return New NodeReference(New VarDefinitionReference("", vsDisplayName), voBelongsTo)
    End Function

    Friend Property fParentCollection() As NodeReferenceDictionary
        Get
            Return mcolParentCollection
        End Get
        Set(ByVal Value As NodeReferenceDictionary)
            mcolParentCollection = Value
        End Set
    End Property

    <System.ComponentModel.Description("Creates a clone of the current NodeReference.")> _
    Public Function Clone() As NodeReference
        ' Copies the key and display name into a new VarDefinitionReference, so the clone has its
        ' own cache and key-change events; the parent collection is not copied, so the clone can
        ' be added to a dictionary.
        Dim loVarRef As New VarDefinitionReference(Me.VarDefinitionReference.ReferenceKey, Me.VarDefinitionReference.DisplayName)
        Return New NodeReference(loVarRef, moBelongsTo)
    End Function


    <System.ComponentModel.Description("Creates a new instance")> _
    Public Shared Function Create( _
        <System.ComponentModel.Description("The VarDefinitionReference object to be resolved")> ByVal voVarRef As VarDefinitionReference, _
    <System.ComponentModel.Description("The Value object to which this NodeReference belongs.")> ByVal voBelongsTo As ParserValueObject) As Object
        Dim loNodeRef As Object
        loNodeRef = New NodeReference(voVarRef, voBelongsTo)
        Return loNodeRef
    End Function

    <System.ComponentModel.Description("Returns the underlying VarReference which provides the reference information.")> _
    Public ReadOnly Property VarDefinitionReference() As VarDefinitionReference
        Get
            Return Me.moVarRef
        End Get
    End Property

    <System.ComponentModel.Description("Search for the Node being referenced.")> _
    Public Function FindNodeRef() As Node
        Dim loContext As Element
        Dim loNode As Node

        ' When the reference is defined in the owning element's template, it resolves against the
        ' owning element; otherwise it resolves against the value's context element.
        If Me.VarDefinitionReference.IsInTemplate(Me.moBelongsTo.BelongsToElement.Template) Then
            loContext = Me.moBelongsTo.BelongsToElement
        Else
            loContext = Me.moBelongsTo.ContextElement
        End If
        loNode = Me.poGetNodeRef(loContext)
        If loNode Is Nothing Then
            ' Retries against the owning element only when the first lookup used a different
            ' element, which avoids repeating an identical search.
            If loContext IsNot Me.moBelongsTo.BelongsToElement Then
                loNode = Me.poGetNodeRef(Me.moBelongsTo.BelongsToElement)
            End If
        End If

        If loNode Is Nothing Then
            Throw New ApplicationException(Me.VarDefinitionReference.DisplayName & " not found.")
        End If

        Return loNode
    End Function

    Private Function poGetNodeRef(ByVal voContextElem As Element) As Node
        Dim loNode As Node

        Try
            ' Collection.Item throws on a missing key, so the catch turns a cache miss into
            ' Nothing.
            loNode = CType(Me.mcolNodes.Item(voContextElem.Key), Node)
        Catch ex As Exception
            loNode = Nothing
        End Try

        If loNode Is Nothing Then

            If Me.VarDefinitionReference.ReferenceKey = "" Then
                Throw New NullReferenceException(Me.VarDefinitionReference.DisplayName & " not yet specified.")
            End If
            Dim loTypeNode As Node
            Dim loVarRef As VarDefinition
            Try
                ' If the parent collection, its owner or the definition lookup fails, the
                ' exception is swallowed and loTypeNode stays Nothing, leaving the search
                ' unrestricted by type.
                loVarRef = Me.mcolParentCollection.foBelongsTo.foVarDefinition
                If loVarRef IsNot Nothing Then
                    loTypeNode = voContextElem.Node(loVarRef.Name, loVarRef.DefType)
                End If

            Catch ex As Exception

            End Try

            Dim loNameResolver As NameResolver = _
                        voContextElem.FindNode("", Me.VarDefinitionReference.ReferenceKey, True, loTypeNode)
            loNode = loNameResolver.oNode
            If loNode IsNot Nothing Then
                ' Only successful results are cached, so a reference that is not found is searched
                ' for again on every call.
                mcolNodes.Add(loNode, voContextElem.Key)
            End If
        End If

        Return loNode
    End Function

    Private Sub moVarRef_RefKeyChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles moVarRef.RefKeyChanged
        ' Replacing the collection drops every cached Node, because results found under the old
        ' key no longer apply.
        mcolNodes = New Collection
    End Sub

End Class
