''' <summary>
''' Edit control of a 'DataBase Connection' property: the button opens frmGetDBConnection to
''' choose the connection of the element's property node.
''' </summary>
Public Class ucOLEDBEdit
    Inherits Utility.ucButtonAndText

    Public Overrides Sub TEOnButtonClick()
        Dim loNode As Engine.Node = moElem.PropertyNode(moVar.Name)
        Dim loForm As New frmGetDBConnection
        If loForm.Connect(CType(loNode.ValueObject, DBConnectionInfo), loNode) IsNot Nothing Then
            OnDataChanged()
        End If
    End Sub

    Public Overrides Function TEButtonToolText() As String
        Return "Selects the Database Connection"
    End Function

End Class
