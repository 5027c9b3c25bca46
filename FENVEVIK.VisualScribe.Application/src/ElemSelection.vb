' Holds the currently selected Element objects in the list that CollectionBase provides. Add,
' Remove and Contains pass straight through to that list. SingleElem treats the collection as a
' one-item selection: reading it yields an element only when exactly one is held, and assigning it
' replaces the whole selection. ElementKeys gives each held element's Key, in list order.
Imports FENVEVIK.VisualScribe.Engine

Friend Class ElemSelection
    Inherits CollectionBase

    Public Sub Add(ByVal voElement As Element)
        List.Add(voElement)
    End Sub

    Public Function Contains(ByVal voElement As Element) As Boolean
        Contains = List.Contains(voElement)
    End Function

    Public Sub Remove(ByVal voElement As Element)
        List.Remove(voElement)
    End Sub

    Public Function IsSingleSelect() As Boolean
        Return (Count = 1)
    End Function

    Public Property SingleElem() As Element

        Get
            If IsSingleSelect() Then
                ' Index 0 is read only after IsSingleSelect confirms Count is exactly 1. With zero
                ' or several elements the getter yields Nothing.
                SingleElem = CType(List(0), Element)
            Else
                SingleElem = Nothing
            End If
        End Get
        Set(ByVal Value As Element)
            ' Clearing first means that assigning Nothing leaves the selection empty rather than
            ' keeping the old items.
            Clear()
            If (Value IsNot Nothing) Then List.Add(Value)
        End Set

    End Property

    Public Function ElementKeys() As String()
        Dim loArrList As New ArrayList()
        For Each loElem As Element In Me
            loArrList.Add(loElem.Key)
        Next
        ' ToArray with the String type builds a typed array, and an empty selection gives an empty
        ' array.
        ElementKeys = CType(loArrList.ToArray(GetType(String)), String())
    End Function

    Public Function Item(ByVal vnIndex As Integer) As Element
        Item = CType(List(vnIndex), Element)
    End Function

    Public Function IsSelected(ByVal voElement As Element) As Boolean
        IsSelected = List.Contains(voElement)
    End Function

End Class
