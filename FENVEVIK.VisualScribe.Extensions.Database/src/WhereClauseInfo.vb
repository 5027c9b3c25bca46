' Holds the query-grid state of a WHERE clause value. Each XML ROW under WHEREITEMS becomes a
' Field bound to one column, a whole table (*) or free text, and carries criteria by column, sort,
' alias, show and aggregate settings. GridRows loads these rows on first use into a
' RawFieldsCollection. Its Friend add, remove and reinitialise events feed five filtered views,
' and each view decides membership in its FieldAdded override and records failures instead of
' throwing. WhereString walks one view by criteria column, joining criteria in one column with AND
' and separate columns with OR, and formats names through the GenerateFor server manager. Saving
' rewrites WHEREITEMS from the grid, while changing HasGroupBy or restoring from XML drops the
' grid so every view is rebuilt; string comparisons and Select Case here ignore case because of
' Option Compare Text.
Option Compare Text
Option Explicit On

Imports FENVEVIK.VisualScribe.Engine
Imports FENVEVIK.VisualScribe.Utility
Imports System.ComponentModel
Imports System.Data.Common
Imports System.Xml

''' <summary>
''' Owns the grid collection and all five filtered views and creates them together in pInitFields.
''' Setting moGridFields to Nothing makes the next pInitFields rebuild every view, so no view
''' outlives the grid it listens to.
''' </summary>
<Description("'Where clause' data type Value Object.")> _
Public Class WhereClauseInfo
    Inherits ParserValueObjectWithTableSelect

    ''' <summary>
    ''' Property-node constructor: the grid XML is the WHEREITEMS child of this value's own property
    ''' XML, and the table selection is left for SelFields to build on first read.
    ''' </summary>
    <Description("Creates a new instance of the class")> _
    Public Sub New(<Description("The Element to which this Value belongs")> ByVal voBelongsToElement As Element, _
                   <Description("The Property VarDefinition to which this Value belongs (Property Nodes only)")> ByVal voPropertyVarDef As VarDefinition)
        MyBase.New(voBelongsToElement, voPropertyVarDef)
        pInit()

    End Sub

    ''' <summary>
    ''' Constructor for callers that already hold the table selection and grid XML. Unlike the
    ''' property-node constructor it sets the select-all and select-none flags, and it registers the
    ''' generate-for reference so GenerateFor can resolve the target server.
    ''' </summary>
    <Description("Creates a new instance of the class")> _
    Public Sub New(<Description("The Element to which this Value belongs")> ByVal voBelongsTo As Engine.Element, _
                   <Description("A selection of tables that may be used in the where clause.")> ByVal voSelFields As MultiTableFields, _
                   <Description("XML data that contains the row data of the where clause.")> ByVal voWhereXML As Xml.XmlNode _
                    , <Description("A reference to a GenerateForInfo item that specifies the Database Server to generate for")> ByVal voGenFor As NodeReference, _
                    <Description("True if all fields are to be automatically selected.")> Optional ByVal vbSelectAllAvailFields As Boolean = False, _
                    <Description("True if no fields are to be selected.")> Optional ByVal vbSelectNoFields As Boolean = False)
        ' No property VarDefinition is passed here, so this instance depends on voSelFields for
        ' its table selection rather than on the lazy build in SelFields.
        MyBase.New(voBelongsTo, Nothing)

        mbSelNoFields = vbSelectNoFields

        mbSelectAllAvailFields = vbSelectAllAvailFields
        moWhereData = voWhereXML
        ' Stores a clone of voGenFor under the key GENTYPE; GenerateForNodeRef reads it back by
        ' that same key, so the two key texts must stay equal.
        NodeReferences.Add(voGenFor.Clone, "GENTYPE")

        moSelFields = voSelFields
        ' pCommonInit reads the GroupBy attribute from moWhereData, so it has to run after
        ' moWhereData is assigned.
        pCommonInit()
    End Sub

    ''' <summary>
    ''' Property-node setup: clears the selection so SelFields builds it on first use, and binds the
    ''' grid to this value's WHEREITEMS node before reading its GroupBy flag.
    ''' </summary>
    Private Sub pInit()
        moSelFields = Nothing
        moWhereData = WhereData()
        pCommonInit()

    End Sub

    Private Sub pCommonInit()
        ' Val of a missing or empty attribute gives 0, so grouping is off unless the stored
        ' attribute is a non-zero number, such as the 1 written by fSaveToXML.
        mbHasGroupBy = (Val(modXML.GetAttribute(moWhereData, "GroupBy")) <> 0)
    End Sub

    ''' <summary>
    ''' Table selection the grid columns are resolved against; Nothing until supplied by the
    ''' constructor or built by SelFields.
    ''' </summary>
    Private moSelFields As MultiTableFields
    Private moValidWhere As XmlNode

    ''' <summary>
    ''' Cached answer of pInitCrit; Uninitialised makes CritSetForAll recompute it. It is reset only
    ''' when HasGroupBy changes or the value is restored from XML, not when grid rows change.
    ''' </summary>
    Private mnCritSetForAll As TriState = TriState.Uninitialised
    ''' <summary>
    ''' Passed to every filtered view when it is built, so a new value takes effect only after the
    ''' views are rebuilt, which the HasGroupBy setter arranges.
    ''' </summary>
    Private mbHasGroupBy As Boolean
    Private mbHasSelectDistinct As Boolean
    ''' <summary>
    ''' WHEREITEMS node the grid rows are loaded from; each rebuild of the grid reads it again.
    ''' </summary>
    Private moWhereData As XmlNode
    Private mbSelectAllAvailFields As Boolean = False
    ''' <summary>
    ''' Starts True and is assigned only by the explicit constructor, so property-node instances
    ''' build their visible view over an empty grid.
    ''' </summary>
    Private mbSelNoFields As Boolean = True

    <Description("Returns the item that specifies which database to generate for.")> _
    Public Overridable Function GenerateFor() As GenerateForInfo
        ' Follows the GENTYPE reference to its node and takes that node's value object registered
        ' as DBSelection; DirectCast throws if the value is some other type.
        Return DirectCast(GenerateForNodeRef.FindNodeRef.ValueObject("DBSelection"), GenerateForInfo)
    End Function

    <Description("Returns a node reference that refers to the item that specifies which database to generate for.")> _
    Public Overridable Function GenerateForNodeRef() As NodeReference
        Return NodeReferences.Item("GENTYPE")
    End Function

#Region " Fields Collections "

    ''' <summary>
    ''' When no selection was supplied, builds one on first read from the owning element's property
    ''' node named after this value's VarDefinition, together with that node's data, and caches it
    ''' in moSelFields.
    ''' </summary>
    <Description("Returns the selection of tables.")> _
    Public ReadOnly Property SelFields() As MultiTableFields
        Get
            If moSelFields Is Nothing Then
                moSelFields = New MultiTableFieldsSingleSourced(DirectCast(Me.BelongsToElement.PropertyNode(Me.VarDefinition.Name).ValueObject(""), ParserValueObjectWithTableSelect), _
                                                                Me.BelongsToElement.PropertyNodeData(Me.VarDefinition.Name))
            End If
            Return moSelFields
        End Get
    End Property

    ''' <summary>
    ''' The filtered views; each is bound to a raw collection in pInitFields and is replaced
    ''' whenever the grid is rebuilt.
    ''' </summary>
    Private moAllVisibleFields As AllVisibleFieldsCollection
    Private moAllCritFields As AllCritFieldsCollection
    ''' <summary>
    ''' The grid itself; Nothing means the rows must be reloaded from XML on next access.
    ''' </summary>
    Private moGridFields As RawFieldsCollection
    Private moSortFields As AllSortFieldsCollection
    Private moGroupByFields As AllGroupByFieldsCollection
    Private moHavingFields As AllHavingFieldsCollection


    ''' <summary>
    ''' A filtered, read-only view over a RawFieldsCollection. It handles the grid's Friend events
    ''' through WithEvents, lets each subclass decide in FieldAdded whether a field belongs, and
    ''' caches the largest criteria column among its members.
    ''' </summary>
    <Description("The base class for various Where Clause field collections.")> _
    Public MustInherit Class FieldsCollection
        Inherits CollectionBase

        ''' <summary>
        ''' voRawFields may be Nothing; then no events arrive and only the subclass constructor
        ''' fills the list.
        ''' </summary>
        Public Sub New(ByVal voRawFields As RawFieldsCollection)
            moRawFields = voRawFields
        End Sub

        Private WithEvents moRawFields As RawFieldsCollection
        ''' <summary>
        ''' Cached result of CriteriaCount, with -1 meaning stale. Add, remove and reinitialise
        ''' events reset it; editing criteria on a field already in the view does not.
        ''' </summary>
        Private mnCritCount As Int32 = -1

        <Description("Called when a field is added to the Raw Fields collection.")> _
        Protected MustOverride Sub FieldAdded(<Description("The Field that was added")> ByVal voFieldInfo As Field)

        <Description("Returns the Raw (grid) collection of fields.")> _
        Protected Function RawFields() As RawFieldsCollection
            Return moRawFields
        End Function

        ''' <summary>
        ''' Default removal only drops the field if it is present; views that also track names
        ''' override this.
        ''' </summary>
        <Description("Called when a field is removed from the Raw Fields collection.")> _
        Protected Overridable Sub FieldRemoved(<Description("The Field that was removed")> ByVal voFieldInfo As Field)
            If List.Contains(voFieldInfo) Then
                List.Remove(voFieldInfo)
            End If
        End Sub

        ''' <summary>
        ''' Exceptions thrown by FieldAdded, keyed by the field that caused them, so an error
        ''' disappears when that field is removed.
        ''' </summary>
        Private mcolAddError As New LookupDictionary

        <Description("Returns an error that was raised during the creation of the collection, or nothing of no errors occurred.")> _
        Public Function [Error]() As Exception
            ' Returns the value of the first entry enumerated, so when several fields failed only
            ' one exception is reported.
            For Each oEntry As DictionaryEntry In mcolAddError
                Return DirectCast(oEntry.Value, Exception)
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Wraps FieldAdded so that a rejected field (duplicate name, missing alias, invalid
        ''' aggregate) does not stop the grid from loading. The exception is recorded, and the
        ''' WhereClauseInfo accessors throw it later.
        ''' </summary>
        Private Sub moRawFields_FieldAdded(ByVal sender As Object, ByVal e As RawFieldsCollection.FieldEventArgs) Handles moRawFields.fFieldAdded
            Try
                FieldAdded(e.Field)
            Catch ex As Exception
                mcolAddError.Add(ex, e.Field)
            End Try
            mnCritCount = -1
        End Sub

        ''' <summary>
        ''' Removal errors are ignored. Any add error recorded for this field is dropped, so
        ''' removing the offending row clears the view's error.
        ''' </summary>
        Private Sub moRawFields_FieldRemoved(ByVal sender As Object, ByVal e As RawFieldsCollection.FieldEventArgs) Handles moRawFields.fFieldRemoved
            Try
                FieldRemoved(e.Field)
            Catch ex As Exception
            End Try
            mnCritCount = -1
            If mcolAddError.Contains(e.Field) Then mcolAddError.Remove(e.Field)
        End Sub

        <Description("Returns the specified field in the list.")> _
        Public Overridable Function Item(<Description("The (0-based) index that identifies the item.")> ByVal vnIndex As Int32) As Field
            Return DirectCast(List.Item(vnIndex), Field)
        End Function

        <Description("Returns the maximum number of criteria for all fields in the collection.")> _
        Public Overridable Function CriteriaCount() As Int32
            ' Largest MaxColumn over the members, 0 for an empty view. Example: one field with
            ' criteria in column 1 and another in columns 1 and 3 gives 3, so WhereString makes
            ' three passes, and column 2 adds nothing because no field has criteria there.
            If mnCritCount = -1 Then
                Dim nMax As Int32 = 0, nObjMax As Int32
                For Each oField As Field In Me
                    nObjMax = oField.Criteria.MaxColumn
                    nMax = CInt(IIf(nMax <= nObjMax, nObjMax, nMax))
                Next
                mnCritCount = nMax
            End If
            Return mnCritCount
        End Function

        ''' <summary>
        ''' The grid was cleared or is being rebuilt: empty the view and forget the errors and
        ''' cached count. pReinit follows this with an add event for each field still in the grid.
        ''' </summary>
        Private Sub moRawFields_Reinitialised(ByVal sender As Object, ByVal e As System.EventArgs) Handles moRawFields.fReinitialised
            Clear()
            mcolAddError = New LookupDictionary
            mnCritCount = -1
        End Sub
    End Class

    ''' <summary>
    ''' Fields whose criteria go into the WHERE clause. Without grouping this is every field with
    ''' criteria except whole-table (*) fields. With grouping only hidden fields qualify, because
    ''' the HAVING view takes criteria on shown fields.
    ''' </summary>
    <Description("Returns a collection of all fields that have criteria specified")> _
    Friend Class AllCritFieldsCollection
        Inherits FieldsCollection

        Public Sub New(ByVal voRawFields As RawFieldsCollection, ByVal vbGroupBy As Boolean)
            MyBase.New(voRawFields)
            mbGroupBy = vbGroupBy
        End Sub

        Private mbGroupBy As Boolean

        Protected Overrides Sub FieldAdded(ByVal voFieldInfo As Field)
            With voFieldInfo
                If .Criteria.Count > 0 Then
                    If mbGroupBy Then
                        ' With grouping, a hidden * field is taken only when its aggregate is
                        ' neither Count nor CountDistinct, since those two go to the HAVING view.
                        If Not .Show Then
                            If TypeOf .Col Is ColumnInfoAll Then
                                If .GroupBy <> Field.GroupByType.Count AndAlso .GroupBy <> Field.GroupByType.CountDistinct Then
                                    List.Add(voFieldInfo)
                                End If
                            ElseIf Not TypeOf .Col Is ColumnInfoAll Then
                                List.Add(voFieldInfo)
                            End If
                        End If
                    ElseIf Not TypeOf .Col Is ColumnInfoAll Then
                        List.Add(voFieldInfo)
                    End If
                End If
            End With
        End Sub
    End Class

    ''' <summary>
    ''' Filled only when grouping: criteria on a * field aggregated with Count or CountDistinct, or
    ''' on any other shown field. Together with AllCritFieldsCollection this splits criteria between
    ''' WHERE and HAVING.
    ''' </summary>
    <Description("Returns a collection of all fields that appear in the HAVING clause")> _
    Friend Class AllHavingFieldsCollection
        Inherits FieldsCollection

        Public Sub New(ByVal voRawFields As RawFieldsCollection, ByVal vbGroupBy As Boolean)
            MyBase.New(voRawFields)
            mbGroupBy = vbGroupBy
        End Sub

        Private mbGroupBy As Boolean

        Protected Overrides Sub FieldAdded(ByVal voFieldInfo As Field)
            If mbGroupBy Then
                With voFieldInfo
                    If .Criteria.Count > 0 Then
                        If TypeOf .Col Is ColumnInfoAll Then
                            If .GroupBy = Field.GroupByType.Count OrElse .GroupBy = Field.GroupByType.CountDistinct Then
                                List.Add(voFieldInfo)
                            End If
                        ElseIf voFieldInfo.Show Then
                            List.Add(voFieldInfo)
                        End If
                    End If
                End With
            End If
        End Sub
    End Class

    ''' <summary>
    ''' Fields that appear in the select list. Each must resolve to a name that is unique within the
    ''' view.
    ''' </summary>
    <Description("Returns a collection of fields marked as visible")> _
    Friend Class AllVisibleFieldsCollection
        Inherits FieldsCollection

        Public Sub New(ByVal voRawFields As RawFieldsCollection, ByVal vbGroupBy As Boolean)
            MyBase.New(voRawFields)
            mbGroupBy = vbGroupBy
        End Sub

        ''' <summary>
        ''' Builds a view of every column of every selected table without listening to any grid.
        ''' Names are made distinct by appending a counter: if two tables both have ID, the first
        ''' keeps ID and the second gets alias ID1. Collection keys ignore case, so Id and ID also
        ''' collide.
        ''' </summary>
        Public Sub New(ByVal voSelFields As MultiTableFields, ByVal vbGroupBy As Boolean)
            MyBase.New(Nothing)
            Dim colHash As New Collection
            mbGroupBy = vbGroupBy

            For Each oEntry As DictionaryEntry In voSelFields.Tables
                Dim oTable As DataTable = CType(oEntry.Value, DataTable)
                For Each oColumn As DataColumn In oTable.Columns
                    Dim nTry As Int32 = 0
                    Dim sName As String
                    Dim sTempName As String
                    Dim oField As WhereClauseInfo.Field
                    Do
                        sTempName = ""
                        sName = oColumn.ColumnName + CStr(IIf(nTry = 0, "", CStr(nTry)))
                        Try
                            ' Reading a missing key from a Collection throws. The empty Catch
                            ' leaves sTempName empty, which marks the name as free.
                            sTempName = CType(colHash(sName), String)
                        Catch ex As Exception
                        End Try
                        If sTempName = "" Then
                            If nTry = 0 Then
                                oField = New WhereClauseInfo.Field(New ColumnInfoSingle(oColumn))
                            Else
                                oField = New WhereClauseInfo.Field(New ColumnInfoSingle(oColumn))
                                oField.FieldAlias = sName
                            End If
                            oField.fParentCollection = RawFields()
                            List.Add(oField)
                            colHash.Add(sName, sName)
                            Exit Do
                        Else
                            nTry += 1
                        End If
                    Loop
                Next
            Next
        End Sub

        Private mbGroupBy As Boolean

        ''' <summary>
        ''' Hidden fields are ignored. A * field without grouping is expanded into one field per
        ''' column through GetAllFields. With grouping it is allowed only as Count or CountDistinct;
        ''' any other aggregate throws, and the base handler records that as this view's error.
        ''' </summary>
        Protected Overrides Sub FieldAdded(ByVal voFieldInfo As Field)
            If voFieldInfo.Show Then
                Dim col As Collection
                If TypeOf voFieldInfo.Col Is ColumnInfoAll Then
                    If mbGroupBy Then
                        If voFieldInfo.GroupBy = Field.GroupByType.Count OrElse voFieldInfo.GroupBy = Field.GroupByType.CountDistinct Then
                            ' The * field itself is added. Because * must have an alias, a
                            ' COUNT(*) row is accepted only when it has an alias.
                            pAddField(voFieldInfo)
                        Else
                            Throw New ApplicationException("Unable to use " & voFieldInfo.Col.QualifiedDisplayString & " in this way with aggregate functions")
                        End If
                    Else
                        col = voFieldInfo.GetAllFields
                        For Each fld As Field In col
                            pAddField(fld)
                        Next
                    End If
                Else
                    pAddField(voFieldInfo)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Names already used in this view, stored with the name as both key and value, for
        ''' duplicate detection.
        ''' </summary>
        Private mcolFieldNames As New Microsoft.VisualBasic.Collection

        ''' <summary>
        ''' The name is the alias when HasFieldAlias is set, else the column's EditFieldString; *
        ''' and free-text columns without an alias throw. Example: two shown rows for column Name
        ''' with no alias both resolve to Name, so the second throws the duplicate message.
        ''' </summary>
        Private Sub pAddField(ByVal voFld As Field)
            Dim sFieldName, sTempFieldName As String
            Dim oError As Exception

            With voFld
                If voFld.HasFieldAlias Then
                    sFieldName = .FieldAlias

                ElseIf .Col.MustHaveAlias Then
                    Throw New ApplicationException(.Col.QualifiedDisplayString & " requires an alias")
                Else
                    sFieldName = .Col.EditFieldString

                End If

                sTempFieldName = ""
                Try
                    ' Item throws for a missing key and leaves sTempFieldName empty, which marks
                    ' the name as unused.
                    sTempFieldName = CType(mcolFieldNames.Item(sFieldName), String)
                Catch ex As Exception
                    oError = ex
                End Try
                If sTempFieldName = "" Then
                    voFld.fParentCollection = RawFields()
                    List.Add(voFld)
                    mcolFieldNames.Add(sFieldName, sFieldName)
                Else
                    Throw New ApplicationException("The field '" & sFieldName & "' is present more than once in the Query.  Please use a field alias to make the selected field names unique.")
                End If
            End With
        End Sub

        ''' <summary>
        ''' The name set is reset with the list, otherwise a reload would report every field as a
        ''' duplicate of itself.
        ''' </summary>
        Protected Overrides Sub OnClear()
            mcolFieldNames = New Microsoft.VisualBasic.Collection
            MyBase.OnClear()
        End Sub

        <Description("Called when a field is removed from the Raw Fields collection.")> _
        Protected Overrides Sub FieldRemoved(<Description("The Field that was removed")> ByVal voFieldInfo As Field)
            If List.Contains(voFieldInfo) Then
                List.Remove(voFieldInfo)
                pRemoveFieldName(voFieldInfo)
            ElseIf TypeOf voFieldInfo.Col Is ColumnInfoAll Then
                Dim col As Collection = voFieldInfo.GetAllFields
                For Each fld As Field In col
                    ' A column's name is freed only when that column field is actually in the
                    ' list; the base call then removes it.
                    If List.Contains(fld) Then pRemoveFieldName(fld)
                    MyBase.FieldRemoved(fld)
                Next
            End If
        End Sub

        ''' <summary>
        ''' Must derive the name exactly as pAddField did, otherwise a stale name would stay in the
        ''' set and block a later add.
        ''' </summary>
        Private Sub pRemoveFieldName(ByVal voFld As Field)
            Dim sFieldName As String
            If voFld.HasFieldAlias Then
                sFieldName = voFld.FieldAlias
            Else
                sFieldName = voFld.Col.EditFieldString
            End If
            If mcolFieldNames.Contains(sFieldName) Then mcolFieldNames.Remove(sFieldName)
        End Sub
    End Class
    ''' <summary>
    ''' Fields with a sort direction. When grouping, only shown fields are kept.
    ''' </summary>
    <Description("Returns a collection of fields by which to be sorted")> _
    Friend Class AllSortFieldsCollection
        Inherits FieldsCollection

        Public Sub New(ByVal voRawFields As RawFieldsCollection, ByVal vbGroupBy As Boolean)
            MyBase.New(voRawFields)
            mbGroupBy = vbGroupBy
        End Sub

        Private mbGroupBy As Boolean

        Protected Overrides Sub FieldAdded(ByVal voFieldInfo As Field)
            If voFieldInfo.Sort <> Field.SortType.None Then
                If Not mbGroupBy Or voFieldInfo.Show Then
                    List.Add(voFieldInfo)
                End If
            End If
        End Sub
    End Class

    ''' <summary>
    ''' Filled only when grouping: shown fields with plain GroupBy form the GROUP BY list. A * field
    ''' with any aggregate other than Count or CountDistinct throws, and that error is recorded,
    ''' though AllGroupFields does not rethrow it.
    ''' </summary>
    <Description("Returns a collection of all fields to group by")> _
    Friend Class AllGroupByFieldsCollection
        Inherits FieldsCollection

        Public Sub New(ByVal voRawFields As RawFieldsCollection, ByVal vbGroupBy As Boolean)
            MyBase.New(voRawFields)
            mbGroupBy = vbGroupBy
        End Sub

        Private mbGroupBy As Boolean

        Protected Overrides Sub FieldAdded(ByVal voFieldInfo As Field)
            If mbGroupBy Then
                If TypeOf voFieldInfo.Col Is ColumnInfoAll AndAlso (voFieldInfo.GroupBy <> Field.GroupByType.Count AndAlso voFieldInfo.GroupBy <> Field.GroupByType.CountDistinct) Then
                    Throw New ApplicationException("Aggregates (Group By) cannot be used with " & voFieldInfo.Col.QualifiedDisplayString)
                Else
                    If voFieldInfo.GroupBy = Field.GroupByType.GroupBy AndAlso voFieldInfo.Show Then List.Add(voFieldInfo)
                End If
            End If

        End Sub
    End Class

    ''' <summary>
    ''' The grid rows in order. Every change raises the Friend event before the public one, so the
    ''' filtered views are updated before outside subscribers run.
    ''' </summary>
    <Description("Provides a collection of all fields as they appear in the criteria grid.")> _
    Public Class RawFieldsCollection
        Inherits CollectionBase

        <Description("Fired when a field is added to the collection.")> _
        Public Event FieldAdded(ByVal sender As Object, ByVal e As FieldEventArgs)

        <Description("Fired when a field is removed to the collection.")> _
        Public Event FieldRemoved(ByVal sender As Object, ByVal e As FieldEventArgs)

        <Description("Fired when a the collection is reinitialised.")> _
        Public Event Reinitialised(ByVal sender As Object, ByVal e As EventArgs)

        ''' <summary>
        ''' Friend counterparts of the public events, handled by FieldsCollection through
        ''' WithEvents.
        ''' </summary>
        Friend Event fFieldAdded(ByVal sender As Object, ByVal e As FieldEventArgs)
        Friend Event fFieldRemoved(ByVal sender As Object, ByVal e As FieldEventArgs)
        Friend Event fReinitialised(ByVal sender As Object, ByVal e As EventArgs)

        Private moSelFields As MultiTableFields
        Private moRootXML As XmlNode
        Private moWhereInfo As WhereClauseInfo

        Friend Sub New(ByVal voWhereClauseInfo As WhereClauseInfo)
            moWhereInfo = voWhereClauseInfo
        End Sub

        ''' <summary>
        ''' Field.GroupBy reads this through its parent collection, so a field's aggregate counts
        ''' only while the owning WhereClauseInfo is grouped.
        ''' </summary>
        Friend ReadOnly Property HasGroupBy() As Boolean
            Get
                Return moWhereInfo.HasGroupBy
            End Get
        End Property

        <Description("Returns the specified Field.")> _
        Public Function Item(<Description("The (0-based) index of the item to return.")> ByVal vnIndex As Int32) As Field
            Return DirectCast(List.Item(vnIndex), Field)
        End Function

        ''' <summary>
        ''' Loads one field per ROWS/ROW node in document order. A row that cannot be built, such as
        ''' one with an unknown table or column, is skipped without error. The parent is set before
        ''' the events are raised because the views read Field.GroupBy, which goes through
        ''' fParentCollection.
        ''' </summary>
        Friend Sub fInit(ByVal voFieldsXML As XmlNode, ByVal voSelFields As MultiTableFields)
            moSelFields = voSelFields
            moRootXML = voFieldsXML
            Dim oRowXML As XmlNode
            Dim oRows As XmlNodeList = voFieldsXML.SelectNodes("ROWS/ROW")
            Dim oField As Field
            Dim oError As Exception
            Dim oArgs As FieldEventArgs

            For Each oRowXML In oRows
                oField = Nothing
                Try
                    oField = poNewFieldFromXML(oRowXML, voSelFields)
                Catch ex As Exception
                    oError = ex
                End Try
                If Not oField Is Nothing Then
                    List.Add(oField)
                    oField.fParentCollection = Me
                    oArgs = New FieldEventArgs(oField)
                    RaiseEvent fFieldAdded(Me, oArgs)
                    RaiseEvent FieldAdded(Me, oArgs)
                End If
            Next
        End Sub

        ''' <summary>
        ''' The Field attribute selects the column kind: * for a whole table, _FreeText for free
        ''' text read from a FREETEXT child, otherwise a column name looked up in the row's
        ''' TableSource table. The matching ignores case.
        ''' </summary>
        Private Function poNewFieldFromXML(ByVal voFieldXML As XmlNode, ByVal voSelfields As MultiTableFields) As Field
            Dim nSort As Field.SortType
            Dim oField As Field
            Dim sAlias As String
            Dim sFieldName As String = modXML.GetAttribute(voFieldXML, "Field")
            Dim sSort As String
            Dim oAllTable As DataTable
            Dim oFreeTextXML As XmlNode
            Dim oColumn As DataColumn
            Dim oTable As DataTable
            Dim sGroupBy As String

            Select Case sFieldName
                Case "*"
                    oAllTable = poGetTableFromFieldXML(voFieldXML, voSelfields)
                    oField = New Field(New ColumnInfoAll(oAllTable))
                Case "_FreeText"
                    oFreeTextXML = modXML.AddSingleNode(voFieldXML, "FREETEXT")
                    oField = New Field(New ColumnInfoFreeText(oFreeTextXML))
                Case Else
                    oTable = poGetTableFromFieldXML(voFieldXML, voSelfields)
                    oColumn = oTable.Columns(sFieldName)
                    If oColumn Is Nothing Then
                        Throw New ApplicationException("Column '" & sFieldName & "' not found")
                    End If
                    oField = New Field(New ColumnInfoSingle(oColumn))
            End Select

            ' A missing or empty Show attribute reads as 0, so such a row is hidden.
            oField.Show = (Val(modXML.GetAttribute(voFieldXML, "Show")) <> 0)
            sAlias = modXML.GetAttribute(voFieldXML, "Alias")
            oField.FieldAlias = sAlias
            sSort = modXML.GetAttribute(voFieldXML, "Sort")
            ' Sort values other than asc or desc, including empty, mean no sort.
            Select Case sSort
                Case "asc"
                    nSort = Field.SortType.Ascending
                Case "desc"
                    nSort = Field.SortType.Descending
                Case Else
                    nSort = Field.SortType.None
            End Select
            oField.Sort = nSort
            ' Hidden rows are forced to plain GroupBy, so an aggregate stored on a hidden row is
            ' not loaded.
            If oField.Show Then
                sGroupBy = modXML.GetAttribute(voFieldXML, "GroupBy")
                oField.GroupBy = Field.GroupByToType(sGroupBy)
            Else
                oField.GroupBy = Field.GroupByType.GroupBy
            End If
            pInitCrit(voFieldXML, oField)
            Return oField
        End Function

        ''' <summary>
        ''' Looks TableSource up first as a key of Tables. If that finds nothing, the value that the
        ''' Tables default member gives for the same key is tried as another name. Throws when
        ''' neither finds a table, which fInit turns into a skipped row.
        ''' </summary>
        Private Function poGetTableFromFieldXML(ByVal voFieldXML As XmlNode, ByVal voSelFields As MultiTableFields) As DataTable
            Dim oTable As DataTable
            Dim sTableSource As String = modXML.GetAttribute(voFieldXML, "TableSource")

            oTable = voSelFields.Tables.Item(sTableSource)
            If oTable Is Nothing Then
                Dim sOtherName As String = voSelFields.Tables()(sTableSource)
                If sOtherName <> "" Then
                    oTable = voSelFields.Tables.Item(sOtherName)
                End If
            End If
            If oTable Is Nothing Then
                Throw New ApplicationException("Source table not found")
            End If
            Return oTable
        End Function

        Private Sub pInitCrit(ByVal voFieldXML As XmlNode, ByVal voFld As Field)
            Dim colCrit As New CriteriaDictionary
            Dim oCritXML As XmlNode
            Dim oCritNodes As XmlNodeList
            Dim sRIndex As String = modXML.GetAttribute(voFieldXML, "RIndex")
            oCritNodes = voFieldXML.SelectNodes("ancestor::WHEREITEMS[1]/COLS/COL/CRIT[@RIndex='" & sRIndex & "']")
            Dim oCrit As FreeTextCollection
            Dim nCol As Int32
            Dim sCIndex As String

            For Each oCritXML In oCritNodes
                sCIndex = modXML.GetAttribute(oCritXML.ParentNode, "CIndex")
                nCol = CInt(Val(sCIndex))
                oCrit = New FreeTextCollection(oCritXML)
                ' Two CRIT nodes for the same row and column make Add throw, and fInit then skips
                ' the whole row.
                voFld.Criteria.Add(oCrit, nCol)
            Next
        End Sub

        ''' <summary>
        ''' A field may belong to only one grid. Adding a field already in this grid is not
        ''' rejected.
        ''' </summary>
        <Description("Adds a field to the collection.")> _
        Public Sub Add(<Description("The field to add.")> ByVal voField As Field)
            If Not voField.fParentCollection Is Nothing AndAlso Not voField.fParentCollection Is Me Then
                Throw New ApplicationException("The Field object is already a member of another collection")
            End If
            List.Add(voField)
            voField.fParentCollection = Me
            Dim oArgs As New FieldEventArgs(voField)
            RaiseEvent fFieldAdded(Me, oArgs)
            RaiseEvent FieldAdded(Me, oArgs)
        End Sub

        ''' <summary>
        ''' Rewrites WHEREITEMS from scratch. Rows are numbered 1, 2, 3 counting only the fields
        ''' written, and each criterion goes under COL CIndex with the same RIndex, which is the
        ''' layout pInitCrit reads back. Fields whose table is no longer in the selection are
        ''' dropped.
        ''' </summary>
        Friend Sub Save(ByVal voWhereItems As XmlNode)
            ' XmlNode.RemoveAll removes attributes as well as children, so attributes such as
            ' GroupBy have to be written after this call.
            voWhereItems.RemoveAll()
            Dim colTables As Collection
            Dim nRow As Int32
            Dim oColsXML As XmlNode
            Dim oField As Field
            Dim oRowsXML As XmlNode = modXML.AddSingleNode(voWhereItems, "ROWS")
            nRow = 0
            colTables = pcolGetTableCollection()
            oColsXML = modXML.AddSingleNode(voWhereItems, "COLS")
            Dim bInclude As Boolean
            Dim oTableEnt As DictionaryEntry
            Dim oItem As Object
            Dim oError As Exception
            Dim oCrit As FreeTextCollection
            Dim oCritEnt As DictionaryEntry
            Dim oRowXML, oFreeTextXML, oColXML, oCritXML As XmlNode

            For Each oField In Me
                bInclude = True
                oTableEnt = Nothing
                If TypeOf oField.Col Is ColumnInfoTableBase Then
                    Try
                        ' The table's DictionaryEntry is found by DataTable name, so TableSource
                        ' is written with the selection's own key, which poGetTableFromFieldXML
                        ' looks up on load.
                        oItem = colTables(DirectCast(oField.Col, ColumnInfoTableBase).Table.TableName)
                        bInclude = Not (oItem Is Nothing)
                        oTableEnt = CType(oItem, DictionaryEntry)
                    Catch ex As Exception
                        ' A table missing from the selection makes Collection indexing throw; the
                        ' field is then left out.
                        oError = ex
                        bInclude = False
                    End Try
                End If

                If bInclude Then
                    ' nRow counts only written rows, so skipped fields leave no gaps in RIndex.
                    oRowXML = modXML.AddUniqueNode(oRowsXML, "ROW", "RIndex", CStr(nRow + 1))
                    Select Case True
                        Case TypeOf oField.Col Is ColumnInfoTableBase
                            modXML.SetAttribute(oRowXML, "TableSource", CStr(oTableEnt.Key))
                    End Select
                    Select Case True
                        Case TypeOf oField.Col Is ColumnInfoSingle
                            modXML.SetAttribute(oRowXML, "Field", oField.Col.EditFieldString)
                        Case TypeOf oField.Col Is ColumnInfoAll
                            modXML.SetAttribute(oRowXML, "Field", "*")
                        Case TypeOf oField.Col Is ColumnInfoFreeText
                            modXML.SetAttribute(oRowXML, "Field", "_FreeText")
                            oFreeTextXML = modXML.AddSingleNode(oRowXML, "FREETEXT")
                            With DirectCast(oField.Col, ColumnInfoFreeText)
                                If Not .FreeText Is Nothing Then
                                    .FreeText.fSaveTo(oFreeTextXML)
                                End If
                            End With
                    End Select
                    ' Written in the same vocabularies that poNewFieldFromXML and
                    ' Field.GroupByToType read back.
                    modXML.SetAttribute(oRowXML, "Sort", CStr(IIf(oField.Sort = Field.SortType.Ascending, "asc", IIf(oField.Sort = Field.SortType.Descending, "desc", ""))))
                    modXML.SetAttribute(oRowXML, "Alias", oField.FieldAlias)
                    modXML.SetAttribute(oRowXML, "Show", CStr(IIf(oField.Show, "1", "0")))
                    modXML.SetAttribute(oRowXML, "GroupBy", Field.GroupByToString(oField.GroupBy))
                    For Each oCritEnt In oField.Criteria
                        oCrit = DirectCast(oCritEnt.Value, FreeTextCollection)
                        oColXML = modXML.AddUniqueNode(oColsXML, "COL", "CIndex", oCritEnt.Key.ToString)
                        oCritXML = modXML.AddUniqueNode(oColXML, "CRIT", "RIndex", CStr(nRow + 1))
                        oCrit.fSaveTo(oCritXML)
                    Next
                    nRow += 1
                End If
            Next
        End Sub

        ''' <summary>
        ''' Tells the views to clear, then replays an add event for every current field so each view
        ''' rebuilds its membership.
        ''' </summary>
        Private Sub pReinit()
            Dim oField As Field
            Dim oArgs As FieldEventArgs
            RaiseEvent fReinitialised(Me, EventArgs.Empty)
            RaiseEvent Reinitialised(Me, EventArgs.Empty)
            For Each oField In Me
                oArgs = New FieldEventArgs(oField)
                RaiseEvent fFieldAdded(Me, oArgs)
                RaiseEvent FieldAdded(Me, oArgs)
            Next
        End Sub

        ''' <summary>
        ''' Keyed by DataTable name, each item holding the whole DictionaryEntry so Save can write
        ''' the selection's key for a table.
        ''' </summary>
        Private Function pcolGetTableCollection() As Collection
            Dim colTables As New Collection
            Dim oEnt As DictionaryEntry
            Dim oTable As DataTable

            For Each oEnt In moSelFields.Tables
                oTable = DirectCast(oEnt.Value, DataTable)
                colTables.Add(oEnt, oTable.TableName)
            Next
            Return colTables
        End Function

        ''' <summary>
        ''' Only a member is removed. The parent link is cleared before the events, so handlers see
        ''' a detached field.
        ''' </summary>
        <Description("Removes the specified field from the collection.")> _
        Public Sub Remove(<Description("The field to be removed.")> ByVal voField As Field)
            If List.Contains(voField) Then
                List.Remove(voField)
                voField.fParentCollection = Nothing
                Dim oArgs As New FieldEventArgs(voField)
                RaiseEvent fFieldRemoved(Me, oArgs)
                RaiseEvent FieldRemoved(Me, oArgs)
            End If
        End Sub

        ''' <summary>
        ''' Detaches every field and tells the views to clear before the list itself is emptied.
        ''' </summary>
        Protected Overrides Sub OnClear()
            Dim oField As Field
            For Each oField In Me
                oField.fParentCollection = Nothing
            Next
            RaiseEvent fReinitialised(Me, EventArgs.Empty)
            RaiseEvent Reinitialised(Me, EventArgs.Empty)
            MyBase.OnClear()
        End Sub

        <Description("Provides Field information during an event.")> _
        Public Class FieldEventArgs
            Inherits EventArgs

            Private moField As WhereClauseInfo.Field

            Public Sub New(ByVal voField As WhereClauseInfo.Field)
                moField = voField
            End Sub

            Public ReadOnly Property Field() As WhereClauseInfo.Field
                Get
                    Return moField
                End Get
            End Property
        End Class
    End Class

#End Region

    ''' <summary>
    ''' Builds the grid and its views on first use, then returns the grid.
    ''' </summary>
    <Description("Returns an object that maintains the specifics of each row of the where clause.")> _
    Public Function GridRows() As RawFieldsCollection
        pInitFields()
        Return moGridFields
    End Function

    ''' <summary>
    ''' Creates the grid first, then every view bound to it, and only then loads the rows, so each
    ''' view gets an add event for every loaded row.
    ''' </summary>
    Private Sub pInitFields()
        If moGridFields Is Nothing Then
            moGridFields = New RawFieldsCollection(Me)
            ' Select-none binds the visible view to a new empty grid so it stays empty. Select-all
            ' builds it from every column of SelFields. Otherwise it follows the grid.
            If mbSelNoFields Then
                moAllVisibleFields = New AllVisibleFieldsCollection(New RawFieldsCollection(Me), mbHasGroupBy)
            ElseIf SelectAllAvailfields() Then
                moAllVisibleFields = New AllVisibleFieldsCollection(SelFields, mbHasGroupBy)
            Else
                moAllVisibleFields = New AllVisibleFieldsCollection(moGridFields, mbHasGroupBy)
            End If

            moAllCritFields = New AllCritFieldsCollection(moGridFields, mbHasGroupBy)
            moSortFields = New AllSortFieldsCollection(moGridFields, mbHasGroupBy)
            moGroupByFields = New AllGroupByFieldsCollection(moGridFields, mbHasGroupBy)
            moHavingFields = New AllHavingFieldsCollection(moGridFields, mbHasGroupBy)

            moGridFields.fInit(moWhereData, SelFields)
        End If
    End Sub

    <Description("Returns true if all available fields are to be selected.")> _
    Public ReadOnly Property SelectAllAvailfields() As Boolean
        Get
            Return mbSelectAllAvailFields
        End Get
    End Property


    ''' <summary>
    ''' Setting a different value drops the grid and the cached criteria result. The next access
    ''' reloads rows from moWhereData, so grid changes not yet saved to XML are not carried over.
    ''' </summary>
    <Description("Sets/gets a value that indicates that this where clause is part of a GROUP BY query.")> _
    Public Property HasGroupBy() As Boolean
        Get
            Return mbHasGroupBy
        End Get
        Set(ByVal bNew As Boolean)
            ' Compares with Not bNew so that only a real change resets anything.
            If mbHasGroupBy = Not (bNew) Then
                mbHasGroupBy = bNew
                moGridFields = Nothing
                mnCritSetForAll = TriState.Uninitialised
            End If
        End Set
    End Property

#Region " Interface to field collections "

    ''' <summary>
    ''' Each of these accessors builds the grid if needed and throws the error recorded while fields
    ''' joined that view, so a duplicate name or missing alias surfaces here.
    ''' </summary>
    <Description("Returns all visible/selected fields.")> _
    Public Function AllVisibleFields() As FieldsCollection
        pInitFields()
        If moAllVisibleFields.Error Is Nothing Then
            Return moAllVisibleFields
        Else
            Throw moAllVisibleFields.Error
        End If
    End Function

    <Description("Returns all fields that have criteria assigned to them.")> _
    Public Function AllCriteriaFields() As FieldsCollection
        pInitFields()
        If moAllCritFields.Error Is Nothing Then
            Return moAllCritFields
        Else
            Throw moAllCritFields.Error
        End If
    End Function

    <Description("Returns all fields that participate in the SORT clause.")> _
    Public Function AllSortfields() As FieldsCollection
        pInitFields()
        If moSortFields.Error Is Nothing Then
            Return moSortFields
        Else
            Throw moSortFields.Error
        End If
    End Function

    ''' <summary>
    ''' Unlike the three accessors above, the group and having views are returned without checking
    ''' their recorded error.
    ''' </summary>
    <Description("Returns all fields that participate in the GROUP BY clause.")> _
    Public Function AllGroupFields() As FieldsCollection
        pInitFields()
        Return moGroupByFields
    End Function

    <Description("Returns all fields that participate in the HAVING clause.")> _
    Public Function AllHavingFields() As FieldsCollection
        pInitFields()
        Return moHavingFields
    End Function

#End Region

    ''' <summary>
    ''' Starts from every column of every selected table, keyed Table/Column. It removes each column
    ''' that has a single-column field in AllCriteriaFields and caches True only if none remain.
    ''' Example: columns A, B and C where only A and B have criteria leave C, giving False; with no
    ''' selected columns the result is True.
    ''' </summary>
    Private Sub pInitCrit()
        Dim oNoCrit As New Collection
        Dim oEnt As DictionaryEntry
        Dim oTable As DataTable

        If mnCritSetForAll = TriState.Uninitialised Then
            For Each oEnt In SelFields.Tables
                oTable = DirectCast(oEnt.Value, DataTable)
                For Each oColumn As DataColumn In oTable.Columns
                    oNoCrit.Add(oColumn, oColumn.Table.TableName & "/" & oColumn.ColumnName)
                Next
            Next
            ' AllCriteriaFields throws here if the criteria view recorded an error.
            For Each oField As Field In AllCriteriaFields()
                If TypeOf oField.Col Is ColumnInfoSingle Then
                    With DirectCast(oField.Col, ColumnInfoSingle)
                        Try
                            ' Removing a missing key throws; a column already removed by an
                            ' earlier field is absorbed by the empty Catch.
                            oNoCrit.Remove(.Table.TableName & "/" & .Column.ColumnName)
                        Catch ex As Exception
                        End Try
                    End With
                End If
            Next

            If oNoCrit.Count > 0 Then
                mnCritSetForAll = TriState.FalseValue
            Else
                mnCritSetForAll = TriState.TrueValue
            End If
        End If
    End Sub

    <Description("Returns true if every available field is included in .AllVisibleFields.")> _
    Public Function CritSetForAll() As Boolean
        pInitCrit()
        Return (mnCritSetForAll = TriState.TrueValue)
    End Function

    ''' <summary>
    ''' Gets the WHEREITEMS child of the property XML through modXML.AddSingleNode, the same helper
    ''' and node name that fSaveToXML uses, so loading and saving address the same node.
    ''' </summary>
    Private Function WhereData() As XmlNode
        Return modXML.AddSingleNode(Me.PropertyXML, "WHEREITEMS")
    End Function


    <Description("Returns a text representation of the Where clause.")> _
    Public Function WhereString( _
            <Description("True if line breaks are to be included before ORs.")> ByVal vbORLineBreaks As Boolean, _
            <Description("Specifies the format of the string to built.")> ByVal vnMode As OutputMode, _
            <Description("when true, generates the HAVING clause instead of the WHERE clause.")> Optional ByVal vbHavingFields As Boolean = False) As String

        ' Picks the having or criteria view and delegates; IIf evaluates both accessors before
        ' choosing one.
        Return psWhereString(vbORLineBreaks, vnMode, IIf(vbHavingFields, AllHavingFields, AllCriteriaFields))

    End Function

    ''' <summary>
    ''' Treats each criteria column as one OR branch. For column n it visits every field in the
    ''' view, joins the fields with criteria in column n by AND (by commas for SET and value lists),
    ''' and joins non-empty branches with OR. Example in WhereClause mode: A has =1 in column 1 and
    ''' =3 in column 2 and B has &gt;2 in column 1, giving (A = 1 AND B &gt; 2) OR (A = 3), with
    ''' names formatted by the server manager.
    ''' </summary>
    Private Function psWhereString( _
            ByVal vbORLineBreaks As Boolean, _
            ByVal vnMode As OutputMode, _
            ByVal voFields As FieldsCollection) As String


        Dim nCrit As Int32
        Dim oColumn As DataColumn
        Dim oCrit As String
        Dim sResults As String
        Dim colUnselected As Collection


        ' The selection must exist, because both the field names and the NotUsed list come from
        ' its tables.
        If SelFields Is Nothing Then
            Err.Raise(-2147221504, , "Unable to calculate WHERE clause - Source table information not present")
        Else
            sResults = ""

            'Fixup called when we go to let us know that we're effectively converting
            'from a "where" to a "set", so we don't have to display multiples
            '(such as for OR)
            Select Case vnMode
                ' A SET clause or value list cannot express alternatives, so more than one
                ' criteria column raises an error.
                Case OutputMode.ValuesList, OutputMode.SetClause, OutputMode.SetClauseQualified
                    If voFields.CriteriaCount > 1 Then
                        Err.Raise(-2147221504, , "Unable to display as 'set' clause - OR components present")
                    End If
                ' NotUsed starts with every column keyed Table.Column and later removes those that
                ' carry criteria.
                Case OutputMode.NotUsed
                    colUnselected = New Collection
                    For Each oEnt As DictionaryEntry In SelFields.Tables
                        Dim oTable As DataTable = DirectCast(oEnt.Value, DataTable)
                        For Each oColumn In oTable.Columns
                            colUnselected.Add(oColumn, oColumn.Table.TableName & "." & oColumn.ColumnName)
                        Next
                    Next
            End Select

            ' With no criteria in the view CriteriaCount is 0 and this loop never runs, so every
            ' mode returns empty text except NotUsed, which then lists all columns.
            For nCrit = 1 To voFields.CriteriaCount
                Dim sCritText As String = ""
                Dim sTemp As String
                Dim sColName As String
                Dim oInfo As Field
                Dim oTableHelper As DBTable.DataTableHelper
                Dim sFieldName As String
                Dim oServer As DBServerGenHandler

                For Each oInfo In voFields

                    If TypeOf oInfo.Col Is ColumnInfoSingle Then
                        oColumn = DirectCast(oInfo.Col, ColumnInfoSingle).Column
                    Else
                        oColumn = Nothing
                    End If

                    Select Case vnMode
                        ' Field lists ignore criteria and list each field of the view once; the
                        ' loop exits after the first pass.
                        Case OutputMode.FieldList
                            sTemp = oInfo.Col.FieldString(GenerateFor.ServerManager, True)
                            sCritText &= (CStr(IIf(sCritText = "", "", ", ")) & sTemp)

                        Case OutputMode.FieldListQual
                            If Not oColumn Is Nothing Then oTableHelper = New DBTable.DataTableHelper(oColumn.Table)
                            sTemp = oInfo.Col.QualifiedSQLString(GenerateFor.ServerManager)
                            sCritText &= (CStr(IIf(sCritText = "", "", ", ")) & sTemp)
                    End Select

                    ' Item returns Nothing for a column in which this field has no criteria, which
                    ' skips the field for this branch.
                    If Not oInfo.Criteria.Item(nCrit) Is Nothing AndAlso oInfo.Criteria.Item(nCrit).Count <> 0 Then

                        Select Case vnMode
                            Case OutputMode.SetClause, OutputMode.SetClauseQualified, OutputMode.ValuesList
                                sCritText &= IIf(sCritText = "", "", ", ")

                            Case OutputMode.WhereClause, OutputMode.WhereClauseQualified, OutputMode.WhereClauseAlias
                                sCritText &= IIf(sCritText = "", "", " AND ")
                        End Select

                        oServer = GenerateFor.ServerManager

                        Select Case vnMode
                            Case OutputMode.ValuesList
                                ' Value lists keep only the value part and drop the operator that
                                ' pFixRawCrit splits off.
                                pFixRawCrit(oInfo.Criteria.Item(nCrit).SQLText(oServer), oCrit, sTemp)
                                sCritText &= sTemp

                            ' WhereClause and SetClause share formatting without table names; the
                            ' SET form differs only in its comma separator.
                            Case OutputMode.WhereClause, OutputMode.SetClause
                                sCritText &= GetFormattedCriteria(oInfo.Criteria.Item(nCrit).SQLText(oServer), oInfo, False, True, False)

                            Case OutputMode.SetClauseQualified
                                sCritText &= GetFormattedCriteria(oInfo.Criteria.Item(nCrit).SQLText(oServer), oInfo, False, True, True)

                            Case OutputMode.WhereClauseQualified
                                sCritText &= GetFormattedCriteria(oInfo.Criteria.Item(nCrit).SQLText(oServer), oInfo, False, True, True)

                            ' Alias mode shows the alias where one is set, and its branches are
                            ' not wrapped in parentheses below.
                            Case OutputMode.WhereClauseAlias
                                sCritText &= GetFormattedCriteria(oInfo.Criteria.Item(nCrit).SQLText(oServer), oInfo, True, True, True)

                            ' A field that is not a single column, or a column already removed,
                            ' makes Remove throw, and that is ignored.
                            Case OutputMode.NotUsed
                                Try
                                    colUnselected.Remove(oColumn.Table.TableName & "." & oColumn.ColumnName)
                                Catch
                                End Try
                        End Select
                    End If
                Next
                ' Only the two plain WHERE modes put each branch in parentheses; vbORLineBreaks
                ' starts each OR on a new line instead of after a space.
                If sCritText <> "" Then
                    Select Case vnMode
                        Case OutputMode.WhereClause, OutputMode.WhereClauseQualified
                            sCritText = "(" & sCritText & ")"

                    End Select
                    sResults &= IIf(sResults = "", "", IIf(vbORLineBreaks, vbCrLf, " ") & "OR ") & sCritText
                End If

                Select Case vnMode
                    Case OutputMode.FieldList, OutputMode.FieldListQual
                        Exit For
                End Select
            Next

            ' NotUsed discards the branch text and returns the remaining columns as qualified
            ' names, comma-separated.
            If vnMode = OutputMode.NotUsed Then
                Dim oTableHelper As DBTable.DataTableHelper
                Dim sFieldName As String
                Dim sColName As String
                sResults = ""
                For Each oColumn In colUnselected
                    oTableHelper = New DBTable.DataTableHelper(oColumn.Table)
                    sFieldName = oColumn.ColumnName
                    sColName = GenerateFor.ServerManager.GetSQLFormattedQualifiedFieldName(oTableHelper, sFieldName)
                    sResults &= (IIf(sResults = "", "", ", ") & sColName)
                Next
            End If

        End If
        Return sResults
    End Function


    ''' <summary>
    ''' Splits the raw text into operator and value with pFixRawCrit and puts the field's name and a
    ''' space in front. Example: &gt;10 on Price gives the formatted Price name, then &gt; 10; like
    ''' A% gives LIKE A%. The name is the alias when vbShowAlias is set and an alias exists. For
    ''' plain GroupBy and Expression fields it is the server's group-by name when table names are
    ''' wanted, else the SQL field string; aggregates always use the group-by name.
    ''' </summary>
    <Description("Formats the specified criteria into an SQL string.")> _
    Public Function GetFormattedCriteria(<Description("The Raw criteria value.")> ByVal vsRawCrit As String, _
                      <Description("The field to which the criteria applies.")> ByVal voForField As Field, _
                      <Description("When true, uses the alias name rather than the original field name.")> _
                      Optional ByVal vbShowAlias As Boolean = False, _
                      <Description("Returns all visible/selected fields.")> _
                      Optional ByVal vbShowFieldName As Boolean = True, _
                      <Description("Include the table name with the field name.")> _
                      Optional ByVal vbShowTableName As Boolean = True) As String

        Dim sRawOp As String
        Dim sResult As String
        Dim sOp As String


        pFixRawCrit(vsRawCrit, sOp, sRawOp)
        sResult = ""
        With voForField
            ' With vbShowFieldName False only the operator and the value are returned.
            If vbShowFieldName Then
                If Not vbShowAlias OrElse voForField.FieldAlias = "" Then
                    If .GroupBy = Field.GroupByType.GroupBy OrElse _
                            .GroupBy = Field.GroupByType.Expression Then
                        If vbShowTableName Then
                            sResult = GenerateFor.ServerManager.GetGroupByName(.Col, .GroupBy)
                        Else
                            sResult = .Col.FieldString(GenerateFor.ServerManager, True)
                        End If
                    Else
                        sResult = GenerateFor.ServerManager.GetGroupByName(.Col, .GroupBy)
                    End If
                Else
                    sResult = voForField.FieldAlias
                    GenerateFor.ServerManager.GetSQLFormattedFieldName(sResult, DBServerGenHandler.ItemType.FieldName)
                End If
                sResult &= " "
            End If
        End With

        Return sResult & sOp & " " & sRawOp

    End Function

    ''' <summary>
    ''' Splits trimmed criteria text into an operator and a value through the ByRef arguments.
    ''' Leading =, &lt; and &gt; characters are gathered one by one, so &lt;=5 gives &lt;= and 5,
    ''' and a leading like (any case) gives LIKE. Without such an operator, is X gives IS, not null
    ''' gives IS NOT and NULL, not X gives NOT, and null alone gives IS and NULL.
    ''' </summary>
    Private Function pFixRawCrit(ByVal vsRawCrit As String, ByRef rsPrefix As String, ByRef rsCrit As String)
        rsPrefix = ""
        rsCrit = ""
        vsRawCrit = Trim(vsRawCrit)
        Do
            Dim bDoExit As Boolean = True
            ' Each pass strips one comparison character; the loop ends on the first pass that
            ' strips nothing or finds like.
            Select Case Left$(vsRawCrit, 1)
                Case "=", "<", ">"
                    rsPrefix &= Left$(vsRawCrit, 1)
                    vsRawCrit = Mid$(vsRawCrit, 2)
                    bDoExit = False
            End Select
            Select Case Left(vsRawCrit, 4)
                Case "like"
                    rsPrefix = "LIKE"
                    vsRawCrit = Mid$(vsRawCrit, 5).Trim
                    bDoExit = True
            End Select
            If bDoExit Then Exit Do
        Loop
        ' Word operators are tried only when no symbol operator was found.
        If rsPrefix = "" Then
            'Look for set operators, is?
            If vsRawCrit.ToLower.StartsWith("is") Then
                rsPrefix = "IS"
                vsRawCrit = Mid$(vsRawCrit, 3)
            ElseIf vsRawCrit.ToLower.StartsWith("not") Then
                ' A not … null text becomes IS NOT with the rest upper-cased, so not null gives IS
                ' NOT and NULL.
                If vsRawCrit.ToLower.EndsWith("null") Then
                    rsPrefix = "IS NOT"
                    vsRawCrit = Mid$(vsRawCrit, 4).Trim.ToUpper
                Else
                    rsPrefix = "NOT"
                    vsRawCrit = Mid$(vsRawCrit, 4)
                End If
            ElseIf vsRawCrit = "null" Then
                rsPrefix = "IS"
                vsRawCrit = "NULL"
            End If
        End If

        vsRawCrit = Trim(vsRawCrit)

        ' Bare values compare for equality: 5 gives = and 5, and empty text gives = and an empty
        ' value.
        If rsPrefix = "" Then
            rsPrefix = "="
        End If
        rsCrit = vsRawCrit

    End Function

    ''' <summary>
    ''' Decides both which parts psWhereString emits and how names are formatted; the field-list
    ''' modes ignore criteria, and NotUsed uses criteria only to strike columns off.
    ''' </summary>
    <Description("Specifies the mode of output when generating a Where clause.")> _
    Public Enum OutputMode
        <Description("A normal WHERE clause.")> WhereClause
        <Description("A WHERE clause where each field is fully qualified with table names included.")> WhereClauseQualified
        <Description("A WHERE clause, where each field is specified in terms of its alias value.")> WhereClauseAlias
        <Description("A SET clause.")> SetClause
        <Description("A SET clause with fully qualified field names.")> SetClauseQualified
        <Description("A comma seperated list of all selected, visible fields.")> FieldList
        <Description("A comma seperated list of all criteria values.")> ValuesList
        <Description("A comma seperated list of all selected, visible fields (fully qualified).")> FieldListQual
        <Description("A comma seperated list of fields that were NOT selected.")> NotUsed
    End Enum

    ''' <summary>
    ''' Three-state cache flag for mnCritSetForAll, where Uninitialised means not yet computed.
    ''' </summary>
    Private Enum TriState
        Uninitialised
        TrueValue
        FalseValue
    End Enum

    ''' <summary>
    ''' Table references are node references keyed TABLEREF followed by the index, for example
    ''' TABLEREF2 for index 2.
    ''' </summary>
    Public Overrides Function TableRef(ByVal vnIndex As Int32) As NodeReference
        Return NodeReferences.Item("TABLEREF" & vnIndex)
    End Function

    ''' <summary>
    ''' The property XML was replaced, so the grid and the cached criteria result are dropped and
    ''' rebuilt from it on next access.
    ''' </summary>
    Protected Overrides Sub OnRestoreFromPropertyXML()
        moGridFields = Nothing
        mnCritSetForAll = TriState.Uninitialised
    End Sub

    ''' <summary>
    ''' Saves the table selection, then the grid into WHEREITEMS, and only then writes the GroupBy
    ''' flag, because the grid save clears the node's attributes. Calling GridRows loads the grid
    ''' from XML first if it was not loaded yet.
    ''' </summary>
    Friend Sub fSaveToXML(ByVal voPropertyXML As Xml.XmlNode)

        Dim oWhereItems As XmlNode = modXML.AddSingleNode(voPropertyXML, "WHEREITEMS")

        SelFields.Save()
        GridRows.Save(oWhereItems)
        modXML.SetAttribute(oWhereItems, "GroupBy", CStr(IIf(HasGroupBy, "1", "0")))
    End Sub

    Protected Overrides Sub OnSave()
        fSaveToXML(Me.PropertyXML)
    End Sub

    ''' <summary>
    ''' Maps a criteria column number to one field's criteria text and tracks the highest column
    ''' used. Each column holds at most one entry, since Add throws on an existing key.
    ''' </summary>
    <Description("Maintains a collection of criteria for a particular field.")> _
    Public Class CriteriaDictionary
        Inherits DictionaryBase


        <Description("Adds new criteria to the collection.")> _
        Public Sub Add(<Description("The value of the criteria.")> ByVal voCriteria As FreeTextCollection, _
                       <Description("The criteria column with which to associate the criteria.")> ByVal vnCol As Int32)
            Dictionary.Add(vnCol, voCriteria)
            ' Keeps the maximum: adding columns 1 then 3 gives MaxColumn 3.
            mnCritCount = CInt(IIf(vnCol > mnCritCount, vnCol, mnCritCount))
        End Sub

        <Description("Returns criteria for the specified criteria column.")> _
        Public Function Item(<Description("The column number.")> ByVal vnCol As Int32) As FreeTextCollection
            ' Returns Nothing for a column without criteria, which psWhereString relies on to skip
            ' the field.
            Return DirectCast(Dictionary.Item(vnCol), FreeTextCollection)
        End Function

        <Description("Removes the specified criteria from the collection.")> _
        Public Sub Remove(<Description("The column number to remove.")> ByVal vnCol As Int32)
            ' Recomputes the maximum from the remaining keys: removing 3 from columns 1 and 3
            ' gives 1, and removing the last entry gives 0.
            Dictionary.Remove(vnCol)
            mnCritCount = 0
            Dim oEnt As DictionaryEntry
            Dim nVal As Int32

            For Each oEnt In Me
                nVal = CInt(Val(oEnt.Key))
                mnCritCount = CInt(IIf(nVal > mnCritCount, nVal, mnCritCount))
            Next
        End Sub

        Private mnCritCount As Int32 = 0
        <Description("The maximum column number that contains criteria.")> _
        Public Function MaxColumn() As Int32
            Return mnCritCount
        End Function
    End Class

    ''' <summary>
    ''' Describes what a grid row selects; the three subclasses cover one column, a whole table and
    ''' free text.
    ''' </summary>
    <Description("The base class for providing column information.")> _
    Public MustInherit Class ColumnInfoBase
        <Description("Returns the name of the field for editing / reference purposes.")> _
        Public MustOverride Function EditFieldString() As String

        <Description("Returns a string representing the field.")> _
        Public MustOverride Function FieldString(<Description("The Database for which to generate the string.")> ByVal voServer As DBServerGenHandler, _
                                                 <Description("True if the string is to be SQL Formatted")> ByVal vbFormatForSQL As Boolean) As String

        <Description("Returns a qualified string representing the column for display purposes.")> _
        Public MustOverride Function QualifiedDisplayString() As String

        <Description("Returns a qualified SQL string representing the column.")> _
        Public MustOverride Function QualifiedSQLString(<Description("The Database for which to generate the SQL for.")> ByVal voServer As DBServerGenHandler) As String

        <Description("True if this type of column must have an alias specified.")> _
        Public MustOverride ReadOnly Property MustHaveAlias() As Boolean
    End Class

    ''' <summary>
    ''' Columns tied to a DataTable; Save uses Table to find the row's TableSource key.
    ''' </summary>
    <Description("The base class for providing column information associated with a particular table.")> _
    Public MustInherit Class ColumnInfoTableBase
        Inherits ColumnInfoBase

        <Description("The table associated with the column.")> _
        Public MustOverride ReadOnly Property Table() As DataTable

        <Description("Returns a qualified SQL string representing the column.")> _
        Public Overrides Function QualifiedSQLString(<Description("The Database for which to generate the SQL for.")> ByVal voServer As DBServerGenHandler) As String
            ' Qualifies the unformatted field string with the table through the server manager, so
            ' each subclass only supplies FieldString.
            Return voServer.GetSQLFormattedQualifiedFieldName( _
                New DBTable.DataTableHelper(Table), _
                FieldString(voServer, False))
        End Function

    End Class

    ''' <summary>
    ''' Wraps one DataColumn; its table comes from the column itself, and the raw column name serves
    ''' as the name in XML and in duplicate checks.
    ''' </summary>
    <Description("Provides column information for a single column.")> _
    Public Class ColumnInfoSingle
        Inherits ColumnInfoTableBase

        <Description("Creates a new instance for a single column.")> _
        Public Sub New(<Description("The column.")> ByVal voCol As DataColumn)
            moCol = voCol
        End Sub

        <Description("Returns the DataColumn (single column only).")> _
        Public ReadOnly Property Column() As DataColumn
            Get
                Return moCol
            End Get
        End Property

        <Description("The table associated with the column.")> _
        Public Overrides ReadOnly Property Table() As DataTable
            Get
                Return moCol.Table
            End Get
        End Property

        <Description("True if this type of column must have an alias specified.")> _
        Public Overrides ReadOnly Property MustHaveAlias() As Boolean
            Get
                Return False
            End Get
        End Property

        <Description("Returns a qualified string representing the column for display purposes.")> _
        Public Overrides Function QualifiedDisplayString() As String
            Return moCol.Table.TableName & "." & moCol.ColumnName
        End Function

        <Description("Returns the name of the field for editing / reference purposes.")> _
        Public Overrides Function EditFieldString() As String
            Return Column.ColumnName
        End Function

        <Description("Returns a string representing the field.")> _
        Public Overrides Function FieldString(<Description("The Database for which to generate the string.")> ByVal voServer As DBServerGenHandler, _
                                              <Description("True if the string is to be SQL Formatted")> ByVal vbFormatForSQL As Boolean) As String
            ' The SQL form passes the column name to the server manager's field-name formatter;
            ' the plain form is the raw column name.
            If vbFormatForSQL Then
                Dim s As String = Column.ColumnName
                voServer.GetSQLFormattedFieldName(s, DBServerGenHandler.ItemType.FieldName)
                Return (s)
            Else
                Return Column.ColumnName
            End If
        End Function

        Private moCol As DataColumn
    End Class

    ''' <summary>
    ''' Stands for every column of a table (*). It must have an alias, and its field string is *
    ''' whatever the server.
    ''' </summary>
    <Description("Provides column information for a single column.")> _
    Public Class ColumnInfoAll
        Inherits ColumnInfoTableBase

        <Description("Creates a new instance for a all columns (*) in a table.")> _
        Public Sub New(<Description("The table.")> ByVal voTable As DataTable)
            moTable = voTable
        End Sub

        <Description("Returns the table for the column(s) represented.")> _
        Public Overrides ReadOnly Property Table() As DataTable
            Get
                Return moTable
            End Get
        End Property

        <Description("True if this type of column must have an alias specified.")> _
        Public Overrides ReadOnly Property MustHaveAlias() As Boolean
            Get
                Return True
            End Get
        End Property

        <Description("Returns a qualified string representing the column for display purposes.")> _
        Public Overrides Function QualifiedDisplayString() As String
            Return moTable.TableName & ".*"
        End Function

        <Description("Returns the name of the field for editing / reference purposes.")> _
        Public Overrides Function EditFieldString() As String
            Return "*"
        End Function

        <Description("Returns a string representing the field.")> _
        Public Overrides Function FieldString(<Description("The Database for which to generate the string.")> ByVal voServer As DBServerGenHandler, _
                                              <Description("True if the string is to be SQL Formatted")> ByVal vbFormatForSQL As Boolean) As String
            Return "*"
        End Function

        Private moCol As DataColumn
        Private moTable As DataTable
    End Class

    ''' <summary>
    ''' A grid row whose column is arbitrary text held as a FreeTextCollection; it has no column
    ''' name, so it must have an alias.
    ''' </summary>
    <Description("Provides a free-text column.")> _
    Public Class ColumnInfoFreeText
        Inherits ColumnInfoBase

        <Description("Creates a new instance.")> _
        Public Sub New(<Description("The text that describes how to create the column.")> ByVal vsColText As String)
            mcolFreeText = New FreeTextCollection(vsColText)
        End Sub

        <Description("Creates a new instance.")> _
        Friend Sub New(ByVal voFromXML As XmlNode)
            mcolFreeText = New FreeTextCollection(voFromXML)
        End Sub

        ''' <summary>
        ''' The XmlNode constructor reads this from the row's FREETEXT node, and Save writes it back
        ''' there when it is not Nothing.
        ''' </summary>
        Public Property FreeText() As FreeTextCollection
            Get
                Return mcolFreeText
            End Get
            Set(ByVal Value As FreeTextCollection)
                mcolFreeText = Value
            End Set
        End Property

        ''' <summary>
        ''' Returns the name of the field for editing/reference purposes.
        ''' </summary>
        ''' <returns>The name of the column.</returns>
        <Description("Returns the name of the field for editing / reference purposes.")> _
        Public Overrides Function EditFieldString() As String
            Return mcolFreeText.DisplayText
        End Function

        <Description("Returns a string representing the field.")> _
        Public Overrides Function FieldString(<Description("The Database for which to generate the string.")> ByVal voServer As DBServerGenHandler, _
                                              <Description("True if the string is to be SQL Formatted")> ByVal vbFormatForSQL As Boolean) As String
            ' Returns the same SQL text whatever vbFormatForSQL is, and QualifiedSQLString returns
            ' it too.
            Return mcolFreeText.SQLText(voServer)
        End Function

        <Description("True if this type of column must have an alias specified.")> _
        Public Overrides ReadOnly Property MustHaveAlias() As Boolean
            Get
                Return True
            End Get
        End Property

        <Description("Returns a qualified string representing the column for display purposes.")> _
        Public Overrides Function QualifiedDisplayString() As String
            Return mcolFreeText.DisplayText
        End Function

        <Description("Returns a qualified SQL string representing the column.")> _
        Public Overrides Function QualifiedSQLString(<Description("The Database for which to generate the SQL for.")> ByVal voServer As DBServerGenHandler) As String
            Return mcolFreeText.SQLText(voServer)
        End Function

        Private mcolFreeText As FreeTextCollection

    End Class

    ''' <summary>
    ''' One grid row: the column it selects, its alias, visibility, sort, aggregate and criteria by
    ''' column. It belongs to at most one RawFieldsCollection, tracked by fParentCollection.
    ''' </summary>
    <Description("Provides information on a field or set of fields.")> _
    Public Class Field

        Private moCol As ColumnInfoBase
        Private msAlias As String = ""
        ''' <summary>
        ''' Stored aggregate, reported by GroupBy only while the parent grid is grouped.
        ''' </summary>
        Private mnGroupBy As Field.GroupByType = Field.GroupByType.GroupBy
        Private mbHasAlias As Boolean = False
        Private mbShow As Boolean = True
        Private mcolAllFields As Collection
        Private mcolCrit As New WhereClauseInfo.CriteriaDictionary
        Private mnSort As Field.SortType = Field.SortType.None

        ''' <summary>
        ''' Set by RawFieldsCollection on load and add and cleared on remove; Add uses it to refuse
        ''' fields owned by another grid.
        ''' </summary>
        Friend Property fParentCollection() As RawFieldsCollection
            Get
                Return mcolParentCollection
            End Get
            Set(ByVal Value As RawFieldsCollection)
                mcolParentCollection = Value
            End Set
        End Property

        <Description("Creates a new instance.")> _
        Public Sub New(<Description("The column info that this object represents.")> ByVal voCol As ColumnInfoBase)
            moCol = voCol
        End Sub

        Private mcolParentCollection As RawFieldsCollection

        ''' <summary>
        ''' Unknown text, including empty and Group By, maps to GroupBy; matching ignores case.
        ''' </summary>
        <Description("Converts a string 'Group By' name to a Group By type.")> _
        Public Shared Function GroupByToType(<Description("The string to be converted.")> ByVal vsGroupByName As String) As GroupByType
            Dim nRes As GroupByType = GroupByType.GroupBy
            Select Case vsGroupByName
                Case "", "Group By"
                    nRes = GroupByType.GroupBy
                Case "Avg"
                    nRes = GroupByType.Avg
                Case "Count"
                    nRes = GroupByType.Count
                Case "CountDistinct"
                    nRes = GroupByType.CountDistinct
                Case "First"
                    nRes = GroupByType.First
                Case "Last"
                    nRes = GroupByType.Last
                Case "Max"
                    nRes = GroupByType.Max
                Case "Min"
                    nRes = GroupByType.Min
                Case "StdDev"
                    nRes = GroupByType.StdDev
                Case "Sum"
                    nRes = GroupByType.Sum
                Case "Var"
                    nRes = GroupByType.Var
                Case "Expression"
                    nRes = GroupByType.Expression

                Case Else
                    nRes = GroupByType.GroupBy
            End Select
            Return nRes
        End Function

        ''' <summary>
        ''' Inverse of GroupByToType: GroupBy becomes Group By, which reads back as GroupBy.
        ''' </summary>
        <Description("Converts a group by type to string.")> Public Shared Function GroupByToString(<Description("The group by type to convert.")> ByVal vnGroupBy As GroupByType) As String
            Dim sRes As String = "Group By"
            Select Case vnGroupBy
                Case Field.GroupByType.Avg
                    sRes = "Avg"
                Case Field.GroupByType.Count
                    sRes = "Count"
                Case Field.GroupByType.CountDistinct
                    sRes = "CountDistinct"
                Case Field.GroupByType.First
                    sRes = "First"
                Case Field.GroupByType.Last
                    sRes = "Last"
                Case Field.GroupByType.Max
                    sRes = "Max"
                Case Field.GroupByType.Min
                    sRes = "Min"
                Case Field.GroupByType.StdDev
                    sRes = "StdDev"
                Case Field.GroupByType.Sum
                    sRes = "Sum"
                Case Field.GroupByType.Var
                    sRes = "Var"
                Case Field.GroupByType.Expression
                    sRes = "Expression"

            End Select
            Return sRes
        End Function

        <Description("Returns the criteria related to this field.")> Public ReadOnly Property Criteria() As CriteriaDictionary
            Get
                Return mcolCrit
            End Get
        End Property

        <Description("Sets/gets the sort type for this field.")> Public Property Sort() As Field.SortType
            Get
                Return mnSort
            End Get
            Set(ByVal Value As Field.SortType)
                mnSort = Value
            End Set
        End Property

        <Description("Sets/gets the Group By type for this field.")> Public Property GroupBy() As GroupByType
            Get
                ' The grouping flag is read through the parent collection, so a field without a
                ' parent throws here. Under an ungrouped parent every field reports plain GroupBy
                ' while keeping its stored value for when grouping returns.
                If fParentCollection.HasGroupBy Then
                    Return mnGroupBy
                Else
                    Return Field.GroupByType.GroupBy
                End If
            End Get
            Set(ByVal Value As GroupByType)
                mnGroupBy = Value
            End Set
        End Property

        <Description("Returns column information of this field.")> Public ReadOnly Property Col() As ColumnInfoBase
            Get
                Return moCol
            End Get
        End Property

        <Description("Sets/gets the field alias of this field.")> Public Property FieldAlias() As String
            Get
                Return msAlias
            End Get
            Set(ByVal Value As String)
                ' HasFieldAlias is True only for a non-empty alias that differs from a single
                ' column's own name. The comparison ignores case, so alias id on column ID counts
                ' as no alias; for * and free text any non-empty alias counts.
                msAlias = Value
                With Me
                    mbHasAlias = (msAlias <> "" AndAlso Not (TypeOf .Col Is ColumnInfoSingle AndAlso CType(.Col, ColumnInfoSingle).Column.ColumnName = msAlias AndAlso TypeOf .Col Is ColumnInfoSingle))
                End With
            End Set
        End Property

        <Description("Returns true if a field alias is present.")> Public ReadOnly Property HasFieldAlias() As Boolean
            Get
                Return mbHasAlias
            End Get
        End Property

        <Description("Sets/gets a value that indicates if this field should be shown/selected.")> Public Property Show() As Boolean
            Get
                Return mbShow
            End Get
            Set(ByVal Value As Boolean)
                mbShow = Value
            End Set
        End Property

        <Description("Returns all fields in the table as a collection keyed against the column name (for * field objects only).")> _
        Public Function GetAllFields() As Collection
            ' Built once and cached, so later calls return the same Field instances, which
            ' AllVisibleFieldsCollection.FieldRemoved relies on to find them. Each child copies
            ' this field's parent collection and Show at that moment; later changes are not passed
            ' on.
            If mcolAllFields Is Nothing Then
                Dim colFields As Collection
                If Not TypeOf Col Is ColumnInfoAll Then
                    ' Only a * field can be expanded into its columns.
                    Throw New ApplicationException("All fields is not applicable to a single field")
                Else
                    colFields = New Collection
                    For Each oColumn As DataColumn In DirectCast(Col, ColumnInfoAll).Table.Columns
                        Dim oField As New Field(New ColumnInfoSingle(oColumn))
                        oField.fParentCollection = Me.fParentCollection
                        oField.Show = Me.Show
                        colFields.Add(oField, oColumn.ColumnName)
                    Next
                End If
                mcolAllFields = colFields
            End If
            Return mcolAllFields
        End Function

        <Description("Provides a list of available Group By functions.")> _
        Public Enum GroupByType
            <Description("No function - Grouping occurs on this field (default).")> GroupBy
            <Description("The SUM() function.")> Sum
            <Description("The AVG() function.")> Avg
            <Description("The MIN() function.")> Min
            <Description("The MAX() function.")> Max
            <Description("The COUNT() function.")> Count
            <Description("The STDDEV() function.")> StdDev
            <Description("The VAR() function.")> Var
            <Description("The FIRST() function.")> First
            <Description("The LAST() function.")> Last
            <Description("The COUNT(DISTINCT) function.")> CountDistinct
            <Description("An Expression Only. No grouping or aggregate")> Expression
        End Enum

        <Description("Provides a list of possible sorting options.")> _
            Public Enum SortType
            <Description("No sorting.")> None
            <Description("Sort ascending.")> Ascending
            <Description("Sort descending.")> Descending
        End Enum
    End Class

End Class
