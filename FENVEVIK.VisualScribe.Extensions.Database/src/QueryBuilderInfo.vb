' Holds a query builder's design state on top of DBTablesInfo, keeping it in the element's
' property XML and building the in-memory objects from it on first use. A working DataSet is
' cloned from the schema of the tables source and extended with copies of aliased (duplicate)
' tables. The table selection is built over that dataset and the criteria grid over the selection,
' so the first access to WhereData builds the whole chain. Event handlers keep these in step:
' alias changes add or drop working tables, and removing a selected table drops its alias and grid
' rows. The join order is worked out on demand and cached until the selection's structure changes.
' OnSave writes everything back, and OnRestoreFromPropertyXML drops every cache.
Option Compare Text

Imports System.ComponentModel
Imports System.Data
Imports System.Data.Common
Imports System.Xml
Imports FENVEVIK.VisualScribe.Extensions.Database.TableList
Imports FENVEVIK.VisualScribe.Extensions.ElmeLia
Imports System.Data.SqlClient
Imports System.Linq

<Description("'Query Builder' data type Value Object.")> _
Public Class QueryBuilderInfo
  Inherits DBTablesInfo

#Region " Member Data "

  ''' <summary>
  ''' Grid of criteria, sorts and aliases; Nothing until WhereData first builds it, and reset on
  ''' restore.
  ''' </summary>
  Private moWhere As WhereClauseInfo
  ''' <summary>
  ''' Declared WithEvents so that fStructureChanged clears the cached join order; TablesSelection
  ''' builds it on first use.
  ''' </summary>
  Private WithEvents moList As TablesSelectionWithFKs
  ''' <summary>
  ''' The selection's table collection, held separately so that its fTableRemoved event reaches
  ''' moListTables_TableRemoved.
  ''' </summary>
  Private WithEvents moListTables As TablesCollection
  ''' <summary>
  ''' Map from alias to source table; its TableAdded and TableRemoved events add and drop the alias
  ''' copies in the working dataset.
  ''' </summary>
  Private WithEvents moDupTables As DuplicateTableDictionary
  ''' <summary>
  ''' In-memory flag; only OnSave writes it to the moSelectDistinct attribute, so setting
  ''' SelectDistinct alone leaves the XML unchanged.
  ''' </summary>
  Private mbSelectDistinct As Boolean
  Private moSelectDistinct As XmlNode
  Private moOther As XmlNode
  ''' <summary>
  ''' Schema-only clone of the tables source plus one copy per alias; the selection takes its tables
  ''' from it.
  ''' </summary>
  Private moWorkingDataSet As DataSet
  ''' <summary>
  ''' Tables keyed by name in join order, first table first; Nothing means the order must be
  ''' computed again.
  ''' </summary>
  Private mcolOrdered As Collection ' With respect to table dependency (part of the JOIN clause)
  ''' <summary>
  ''' Keyed by table name; each entry is a Collection of the foreign keys that join that table to
  ''' tables earlier in mcolOrdered.
  ''' </summary>
  Private mcolOrderedJoins As Collection ' With respect to table dependency (part of the JOIN clause)
  ''' <summary>
  ''' Cached result of TablesSelection.CreateAsDataset; cleared whenever the selection's structure
  ''' or its aliases change.
  ''' </summary>
  Private moTablesDataset As DataSet
#End Region

#Region " Constructor "
  <Description("Creates a new instance of the class")> _
  Public Sub New(<Description("The Element to which this Value belongs")> _
                 ByVal voBelongsToElement As Engine.Element, _
                 <Description("The Property VarDefinition to which this Value belongs (Property Nodes only)")> _
                 ByVal voPropertyVarDef As Engine.VarDefinition)

    MyBase.New(voBelongsToElement, voPropertyVarDef)
    ' pInit reads PropertyXML, so it runs after the base constructor.
    pInit()

  End Sub
  Private Sub pInit()

    ' The OTHER node is the parent under which TableSelectionInfo and poDuplicateTableInfo keep
    ' the selection and alias definitions.
    moOther = AddSingleNode(PropertyXML, "OTHER")
    moSelectDistinct = AddAttribute(AddSingleNode(PropertyXML, "SELECTDISTINCT"), "Value")
    ' Val gives 0 for text that does not begin with a number, so such text reads as False; '1', as
    ' written by OnSave, reads as True.
    mbSelectDistinct = Val(moSelectDistinct.InnerText) <> 0

  End Sub
  ''' <summary>
  ''' Table positions are kept under TABLESPOSITION/POSITIONS in this value's own XML.
  ''' </summary>
  Protected Overrides Function PositionXML() As Xml.XmlNode
    Return AddSingleNode(AddSingleNode(PropertyXML, "TABLESPOSITION"), "POSITIONS")
  End Function
#End Region

#Region " QB/DBTables New Properties "

  <Description("Sets/gets a value that indicates if SELECT DISTINCT is required.")> _
  Public Property SelectDistinct() As Boolean
    Get
      Return mbSelectDistinct
    End Get
    Set(ByVal value As Boolean)
      mbSelectDistinct = value
    End Set
  End Property

  <Description("Returns a Node Reference to the source of tables to be used in the Query Builder.")> _
  Overridable Function TablesSourceNodeRef() As Engine.NodeReference
    Return NodeReferences().Item("TABLESSOURCE")
  End Function

  <Description("Returns the source of tables to be used in the Query Builder.")> _
  Overridable Function TablesSource() As DBTablesInfo
    ' Follows the TABLESSOURCE reference to its node and takes that node's DBTables value object,
    ' whose Tables schema WorkingTables clones.
    Return CType(TablesSourceNodeRef.FindNodeRef.ValueObject("DBTables"), DBTablesInfo)
  End Function

  <Description("Returns a Node Reference to the Simple Text Node that generates SQL representing the query.")> _
  Overridable Function QueryTextNodeRef() As Engine.NodeReference
    Return NodeReferences().Item("QUERYSOURCE")
  End Function

  <Description("Returns the Simple Text Node that generates SQL representing the query.")> _
  Overridable Function QueryText() As SimpleTextInfo
    ' Follows the QUERYSOURCE reference to its node and takes that node's SimpleText value object.
    Return CType(QueryTextNodeRef.FindNodeRef.ValueObject("SimpleText"), SimpleTextInfo)
  End Function

  Private ReadOnly Property TableSelectionInfo() As XmlNode
    Get
      Return AddSingleNode(moOther, "TABLESELECTION")
    End Get
  End Property
  Private ReadOnly Property poDuplicateTableInfo() As XmlNode
    Get
      Return AddSingleNode(moOther, "DUPLICATETABLES")
    End Get
  End Property

  <Description("Returns the tables selected for use in the Query.")> _
  Public Function TablesSelection() As TableList.TablesSelectionWithFKs
    If moList Is Nothing Then
      ' The selection is built over WorkingTables, so the first call also clones the source schema
      ' and loads the aliases; its definition is read from TABLESELECTION/DEFINITION.
      moList = New TableList.TablesSelectionWithFKs(WorkingTables, AddSingleNode(TableSelectionInfo, "DEFINITION"), False)
      ' Taken once per selection so that removals from it raise moListTables_TableRemoved; after a
      ' restore clears moList, the next call takes it again.
      moListTables = moList.Tables()
    End If
    Return moList
  End Function

  <Description("Returns the 'grid' information which provides criteria, sort information, aliases, and other details.")> _
  Public ReadOnly Property WhereData() As WhereClauseInfo
    Get
      If moWhere Is Nothing Then

        Dim loField As MultiTableFields
        Dim loTableSelect As TablesSelectionWithFKs

        loTableSelect = TablesSelection()
        ' The grid's field list comes from the current table selection, so this also builds
        ' TablesSelection if needed.
        loField = New MultiTableFieldsDataset(loTableSelect)

        ' The design-time settings must be QueryBuilderDesignTimeSettings, or CType throws.
        Dim loDef As QueryBuilderDesignTimeSettings = CType(VarDefinition.DesignTimeSettings(), QueryBuilderDesignTimeSettings)
        ' Grid rows are kept under WHEREITEMS; AutoSelectFields comes from the design-time
        ' settings.
        moWhere = New WhereClauseInfo(BelongsToElement, loField, AddSingleNode(PropertyXML, "WHEREITEMS"), GenerateForNodeRef, loDef.AutoSelectFields, False)
      End If

      Return moWhere
    End Get
  End Property

  <Description("Returns a Dataset representation of the tables currently selected to form the query.")> _
  Overrides Property Tables() As DataSet
    Get
      If moTablesDataset Is Nothing Then
        ' Rebuilt from the selection only after pClearOrderedTables or an alias removal has set
        ' the cache to Nothing.
        moTablesDataset = TablesSelection.CreateAsDataset
      End If
      Return moTablesDataset
    End Get
    Set(ByVal Value As DataSet)
      'Do nothing
      'The base DBTables calls this property, but since we override the base and DO nothing with this property it would mess up our functionality.
      Exit Property
    End Set
  End Property

  <Description("Returns a Dataset representation of the tables currently selected to form the query.")> _
  Protected Overridable Property WorkingTables() As DataSet
    Get
      If moWorkingDataSet Is Nothing Then
        ' The field is set before pAddDuplicateTables runs because that call may create
        ' DuplicateTables, whose constructor reads WorkingTables again and so gets this clone
        ' instead of recursing.
        moWorkingDataSet = poGetClonedDataset()
        pAddDuplicateTables(moWorkingDataSet)
      End If
      Return moWorkingDataSet
    End Get
    Set(ByVal value As DataSet)

    End Set
  End Property

  <Description("Returns the tables that appear more than once in the query.")> _
  Overridable Function DuplicateTables() As DuplicateTableDictionary
    If moDupTables Is Nothing Then
      ' The constructor reads the saved TABLE entries and resolves each FromTable name against
      ' WorkingTables; entries whose table is not found are left out.
      moDupTables = New DuplicateTableDictionary(poDuplicateTableInfo, WorkingTables)
    End If
    Return moDupTables
  End Function

  Private Function poGetClonedDataset() As DataSet

    Dim loDB As DBTablesInfo = TablesSource()
    ' DataSet.Clone copies tables, columns and constraints but no rows, so the working dataset
    ' holds schema only.
    Return loDB.Tables.Clone

  End Function
  Private Sub pAddDuplicateTables(ByVal voBaseDataSet As DataSet)

    ' Add any duplicate tables - they should have already been created as part of a join
    For Each loEntry As DictionaryEntry In DuplicateTables
      ' The key is the alias and the value is the source DataTable it copies.
      pAddDupTable(voBaseDataSet, CStr(loEntry.Key), CType(loEntry.Value, DataTable))
    Next
  End Sub
  Private Sub pAddDupTable(ByVal voDataSet As DataSet, _
                           ByVal vsDupName As String, _
                           ByVal voFromTable As DataTable)

    ' DataTableCollection returns Nothing for an unknown name, so an alias that is already present
    ' is skipped, as is one whose source is Nothing (for example when SourceTable found no entry).
    Dim loDup As DataTable = voDataSet.Tables(vsDupName)
    If loDup Is Nothing AndAlso voFromTable IsNot Nothing Then
      ' Clone copies structure only; the helper then gives the copy the alias as its name and
      ' empty database and owner names.
      loDup = voFromTable.Clone
      Dim loHelper As New DBTable.DataTableHelper(loDup)
      loHelper.TableName = vsDupName
      loHelper.DBName = ""
      loHelper.Owner = ""
      voDataSet.Tables.Add(loDup)
    End If

  End Sub
#End Region

#Region " QB/DBTables New Event Handlers "

  Private Sub moDupTables_TableAdded(ByVal sender As Object, ByVal e As QueryBuilderInfo.TableNameEventArgs) Handles moDupTables.TableAdded
    ' A new alias needs its own table in the working dataset before the selection can use it;
    ' SourceTable supplies the table to copy.
    Dim loSource As DataTable = moDupTables.SourceTable(e.Table)
    pAddDupTable(WorkingTables, e.Table, loSource)
  End Sub

  Private Sub moDupTables_TableRemoved(ByVal sender As Object, ByVal e As QueryBuilderInfo.TableNameEventArgs) Handles moDupTables.TableRemoved
    ' The selection's table for the alias is removed first and the cached Tables dataset is
    ' dropped, then the copy leaves the working dataset; the Contains check skips the first step
    ' when the table has already left the selection.
    Dim loHelper As New DBTables.DataSetHelper(TablesSelection.DataSet)
    Dim loTable As DataTable = loHelper.ResolveTable(e.Table)
    If loTable IsNot Nothing AndAlso TablesSelection.Tables.Contains(loTable) Then
      TablesSelection.Tables.Remove(loTable)
      moTablesDataset = Nothing
    End If
    Dim loDup As DataTable = WorkingTables.Tables(e.Table)
    If loDup IsNot Nothing Then
      WorkingTables.Tables.Remove(loDup)
    End If
  End Sub

  Private Sub moListTables_TableRemoved(ByVal sender As Object, ByVal e As TableList.TableEventArgs) Handles moListTables.fTableRemoved

    ' Dropping the alias raises TableRemoved, so its working copy goes too; a table without an
    ' alias is not in DuplicateTables and skips this.
    If DuplicateTables.Contains(e.Table.TableName) Then
      DuplicateTables.Remove(e.Table.TableName)
    End If

    ' Remove any related fields from the 'Grid'
    Dim loDelete As New Collection
    For Each loField As WhereClauseInfo.Field In WhereData.GridRows
      If TypeOf loField.Col Is WhereClauseInfo.ColumnInfoTableBase Then
        ' Matches by object identity, so only rows whose column belongs to this exact DataTable
        ' are removed.
        If CType(loField.Col, WhereClauseInfo.ColumnInfoTableBase).Table Is e.Table Then
          loDelete.Add(loField)
        End If
      End If
    Next
    For Each loField As WhereClauseInfo.Field In loDelete
      WhereData.GridRows.Remove(loField)
    Next

  End Sub

  Private Sub moList_StructureChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles moList.fStructureChanged
    ' A changed selection makes the cached join order and the Tables dataset stale; both are
    ' rebuilt on next use.
    pClearOrderedTables()
  End Sub
  Private Sub pClearOrderedTables()
    mcolOrdered = Nothing
    mcolOrderedJoins = Nothing
    moTablesDataset = Nothing
  End Sub
#End Region

#Region " Overrides "

  Protected Overrides Sub OnSave()

    ' DuplicateTables, TablesSelection and WhereData build their objects on first use, so saving
    ' creates them if they do not exist yet.
    SaveSBTConnection()
    TablesPosition.Save()
    DuplicateTables.fSave()
    TablesSelection.fSave()
    ' '1' or '0' is written, which pInit turns back into the flag through Val.
    moSelectDistinct.InnerText = CType(IIf(mbSelectDistinct, "1", "0"), String)
    WhereData.fSaveToXML(PropertyXML)

  End Sub
  Protected Overrides Sub OnRestoreFromPropertyXML()

    ' Every cache built from the old XML is dropped, and each is rebuilt from the restored XML on
    ' next access; pInit re-reads the OTHER and SELECTDISTINCT nodes and the flag.
    moWhere = Nothing
    moList = Nothing
    moDupTables = Nothing
    moWorkingDataSet = Nothing
    pClearOrderedTables()
    pInit()

  End Sub
#End Region

#Region " QB/DBTables New Business Logic "

  Public Overrides Function CurrentTableConstraints() As Collection
    ' The lookup by the current table's name throws if that table is not part of the computed
    ' order.
    pInitOrderedTables()
    Return CType(mcolOrderedJoins.Item(CurrentTableInfo.Table.TableName), Collection)
  End Function

  <Description("Returns a collection of all the tables in the DataSet, in the order of their  dependency (least dependent is item 1 in the collection")> _
  Public Overrides Function OrderedTables() As Microsoft.VisualBasic.Collection
    pInitOrderedTables()
    Return mcolOrdered
  End Function

  ''' <summary>
  ''' Computes the join order and, for each table, the joins it needs, and caches both until
  ''' pClearOrderedTables runs. Tables joined by full inner foreign keys are ordered first as one
  ''' connected group. The other tables follow in depth-first order, starting from a table linked to
  ''' that group, or from the first selected table when there is no group. Disconnected tables, a
  ''' split inner group, or an outer part not linked to the inner group raise ApplicationException.
  ''' </summary>
  Private Sub pInitOrderedTables()

    Dim loSelectedTables As TablesCollection = TablesSelection().Tables

    If mcolOrdered Is Nothing Then

      ' Zero tables or several tables take the ordering path; with zero, every loop is empty and
      ' both results are empty collections.
      If TablesSelection.Tables.Count <> 1 Then

        Dim loOrdered As New Collection
        Dim loRemaining As New Collection
        Dim loDupRemaining As New Collection
        Dim loPreceding As New Collection

        Dim loTableFKs As New Collection
        Dim loInnerJoins As New Collection
        Dim loOrderedJoins As New Collection
        Dim loTable As DataTable

        For Each loSelected As DataTable In loSelectedTables
          ' Keyed by name so that later lookups by TableName find the selected tables.
          loRemaining.Add(loSelected, loSelected.TableName)
        Next

        For Each loFK As ForeignKeyConstraint In TablesSelection.ForeignKeys
          ' Self-joins and foreign keys to tables outside the selection take no part in ordering.
          If loFK.Table IsNot loFK.RelatedTable AndAlso loSelectedTables.Contains(loFK.Table) AndAlso loSelectedTables.Contains(loFK.RelatedTable) Then
            Dim loCol As Collection

            If ForeignKeyJoinExtensions.IsFullInner(loFK) Then
              ' Inner joins are 'simple', since they don't place any restrictions on the order in which the
              ' rest of the tables appear in the SQL. Move these to the beginning of the SQL and treat them
              ' as if they were a single table (hence the use of the 'loDupRemaining' collection)
              Try
                loInnerJoins.Add(loFK, loFK.Table.TableName & "/" & loFK.RelatedTable.TableName)
              Catch
              End Try
              Try
                loInnerJoins.Add(loFK, loFK.RelatedTable.TableName & "/" & loFK.Table.TableName)
              Catch
              End Try
              ' Both tables of an inner join become members of the inner group; the empty Catch
              ' ignores a table that is already in it.
              Try
                loDupRemaining.Add(loFK.Table, loFK.Table.TableName)
              Catch ex As Exception
              End Try
              Try
                loDupRemaining.Add(loFK.RelatedTable, loFK.RelatedTable.TableName)
              Catch ex As Exception
              End Try
            Else
              loTableFKs.Add(loFK, loFK.Table.TableName & "/" & loFK.RelatedTable.TableName)
              loTableFKs.Add(loFK, loFK.RelatedTable.TableName & "/" & loFK.Table.TableName)
            End If

            ' Index the FK document into both tables
            Try
              ' loPreceding maps each table name to a Collection of its foreign keys, keyed by the
              ' other table's name; a failed lookup means this is the table's first key, so its
              ' collection is created.
              loCol = CType(loPreceding(loFK.Table.TableName), Collection)
            Catch ex As Exception
              loCol = New Collection
              loPreceding.Add(loCol, loFK.Table.TableName)
            End Try
            loCol.Add(loFK, loFK.RelatedTable.TableName)

            Try
              loCol = CType(loPreceding(loFK.RelatedTable.TableName), Collection)
            Catch ex As Exception
              loCol = New Collection
              loPreceding.Add(loCol, loFK.RelatedTable.TableName)
            End Try
            loCol.Add(loFK, loFK.Table.TableName)

          End If
        Next

        ' Add tables that share the same 'single direction' (inner join) FK document
        ' No other tables are allowed to be joined in between these tables, and there
        ' is no way to define in SQL in what order these tables come in.
        If loDupRemaining.Count > 0 Then
          ' Start with the first table in the group
          loTable = CType(loDupRemaining.Item(1), DataTable)
          ' Depth-first over inner joins only, starting from the first inner table; any inner
          ' table still left afterwards cannot be reached through inner joins, so the group is
          ' split.
          pAddTableToOrderedList(loPreceding, loOrdered, loDupRemaining, loTable, True)
          If loDupRemaining.Count <> 0 Then _
            Throw New ApplicationException("Unable to determine JOIN order - INNER JOINS are non-consecutive, which is not supported.")
        End If

        ' Pick for start
        Dim loStart As DataTable
        For Each loTable In loRemaining
          Dim loFound As DataTable
          Try
            ' A failed lookup means the table is not in the inner group, so it becomes an outer
            ' table in loOrderedJoins and must have at least one foreign key.
            loFound = CType(loOrdered.Item(loTable.TableName), DataTable) ' And see if we can find it
          Catch
            loOrderedJoins.Add(loTable, loTable.TableName)
            Dim loFKs As Collection
            Try
              loFKs = CType(loPreceding(loTable.TableName), Collection) ' See if it joins to another table
            Catch ex As Exception
              Throw New ApplicationException("Table '" & loTable.TableName & "' does not join to any other table")
            End Try
            ' The first outer table with a key to an already ordered (inner) table becomes the
            ' start, so the outer part continues from the inner group.
            If loStart Is Nothing Then
              For Each loFK As ForeignKeyConstraint In loFKs
                Dim loOther As DataTable = loFK.Table
                If loOther Is loTable Then loOther = loFK.RelatedTable
                Try
                  loFound = CType(loOrdered.Item(loOther.TableName), DataTable)
                  loStart = loTable
                Catch ex As Exception
                End Try
              Next loFK
            End If
          End Try
        Next loTable
        If loOrderedJoins.Count > 0 Then
          ' When no table links to the inner group, the first selected table becomes the start
          ' only if there is no inner group at all.
          If loStart Is Nothing Then
            If loOrdered.Count = 0 Then
              loStart = CType(loRemaining(1), DataTable)
            Else
              Throw New ApplicationException("Unable to determine JOIN order - INNER joins and OUTER joins are not connected")
            End If
          End If
          ' The traversal visits only tables still in loOrderedJoins, so it cannot pass through
          ' inner-group tables; outer tables that can be reached only that way remain and cause
          ' the exception.
          pAddTableToOrderedList(loPreceding, loOrdered, loOrderedJoins, loStart, False)
          If loOrderedJoins.Count <> 0 Then _
              Throw New ApplicationException("Tables are present without any Join criteria to the remaining tables.")
        End If

        ' Create a dictionary of tables that must precede each table
        Dim loNewPreceding As New Collection
        ' Walking from last to first gives each join to the later of its two tables. For example,
        ' with order A, B, C and keys A-B and B-C, C takes B-C and it is removed from B's list,
        ' then B takes A-B, and A ends with none.
        For liPos As Integer = loOrdered.Count To 1 Step -1
          loTable = CType(loOrdered.Item(liPos), DataTable)
          Dim loFKs As Collection = CType(loPreceding.Item(loTable.TableName), Collection)
          Dim loTables As New Collection
          ' All tables that are present in the SQL must come before this table
          loNewPreceding.Add(loTables, loTable.TableName)
          For Each loFK As ForeignKeyConstraint In loFKs
            Dim loOther As DataTable = loFK.RelatedTable
            ' A key defined from the other table's side is stored as a reversed copy made by
            ' ForeignKeyJoinExtensions, and the other table is then read from loFK.Table.
            If loFK.Table Is loTable Then
              loTables.Add(loFK)
            Else
              ' Treat the join in reverse
              Dim loNewFK As ForeignKeyConstraint = ForeignKeyJoinExtensions.CreateReversedForeignKey(loFK)
              loTables.Add(loNewFK)
              loOther = loFK.Table
            End If
            If loOther IsNot loTable Then
              ' Remove the FK if we are dependent on it not the other way around
              Dim loOtherFKs As Collection = CType(loPreceding.Item(loOther.TableName), Collection)
              ' Removing this table from the earlier table's list keeps the same join from being
              ' attached there as well.
              loOtherFKs.Remove(loTable.TableName)
            End If
          Next loFK
        Next liPos

        ' Pass the ordered collections back to the property fields
        mcolOrdered = loOrdered
        mcolOrderedJoins = loNewPreceding

      Else

        ' Only one table - no need to perform any ordering
        mcolOrdered = New Collection
        mcolOrderedJoins = New Collection
        For Each loTable As DataTable In TablesSelection.Tables
          mcolOrdered.Add(loTable, loTable.TableName)
          mcolOrderedJoins.Add(New Collection, loTable.TableName)
        Next
      End If
    End If

  End Sub
  ''' <summary>
  ''' Adds the table to the ordered list, removes it from the remaining list, then recurses
  ''' depth-first into each joined table that is still remaining; with vbInnerJoinOnly, only full
  ''' inner keys are followed. The table must have an entry in vcolTableFKs, or the lookup throws.
  ''' </summary>
  Private Sub pAddTableToOrderedList(ByVal vcolTableFKs As Collection, ByVal vcolOrderedTables As Collection, _
                                     ByVal vcolRemainingTables As Collection, ByVal voAddTable As DataTable, ByVal vbInnerJoinOnly As Boolean)

    ' Remove it from the list of remaining tables,
    ' add it to the list of ordered tables
    vcolOrderedTables.Add(voAddTable, voAddTable.TableName)
    vcolRemainingTables.Remove(voAddTable.TableName)

    Dim loFKs As Collection = CType(vcolTableFKs.Item(voAddTable.TableName), Collection)

    ' Now begin processing each FK using recursion
    For Each loFK As ForeignKeyConstraint In loFKs

      Dim loAdd As DataTable = loFK.Table
      If loAdd Is voAddTable Then loAdd = loFK.RelatedTable

      Try
        ' A failed lookup here means the other table is no longer remaining, which the Catch below
        ' treats as already ordered.
        Dim loNext As DataTable = CType(vcolRemainingTables(loAdd.TableName), DataTable)
        If Not vbInnerJoinOnly OrElse ForeignKeyJoinExtensions.IsFullInner(loFK) Then
          Try
            ' redundant look at ordered collection
            Dim loNext2 As DataTable = CType(vcolOrderedTables(loAdd.TableName), DataTable)
          Catch ex As Exception
            pAddTableToOrderedList(vcolTableFKs, vcolOrderedTables, vcolRemainingTables, loAdd, vbInnerJoinOnly)
          End Try
        End If
      Catch ex As Exception

        ' The table has already been ordered
      End Try
    Next

  End Sub
#End Region

#Region " DuplicateTableDictionary class "

  ''' <summary>
  ''' Maps each alias name to the source DataTable it duplicates, keeps the pairs as TABLE nodes
  ''' under the given XML node, and raises events when aliases are added or removed. Keys use the
  ''' Hashtable's own equality, so Option Compare Text does not make alias lookups case-insensitive.
  ''' </summary>
  <Description("Maintains a collection of tables that appear more than once in a query.")> _
  Public Class DuplicateTableDictionary
    Inherits System.Collections.DictionaryBase
    Private moXML As XmlNode

#Region " Constructor "
    Friend Sub New(ByVal voInfoXML As XmlNode, _
                   ByVal voSourceDataSet As DataSet)
      moXML = voInfoXML

      Dim loNode As XmlNode
      Dim loNodeList As XmlNodeList = moXML.SelectNodes("TABLE")
      Dim loTable As DataTable
      Dim loHelper As DBTables.DataSetHelper
      Dim lsFromTable As String
      Dim lsName As String

      ' Loading uses Dictionary.Add directly, so no TableAdded events fire; entries whose
      ' FromTable cannot be resolved are skipped and are not written by the next fSave.
      For Each loNode In loNodeList
        lsName = GetAttribute(loNode, "Name")
        lsFromTable = GetAttribute(loNode, "FromTable")
        loHelper = New DBTables.DataSetHelper(voSourceDataSet)
        loTable = loHelper.ResolveTable(lsFromTable)
        If loTable IsNot Nothing Then

          Dictionary.Add(lsName, loTable)
        End If
      Next
    End Sub
#End Region

#Region " Dictionary Members "
    <Description("Adds a new table (and its alias) to the dictionary.")> _
    Public Sub Add(<Description("The alias of the table to add.")> ByVal vsName As String, _
                   <Description("The true/original name of the table.")> ByVal voFromTable As DataTable)
      ' A second alias with the same name throws DuplicateNameException, so each alias maps to
      ' exactly one source table.
      If Dictionary.Contains(vsName) Then
        Throw New DuplicateNameException(vsName & " already exists in the duplicate tables collection")
      End If

      Dictionary.Add(vsName, voFromTable)

      ' Raised after the entry is stored, so a handler that calls SourceTable finds it.
      RaiseEvent TableAdded(Me, New TableNameEventArgs(vsName))
    End Sub
    <Description("Removes a table from the dictionary.")> _
    Public Sub Remove(<Description("The alias name of the table to be removed.")> ByVal vsName As String)

      Dictionary.Remove(vsName)
      ' Raised after removal; QueryBuilderInfo's handler then drops the alias from the selection
      ' and from the working dataset.
      RaiseEvent TableRemoved(Me, New TableNameEventArgs(vsName))

    End Sub
    <Description("Returns true if the specified table alias name is present in the dictionary.")> _
    Public Function Contains(ByVal vsName As String) As Boolean
      Return Dictionary.Contains(vsName)
    End Function
    <Description("Returns the original table.")> _
    Function SourceTable(<Description("The alias name of the table.")> ByVal vsDupName As String) As DataTable
      ' Returns Nothing for an alias that is not present.
      Return CType(Dictionary.Item(vsDupName), DataTable)
    End Function
#End Region

    Friend Sub fSave()
      Dim loEntry As DictionaryEntry
      ' RemoveAll clears the node's children and attributes, so the saved entries are exactly the
      ' current ones; FromTable is written in upper case and the constructor resolves it back by
      ' name.
      moXML.RemoveAll()
      For Each loEntry In Me
        Dim loNode As XmlNode = AddUniqueNode(moXML, "TABLE", "Name", CType(loEntry.Key, String))
        SetAttribute(loNode, "FromTable", CType(loEntry.Value, DataTable).TableName.ToUpper)
      Next
    End Sub
    <Description("Fired when a table is added to the dictionary.")> _
    Public Event TableAdded(ByVal sender As Object, ByVal e As TableNameEventArgs)
    <Description("Fired when a table is removed to the dictionary.")> _
    Public Event TableRemoved(ByVal sender As Object, ByVal e As TableNameEventArgs)
  End Class
#End Region

#Region " TableNameEventArgs class "
  ''' <summary>
  ''' Carries the alias name for the TableAdded and TableRemoved events.
  ''' </summary>
  <Description("Provides table name information during an event.")> _
  Public Class TableNameEventArgs
    Inherits EventArgs
    Private msTable As String

    Public ReadOnly Property Table() As String
      Get
        Return msTable
      End Get
    End Property

    Public Sub New(ByVal vsTable As String)
      msTable = vsTable
    End Sub

  End Class
#End Region

End Class
