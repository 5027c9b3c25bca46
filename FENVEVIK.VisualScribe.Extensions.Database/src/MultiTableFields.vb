''' <summary>
''' Keeps a set of DataTables keyed by name, in the order added, and a selection of fields from
''' them. MultiTableFields creates the FieldInfoCollection on first request and hands filling it to
''' InitSelectedFields. MultiTableFieldsDataset takes its tables from a TablesSelectionBasic and
''' rebuilds them whenever that selection reports a structure change; MultiTableFieldsTableList
''' takes them once from an array. Both leave InitSelectedFields and Save empty, so their selection
''' lives only in memory. A FieldInfo is identified by table key and column name, which decides
''' equality and keeps duplicates out of the selection.
''' </summary>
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
            ' Tables are keyed by TableName. OrderedDictionary rejects a duplicate key, so two
            ' selected tables with the same name raise an ArgumentException.
            Me.Tables.Add(loTable, lsTableName)
        Next
    End Sub

    <System.ComponentModel.Description("Does nothing in this implementation")> Public Overrides Sub Save()
    End Sub

    Private Sub moTableSel_StructureChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles moTableSel.fStructureChanged
        ' On a structure change the whole table set is rebuilt from the selection's current
        ' tables.
        Me.Tables.Clear()
        pInitTables()
    End Sub
End Class
<System.ComponentModel.Description("Provides a MultiTableFields object from an array of tables.")> Public Class MultiTableFieldsTableList
    Inherits MultiTableFields

    ''' <summary>
    ''' The array is read once; later changes to it are not tracked.
    ''' </summary>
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

''' <summary>
''' A set of source tables, keyed by a name, and the fields selected from them. The selection is
''' read on first use through InitSelectedFields and written by Save.
''' </summary>
<System.ComponentModel.Description("Provides a set of tables and a selection of fields from them.")> Public MustInherit Class MultiTableFields

    Private moTables As New TableCollection
    Private moSelected As FieldInfoCollection

    <System.ComponentModel.Description("Reads the selected fields from the source of the selection.")> Protected MustOverride Sub InitSelectedFields()

    <System.ComponentModel.Description("Saves the selected fields to the source of the selection.")> Public MustOverride Sub Save()

    <System.ComponentModel.Description("Returns the source tables: DataTables keyed by name, in the order added.")> Public Function Tables() As TableCollection
        Return moTables
    End Function

    <System.ComponentModel.Description("Returns the selected fields.")> Public Function SelectedFields() As FieldInfoCollection
        ' The collection is stored before InitSelectedFields runs, so an override that calls
        ' SelectedFields gets this same collection instead of starting another initialisation.
        If moSelected Is Nothing Then
            moSelected = New FieldInfoCollection
            InitSelectedFields()
        End If
        Return moSelected
    End Function

    <System.ComponentModel.Description("Returns the field at the (0-based) column index of the table with the given key.")> Public Function TableField(ByVal vsTableKey As String, ByVal vnColumn As Integer) As FieldInfo
        ' The key must already be in Tables. The returned FieldInfo is new on each call but equal
        ' to any other for the same key and column.
        Return New FieldInfo(vsTableKey, CType(moTables.Item(vsTableKey), DataTable).Columns(vnColumn))
    End Function

    <System.ComponentModel.Description("DataTables keyed by name, in the order added.")> Public Class TableCollection
        Inherits System.Collections.Specialized.OrderedDictionary

        ''' <summary>
        ''' Parameters come table first, the reverse of OrderedDictionary.Add.
        ''' </summary>
        Public Overloads Sub Add(ByVal voTable As DataTable, ByVal vsKey As String)
            MyBase.Add(vsKey, voTable)
        End Sub
    End Class

    <System.ComponentModel.Description("The selected fields, in order of selection. A field is held once.")> Public Class FieldInfoCollection
        Inherits CollectionBase

        Public Sub Add(ByVal voField As FieldInfo)
            ' Add ignores a field equal to one already held, and Remove ignores one not held.
            ' Equality is by UniqueId, so separate FieldInfo objects for the same column count as
            ' one.
            If Not List.Contains(voField) Then List.Add(voField)
        End Sub

        Public Sub Remove(ByVal voField As FieldInfo)
            If List.Contains(voField) Then List.Remove(voField)
        End Sub

        ''' <summary>
        ''' Checks by identifier without building a FieldInfo, e.g. "Orders.Total".
        ''' </summary>
        Public Function Contains(ByVal vsUniqueId As String) As Boolean
            For Each loField As FieldInfo In List
                If loField.UniqueId = vsUniqueId Then Return True
            Next
            Return False
        End Function
    End Class

    <System.ComponentModel.Description("A column of one of the source tables.")> Public Class FieldInfo
        Private msTableKey As String
        Private moColumn As DataColumn

        ''' <summary>
        ''' Affects only ToString.
        ''' </summary>
        Public ShowFullName As Boolean = False

        ''' <summary>
        ''' Uses the table's TableName as the key, matching the keys the subclasses store.
        ''' </summary>
        <System.ComponentModel.Description("Creates a new instance for the named column of a table keyed by its name.")> Public Sub New(ByVal voTable As DataTable, ByVal vsColumnName As String)
            Me.New(voTable.TableName, voTable.Columns(vsColumnName))
        End Sub

        Friend Sub New(ByVal vsTableKey As String, ByVal voColumn As DataColumn)
            msTableKey = vsTableKey
            moColumn = voColumn
        End Sub

        Public ReadOnly Property TableKey() As String
            Get
                Return msTableKey
            End Get
        End Property

        Public ReadOnly Property Column() As DataColumn
            Get
                Return moColumn
            End Get
        End Property

        <System.ComponentModel.Description("Returns the key that identifies this field among all source tables.")> Public Function UniqueId() As String
            Return UniqueId(msTableKey, moColumn.ColumnName)
        End Function

        ''' <summary>
        ''' Joins key and column with a dot, e.g. key "Orders" and column "Total" give
        ''' "Orders.Total".
        ''' </summary>
        Public Shared Function UniqueId(ByVal vsTableKey As String, ByVal vsColumnName As String) As String
            Return vsTableKey & "." & vsColumnName
        End Function

        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            Return TypeOf obj Is FieldInfo AndAlso CType(obj, FieldInfo).UniqueId = UniqueId()
        End Function

        Public Overrides Function GetHashCode() As Integer
            ' Hashes the same identifier Equals compares, keeping the two consistent for hashed
            ' collections.
            Return UniqueId().GetHashCode
        End Function

        Public Overrides Function ToString() As String
            ' The full form takes the name from the column's table, which can differ from
            ' TableKey.
            If ShowFullName Then Return moColumn.Table.TableName & "." & moColumn.ColumnName
            Return moColumn.ColumnName
        End Function
    End Class
End Class
