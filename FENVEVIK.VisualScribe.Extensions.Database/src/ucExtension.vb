' Two controls customised through base-class hooks. The first is a checkbox table list limited to
' "DBTable" values. The second is a table display that casts a node's value through DBTable and
' FieldSelect and shows the resulting table.
Imports FENVEVIK.VisualScribe.Utility
Imports FENVEVIK.VisualScribe.Engine
Friend Class ucFieldTableList
  Inherits ucTableListCheckBoxes

  Protected Overrides Function DataTypeToShow() As String
    Return "DBTable"
  End Function

  Protected Overrides Function DisplayCaption() As String
    Return MyBase.DisplayCaption()
  End Function
End Class

Public Class ucFieldSelectDisplay
  Inherits ucTableDisplay

  Protected Overrides Sub GetTableData(ByVal voNode As Node, ByRef roTable As System.Data.DataTable)

    Dim oFieldSelect As New FieldSelect
    Dim oDBTable As New DBTable
    Dim oTableInfo As DBTableInfo = Nothing

    ' oTableInfo starts as Nothing and the next line reads its Table, so the result depends on
    ' CastDataFrom assigning it through the call.
    oDBTable.CastDataFrom(voNode.ValueObject(""), oFieldSelect, oTableInfo, voNode)
    roTable = oTableInfo.Table

  End Sub

End Class
