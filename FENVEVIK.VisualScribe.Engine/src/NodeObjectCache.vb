''' <summary>
''' Holds one entry of Document's node-object cache: the cached object plus the element, definition
''' and combined keys it was stored under.
''' </summary>
Class NodeObjectCache
    Public VarDefKey As String

    Public ElementKey As String

    Public ValueObject As Object

    Public ItemKey As String

    Public Sub New(ByVal voElement As Element, ByVal voVarDef As VarDefinition, ByVal vsKey As String, ByVal voObject As Object)
        VarDefKey = voVarDef.Key
        ElementKey = voElement.Key
        ValueObject = voObject
        ItemKey = vsKey
    End Sub
End Class
