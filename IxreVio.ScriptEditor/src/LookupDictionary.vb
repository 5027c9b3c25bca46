''' <summary>
''' Maps keys to objects over the base dictionary. Add takes the object first and the key second,
''' which is the reverse of Dictionary.Add. Item returns Nothing for a missing key, and Remove
''' ignores a missing key. Add throws on an existing key, and DropDownItems suppresses that error.
''' </summary>
<System.ComponentModel.Description("Maintains a simple object-based lookup dictionary")> _
Friend Class LookupDictionary
    Inherits System.Collections.DictionaryBase

    <System.ComponentModel.Description("Adds a key/value object pair to the list.")> _
    Public Sub Add(<System.ComponentModel.Description("The object to be stored in the list")> ByVal voObject As Object, <System.ComponentModel.Description("They key to store it against")> ByVal voKey As Object)
        Dictionary.Add(voKey, voObject)
    End Sub

    <System.ComponentModel.Description("Returns to object corresponding to the specified key")> _
    Public Function Item(ByVal voKey As Object) As Object
        Return Dictionary(voKey)
    End Function

    <System.ComponentModel.Description("Removes the object corresponding the the specified key from the dictionary")> _
    Public Sub Remove(ByVal voKey As Object)
        Dictionary.Remove(voKey)
    End Sub

    Public Function Contains(ByVal voKey As Object) As Boolean
        Return Dictionary.Contains(voKey)
    End Function
End Class
