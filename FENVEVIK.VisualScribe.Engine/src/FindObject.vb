Imports System.ComponentModel

''' <summary>
''' The Finder: one keyed collection per FindObjectType. Items are read by key or by 1-based
''' index; a key or index not found gives Nothing. Parsers and template types are loaded once
''' from the extensions, so fClearProject leaves them in place.
''' </summary>
<Description("Provides Random access to all items within the current project")> _
Public Class FindObject

    Private mcolTypes As New Dictionary(Of FindObjectType, clsCollection)

    Private Function pcolType(ByVal vnType As FindObjectType) As clsCollection
        If Not mcolTypes.ContainsKey(vnType) Then mcolTypes.Add(vnType, New clsCollection)
        Return mcolTypes(vnType)
    End Function

    <Description("Returns the number of objects of the specified type")> _
    Default Public ReadOnly Property Item(ByVal vnType As FindObjectType) As Integer
        Get
            Return pcolType(vnType).Count
        End Get
    End Property

    <Description("Returns the object of the specified type, by key or by 1-based index; Nothing when not found")> _
    Default Public ReadOnly Property Item(ByVal vnType As FindObjectType, ByVal vvKey As Object) As Object
        Get
            Return pcolType(vnType).Item(vvKey)
        End Get
    End Property

    <Description("Returns the number of objects of the specified type")> _
    Public Function Count(ByVal vnType As FindObjectType) As Integer
        Return Item(vnType)
    End Function

    <Description("Returns the key of the object of the specified type at the 1-based index")> _
    Public Function Key(ByVal vnType As FindObjectType, ByVal vnIndex As Integer) As String
        Return pcolType(vnType).Key(vnIndex)
    End Function

    <Description("Returns the object of the specified type with the specified key; Nothing when not found")> _
    Public Function Find(ByVal vnType As FindObjectType, ByVal vsKey As String) As Object
        Return Item(vnType, vsKey)
    End Function

    <Description("Returns the object of the specified type with the specified full name (for a Parser, its data type name); Nothing when not found")> _
    Public Function FindObjectByFullName(ByVal vnType As FindObjectType, ByVal vsFullName As String) As Object
        Return Item(vnType, vsFullName)
    End Function

    Friend Sub fAdd(ByVal vnType As FindObjectType, ByVal vsKey As String, ByVal voObject As Object)
        pcolType(vnType).Add(voObject, vsKey)
    End Sub

    Friend Sub fRemove(ByVal vnType As FindObjectType, ByVal vsKey As String)
        pcolType(vnType).Remove(vsKey)
    End Sub

    Friend Sub fClearCollection(ByVal vnType As FindObjectType)
        pcolType(vnType).Clear()
    End Sub

    Friend Sub fClearProject()
        Dim lnType As FindObjectType
        For Each lnType In mcolTypes.Keys
            If lnType <> FindObjectType.fotParser AndAlso lnType <> FindObjectType.fotScriptTemplateType Then mcolTypes(lnType).Clear()
        Next
    End Sub

End Class
