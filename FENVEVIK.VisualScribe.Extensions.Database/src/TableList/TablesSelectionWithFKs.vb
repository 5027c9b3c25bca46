' Keeps a selection of tables together with the foreign key constraints between them, and can
' rebuild that selection as a standalone DataSet. The selection class fills its key collection
' either from every ForeignKeyConstraint in a DataSet or from FKS/FK nodes in saved XML, and
' OnSave writes the same node layout back. Both collection classes raise a Friend event and then a
' public event on each change. The selection listens to its key collection and reports structure
' changes, and it drops every key tied to a table that leaves the selection.
Option Compare Text

Imports System.ComponentModel
Imports FENVEVIK.VisualScribe.Extensions.Database.DBTables

Namespace TableList
    <Description("Provides a means of building a selection of tables, and constraints between those tables.")> _
    Public Class TablesSelectionWithFKs
        Inherits TablesSelectionBasic


#Region " Construction "

        <Description("Creates an instance from an existing dataset.  " & _
         "All tables / foreign keys are automatically selected.")> _
        Public Sub New(<Description("The dataset from which to create the selection.")> ByVal voDataSet As DataSet)
            ' moFKC is declared WithEvents, so each Add below raises ForeignKeyAdded and reaches
            ' OnStructureChanged while the constructor is still running.
            MyBase.New(voDataSet)

            'Build a collection of all foreign keys in the database.
            moFKC = New FKContraintsCollection()
            Dim c As Constraint
            Dim tbl As DataTable
            For Each tbl In voDataSet.Tables
                ' Only ForeignKeyConstraint entries are kept, so unique constraints are skipped;
                ' Add ignores a constraint it already holds.
                For Each c In tbl.Constraints
                    If TypeOf c Is ForeignKeyConstraint Then
                        moFKC.Add(CType(c, ForeignKeyConstraint))
                    End If
                Next
            Next
        End Sub

        <Description("Creates a new instance of the class")> _
        Public Sub New( _
         <Description("The dataset containing all allowable tables that can be selected.")> _
         ByVal voDataSet As DataSet, _
         <Description("Data that defines table selections and foreign keys.")> _
         ByVal voXMLDefinition As Xml.XmlNode, _
         <Description("If true, auto-selects all tables if there is no selection information found in voXMLDefinition.")> _
         ByVal vbSelectAllByDefault As Boolean)

            ' The base constructor loads the table selection first, so Tables() already holds the
            ' selected tables when the key nodes are matched against them.
            MyBase.New(voDataSet, voXMLDefinition, vbSelectAllByDefault)
            moFKC = New FKContraintsCollection()

            Dim nRow As Integer
            Dim tblParent, tblChild As DataTable

            'Load foreign keys.
            Dim colFKs As New Collection()
            Dim xmlFK As Xml.XmlNode
            ' The key nodes are cached in a 1-based VB Collection so that each node can be dropped
            ' once it has been matched to its child table.
            For Each xmlFK In voXMLDefinition.SelectNodes("FKS/FK")
                colFKs.Add(xmlFK)
            Next

            Dim hlp As New DataSetHelper(MyBase.DataSet)

            ' Each cached node is tested against each selected table, so a node whose child table
            ' is not selected is never matched and no key is built for it.
            For Each tblParent In Tables()
                nRow = 0
                Do While nRow < colFKs.Count
                    ' Example: with 3 cached nodes, nRow goes 0 to 1 and item 1 is read. If it
                    ' matches, it is removed and nRow goes back to 0, so the next pass reads the
                    ' node that was item 2.
                    nRow += 1
                    xmlFK = CType(colFKs.Item(nRow), Xml.XmlNode)
                    tblChild = hlp.ResolveTable(GetAttribute(xmlFK, "Table"))
                    If tblChild Is tblParent Then
                        'This is one of ours.
                        Dim arColChild As New ArrayList
                        Dim arColParent As New ArrayList
                        ' xmlFK doubles as a validity flag: the column loop sets it to Nothing
                        ' when the key cannot be built.
                        If Not xmlFK Is Nothing Then
                            Dim tblRelated As DataTable = Nothing
                            ' If the parent table fails to resolve, the exception is swallowed and
                            ' no key is built, but the node is still removed from the cache below.
                            Try
                                tblRelated = hlp.ResolveTable(GetAttribute(xmlFK, "RelatedTable"))
                            Catch ex As Exception
                                'no table found.
                            End Try

                            If Not tblRelated Is Nothing Then
                                Dim xmlColumn As Xml.XmlNode
                                For Each xmlColumn In xmlFK.SelectNodes("COLUMNS/COL")
                                    Dim colChild As DataColumn
                                    Dim colParent As DataColumn

                                    ' A name that is not found returns Nothing from the column
                                    ' collection, and the check below uses that result. Saved COL
                                    ' nodes use Table for the child column name and RelatedTable
                                    ' for the parent column name.
                                    colChild = tblParent.Columns(GetAttribute(xmlColumn, "Table").ToUpper())
                                    colParent = tblRelated.Columns(GetAttribute(xmlColumn, "RelatedTable").ToUpper())
                                    ' A single unresolved column discards the whole key, so no
                                    ' constraint is ever built from only part of its columns.
                                    If colChild Is Nothing Or colParent Is Nothing Then
                                        xmlFK = Nothing
                                        Exit For
                                    Else
                                        arColChild.Add(colChild)
                                        arColParent.Add(colParent)
                                    End If
                                Next

                                If Not xmlFK Is Nothing Then
                                    'Got columns, create the foreign key object.
                                    Dim oFKC As New ForeignKeyConstraint( _
                                     GetAttribute(xmlFK, "Name"), _
                                     CType(arColParent.ToArray(GetType(DataColumn)), DataColumn()), _
                                     CType(arColChild.ToArray(GetType(DataColumn)), DataColumn()))
                                    moFKC.Add(oFKC)
                                    ' A ChildOuter or ParentOuter value that Val reads as 0 marks
                                    ' that side as an inner join. Any non-zero number, such as the
                                    ' "1" that OnSave writes, marks it as an outer join.
                                    ForeignKeyJoinExtensions.ChildIsInner(oFKC) = Val(GetAttribute(xmlFK, "ChildOuter")) = 0
                                    ForeignKeyJoinExtensions.ParentIsInner(oFKC) = Val(GetAttribute(xmlFK, "ParentOuter")) = 0
                                End If
                            End If
                        End If
                        'Remove from cache so we dont unnecessarily check it again.
                        colFKs.Remove(nRow)
                        nRow -= 1
                    End If
                Loop
            Next
        End Sub

#End Region

        <Description("Converts all selected tables and the foreign keys defined between them to a new dataset.")> _
        Public Overrides Function CreateAsDataset() As DataSet
            Dim dsNew As New DataSet

            Dim tblBase, tblNew As DataTable
            For Each tblBase In Tables()
                ' Copy brings the schema and rows into a table that is separate from the
                ' selection's own tables. The new dataset then finds it by TableName.
                tblNew = tblBase.Copy()
                dsNew.Tables.Add(tblNew)
            Next

            Dim t As ForeignKeyConstraint
            For Each t In ForeignKeys()
                ' Keys are rebuilt between the copies by looking up table names. A key is skipped
                ' when either of its tables is not among the copies.
                tblNew = dsNew.Tables(t.Table.TableName)
                Dim tblRelated As DataTable = dsNew.Tables(t.RelatedTable.TableName)
                If Not tblNew Is Nothing AndAlso Not tblRelated Is Nothing Then
                    Dim t2 As ForeignKeyConstraint = CopyForeignKey(t, tblNew, tblRelated)
                    ' The copied key is added to its child table's Constraints, which is what
                    ' makes the relation part of the new dataset.
                    t2.Table.Constraints.Add(t2)
                End If
            Next

            Return dsNew
        End Function

#Region " Saving/Loading "

        Protected Overrides Sub OnSave()
            ' The base writes its table selection first. The FKS node added under the same XML is
            ' what the XML constructor reads back.
            MyBase.OnSave()

            If Not XML Is Nothing Then
                Dim nCounter As Integer
                Dim xmlFKs As Xml.XmlNode = AddNode(XML, "FKS")
                Dim fk As ForeignKeyConstraint
                Dim ColumnParent, ColumnChild As DataColumn
                For Each fk In ForeignKeys()
                    Dim xmlNewColumn As Xml.XmlNode
                    Dim xmlNewFK As Xml.XmlNode = AddNode(xmlFKs, "FK")
                    SetAttribute(xmlNewFK, "Name", fk.ConstraintName)
                    SetAttribute(xmlNewFK, "Table", fk.Table.TableName.ToUpper())
                    SetAttribute(xmlNewFK, "RelatedTable", fk.RelatedTable.TableName)
                    ' These flags are the reverse of the load rule: inner is written as "0" and
                    ' outer as "1".
                    SetAttribute(xmlNewFK, "ChildOuter", CStr(IIf(ForeignKeyJoinExtensions.ChildIsInner(fk), "0", "1")))
                    SetAttribute(xmlNewFK, "ParentOuter", CStr(IIf(ForeignKeyJoinExtensions.ParentIsInner(fk), "0", "1")))
                    Dim xmlColumns As Xml.XmlNode = AddNode(xmlNewFK, "COLUMNS")

                    ' Columns and RelatedColumns are parallel arrays, so index n pairs each child
                    ' column with its parent column.
                    For nCounter = 0 To fk.Columns.GetUpperBound(0)
                        ColumnChild = fk.Columns(nCounter)
                        ColumnParent = fk.RelatedColumns(nCounter)
                        xmlNewColumn = AddNode(xmlColumns, "COL")
                        SetAttribute(xmlNewColumn, "Table", ColumnChild.ColumnName)
                        SetAttribute(xmlNewColumn, "RelatedTable", ColumnParent.ColumnName)
                    Next
                Next
            End If
        End Sub

#End Region

#Region " Dictionary behaviour "

        'The collection of foreign keys between tables.
        Private WithEvents moFKC As FKContraintsCollection
        'The collection of tables.
        Private WithEvents mcolTables As TablesCollection

        <Description("Returns the collection of foreign keys defined between the selected tables.")> _
        Public Function ForeignKeys() As FKContraintsCollection
            Return moFKC
        End Function

        ''' <summary>
        ''' Adding and removing keys both report a structure change through the selection.
        ''' </summary>
        Private Sub moFKC_ForeignKeyChanged(ByVal sender As Object, ByVal e As FKEventArgs) _
         Handles moFKC.ForeignKeyAdded, moFKC.ForeignKeyRemoved
            OnStructureChanged()
        End Sub

        Private Sub moFKC_fForeignKeyChanged(ByVal sender As Object, ByVal e As FKEventArgs) _
         Handles moFKC.fForeignKeyAdded, moFKC.fForeignKeyRemoved
            OnfStructureChanged()
        End Sub

#End Region

#Region " Selection behaviour "

        'On removing a table from the selection, remove all constraints dependent upon that table.
        Protected Overrides Sub OnBeforeTableRemoved(ByVal e As TableEventArgs)
            ' nPos starts at 0. It moves forward only when the key is kept, because removal by
            ' index shifts later keys down one place. Example: with [A on table, B, C on table], A
            ' is removed at 0, B is kept so nPos becomes 1, then C is removed at 1, leaving [B].
            Dim f As ForeignKeyConstraint
            Dim nPos As Integer
            Do While nPos < ForeignKeys().Count
                f = ForeignKeys().Item(nPos)
                Try
                    If f.Table Is e.Table OrElse f.RelatedTable Is e.Table Then
                        ForeignKeys().RemoveConstraint(nPos)
                    Else
                        nPos += 1
                    End If
                Catch ex As Exception
                    'Error resolving the table, remove it.
                    ForeignKeys().RemoveConstraint(nPos)
                End Try
            Loop
        End Sub

#End Region


    End Class

    <Description("Maintains a collection of foreign keys.")> _
    Public Class FKContraintsCollection
        Inherits CollectionBase

        <Description("Fired when a new foreign key is added.")> _
        Public Event ForeignKeyAdded(ByVal sender As Object, ByVal e As FKEventArgs)

        <Description("Fired when a foreign key is removed.")> _
        Public Event ForeignKeyRemoved(ByVal sender As Object, ByVal e As FKEventArgs)

        Friend Event fForeignKeyAdded(ByVal sender As Object, ByVal e As FKEventArgs)
        Friend Event fForeignKeyRemoved(ByVal sender As Object, ByVal e As FKEventArgs)

        ''' <summary>
        ''' fAdd appends without a duplicate check and without raising any event.
        ''' </summary>
        Friend Sub fAdd(ByVal voConstraint As ForeignKeyConstraint)
            MyBase.List.Add(voConstraint)
        End Sub

        <Description("Adds a new foreign key constraint.")> _
        Public Sub Add(<Description("The constraint to add.")> ByVal voConstraint As ForeignKeyConstraint)
            ' Duplicates are checked with List.Contains and ignored silently. The Friend event
            ' fires before the public one, so listeners inside the assembly react first.
            If Not MyBase.List.Contains(voConstraint) Then
                fAdd(voConstraint)
                Dim args As New FKEventArgs(voConstraint)
                RaiseEvent fForeignKeyAdded(Me, args)
                RaiseEvent ForeignKeyAdded(Me, args)
            End If
        End Sub

        <Description("Removes a foreign key constraint.")> _
        Public Sub RemoveConstraint(<Description("The constraint to remove.")> ByVal voConst As ForeignKeyConstraint)
            If MyBase.List.Contains(voConst) Then
                MyBase.List.Remove(voConst)
                Dim args As New FKEventArgs(voConst)
                RaiseEvent fForeignKeyRemoved(Me, args)
                RaiseEvent ForeignKeyRemoved(Me, args)
            End If
        End Sub

        <Description("Removes a foreign key constraint.")> _
        Public Sub RemoveConstraint(<Description("The (0-based) index of the item to remove.")> ByVal vnIndex As Integer)
            ' The item is read before RemoveAt so it can go into the event args. An index out of
            ' range throws from the list, and unlike the overload that takes an object, this one
            ' always raises both events.
            Dim constToRemove As ForeignKeyConstraint = DirectCast(MyBase.List.Item(vnIndex), ForeignKeyConstraint)
            MyBase.RemoveAt(vnIndex)
            Dim args As New FKEventArgs(constToRemove)
            RaiseEvent fForeignKeyRemoved(Me, args)
            RaiseEvent ForeignKeyRemoved(Me, args)
        End Sub

        <Description("Returns the specified Foreign key constraint.")> _
        Public Function Item(<Description("The (0-based) index of the item.")> ByVal vnIndex As Integer) As ForeignKeyConstraint
            Return DirectCast(MyBase.List.Item(vnIndex), ForeignKeyConstraint)
        End Function

    End Class

    <Description("Provides foreign key information during an event.")> _
    Public Class FKEventArgs
        Inherits EventArgs

        Private moForeignKeyConstraint As ForeignKeyConstraint

        Public ReadOnly Property ForeignKeyConstraint() As ForeignKeyConstraint
            Get
                Return moForeignKeyConstraint
            End Get
        End Property

        Public Sub New(ByVal voForeignKeyConstraint As ForeignKeyConstraint)
            moForeignKeyConstraint = voForeignKeyConstraint
        End Sub

    End Class

    <Description("Maintains a collection of Database Tables.")> _
    Public Class TablesCollection
        Inherits CollectionBase

        <Description("Fired when a table is added to the dictionary.")> _
        Public Event TableAdded(ByVal sender As Object, ByVal e As TableEventArgs)

        <Description("Fired when a table is removed from the dictionary.")> _
        Public Event TableRemoved(ByVal sender As Object, ByVal e As TableEventArgs)

        Friend Event fTableAdded(ByVal sender As Object, ByVal e As TableEventArgs)
        Friend Event fTableRemoved(ByVal sender As Object, ByVal e As TableEventArgs)
        ''' <summary>
        ''' The owning selection; Add checks it so that only tables from the selection's dataset are
        ''' accepted.
        ''' </summary>
        Private moSel As TablesSelectionBasic

        Friend Sub New(ByVal voSelection As TablesSelectionBasic)
            moSel = voSelection
        End Sub

        <Description("Returns a list of the table names in the collection as an array of strings")> _
        Public Function ToStringArray() As String()
            Dim t As DataTable
            Dim arTables As New ArrayList
            ' Enumeration casts each stored item to DataTable and collects its TableName in list
            ' order.
            For Each t In Me
                arTables.Add(t.TableName)
            Next

            Return CType(arTables.ToArray(GetType(String)), String())
        End Function

        <Description("Returns the source selection of tables")> _
        Public ReadOnly Property Selection() As TablesSelectionBasic
            Get
                Return moSel
            End Get
        End Property

        <Description("Returns true if the specified table is a member of the dictionary.")> _
        Public Overloads Function Contains(<Description("The table name to check.")> ByVal voTable As DataTable) As Boolean
            Return MyBase.List.Contains(voTable)
        End Function

        Friend Sub fAdd(ByVal voTable As DataTable)
            MyBase.List.Add(voTable)
        End Sub

        <Description("Adds a table to the dictionary.")> _
        Public Overloads Sub Add(<Description("The table to add.")> ByVal voTable As DataTable)
            ' A table from any other DataSet instance is rejected with an ApplicationException,
            ' even if it has the same name. A table already in the list is ignored without raising
            ' events.
            If Not Object.ReferenceEquals(voTable.DataSet, moSel.DataSet) Then
                Throw New ApplicationException("Table is not a member of the Table Set")
            ElseIf Not MyBase.List.Contains(voTable) Then
                fAdd(voTable)
                Dim args As New TableEventArgs(voTable)
                RaiseEvent fTableAdded(Me, args)
                RaiseEvent TableAdded(Me, args)
            End If
        End Sub

        <Description("Removes a table from the collection.")> _
        Public Sub Remove(<Description("The table to remove.")> ByVal voTable As DataTable)
            ' Removing a table that is not in the list does nothing and raises no events.
            If Contains(voTable) Then
                MyBase.List.Remove(voTable)
                Dim args As New TableEventArgs(voTable)
                RaiseEvent fTableRemoved(Me, args)
                RaiseEvent TableRemoved(Me, args)
            End If
        End Sub

    End Class

    <Description("Provides table information during an event.")> _
    Public Class TableEventArgs
        Inherits EventArgs

        Private moTable As DataTable
        Public ReadOnly Property Table() As DataTable
            Get
                Return moTable
            End Get
        End Property

        Public Sub New(ByVal voTable As DataTable)
            moTable = voTable
        End Sub
    End Class
End Namespace
