''' <summary>
''' Keeps an ordered list of DropDownItem entries plus a LookupDictionary keyed by each entry's
''' sText, so entries can be fetched by index or by text. An entry with duplicate text still joins
''' the list, but lookup by text returns the first one.
''' </summary>
Public Class DropDownItems
    Inherits System.Collections.CollectionBase

    Private mcolLookup As New LookupDictionary

    Public Sub Add(ByVal voDropDownItem As DropDownItem)
        List.Add(voDropDownItem)
        On Error Resume Next
        mcolLookup.Add(voDropDownItem, voDropDownItem.sText)
    End Sub

    Public Function Item(ByVal vnIndex As Integer) As DropDownItem
        Return CType(List(vnIndex), DropDownItem)
    End Function

    Public Function Item(ByVal vsItemText As String) As DropDownItem
        Return CType(mcolLookup.Item(vsItemText), DropDownItem)
    End Function
End Class
