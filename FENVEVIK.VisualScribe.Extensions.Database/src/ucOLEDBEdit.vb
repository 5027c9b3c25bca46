''' <summary>
''' Edit control of a 'DataBase Connection' property: the button opens frmGetDBConnection to
''' choose the connection of the element's property node.
''' </summary>
Public Class ucOLEDBEdit
    Inherits Utility.ucButtonAndText
    Implements Utility.IProjectPropertyTreeItem

    Public Overrides Sub TEOnButtonClick()
        Dim loNode As Engine.Node = moElem.PropertyNode(moVar.Name)
        Dim loForm As New frmGetDBConnection
        If loForm.Connect(CType(loNode.ValueObject, DBConnectionInfo), loNode) IsNot Nothing Then
            OnDataChanged()
            ' Announces the new connection, so the project tree lists its tables.
            CType(loNode.ValueObject, DBConnectionInfo).Save()
        End If
    End Sub

    ''' <summary>
    ''' A project property's node lists the connected database's tables and views under it; the
    ''' lists and each table can be dragged onto the work area.
    ''' </summary>
    Public Sub Init3(ByVal voPropertyNode As TreeNode, ByVal voImageReference As Utility.ImageReference) Implements Utility.IProjectPropertyTreeItem.Init
        voPropertyNode.Nodes.Clear()
        Dim loNode As Engine.Node = moElem.PropertyNode(moVar.Name)
        Dim loInfo As DBConnectionInfo = CType(loNode.ValueObject, DBConnectionInfo)
        If loInfo.DatabaseConnection Is Nothing Then Return
        For Each lbTables As Boolean In New Boolean() {True, False}
            Dim loList As ImportTableList = ImportTableListCreator.GetImportTableList(loInfo, lbTables)
            Dim loBranch As TreeNode = voPropertyNode.Nodes.Add(If(lbTables, "Tables", "Views"))
            loBranch.Tag = New Utility.TreeNodeTag(loNode, New TreeNodeOLEDBTables(loNode, loList, moElem, voImageReference, Nothing), Utility.TreeNodeTag.NodeType.PropertyItem)
            loList.LoadListIntoTreeView(loBranch, voImageReference)
            For Each loTable As TreeNode In loBranch.Nodes
                If TypeOf loTable.Tag Is frmSelectTables.TableAddItem Then loTable.Tag = New Utility.TreeNodeTag(loNode, New TreeNodeOLEDBTable(loNode, loList, moElem, voImageReference, Nothing, CType(loTable.Tag, frmSelectTables.TableAddItem)), Utility.TreeNodeTag.NodeType.PropertyItem)
            Next
        Next
    End Sub

    Public Overrides Function TEButtonToolText() As String
        Return "Selects the Database Connection"
    End Function

End Class
