' Builds a selection of tables drawn from a source DataSet, either every table or the ones named
' in an XML definition as TABLES/TABLE elements with a Name attribute. Changes to the selection
' arrive as events from the table collection and are passed on as a public StructureChanged event,
' an internal fStructureChanged event and overridable hooks. OnSave writes the selection back in
' the same XML shape the constructor reads, so a saved definition reloads to the same tables.
' CreateAsDataset exports copies of the selected tables, and the derived TablesSelectionAutoFKs
' also recreates the foreign keys that join selected tables.
Option Compare Text

Imports RETVSUtility

Namespace TableList
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' 	Provides a means of building a selection of tables.
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    <System.ComponentModel.Description("Provides a means of building a selection of tables.")> _
    Public Class TablesSelectionBasic

        Private moDS As DataSet
        ''' <summary>
        ''' Declared WithEvents so the Handles clauses below receive the collection's add and remove
        ''' notifications.
        ''' </summary>
        Private WithEvents moTables As TablesCollection
        ''' <summary>
        ''' Stays Nothing when the selection is built from a DataSet alone, in which case OnSave
        ''' writes nothing.
        ''' </summary>
        Private moXML As System.Xml.XmlNode

        <System.ComponentModel.Description("Fired when a change is made to the structure of the tables/ keys.")> _
        Public Event StructureChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' We want this ON to activate in designer code that has been passed in as a code snippet to avoid
        ' the object being re-initialized.
        Friend Event fStructureChanged(ByVal sender As Object, ByVal e As EventArgs)

        <System.ComponentModel.Description("Fires the StructureChanged event")> _
        Protected Overridable Sub OnStructureChanged()
            RaiseEvent StructureChanged(Me, EventArgs.Empty)
        End Sub

        Friend Sub OnfStructureChanged()
            RaiseEvent fStructureChanged(Me, EventArgs.Empty)
        End Sub

        ''' <summary>
        ''' Every table of the DataSet is selected, and no XML definition is kept.
        ''' </summary>
        <System.ComponentModel.Description("Creates an instance from an existing dataset.  All tables are automatically selected.")> _
        Public Sub New(<System.ComponentModel.Description("The dataset from which to create the selection.")> ByVal voDataSet As DataSet)
            moDS = voDataSet
            moTables = New TablesCollection(Me)
            For Each oTable As DataTable In voDataSet.Tables
                moTables.Add(oTable)
            Next
        End Sub

        <System.ComponentModel.Description("Creates a new instance of the class")> _
        Public Sub New(<System.ComponentModel.Description("The dataset containing all allowable tables that can be selected.")> ByVal voDataSet As System.Data.DataSet, _
                       <System.ComponentModel.Description("Data that defines table selections and foreign keys.")> ByVal voXMLDefinition As System.Xml.XmlNode, _
                       <System.ComponentModel.Description("If true, auto-selects all tables if there is no selection information found in voXMLDefinition.")> ByVal vbSelectAllByDefault As Boolean)
            moDS = voDataSet
            moTables = New TablesCollection(Me)
            moXML = voXMLDefinition
            Dim oTables As System.Xml.XmlNode = voXMLDefinition.SelectSingleNode("TABLES")
            Dim oTableNode As System.Xml.XmlNode
            Dim oTable As System.Data.DataTable
            ' Only a missing TABLES node together with vbSelectAllByDefault selects everything.
            ' With a TABLES node present, only the listed tables are used; with neither, the Else
            ' branch finds no TABLE nodes and the selection starts empty.
            If oTables Is Nothing AndAlso vbSelectAllByDefault Then
                ' If there is no selection information, then, return a collection of all of the tables
                ' found.
                For Each oTable In moDS.Tables
                    moTables.Add(oTable)
                Next
            Else
                Dim oTableNodes As System.Xml.XmlNodeList = voXMLDefinition.SelectNodes("TABLES/TABLE")
                Dim oHelper As New DBTables.DataSetHelper(moDS)
                For Each oTableNode In oTableNodes
                    ' Names that resolve to Nothing are skipped without error, so a definition
                    ' naming a table absent from the DataSet still loads; with TABLE entries named
                    ' Orders and Gone, only Orders is selected if Gone cannot be resolved.
                    oTable = oHelper.ResolveTable(modXML.GetAttribute(oTableNode, "Name"))
                    If Not oTable Is Nothing Then
                        moTables.Add(oTable)
                    End If
                Next
            End If
        End Sub

        <System.ComponentModel.Description("Converts all selected tables and the foreign keys defined between them to a new dataset.")> _
        Public Overridable Function CreateAsDataset() As System.Data.DataSet
            Dim oReturn As New System.Data.DataSet
            Dim oCurrentTable, oNewTable As DataTable
            ' Each DataTable.Copy carries structure and rows into the new DataSet; foreign keys
            ' between tables are not rebuilt here, and the derived override adds them.
            For Each oCurrentTable In Tables()
                oNewTable = oCurrentTable.Copy()
                oReturn.Tables.Add(oNewTable)
            Next
            Return oReturn
        End Function

        ''' <summary>
        ''' Internal entry point so code in the assembly can trigger the protected, overridable
        ''' OnSave.
        ''' </summary>
        Friend Sub fSave()
            OnSave()
        End Sub

        <System.ComponentModel.Description("Saves the current structure to .XML.")> _
        Protected Overridable Sub OnSave()
            ' Saves the structure definition to the configuration file.
            If XML Is Nothing Then Exit Sub
            ' RemoveAll clears the node's existing children and attributes first, so the saved
            ' selection replaces the old one instead of being appended to it.
            XML.RemoveAll()
            ' Writes the same TABLES/TABLE/@Name layout the constructor reads.
            Dim oTables As System.Xml.XmlNode = modXML.AddNode(XML, "TABLES")
            Dim oTable As System.Data.DataTable
            Dim oTableNode As System.Xml.XmlNode
            For Each oTable In Tables()
                oTableNode = modXML.AddNode(oTables, "TABLE")
                modXML.SetAttribute(oTableNode, "Name", oTable.TableName)
            Next
        End Sub

        <System.ComponentModel.Description("Returns the source Dataset which defines which tables may be selected.")> _
        Public ReadOnly Property DataSet() As System.Data.DataSet
            Get
                Return moDS
            End Get
        End Property

        <System.ComponentModel.Description("Returns the selected tables.")> _
        Public Function Tables() As TablesCollection
            Return moTables
        End Function

        ''' <summary>
        ''' Public listeners hear about every add and remove through StructureChanged.
        ''' </summary>
        Private Sub moTables_TablesChanged(ByVal sender As Object, ByVal e As TableEventArgs) _
            Handles moTables.TableAdded, moTables.TableRemoved
            OnStructureChanged()
        End Sub

        ''' <summary>
        ''' The internal add and remove notifications run the overridable hook first and then raise
        ''' fStructureChanged; when these fire relative to the actual change is decided by
        ''' TablesCollection.
        ''' </summary>
        Private Sub moTables_fTablesAdded(ByVal sender As Object, ByVal e As TableEventArgs) _
            Handles moTables.fTableAdded
            OnBeforeTablesAdded(e)
            OnfStructureChanged()
        End Sub


        Private Sub moTables_fTablesRemoved(ByVal sender As Object, ByVal e As TableEventArgs) _
            Handles moTables.fTableRemoved
            OnBeforeTableRemoved(e)
            OnfStructureChanged()
        End Sub


        <System.ComponentModel.Description("Called before a Table is added to the selection.")> _
        Protected Overridable Sub OnBeforeTablesAdded(ByVal e As TableEventArgs)

        End Sub


        <System.ComponentModel.Description("Called before a Table is removed from the selection.")> _
        Protected Overridable Sub OnBeforeTableRemoved(ByVal e As TableEventArgs)

        End Sub

        <System.ComponentModel.Description("The underlying XML to save the modified structure to.")> _
        Protected ReadOnly Property XML() As System.Xml.XmlNode
            Get
                Return moXML
            End Get
        End Property

        ''' <summary>
        ''' Builds a foreign key over voTable and voRelTable by matching column names from voOrigFK.
        ''' Despite the list names, columns from voRelTable (the original's related, parent side)
        ''' are passed as the constructor's parent columns and those from voTable as child columns,
        ''' so the copy keeps the original's orientation.
        ''' </summary>
        <System.ComponentModel.Description("Copies the specified foreign key and applies it to the specified tables.")> _
        Protected Function CopyForeignKey(<System.ComponentModel.Description("The original foreign key which refers to tables/columns with the same name as the tables supplied.")> ByVal voOrigFK As ForeignKeyConstraint, _
                                          <System.ComponentModel.Description("The table to participate in the new foreign key.")> ByVal voTable As DataTable, _
                                          <System.ComponentModel.Description("The related table to particupate in the new foreign key.")> ByVal voRelTable As DataTable) As ForeignKeyConstraint
            Dim lstParentColumns As New ArrayList
            Dim lstChildColumns As New ArrayList
            Dim vnCtr As Integer
            ' Columns and RelatedColumns are paired by index. For a key from Orders.CustomerID to
            ' Customers.ID, index 0 maps to voTable's CustomerID column and voRelTable's ID
            ' column.
            For vnCtr = 0 To voOrigFK.Columns.GetUpperBound(0)
                lstParentColumns.Add(voTable.Columns(voOrigFK.Columns(vnCtr).ColumnName))
                lstChildColumns.Add(voRelTable.Columns(voOrigFK.RelatedColumns(vnCtr).ColumnName))
            Next
            Dim oNewForeignKey As New ForeignKeyConstraint(voOrigFK.ConstraintName, _
                                                           lstChildColumns.ToArray(GetType(DataColumn)), _
                                                           lstParentColumns.ToArray(GetType(DataColumn)))
            ' Extended properties are copied entry by entry so custom metadata on the original key
            ' travels with the copy, which also reuses the constraint name.
            Dim oProps As System.Data.PropertyCollection = voOrigFK.ExtendedProperties
            Dim oDE As DictionaryEntry
            For Each oDE In oProps
                oNewForeignKey.ExtendedProperties.Add(oDE.Key, oDE.Value)
            Next
            Return oNewForeignKey
        End Function

    End Class


    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' 	Provides a means of building a selection of tables, with constraints
    ''' 	between those tables automatically added.
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    <System.ComponentModel.Description("Provides a means of building a selection of tables, with constraints between those tables automatically added.")> _
    Public Class TablesSelectionAutoFKs
        Inherits TablesSelectionBasic

        <System.ComponentModel.Description("Creates a new instance of the class")> _
        Public Sub New(<System.ComponentModel.Description("The dataset containing all allowable tables that can be selected.")> ByVal voDataSet As System.Data.DataSet, _
                <System.ComponentModel.Description("Data that defines table selections.")> ByVal voXMLDefinition As System.Xml.XmlNode, _
                ByVal vbSelectAllByDefault As Boolean)
            MyBase.New(voDataSet, voXMLDefinition, vbSelectAllByDefault)
        End Sub


        <System.ComponentModel.Description("Creates an instance from an existing dataset.  All tables are automatically selected.")> _
        Public Sub New(<System.ComponentModel.Description("The dataset from which to create the selection.")> ByVal voDataSet As DataSet)
            MyBase.New(voDataSet)
        End Sub


        <System.ComponentModel.Description("Converts all selected tables and the foreign keys defined between them to a new dataset.")> _
        Public Overrides Function CreateAsDataset() As System.Data.DataSet
            ' Starts from the base copies, then for each copied table scans the constraints of the
            ' source table with the same name.
            Dim oReturn As DataSet = MyBase.CreateAsDataset()
            Dim oTable As DataTable
            Dim oConstraint As System.Data.Constraint
            Dim oFK As System.Data.ForeignKeyConstraint
            Dim oParentTable As DataTable
            Dim oChildTable As DataTable
            Dim oNewFK As System.Data.ForeignKeyConstraint
            For Each oTable In oReturn.Tables
                oParentTable = Me.DataSet.Tables(oTable.TableName)
                ' A ForeignKeyConstraint lives in its child table's Constraints, so each key found
                ' here has oTable as child and oFK.RelatedTable as parent.
                For Each oConstraint In oParentTable.Constraints
                    ' Copies all foreign keys to their parent table in the dataset,
                    ' if both tables exist in the collection of selected tables.
                    ' Only exports those keys which affect the parent.
                    If TypeOf oConstraint Is System.Data.ForeignKeyConstraint Then
                        oFK = CType(oConstraint, System.Data.ForeignKeyConstraint)
                        ' Looking the parent up by name in oReturn yields Nothing when that table
                        ' was not selected, and the key is then skipped.
                        oChildTable = oReturn.Tables(oFK.RelatedTable.TableName)
                        If Not oChildTable Is Nothing AndAlso _
                                Not oTable.Constraints.Contains(oFK.ConstraintName) Then
                            oNewFK = CopyForeignKey(oFK, oTable, oChildTable)
                            ' oNewFK.Table is oTable here. Adding the key checks the copied rows
                            ' against it when constraints are enforced, so child rows whose parent
                            ' value is missing make the add throw.
                            oNewFK.Table.Constraints.Add(oNewFK)
                        End If
                    End If
                Next
            Next
            Return oReturn
        End Function


    End Class

End Namespace
