<System.ComponentModel.Description("Maintains a simple object-based lookup dictionary")> _
Public Class LookupDictionary
    Inherits System.Collections.DictionaryBase

    <System.ComponentModel.Description("Adds a key/value object pair to the list.")> _
    Public Sub Add(ByVal voObject As Object, ByVal voKey As Object)
        Dictionary.Add(voKey, voObject)
    End Sub

    ''' <summary>A missing key returns Nothing.</summary>
    Public Function Item(ByVal voKey As Object) As Object
        Return Dictionary(voKey)
    End Function

    Public Sub Remove(ByVal voKey As Object)
        Dictionary.Remove(voKey)
    End Sub

    Public Function Contains(ByVal voKey As Object) As Boolean
        Return Dictionary.Contains(voKey)
    End Function
End Class
