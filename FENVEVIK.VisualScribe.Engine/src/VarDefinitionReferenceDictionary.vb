''' <summary>
''' Stores VarDefinitionReference objects by string key and reports changes as events that carry the
''' affected key. ItemAdded is raised after an item is stored and ItemRemoved after it is deleted.
''' RefKeyChanged is raised when a stored reference's key changes. Add subscribes to each
''' reference's RefKeyChanged and Remove unsubscribes, so only references currently held are
''' forwarded. NodeReferenceDictionary handles ItemAdded and ItemRemoved to keep its own entries
''' matched.
''' </summary>
<System.ComponentModel.Description("A dictionary of VarDefinitionReference objects.")> _
Public Class VarDefinitionReferenceDictionary
    Inherits DictionaryBase

    <System.ComponentModel.Description("Provides Reference Key information during an event.")> _
    Public Class VarDefRefEventArgs
        Inherits EventArgs
        Private msKey As String
        Public Sub New(ByVal vsKey As String)
            msKey = vsKey
        End Sub
        Public ReadOnly Property Key() As String
            Get
                Return msKey
            End Get
        End Property
    End Class

    <System.ComponentModel.Description("Fired when an object is added to the dictionary.")> _
    Public Event ItemAdded(ByVal sender As Object, ByVal e As VarDefRefEventArgs)

    <System.ComponentModel.Description("Fired when an object is removed from the dictionary.")> _
    Public Event ItemRemoved(ByVal sender As Object, ByVal e As VarDefRefEventArgs)

    <System.ComponentModel.Description("Fired when the .ReferenceKey of an item in the dictionary changes.")> _
    Public Event RefKeyChanged(ByVal sender As Object, ByVal e As VarDefRefEventArgs)

    <System.ComponentModel.Description("Adds a Reference to the dictionary.")> _
    Public Sub Add( _
                <System.ComponentModel.Description("The Reference to add.")> ByVal voVarRef As VarDefinitionReference, _
                  <System.ComponentModel.Description("The key to store against.")> ByVal vsKey As String)

        ' Dictionary.Add throws on a duplicate key before the handler is attached or the event is
        ' raised, so a failed add leaves no subscription behind.
        Me.Dictionary.Add(vsKey, voVarRef)
        AddHandler voVarRef.RefKeyChanged, AddressOf VarDef_RefKeyChanged
        RaiseEvent ItemAdded(Me, New VarDefRefEventArgs(vsKey))
    End Sub

    <System.ComponentModel.Description("Returns the specified Reference.")> _
    Public Function Item( _
                               <System.ComponentModel.Description("The key of the Reference.")> ByVal vsKey As String) As VarDefinitionReference
        Return CType(Me.Dictionary.Item(vsKey), VarDefinitionReference)
    End Function

    <System.ComponentModel.Description("Removes a Reference from the dictionary.")> _
    Public Shadows Sub Remove( _
                        <System.ComponentModel.Description("The Key to remove.")> ByVal vsKey As String)
        Dim loVarRef As VarDefinitionReference
        ' An unknown key is ignored and raises no event.
        If Me.Dictionary.Contains(vsKey) Then
            loVarRef = Me.Item(vsKey)
            RemoveHandler loVarRef.RefKeyChanged, AddressOf VarDef_RefKeyChanged
            Me.Dictionary.Remove(vsKey)
            RaiseEvent ItemRemoved(Me, New VarDefRefEventArgs(vsKey))
        End If
    End Sub

    <System.ComponentModel.Description("Saves each Reference item in the Dictionary.")> _
    Public Sub Save()
        Dim loEnum As System.Collections.IDictionaryEnumerator
        Dim loDict As DictionaryEntry
        Dim loVarRef As VarDefinitionReference
        ' Saves the items in the Hashtable's enumeration order, which is not the order they were
        ' added.
        loEnum = Me.GetEnumerator
        While loEnum.MoveNext
            loDict = loEnum.Current
            loVarRef = CType(loDict.Value, VarDefinitionReference)
            loVarRef.Save()
        End While
    End Sub

    ''' <summary>
    ''' Finds the sender's key by comparing stored references by identity; the scan stops at the
    ''' first match, so a reference stored under two keys reports only one of them.
    ''' </summary>
    Private Sub VarDef_RefKeyChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim loEnum As System.Collections.IDictionaryEnumerator
        Dim loDict As DictionaryEntry

        loEnum = Me.GetEnumerator
        While loEnum.MoveNext
            loDict = loEnum.Current
            If loDict.Value Is sender Then
                RaiseEvent RefKeyChanged(Me, New VarDefRefEventArgs(CStr(loDict.Key)))
                Exit While
            End If
        End While
    End Sub

End Class
