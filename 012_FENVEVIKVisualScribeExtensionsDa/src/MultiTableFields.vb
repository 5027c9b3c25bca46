<System.ComponentModel.Description("Provides a MultiTableFields object implemented from a Dataset.")> Public Class MultiTableFieldsDataset
    Inherits MultiTableFields

    Private moDs As DataSet
    Private WithEvents moTableSel As TableList.TablesSelectionBasic

    <System.ComponentModel.Description("Creates a new instance.")> Public Sub New(<System.ComponentModel.Description("The source of the tables.")> ByVal voSelTables As TableList.TablesSelectionBasic)
        moDs = voSelTables.DataSet()
        moTableSel = voSelTables
        pInitTables()
    End Sub

    Protected Overrides Sub InitSelectedFields()
    End Sub

    Private Sub pInitTables()
        Dim loTable As DataTable
        Dim lsTableName As String
        For Each loTable In moTableSel.Tables()
            lsTableName = loTable.TableName
            Me.Tables.Add(loTable, lsTableName)
        Next
    End Sub

    <System.ComponentModel.Description("Does nothing in this implementation")> Public Overrides Sub Save()
    End Sub

    Private Sub moTableSel_StructureChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles moTableSel.fStructureChanged
        If moTableSel.Tables.Count <> Me.Tables.Count Then
            Me.Tables.Clear()
            pInitTables()
        End If
    End Sub
End Class
<System.ComponentModel.Description("Provides a MultiTableFields object from an array of tables.")> Public Class MultiTableFieldsTableList
    Inherits MultiTableFields

    <System.ComponentModel.Description("Creates a new instance.")> Public Sub New(<System.ComponentModel.Description("The source of the tables.")> ByVal voSelTables() As DataTable)
        pInitTables(voSelTables)
    End Sub

    Protected Overrides Sub InitSelectedFields()
    End Sub

    Private Sub pInitTables(ByVal voSelTables() As DataTable)
        Dim loTable As DataTable
        Dim lsTableName As String
        For Each loTable In voSelTables
            lsTableName = loTable.TableName
            Me.Tables.Add(loTable, lsTableName)
        Next
    End Sub
    <System.ComponentModel.Description("Does nothing in this implementation")> Public Overrides Sub Save()
    End Sub
End Class
