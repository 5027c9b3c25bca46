' Holds the value of a table field-mapping property: a list of pairings between columns of a left
' and a right set of tables. Map builds its FieldMapList lazily from the property XML, using the
' two DBTablesInfo sources found through the "LeftTable" and "RightTable" references and the join
' rules in FieldMapDesignTimeSettings. It then drops pairings whose columns no longer exist.
' OnRestoreFromPropertyXML clears the cached list, and OnSave writes it back to the MAPS node.
' Option Compare Text makes every string "=" here case-insensitive, including the table and column
' name matches.
Option Compare Text
Imports FENVEVIK.VisualScribe.Engine
Imports System.Xml
<System.ComponentModel.Description("'DataBase Table Field Mapping' data type Value Object.")> Public Class FieldMapInfo
    Inherits ParserValueObject

#Region " FieldMapList Structure Definition "
    ''' <summary>
    ''' Collection of FieldMapItem pairings that is tied to the property XML node it was read from
    ''' and writes back to.
    ''' </summary>
    <System.ComponentModel.Description("Provides a collection of mappings between the left hand and right hand table(s).")> Public Class FieldMapList
        Inherits CollectionBase

#Region " Class Structures "

        ''' <summary>
        ''' The property node whose MAPS child is rebuilt by SynchroniseXML.
        ''' </summary>
        Private moXML As XmlNode
        Private moLDataset As DataSet
        Private moRDataset As DataSet
        ''' <summary>
        ''' Holds the last duplicate-column message set by RemoveInvalidColumns.
        ''' </summary>
        Private msWarning As String = ""
        Private mbLSingle As Boolean
        Private mbRSingle As Boolean
        ''' <summary>
        ''' Join rules: when False, a left (or right) column may appear in at most one pairing.
        ''' </summary>
        Private mbAllowMultiLHS As Boolean
        Private mbAllowMultiRHS As Boolean


        ''' <summary>
        ''' Each MAPS/MAP node supplies LHS and RHS column names, plus optional LHSTable and
        ''' RHSTable table names.
        ''' </summary>
        <System.ComponentModel.Description("Creates a new instance.")> Friend Sub New(ByVal voXML As XmlNode, _
                         ByVal voLDataset As DataSet, _
                         ByVal voRDataset As DataSet, _
                         ByVal vbAllowMultiLHS As Boolean, _
                         ByVal vbAllowMultiRHS As Boolean)

            mbAllowMultiLHS = vbAllowMultiLHS
            mbAllowMultiRHS = vbAllowMultiRHS

            moLDataset = voLDataset
            moRDataset = voRDataset

            mbLSingle = voLDataset.Tables.Count = 1
            mbRSingle = voRDataset.Tables.Count = 1

            Dim oMap As FieldMapItem

            Dim coColNodes As XmlNodeList = voXML.SelectNodes("MAPS/MAP")
            Dim oCol As XmlNode
            Dim sLName, sLTable, sRName, sRTable As String 'Variables to store the table and column name represenation.
            Dim oEx As Exception                           'Exception placeholder.


            For Each oCol In coColNodes
                ' A MAP node whose table cannot be resolved makes psTableName throw, and the empty
                ' Catch skips that pairing without stopping the load.
                Try
                    sLName = GetAttribute(oCol, "LHS")
                    sLTable = psTableName(GetAttribute(oCol, "LHSTable"), voLDataset)
                    sRName = GetAttribute(oCol, "RHS")
                    sRTable = psTableName(GetAttribute(oCol, "RHSTable"), voRDataset)
                    oMap = New FieldMapItem(New FieldMapColumn(sLName, sLTable, voLDataset), _
                                            New FieldMapColumn(sRName, sRTable, voRDataset))

                    List.Add(oMap)
                Catch oEx
                End Try
            Next

            moXML = voXML

        End Sub

        ''' <summary>
        ''' Returns the given table name, or when it is empty, the name of the dataset's only table.
        ''' For example, an empty name against a one-table dataset whose table is "Orders" gives
        ''' "Orders". Against a two-table dataset it throws "Ambiguous column", and with no dataset
        ''' it throws "Table not found".
        ''' </summary>
        Private Function psTableName(ByVal vsOrigName As String, ByVal voDataset As DataSet) As String

            If vsOrigName = "" Then
                If (Not voDataset Is Nothing) Then
                    If voDataset.Tables.Count = 1 Then
                        vsOrigName = voDataset.Tables(0).TableName
                    Else
                        Throw New System.ApplicationException("Ambiguous column")
                    End If
                Else
                    Throw New System.ApplicationException("Table not found")
                End If
            End If

            psTableName = vsOrigName

        End Function

        ''' <summary>
        ''' Replaces the children of the MAPS node (creating MAPS if absent) with one MAP node per
        ''' pairing, storing the column and table names for each side.
        ''' </summary>
        Friend Sub SynchroniseXML()
            Dim oMaps As XmlNode = AddSingleNode(moXML, "MAPS")
            ' Clearing first keeps pairings removed from the list out of the saved XML.
            oMaps.RemoveAll()
            Dim oNode As XmlNode
            Dim oItem As FieldMapItem
            For Each oItem In Me
                oNode = AddNode(oMaps, "MAP")
                SetAttribute(oNode, "LHS", oItem.LHSCol.ColumnName)
                SetAttribute(oNode, "RHS", oItem.RHSCol.ColumnName)
                SetAttribute(oNode, "LHSTable", oItem.LHSCol.TableName)
                SetAttribute(oNode, "RHSTable", oItem.RHSCol.TableName)
            Next
        End Sub

        ''' <summary>
        ''' Adds the item after removing existing pairings that the join rules would conflict with.
        ''' With AllowMultiLHS False, adding A.x-&gt;B.z when A.x-&gt;B.y exists removes
        ''' A.x-&gt;B.y, so the count stays 1. When both sides allow multiples, only an identical
        ''' pairing is replaced. The return value is the new item's index.
        ''' </summary>
        <System.ComponentModel.Description("Adds a new FieldMapItem to the collection.")> Public Function Add( _
                            <System.ComponentModel.Description("The item to add.")> ByVal voItem As FieldMapItem) As Integer

            Dim oItem As FieldMapItem
            ' The loop walks a copy of the list, so List.Remove inside it does not disturb the
            ' iteration.
            Dim coItems(Count - 1) As FieldMapItem
            List.CopyTo(coItems, 0)
            For Each oItem In coItems
                If mbAllowMultiLHS = False AndAlso oItem.LHSCol.IsSameAs(voItem.LHSCol) Then GoTo Remove
                If mbAllowMultiRHS = False AndAlso oItem.RHSCol.IsSameAs(voItem.RHSCol) Then GoTo Remove
                ' When neither side is restricted, only an exact duplicate pair is removed.
                If mbAllowMultiLHS AndAlso mbAllowMultiRHS AndAlso oItem.LHSCol.IsSameAs(voItem.LHSCol) AndAlso oItem.RHSCol.IsSameAs(voItem.RHSCol) Then GoTo Remove
                GoTo Go_Out
Remove:
                List.Remove(oItem)
Go_Out:
            Next

            Add = List.Add(voItem)
        End Function

        <System.ComponentModel.Description("Removes the item as specified by the index into the collection.")> _
        Public Sub Remove(<System.ComponentModel.Description("The (0-based) index.")> ByVal nIndex As Integer)
            List.RemoveAt(nIndex)
        End Sub

        <System.ComponentModel.Description("Removes the specified FieldMapItem from the collection.")> Public Sub Remove( _
                        <System.ComponentModel.Description("The item to remove.")> ByVal voItem As FieldMapItem)

            List.Remove(voItem)
        End Sub

        Public Function Item(ByVal nIndex As Integer) As FieldMapItem
            Item = CType(List.Item(nIndex), FieldMapItem)
        End Function


        ''' <summary>
        ''' Walks the pairings by index, removing any pair whose left or right column cannot be
        ''' found in the given datasets. The index advances only when nothing was removed, because
        ''' removal shifts the next item into the current slot. Duplicate columns on a restricted
        ''' side are kept, and only the warning records them.
        ''' </summary>
        <System.ComponentModel.Description("Removes all FieldMapItems from the collection that no longer have valid columns.")> _
        Public Sub RemoveInvalidColumns( _
                     <System.ComponentModel.Description("The dataset that contains the valid datacolumn on the left hand side.")> ByVal voLeftTables As DataSet, _
                     <System.ComponentModel.Description("The dataset that contains the valid datacolumn on the right hand side.")> ByVal voRightTables As DataSet)

            Dim oLHSCols As Collection = New Collection
            Dim oRHSCols As Collection = New Collection

            Dim nIndex As Integer = 0
            Dim oItem As FieldMapItem
            Dim oLCol As DataColumn
            Dim oRCol As DataColumn
            Do While nIndex <= Count - 1
                oItem = Item(nIndex)
                oLCol = oItem.GetColumn(True, voLeftTables)
                oRCol = oItem.GetColumn(False, voRightTables)

                ' Or evaluates both sides, so both lookups have already run before the removal.
                If oLCol Is Nothing Or oRCol Is Nothing Then
                    Remove(nIndex)
                Else
                    nIndex += 1

                    If mbAllowMultiLHS = False Then
                        Try
                            ' A Collection rejects a repeated key, so a second pairing using the
                            ' same "Table.Column" throws here and is reported as a warning.
                            oLHSCols.Add(oLCol, oLCol.Table.TableName & "." & oLCol.ColumnName)
                        Catch oEx As System.Exception
                            ' Each duplicate overwrites msWarning, so only the last one found is
                            ' kept.
                            msWarning = "'" & _
                                        oLCol.Table.TableName & "." & _
                                        oLCol.ColumnName & _
                                        "' exists more than once on the Left Hand side of the field match."
                        End Try
                    End If
                    If mbAllowMultiRHS = False Then
                        Try
                            oRHSCols.Add(oRCol, oRCol.Table.TableName & "." & oRCol.ColumnName)
                        Catch oEx As System.Exception
                            msWarning = "'" & _
                                        oRCol.Table.TableName & "." & _
                                        oRCol.ColumnName & _
                                        "' exists more than once on the Right Hand side of the field match."
                        End Try
                    End If
                End If


            Loop

        End Sub

        <System.ComponentModel.Description("Returns a warning string if a warning state occurred during a call to .RemoveInvalidColumns.")> Public ReadOnly Property Warning() As String

            Get
                Return msWarning
            End Get

        End Property

#End Region

    End Class
#End Region

#Region " FieldMapInfoitem Structure Definition "

    ''' <summary>
    ''' One pairing of a left column with a right column.
    ''' </summary>
    <System.ComponentModel.Description("Represents a single column mapping between left and right hand table(s).")> Public Class FieldMapItem
        <System.ComponentModel.Description("The left hand column.")> Public LHSCol As FieldMapColumn
        <System.ComponentModel.Description("The right hand column.")> Public RHSCol As FieldMapColumn


        <System.ComponentModel.Description("Creates a new instance.")> Public Sub New(<System.ComponentModel.Description("The left hand column.")> ByVal vsLHCol As FieldMapColumn, _
                                                                                       <System.ComponentModel.Description("The right hand column.")> ByVal vsRHCol As FieldMapColumn)
            LHSCol = vsLHCol
            RHSCol = vsRHCol
        End Sub


        <System.ComponentModel.Description("Returns the corresponding column from a table in the specified dataset.")> Public Function GetColumn( _
                      <System.ComponentModel.Description("When true, returns the corresponding left hand column.")> ByVal vbLeft As Boolean, _
                      <System.ComponentModel.Description("The dataset from which to find the corresponding column.")> ByVal voFromDS As DataSet) As DataColumn

            ' Chooses the left or right column, then resolves it against the given dataset.
            Dim oCol As FieldMapColumn = CType(IIf(vbLeft, LHSCol, RHSCol), FieldMapColumn)
            GetColumn = oCol.GetColumn(voFromDS)
        End Function

    End Class

#End Region

#Region " FieldMapColumn Structure Definition "

    ''' <summary>
    ''' Names a column by table and column name together with the dataset it came from, and resolves
    ''' it to a live DataColumn when asked.
    ''' </summary>
    <System.ComponentModel.Description("Represents a single data column.")> Public Class FieldMapColumn
        Private msTable As String
        Private msCol As String
        Private mbIgnoreTableName As Boolean
        ''' <summary>
        ''' The dataset GetColumn falls back to when none is passed, and the one IsSameAs uses to
        ''' decide whether table names matter.
        ''' </summary>
        Private moFromDataset As DataSet


        <System.ComponentModel.Description("Creates a new instance.")> Public Sub New(<System.ComponentModel.Description("The column to be represented.")> ByVal voCol As DataColumn)
            msTable = voCol.Table.TableName
            msCol = voCol.ColumnName
            moFromDataset = voCol.Table.DataSet
        End Sub

        <System.ComponentModel.Description("Creates a new instance.")> Public Sub New(<System.ComponentModel.Description("The name of the column.")> ByVal vsColname As String, _
                                                                                      <System.ComponentModel.Description("The name of the table in which the column exists.")> ByVal vsTablename As String, _
                                                                                      <System.ComponentModel.Description("The DataSet to which the table belongs.")> ByVal voDataSet As DataSet)
            msTable = vsTablename
            msCol = vsColname
            moFromDataset = voDataSet
        End Sub

        <System.ComponentModel.Description("Returns the name of the table to which the column belongs.")> Public ReadOnly Property TableName() As String

            Get
                Return msTable
            End Get

        End Property

        <System.ComponentModel.Description("Returns the name of the column.")> Public ReadOnly Property ColumnName() As String

            Get
                Return msCol
            End Get

        End Property


        ''' <summary>
        ''' Finds the column by name in a table of the dataset, or in the stored dataset when none
        ''' is given. A dataset with one table uses that table whatever the stored table name is.
        ''' Otherwise DataSetHelper.ResolveTable picks the table, and a failure there is swallowed.
        ''' When no table is found, the result is Nothing.
        ''' </summary>
        <System.ComponentModel.Description("Returns a corresponding column from the specified dataset.")> Public Function GetColumn( _
                      <System.ComponentModel.Description("The dataset in which to find the corresponding column.")> Optional ByVal voDataSet As DataSet = Nothing) As DataColumn


            Dim oCol As DataColumn
            If voDataSet Is Nothing Then voDataSet = moFromDataset

            Dim oTable As DataTable
            If voDataSet.Tables.Count = 1 Then
                oTable = voDataSet.Tables.Item(0)
            Else
                Dim oHelp As DBTables.DataSetHelper = New DBTables.DataSetHelper(voDataSet)
                Try
                    oTable = oHelp.ResolveTable(TableName)
                Catch
                    'do nothing
                End Try
            End If

            If Not oTable Is Nothing Then
                ' Columns.Item with a name gives Nothing when the table has no such column.
                GetColumn = oTable.Columns.Item(ColumnName)
            Else
                Return oCol
            End If

        End Function

        ''' <summary>
        ''' With a single-table dataset only column names are compared, for example "ID" and "id"
        ''' match under Option Compare Text. Otherwise the table names must match as well.
        ''' </summary>
        <System.ComponentModel.Description("Returns true of the specified FieldMapColumn corresponds with the same field as this instance.")> Public Function IsSameAs( _
           <System.ComponentModel.Description("The FieldMapColumn item to be compared.")> ByVal voTo As FieldMapColumn) As Boolean

            If moFromDataset.Tables.Count = 1 Then
                Return (ColumnName = voTo.ColumnName)
            Else
                Return (ColumnName = voTo.ColumnName AndAlso TableName = voTo.TableName)
            End If
        End Function


        ''' <summary>
        ''' Builds the name from the resolved column, so it reflects the actual table and column
        ''' names. It throws when the column cannot be found.
        ''' </summary>
        <System.ComponentModel.Description("Returns a qualified 'Table.ColumnName' representation of the column.")> Public Function QualFieldName() As String

            Dim oCol As DataColumn = GetColumn()
            If Not oCol Is Nothing Then
                Return oCol.Table.TableName & "." & oCol.ColumnName
            Else
                Throw New System.ApplicationException("Column not found : " & ColumnName)
            End If

        End Function
    End Class
#End Region

#Region " Class Declarations"


    ''' <summary>
    ''' Cached mapping list, built on first access to Map and cleared when the property XML is
    ''' restored.
    ''' </summary>
    Private moMap As FieldMapList

    <System.ComponentModel.Description("Creates a new instance of the class")> Public Sub New( _
                      <System.ComponentModel.Description("The Element to which this Value belongs")> ByVal voBelongsToElement As Element, _
                      <System.ComponentModel.Description("The Property VarDefinition to which this Value belongs (Property Nodes only)")> ByVal voPropertyVarDef As VarDefinition)

        MyBase.New(voBelongsToElement, voPropertyVarDef)
    End Sub

    <System.ComponentModel.Description("Creates a new instance with an empty mapping.")> Public Sub New( _
          <System.ComponentModel.Description("The Element to which this value belongs.")> ByVal voBelongsToElement As Element)

        MyBase.New(voBelongsToElement, Nothing)

    End Sub


    ''' <summary>
    ''' Builds the list on first use. If either table source cannot be resolved, poInitMap yields
    ''' Nothing and moMap stays Nothing, so the next access tries again.
    ''' </summary>
    <System.ComponentModel.Description("Returns the Map.")> Public ReadOnly Property Map() As FieldMapList

        Get
            If moMap Is Nothing Then
                ' Slot 0 is never filled; slots 1 and 2 hold the left and right DBTablesInfo or
                ' stay Nothing when the lookup throws.
                Dim oAry As ArrayList = New ArrayList(3)
                oAry.Add(Nothing)
                oAry.Add(Nothing)
                oAry.Add(Nothing)

                Try
                    oAry.Item(1) = poLeftTables()
                Catch

                End Try
                Try
                    oAry.Item(2) = poRightTables()
                Catch

                End Try

                moMap = poInitMap(oAry)
            End If

            Return moMap
        End Get

    End Property

    ''' <summary>
    ''' The database target is taken from the left table source only.
    ''' </summary>
    <System.ComponentModel.Description("Returns the item that specifies which database to generate for.")> Public Function GenerateFor() As GenerateForInfo

        'Get left side table and return DB
        Return poLeftTables().GenerateFor

    End Function

    ''' <summary>
    ''' Returns Nothing unless both table sources are present. Otherwise it loads the pairings from
    ''' the property XML under the join rules from the design-time settings, then drops pairings
    ''' whose columns no longer resolve.
    ''' </summary>
    Private Function poInitMap(ByVal vAryTables As ArrayList) As FieldMapList

        ' And evaluates both checks even when the first already fails.
        If Not vAryTables.Item(1) Is Nothing And Not vAryTables.Item(2) Is Nothing Then

            ' The cast assumes this property's design-time settings are
            ' FieldMapDesignTimeSettings.
            Dim oSettings As FieldMapDesignTimeSettings = CType(VarDefinition.DesignTimeSettings, FieldMapDesignTimeSettings)
            Dim dsLeft As DataSet = CType(vAryTables.Item(1), DBTablesInfo).Tables
            Dim dsRight As DataSet = CType(vAryTables.Item(2), DBTablesInfo).Tables

            Dim oMap As FieldMapList = New FieldMapList(Me.PropertyXML, dsLeft, dsRight, oSettings.AllowMultipleJoinsOnLeft, oSettings.AllowMultipleJoinsOnRight)
            oMap.RemoveInvalidColumns(dsLeft, dsRight)

            Return oMap

        End If

    End Function

    ''' <summary>
    ''' Follows the "LeftTable" reference registered by FieldMapDesignTimeSettings and reads its
    ''' "DBTables" value. Any failure along that chain propagates to the caller.
    ''' </summary>
    Private Function poLeftTables() As DBTablesInfo

        Return CType(NodeReferences().Item("LeftTable").FindNodeRef().ValueObject("DBTables"), DBTablesInfo)

    End Function

    ''' <summary>
    ''' Same lookup as poLeftTables, through the "RightTable" reference.
    ''' </summary>
    Private Function poRightTables() As DBTablesInfo

        Return CType(NodeReferences().Item("RightTable").FindNodeRef().ValueObject("DBTables"), DBTablesInfo)

    End Function


    <System.ComponentModel.Description("Returns the DataSet representing the table(s) on the Left hand side.")> Public Function LTables() As DataSet
        Return poLeftTables().Tables
    End Function

    <System.ComponentModel.Description("Returns the DataSet representing the table(s) on the Right hand side.")> Public Function RTables() As DataSet
        Return poRightTables().Tables
    End Function

    <System.ComponentModel.Description("Returns the DataSet representing the table(s) on the Left or Right hand side.")> Public Function Tables( _
                 <System.ComponentModel.Description("When true, returns the table(s) on the left hand side.")> ByVal vbLeft As Boolean) As DataSet
        ' Only the requested side is resolved.
        If vbLeft Then Return LTables()
        Return RTables()
    End Function


#End Region

#Region "DoUpdate"

    ''' <summary>
    ''' Dropping the cache makes the next Map access rebuild the list from the restored XML.
    ''' </summary>
    Protected Overrides Sub OnRestoreFromPropertyXML()

        moMap = Nothing

    End Sub

    Protected Overrides Sub OnSave()
        ' Writes the in-memory pairings into the property XML before it is saved.
        ' When the map cannot be built, the property XML is left as it is.
        Dim oMap As FieldMapList = Map
        If Not oMap Is Nothing Then oMap.SynchroniseXML()
    End Sub

#End Region

End Class
