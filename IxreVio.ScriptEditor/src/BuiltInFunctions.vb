''' <summary>
''' Keeps a set of names, each stored as both key and value. Add ignores duplicates, and Exists
''' reports whether looking up the name returns a value.
''' </summary>
Public Class BuiltInFunctions
    Inherits System.Collections.DictionaryBase

    Public Sub Add(ByVal vsBuiltInName As String)
        On Error Resume Next
        Dictionary.Add(vsBuiltInName, vsBuiltInName)
    End Sub

    Public Function Exists(ByVal vsBuiltInName As String) As Boolean
        On Error Resume Next
        Return Not (Dictionary(vsBuiltInName) Is Nothing)
    End Function
End Class
