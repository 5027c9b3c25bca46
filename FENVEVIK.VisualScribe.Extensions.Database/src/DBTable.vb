' Models a database table value as a DataTable held in a DBTableInfo, and supplies script
' generation, casting and combination operators for it. DataTableName splits and joins dotted
' DB.Owner.Table names. DataTableHelper keeps those parts, and an XML list of indexes, in the
' DataTable's ExtendedProperties, so that metadata travels with the table and any helper later
' built over it sees the same values. Combine picks a branch by operator and always builds a new
' table rather than changing an operand's table; the XML-driven MODIFY branch is delegated to
' foProcessModifyCalculation and pAlterColFromXML. Option Compare Text makes the file's string =,
' <>, < and Select Case comparisons case-insensitive, which affects name matching, index lookup
' and operator dispatch.
Option Compare Text
Option Explicit On
Imports System.ComponentModel
Imports FENVEVIK.VisualScribe.Extensions.ElmeLia
Imports System.Xml
Imports FENVEVIK.VisualScribe.Engine

''' <summary>
''' Init or InitFromValues supplies the DBTableInfo returned as TableInfo and ObjectValue, and
''' Generate builds its DBTable_Basics helper from that value.
''' </summary>
<Description("Parser class for 'Database Table' data type.")> Public Class DBTable
    Inherits DalnoRexParser

    ''' <summary>
    ''' Used by DataTableName.IsEqual. ExactMatch compares the whole dotted name including the DB
    ''' part, TableName ignores both owner and DB, and TableNameAndOwner ignores only the DB name.
    ''' </summary>
    <Description("The type of table name matching to use when checking for equal table names.")> Public Enum DataTableNameMatchMode
        <Description("Exact name match")> ExactMatch = 0
        <Description("Table name only match")> TableName = 1
        <Description("Table name / owner match")> TableNameAndOwner = 2
    End Enum

    ''' <summary>
    ''' Holds the three name parts separately. The property setters raise NameChanged, but SetName
    ''' does not, so the constructors can load values without raising the event. CompareTo orders
    ''' instances by FullTableName.
    ''' </summary>
    <Description("Provides DBName / Owner / Table name naming functionality")> Public Class DataTableName : Implements IComparable
        ''' <summary>
        ''' With the parameterless constructor all three stay Nothing, which VB string comparison
        ''' treats as equal to "", so FullTableName then returns an empty string.
        ''' </summary>
        Private msTable, msOwner, msDBName As String
        <Description("Fired if any component of the table name changes")> Public Event NameChanged(ByVal sender As Object, ByVal e As EventArgs)
        ''' <summary>
        ''' Overridable so DataTableHelper can write the parts back into its DataTable before the
        ''' event is raised.
        ''' </summary>
        <Description("Fires the NameChanged event")> Protected Overridable Sub OnNameChanged(ByVal e As EventArgs)
            RaiseEvent NameChanged(Me, e)
        End Sub
        <Description("Creates a new instance")> Public Sub New()

        End Sub
        ''' <summary>
        ''' Takes segments from the right. "Sales.dbo.Orders" gives table Orders, owner dbo and DB
        ''' Sales, and "dbo.Orders" gives owner dbo with an empty DB name. With four segments,
        ''' "A.B.C.D" gives D, C and B, and A is dropped. An empty string gives a single empty table
        ''' segment. The argument must not be Nothing, because Split is called on it directly.
        ''' </summary>
        <Description("Creates a new instance by specifying a fully qualified table name to be parsed")> Public Sub New(<Description("A table name in the format [DB Name.][Owner Name.]<Table Name>")> ByVal vsQualifiedTableName As String)
            Dim vsParseName() As String = vsQualifiedTableName.Split("."c)
            Dim msTableName As String = ""
            Dim msOwnerName As String = ""
            Dim msDBTableName As String = ""
            ' The last segment is always the table part, so a name with no dots becomes a bare
            ' table name.
            msTableName = vsParseName(vsParseName.GetUpperBound(0))
            If vsParseName.GetUpperBound(0) > 0 Then
                msOwnerName = vsParseName(vsParseName.GetUpperBound(0) - 1)
                If vsParseName.GetUpperBound(0) > 1 Then
                    msDBTableName = vsParseName(vsParseName.GetUpperBound(0) - 2)
                End If
            End If
            ' Goes through SetName rather than the properties, so no NameChanged is raised during
            ' construction.
            SetName(msTableName, msOwnerName, msDBTableName)
        End Sub
        <Description("Creates a new instance by specifying the individual components of the table name")> Public Sub New(<Description("The table name")> ByVal vsTable As String, <Description("The owner name")> ByVal vsOwner As String, <Description("The database name")> ByVal vsDBName As String)
            SetName(vsTable, vsOwner, vsDBName)
        End Sub
        ''' <summary>
        ''' Plain assignment with no event. DataTableHelper's constructor relies on this, because
        ''' raising the event there would rewrite the table's ExtendedProperties and TableName while
        ''' they are still being read.
        ''' </summary>
        <Description("Sets the table name, owner name and DB name")> Protected Sub SetName(<Description("The table name")> ByVal vsTable As String, <Description("The owner name")> ByVal vsOwner As String, <Description("The database name")> ByVal vsDBName As String)
            msTable = vsTable
            msOwner = vsOwner
            msDBName = vsDBName
        End Sub
        ''' <summary>
        ''' Copies all three parts and then raises NameChanged once. Setting the three properties
        ''' one by one would raise it three times, and DataTableHelper would rename the DataTable
        ''' after each step.
        ''' </summary>
        <Description("Sets the name equal to the specified name")> Public Sub SetTableName(<Description("The specified name")> ByVal voName As DataTableName)
            SetName(voName.TableName, voName.Owner, voName.DBName)
            OnNameChanged(System.EventArgs.Empty)
        End Sub
        ''' <summary>
        ''' The setter raises NameChanged, and in DataTableHelper that renames the underlying
        ''' DataTable to the new full name.
        ''' </summary>
        <Description("Gets or sets the name of the table.")> Public Property TableName() As String
            Get
                Return msTable
            End Get
            Set(ByVal Value As String)
                msTable = Value
                OnNameChanged(System.EventArgs.Empty)
            End Set
        End Property
        ''' <summary>
        ''' Comparisons are case-insensitive. Comparing Sales.dbo.Orders with DBO.orders: ExactMatch
        ''' compares "Sales.dbo.Orders" with "DBO.orders" and is False, TableName is True, and
        ''' TableNameAndOwner is also True because the DB part is ignored.
        ''' </summary>
        <Description("Returns true if the supplied table name matches this one")> Public Function IsEqual( _
                <Description("The table name to compare.")> ByVal voTestName As DataTableName, _
                <Description("The type of comparision to perform.")> Optional ByVal vnMode As DataTableNameMatchMode = DataTableNameMatchMode.ExactMatch _
                ) As Boolean
            Select Case vnMode
                Case DataTableNameMatchMode.ExactMatch
                    Return (voTestName.FullTableName = FullTableName)
                Case DataTableNameMatchMode.TableName
                    Return (voTestName.TableName = TableName)
                ' Handles TableNameAndOwner, and also any numeric value outside the enum.
                Case Else
                    If voTestName.TableName <> TableName Then Return False
                    If voTestName.Owner <> Owner Then Return False
                    Return True
            End Select
        End Function
        <Description("Gets or sets the name of the associated database, if applicable.")> Public Property DBName() As String
            Get
                Return msDBName
            End Get
            Set(ByVal Value As String)
                msDBName = Value
                OnNameChanged(System.EventArgs.Empty)
            End Set
        End Property
        <Description("The owner of the table, if applicable.")> Public Property Owner() As String
            Get
                Return msOwner
            End Get
            Set(ByVal Value As String)
                msOwner = Value
                OnNameChanged(System.EventArgs.Empty)
            End Set
        End Property
        ''' <summary>
        ''' Empty parts are left out together with their dot, so DBName "", Owner "dbo" and
        ''' TableName "Orders" give "dbo.Orders" with no leading dot.
        ''' </summary>
        <Description("Returns the fully qualified name")> Public Function FullTableName() As String
            Return CStr(IIf(DBName = "", "", DBName & ".") & IIf(Owner = "", "", Owner & ".") & TableName)
        End Function
        <Description("Returns .FullTableName")> Public Overrides Function ToString() As String
            Return FullTableName()
        End Function
        ''' <summary>
        ''' Orders by the case-insensitive full name. For an argument that is not a DataTableName,
        ''' including Nothing, no Return runs and the function returns 0, the Integer default.
        ''' </summary>
        Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
            If TypeOf obj Is DataTableName Then
                Dim voCompareTo As DataTableName = CType(obj, DataTableName)
                If FullTableName() < voCompareTo.FullTableName() Then
                    Return -1
                ElseIf FullTableName() = voCompareTo.FullTableName() Then
                    Return 0
                Else
                    Return 1
                End If
            End If

        End Function

    End Class

    ''' <summary>
    ''' Reads and writes the name parts under the ExtendedProperties keys "Name", "Owner" and
    ''' "DBName" of the wrapped DataTable. Any number of helpers can be built over one table; they
    ''' share state only through that table, except that each helper caches its own Indexes
    ''' collection.
    ''' </summary>
    <Description("Provides a means of correctly storing extended information against a database table, including the table name.")> Public Class DataTableHelper : Inherits DataTableName
        Private moTable As DataTable
        <Description("Creates a new instance.")> Public Sub New(<Description("The table to be manipulated.")> ByVal voTable As DataTable)
            moTable = voTable
            ' A table with no stored Name and no stored DBName is treated as new: its
            ' DataTable.TableName is saved as "Name". Owner and DBName then read as "" through the
            ' default property, so new DataTable("Orders") gives table Orders with an empty owner
            ' and DB name.
            If Me("Name") = "" AndAlso Me("DBName") = "" Then
                Me("Name") = moTable.TableName
                Call SetName(Me("Name"), Me("Owner"), Me("DBName"))
            Else
                ' When parts are already stored they take precedence over DataTable.TableName,
                ' which OnNameChanged sets to the dotted full name.
                Call SetName(Me("Name"), Me("Owner"), Me("DBName"))
            End If
        End Sub
        <Description("Returns the DataTable to which this object is associated")> <Browsable(False)> Public ReadOnly Property DataTable() As DataTable
            Get
                Return moTable
            End Get
        End Property
        ''' <summary>
        ''' Index metadata only: a name and the columns it covers. DataTable has no index concept,
        ''' so these are kept as XML by DBTableIndexCollection.
        ''' </summary>
        <Description("Contains information about a single Index on a table")> Public Class DBTableIndex
            Private moColumns As DataColumn()
            Private msIndexName As String
            ''' <summary>
            ''' Throws ArgumentException for an empty array. The columns' owning table is not
            ''' checked here; DBTableIndexCollection.Add checks it.
            ''' </summary>
            Public Sub New(ByVal vsIndexName As String, ByVal voColumns As DataColumn())
                msIndexName = vsIndexName
                If voColumns.Length = 0 Then
                    Throw New ArgumentException("You must supply at least one column for an Index")
                Else
                    moColumns = voColumns
                End If
            End Sub
            ''' <summary>
            ''' Reads an INDEX node with a Name attribute and COLUMNS/COLUMN children naming columns
            ''' of voTable. Names that are not in the table are skipped, so an index on A and B over
            ''' a table that has only A becomes an index on A. It throws when the name is empty or
            ''' when no listed column is found.
            ''' </summary>
            Public Sub New(ByVal voTable As DataTable, ByVal voXML As XmlNode)
                msIndexName = GetAttribute(voXML, "Name")
                If msIndexName = "" Then
                    Throw New ArgumentException("Unable to create new Index - no index name provided")
                End If
                Dim voColumnList As XmlNodeList = voXML.SelectNodes("COLUMNS/COLUMN")
                Dim voColumnArray As New ArrayList
                Dim voColNode As XmlNode
                For Each voColNode In voColumnList
                    ' The DataColumnCollection name indexer returns Nothing for an unknown name,
                    ' which is why the result is checked before it is added.
                    Dim voCol As DataColumn = voTable.Columns(GetAttribute(voColNode, "Name"))
                    If Not voCol Is Nothing Then voColumnArray.Add(voCol)
                Next
                If voColumnArray.Count = 0 Then
                    Throw New ArgumentException("Unable to find any columns specified in the XML")
                Else
                    moColumns = DirectCast(voColumnArray.ToArray(GetType(DataColumn)), DataColumn())
                End If
            End Sub
            Public ReadOnly Property Columns() As DataColumn()
                Get
                    Return moColumns
                End Get
            End Property
            Public ReadOnly Property IndexName() As String
                Get
                    Return msIndexName
                End Get
            End Property
            ''' <summary>
            ''' Friend entry point so the collection can run the Protected Overridable SaveToXML.
            ''' </summary>
            Friend Sub fSaveToXML(ByVal voXML As XmlNode)
                SaveToXML(voXML)
            End Sub
            ''' <summary>
            ''' Writes the Name attribute and a COLUMNS list with one COLUMN entry per column, which
            ''' is the shape the XML constructor above reads back.
            ''' </summary>
            Protected Overridable Sub SaveToXML(ByVal voXML As XmlNode)
                Dim voAttr As XmlAttribute = AddAttribute(voXML, "Name")
                voAttr.InnerText = IndexName()
                Dim voColsRoot As XmlNode = AddNode(voXML, "COLUMNS")
                Dim voColInfo As DataColumn
                Dim voNode As XmlNode
                For Each voColInfo In Columns
                    voNode = AddUniqueNode(voColsRoot, "COLUMN", "Name", voColInfo.ColumnName)
                Next
            End Sub
        End Class

        ''' <summary>
        ''' Overridable factory. Indexes calls it only once per helper, the first time the
        ''' collection is needed.
        ''' </summary>
        Protected Overridable Function CreateIndexCollection() As DBTableIndexCollection
            Return New DBTableIndexCollection(Me.DataTable)
        End Function
        ''' <summary>
        ''' Cached per helper. Two helpers over the same table each load their own collection from
        ''' ExtendedProperties when it is first requested, so a helper created later sees what an
        ''' earlier one saved.
        ''' </summary>
        Private moIndexes As DBTableIndexCollection = Nothing
        ''' <summary>
        ''' Throws NullReferenceException when the helper has no DataTable.
        ''' </summary>
        <Description("Returns columns from the table that match the name of those in the specified array of columns.")> Public Function Indexes() As DBTableIndexCollection
            If moIndexes Is Nothing Then
                If Me.DataTable Is Nothing Then Throw New NullReferenceException("No table has been specified")
                moIndexes = Me.CreateIndexCollection()
            End If
            Return moIndexes
        End Function
        ''' <summary>
        ''' An in-memory mirror of the table's ExtendedProperties("Indexes") string. It is loaded
        ''' once at construction, and each Add and each completed removal rewrites the whole string.
        ''' </summary>
        Public Class DBTableIndexCollection : Inherits System.Collections.CollectionBase
            Private moForTable As DataTable
            Friend Sub New(ByVal voTable As DataTable)
                moForTable = voTable
                fLoad()
            End Sub
            ''' <summary>
            ''' Column ownership is checked only for an instance not already in the list. Any
            ''' existing index with the same name (case-insensitive) is replaced. For example, with
            ''' [IX1, IX2], adding a new IX1 removes the old one, which saves through
            ''' OnRemoveComplete, then appends the new one and saves again, leaving [IX2, IX1].
            ''' </summary>
            Public Sub Add(ByVal voIndex As DBTableIndex)
                If Not List.Contains(voIndex) Then
                    For Each voCol As DataColumn In voIndex.Columns
                        If voCol.Table Is Nothing Then
                            Throw New System.ArgumentException("The Column '" & voCol.ColumnName & "' is not associated with any table.")
                        ElseIf Not voCol.Table Is moForTable Then
                            Throw New System.ArgumentException("The Index '" & voIndex.IndexName & "' contains Column '" & voCol.ColumnName & "' that does not belong to the table '" & moForTable.TableName & "'")
                        End If
                    Next
                End If
                Dim vo As DBTableIndex = Nothing
                Dim vrTable As DBTableIndex
                For Each vrTable In List
                    If vrTable.IndexName = voIndex.IndexName Then
                        vo = vrTable
                    End If
                Next
                ' Removing through List runs OnRemoveComplete, so the XML is saved once without
                ' the old index, before the new one is appended.
                If vo IsNot Nothing Then List.Remove(vo)
                List.Add(voIndex)
                fSave()
            End Sub
            ''' <summary>
            ''' Indexes that are not in the list are ignored. DBTableIndex does not override Equals,
            ''' so only the same instance matches, not an index with the same name.
            ''' </summary>
            Public Sub Remove(ByVal voIndex As DBTableIndex)
                If List.Contains(voIndex) Then
                    List.Remove(voIndex)
                End If
            End Sub
            Protected Overrides Sub OnRemove(ByVal index As Integer, ByVal value As Object)
                MyBase.OnRemove(index, value)
            End Sub
            ''' <summary>
            ''' Removals go through List, including RemoveAt inherited from CollectionBase, so
            ''' each one also rewrites the stored index XML once it is done.
            ''' </summary>
            Protected Overrides Sub OnRemoveComplete(ByVal index As Integer, ByVal value As Object)
                MyBase.OnRemoveComplete(index, value)
                fSave()
            End Sub

            ''' <summary>
            ''' Unlike Add, this does no type check beyond the DirectCast, which throws if the
            ''' stored item is not a DBTableIndex.
            ''' </summary>
            Default Public ReadOnly Property Item(ByVal vnIndex As Integer) As DBTableIndex
                Get
                    Return DirectCast(List.Item(vnIndex), DBTableIndex)
                End Get
            End Property
            ''' <summary>
            ''' Rebuilds the whole document as INDEXES with one INDEX child per entry, in list
            ''' order, and stores it as a string. An empty collection still stores an empty INDEXES
            ''' element rather than clearing the property.
            ''' </summary>
            Friend Sub fSave()
                Dim voSaveXML As XmlDocument = New XmlDocument
                Dim voRootNode As XmlNode = voSaveXML.CreateElement("INDEXES")
                voSaveXML.AppendChild(voRootNode)
                Dim voIndex As DBTableIndex
                For Each voIndex In Me
                    Dim voIndexNode As XmlNode = AddNode(voRootNode, "INDEX")
                    voIndex.fSaveToXML(voIndexNode)
                Next
                moForTable.ExtendedProperties("Indexes") = voSaveXML.OuterXml
            End Sub
            ''' <summary>
            ''' A missing or non-string property leaves the collection empty. Malformed XML is
            ''' swallowed, leaving an empty document whose query returns no nodes. An INDEX that
            ''' fails to build, for example because its columns are gone, is skipped. Entries go
            ''' straight into List, bypassing Add, so loading never triggers fSave.
            ''' </summary>
            Friend Sub fLoad()
                Dim vsSaveString As Object = moForTable.ExtendedProperties("Indexes")
                If Not vsSaveString Is Nothing AndAlso TypeOf vsSaveString Is String Then
                    Dim voDoc As XmlDocument = New XmlDocument
                    ' Clearing the resolver stops LoadXml from fetching external DTDs or entities
                    ' referenced by the stored string.
                    voDoc.XmlResolver = Nothing
                    Try
                        voDoc.LoadXml(vsSaveString.ToString())
                    Catch ex As System.Exception
                    End Try
                    Dim voNodeList As XmlNodeList = voDoc.SelectNodes("/INDEXES/INDEX")
                    Dim voNode As XmlNode
                    For Each voNode In voNodeList
                        Try
                            Dim voIndex As DBTableIndex = CreateTableIndex(voNode)
                            List.Add(voIndex)
                        Catch ex As System.Exception
                        End Try
                    Next
                End If
            End Sub
            ''' <summary>
            ''' Overridable factory shared by fLoad and AddFromXML. It throws ArgumentException,
            ''' from the DBTableIndex constructor, when the node has no name or no column that
            ''' exists in the table.
            ''' </summary>
            Protected Overridable Function CreateTableIndex(ByVal voFromXML As XmlNode) As DBTableIndex
                '!! Must not save the index immediately - this causes an infinite recursive loop in fSave / fLoad
                Return New DBTableIndex(moForTable, voFromXML)
            End Function
            ''' <summary>
            ''' Unlike fLoad, this goes through Add, so the new index replaces any index of the same
            ''' name and is saved at once. Exceptions from parsing reach the caller.
            ''' </summary>
            Public Sub AddFromXML(ByVal voFromXML As XmlNode)
                Dim voIndex As DBTableIndex = Me.CreateTableIndex(voFromXML)
                Add(voIndex)
            End Sub

        End Class
        ''' <summary>
        ''' Maps columns, which may belong to another table, onto this table's columns by name,
        ''' keeping their order. It throws ApplicationException at the first name this table lacks,
        ''' and an empty input gives an empty array.
        ''' </summary>
        <Description("Returns columns from the table that match the name of those in the specified array of columns.")> _
        Public Function GetColsFromTable(<Description("The array of columns from which to extract column names.")> ByVal voOrigCols As DataColumn()) As DataColumn()
            Dim voList As New ArrayList
            Dim voCol As DataColumn
            For Each voCol In voOrigCols
                If Not moTable.Columns.Contains(voCol.ColumnName) Then Throw New ApplicationException("Column '" & voCol.ColumnName & "' does not exist in table")
                voList.Add(moTable.Columns(voCol.ColumnName))
            Next
            Return DirectCast(voList.ToArray(GetType(DataColumn)), DataColumn())
        End Function
        ''' <summary>
        ''' Reading a key that is not stored gives "" rather than Nothing, so callers can test for
        ''' "" without a null check. Setting a key stores the string as given.
        ''' </summary>
        Protected Default Property psGetProperty(ByVal vsKey As String) As String
            Get
                If moTable.ExtendedProperties.ContainsKey(vsKey) Then Return CType(moTable.ExtendedProperties.Item(vsKey), String)
                Return ""
            End Get
            Set(ByVal Value As String)
                moTable.ExtendedProperties(vsKey) = Value
            End Set
        End Property
        ''' <summary>
        ''' Runs whenever a name part changes through a setter or SetTableName. It stores the parts
        ''' and renames the DataTable itself to the dotted full name, so parts Sales, dbo and Orders
        ''' make TableName "Sales.dbo.Orders". Setting TableName throws DuplicateNameException if
        ''' another table in the same DataSet already has that name.
        ''' </summary>
        Protected Overrides Sub OnNameChanged(ByVal e As System.EventArgs)
            ' Sync local props to properties collection
            Me("Name") = TableName
            Me("DBName") = DBName
            Me("Owner") = Owner
            moTable.TableName = FullTableName
            MyBase.OnNameChanged(e)
        End Sub


    End Class

    ''' <summary>
    ''' Set by Init or InitFromValues, and read through TableInfo.
    ''' </summary>
    Private moTableInfo As DBTableInfo
    <Description("Returns the Parser value object.")> Protected Overridable ReadOnly Property TableInfo() As DBTableInfo
        Get
            Return moTableInfo
        End Get
    End Property
    ''' <summary>
    ''' Created lazily by Generate and replaced when TableInfo changes; CurrentField and
    ''' CurrentFieldNo read from it.
    ''' </summary>
    Private moCurTableBasics As DBTable_Basics
    ''' <summary>
    ''' If Generate has not run yet, the failed member access is suppressed by On Error Resume Next
    ''' and the function returns Nothing.
    ''' </summary>
    <Description("Returns the current field when inside a .FIELDS loop.")> Protected Function CurrentField() As DataColumn
        On Error Resume Next
        Return moCurTableBasics.CurrentField
    End Function
    ''' <summary>
    ''' Returns 0, the Integer default, when there is no generation helper yet, because the error is
    ''' suppressed.
    ''' </summary>
    <Description("Returns the current field number (1-based) when inside a .FIELDS loop.")> Protected Function CurrentFieldNo() As Integer
        On Error Resume Next
        Return moCurTableBasics.CurrentFieldNo
    End Function


    ''' <summary>
    ''' Also used in the cast error messages that Combine builds.
    ''' </summary>
    <Description("The User-readable name for the Data Type of the Parser.")> Public Overrides Function DisplayName() As String
        Return "Database Table"
    End Function
    Public Overrides Function HelpOverviewContext() As String
        Return HelpFileSuffix("dbtable")
    End Function
    <Description("Gets the unique programmatic name of the Parser.")> Public Overrides Function NativeType() As String
        Return "DBTable"
    End Function
    ''' <summary>
    ''' Builds a fresh DBTableInfo from the element and property definition, replacing any value
    ''' held before.
    ''' </summary>
    <Description("Initialises the Parser from Element Property Data.")> Public Overrides Sub Init(<Description("The Element of which the Parser represents a Property.")> ByVal voSourceElement As Element, <Description("The Property represented by this Parser.")> ByVal voVarDef As VarDefinition)
        MyBase.Init(voSourceElement, voVarDef)
        Dim voTable As DBTableInfo = New DBTableInfo(voSourceElement, voVarDef)
        Me.moTableInfo = voTable
    End Sub
    ''' <summary>
    ''' voObject must be a DBTableInfo, or the CType throws InvalidCastException.
    ''' </summary>
    <Description("Initialises the Parser from calculated Data.")> Public Overrides Sub InitFromValues(<Description("The custom object defined by this Parser.")> ByVal voObject As ParserValueObject)
        MyBase.InitFromValues(voObject)
        moTableInfo = CType(voObject, DBTableInfo)
    End Sub

    ''' <summary>
    ''' Returns a new control instance on each call.
    ''' </summary>
    Public Overrides Function DesignDataObject() As Object
        Return New ucTableDesignControl
    End Function

    Public Overrides Function DisplayDataObject() As Object
        Return New ucTableDisplay()
    End Function

    Public Overrides Function EditDataObject() As Object
        Return New ucTableEdit()
    End Function

    <Description("Gets the object that represents the data of the Parser.")> Public Overrides ReadOnly Property ObjectValue() As ParserValueObject
        Get
            Return TableInfo
        End Get
    End Property
    ''' <summary>
    ''' The base parser's functions plus those registered by DBTable_Basics with an empty prefix.
    ''' </summary>
    <Description("Returns a collection of ParserFunction objects that represent the allowable functions in the Input Script.")> Public Overrides Function FunctionName(<Description("Provides a Script Template context to allow dynamic functions.")> Optional ByVal voContextTemplate As ScriptTemplate = Nothing) As Microsoft.VisualBasic.Collection
        Dim voAllFunctions As Microsoft.VisualBasic.Collection = MyBase.FunctionName(voContextTemplate)
        DBTable_Basics.AddScriptFunctions(voAllFunctions, "")
        Return voAllFunctions
    End Function
    ''' <summary>
    ''' DBTable_Basics handles the function first, and the base parser gets it only when that call
    ''' returns False.
    ''' </summary>
    <Description("Generates the Output Script for a single function.")> Public Overrides Sub Generate( _
            <Description("The context in which the Generation is to take place.")> ByVal voContextElement As Element, _
                <Description("The Property or Node that identifies the current Parser.")> ByVal voContextVarDef As VarDefinition, _
                <Description("The function to be generated.  May or may not be one of the functions from .FunctionName.")> ByVal vsFunction As String, _
            <Description("The collection of XMLNodes that represent inner scripts of the function.")> ByVal vcolScripts As Microsoft.VisualBasic.Collection, _
                <Description("The target Output Script.")> ByVal voScript As ScriptOutput)
        ' The helper is reused while TableInfo is the same object, and is rebuilt after Init or
        ' InitFromValues assigns a different one.
        If moCurTableBasics Is Nothing OrElse moCurTableBasics.TableInfo IsNot TableInfo Then moCurTableBasics = New DBTable_Basics(TableInfo())
        If Not moCurTableBasics.Generate(voContextElement, voContextVarDef, vsFunction, vcolScripts, voScript) Then
            MyBase.Generate(voContextElement, voContextVarDef, vsFunction, vcolScripts, voScript)
        End If
    End Sub
    ''' <summary>
    ''' Operator words used by Combine; Option Compare Text makes matching them case-insensitive.
    ''' </summary>
    Const OP_EXTRACT_TABLE As String = "EXTRACT"
    Const OP_SET_DB As String = "SETDB"
    Const OP_MODIFY As String = "MODIFY"
    ''' <summary>
    ''' Lists the operators Combine handles in its own Select Case. Any other operator goes to the
    ''' base class.
    ''' </summary>
    <Description("Returns a string collection of operators that can be used with this Parser.")> Public Overrides Function CanCalculateFromOperator() As Microsoft.VisualBasic.Collection
        Dim voColl As Microsoft.VisualBasic.Collection = New Microsoft.VisualBasic.Collection()
        voColl.Add("+")
        voColl.Add("*")
        voColl.Add(OP_EXTRACT_TABLE)
        voColl.Add(OP_SET_DB)
        voColl.Add("-")
        voColl.Add(OP_MODIFY)
        Return voColl

    End Function

    ''' <summary>
    ''' Extends the base list; "DBTables" lets a table be combined with a set of tables, as the
    ''' EXTRACT branch does.
    ''' </summary>
    <Description("Returns a string collection of Data Types can be used in calculations with this Parser.")> Public Overrides Function CanCalculateFromType() As Microsoft.VisualBasic.Collection
        Dim voColl As Microsoft.VisualBasic.Collection = MyBase.CanCalculateFromType()
        voColl.Add("SimpleText")
        voColl.Add("DBTables") 'So we can select with multiple tables
        voColl.Add("List")
        Return voColl
    End Function
    ''' <summary>
    ''' DataTable.Clone copies the schema, including columns and constraints, but no rows. The "+"
    ''' text-rename branch calls this overridable hook; the other branches call Clone or Copy
    ''' directly.
    ''' </summary>
    <Description(" Copies the specified table.")> Protected Overridable Function CloneTable(ByVal voTable As DataTable) As DataTable
        Return voTable.Clone()
    End Function

    ''' <summary>
    ''' voFinder supplies the SimpleText parser used to cast text operands. Each branch builds a new
    ''' DataTable and returns it in a new DBTableInfo through roObjectOut.
    ''' </summary>
    <Description("Performs a calculation on two operands using the specified operator.")> Public Overrides Sub Combine( _
     <Description("The set of all loaded objects for the current project.")> ByVal voFinder As FindObject, _
     <Description("The custom object representing the Data for the left operand.")> ByVal voObject1 As ParserValueObject, <Description("The Parser that identifies the Data Type of the left operand.")> ByVal voParser1 As ParserBaseClass, _
     <Description("The operator to determine the type of Combination operation on the operands.")> ByVal vsOperator As String, _
     <Description("The custom object representing the Data for the right operand.")> ByVal voObject2 As ParserValueObject, <Description("The Parser that identifies the Data Type of the right operand.")> ByVal voParser2 As ParserBaseClass, _
     <Description("The result as the custom object for the current Parser.")> ByRef roObjectOut As ParserValueObject, _
     <Description("The context in which the Combination is taking place.")> ByVal voContext As Node)
        Dim nIndex As Integer
        Dim voNewTable As DataTable
        ' Declared with upper bound 2 so that indexes 1 and 2 match the operand numbers; index 0
        ' is never used.
        Dim voTables(2) As DBTableInfo
        Dim voDBNameInfo As SimpleTextInfo = Nothing
        ' May be Nothing if the finder has no SimpleText parser; only the "+" text branch checks
        ' for that.
        Dim voTextParser As ParserBaseClass = CType(voFinder(FindObjectType.fotParser, "SimpleText"), ParserBaseClass)
        Select Case vsOperator
            ' Two table operands are merged. The result takes the first operand's name, or the
            ' second's if the first has no table, or "NewTable" if neither has one. It gets the
            ' union of both tables' columns, then the unique constraints and indexes of both.
            Case "+"
                If CanCastDataFrom(voParser1) AndAlso CanCastDataFrom(voParser2) Then
                    'Cast input data into objects
                    CastDataFrom(voObject1, voParser1, voTables(1), voContext)
                    CastDataFrom(voObject2, voParser2, voTables(2), voContext)
                    'Create the output table
                    If Not voTables(1).Table Is Nothing Then
                        voNewTable = New DataTable
                        Dim voFromNameHlpr As DataTableHelper = New DataTableHelper(voTables(1).Table)
                        Dim voToNameHlpr As DataTableHelper = New DataTableHelper(voNewTable)
                        ' SetTableName raises NameChanged, so the new table's ExtendedProperties
                        ' and TableName take the source's parts at once.
                        voToNameHlpr.SetTableName(voFromNameHlpr)
                    ElseIf Not voTables(2).Table Is Nothing Then
                        voNewTable = New DataTable
                        Dim voFromNameHlpr As DataTableHelper = New DataTableHelper(voTables(2).Table)
                        Dim voToNameHlpr As DataTableHelper = New DataTableHelper(voNewTable)
                        voToNameHlpr.SetTableName(voFromNameHlpr)
                    Else
                        voNewTable = New DataTable("NewTable")
                    End If
                    'Create the set to hold the new table and add the DataTable to the DataSet so it starts participating in events
                    Dim voDS As DataSet
                    Try
                        voDS = New DataSet
                        voDS.Tables.Add(voNewTable)
                    Finally
                    End Try
                    'Now loop through sources, adding columns if necessary
                    Dim voCol As DataColumn
                    ' Columns are added in order: all of table 1's, then table 2's columns whose
                    ' names are not present yet. Columns (Id, Name) plus (Id, Price) give (Id,
                    ' Name, Price), with Id copied from table 1.
                    For nIndex = 1 To 2
                        'if the source table is defined then copy not-yet-existing columns from the source table to the new table
                        If Not voTables(nIndex).Table Is Nothing Then
                            For Each voCol In voTables(nIndex).Table.Columns
                                If Not voNewTable.Columns.Contains(voCol.ColumnName) Then
                                    voNewTable.Columns.Add(poCopyColumn(voCol))
                                End If
                            Next
                        End If
                    Next
                    'Create the output object holding the new table
                    roObjectOut = New DBTableInfo(voContext.NodeOfElement, voTables(1).GenerateForNodeRef())
                    With CType(roObjectOut, DBTableInfo)
                        .Table = voNewTable
                    End With
                    'Create new keys on the fields - have to work with our own table functions as
                    'the native DataTable class does not provide a means of automatically recreating keys
                    For nIndex = 1 To 2
                        If Not voTables(nIndex).Table Is Nothing Then
                            Dim voConstraint As System.Data.Constraint
                            For Each voConstraint In voTables(nIndex).Table.Constraints
                                If TypeOf voConstraint Is UniqueConstraint Then
                                    Dim voUK As UniqueConstraint = CopyUniqueKey(DirectCast(voConstraint, UniqueConstraint), _
                                     voNewTable)
                                    If Not voUK Is Nothing Then
                                        voNewTable.Constraints.Add(voUK)
                                    End If
                                End If
                            Next
                            Dim voTableHlpr As DataTableHelper = New DataTableHelper(voTables(nIndex).Table)
                            ' A new helper is made for each operand, so the second pass loads the
                            ' index XML saved during the first pass. Indexes therefore accumulate,
                            ' and an index in table 2 replaces a table 1 index with the same name.
                            Dim voNewTableHlpr As DataTableHelper = New DataTableHelper(voNewTable)
                            'Create new indexes
                            Dim voIndexInfo As DataTableHelper.DBTableIndex
                            For Each voIndexInfo In voTableHlpr.Indexes
                                Dim voNewColList As ArrayList = New ArrayList
                                Dim voCol2 As DataColumn
                                For Each voCol2 In voIndexInfo.Columns
                                    ' Every source column was copied into the new table above, so
                                    ' each lookup here finds its column.
                                    Dim voNewCol As DataColumn = voNewTable.Columns(voCol2.ColumnName)
                                    If Not voNewCol Is Nothing Then voNewColList.Add(voNewCol)
                                Next
                                Dim voIndex As DataTableHelper.DBTableIndex = New DataTableHelper.DBTableIndex(voIndexInfo.IndexName, DirectCast(voNewColList.ToArray(GetType(DataColumn)), DataColumn()))
                                voNewTableHlpr.Indexes.Add(voIndex)
                            Next
                        End If
                    Next
                Else
                    ' One operand is a table and the other is text holding the new dotted name, in
                    ' either order. The result is a schema-only clone of the table, renamed, with
                    ' its keys and indexes renamed to match.
                    If _
                     (Not voTextParser Is Nothing) AndAlso _
                     ((CanCastDataFrom(voParser1) AndAlso voTextParser.CanCastDataFrom(voParser2)) OrElse _
                      (CanCastDataFrom(voParser2) AndAlso voTextParser.CanCastDataFrom(voParser1))) _
                     Then
                        If CanCastDataFrom(voParser1) Then
                            CastDataFrom(voObject1, voParser1, voTables(1), voContext)
                            voTextParser.CastDataFrom(voObject2, voParser2, voDBNameInfo, voContext)
                        Else
                            voTextParser.CastDataFrom(voObject1, voParser1, voDBNameInfo, voContext)
                            CastDataFrom(voObject2, voParser2, voTables(1), voContext)
                        End If
                        ' Cloned before the text is checked, so an empty name throws after the
                        ' clone is made but before anything is returned.
                        voNewTable = CloneTable(voTables(1).Table)
                        If voDBNameInfo.TextValue = "" Then Throw New ApplicationException("New table name not yet specified")
                        Dim voTableHlpr As DataTableHelper = New DataTableHelper(voNewTable)
                        ' Parsed as a dotted name, so "Archive.dbo.Orders2" sets DB Archive, owner
                        ' dbo and table Orders2, and a plain "Orders2" clears the owner and DB
                        ' name.
                        Dim voTableName As DataTableName = New DataTableName(voDBNameInfo.TextValue)
                        voTableHlpr.SetTableName(voTableName)
                        Try
                            Dim voDS As DataSet = New DataSet()
                            voDS.Tables.Add(voNewTable)
                        Finally
                        End Try
                        Dim voNewInfo As DBTableInfo = New DBTableInfo(voContext.NodeOfElement, voTables(1).GenerateForNodeRef())
                        'New name must be applied to all .DBNAME and .OWNER properties so they comply with that table
                        fRenameKeysInTable(voNewTable)
                        fRenameIndexesInTable(voNewTable)
                        voNewInfo.Table = voNewTable
                        roObjectOut = voNewInfo
                    Else
                        ' Raised when neither operand pairing can be cast.
                        Err.Raise(-2147221504, , "Unrecognised Operator '" & vsOperator & "'")
                    End If
                End If
            ' Takes a schema-only clone of operand 1's table in a new DataSet and sets its DB name
            ' from the text. Through OnNameChanged this also renames the DataTable, keeping the
            ' owner and table name read from the clone. Operand 1 must hold a table, since Clone
            ' is called on it directly.
            Case OP_SET_DB
                If Not CanCastDataFrom(voParser1) Then
                    Throw New ApplicationException("Unable to cast '" & voParser1.DisplayName() & "' data to " & DisplayName())
                End If
                If Not voTextParser.CanCastDataFrom(voParser2) Then
                    Throw New ApplicationException("Unable to cast '" & voParser2.DisplayName() & "' data to " & voTextParser.DisplayName())
                End If
                Dim voSourceInfo As DBTableInfo = Nothing
                CastDataFrom(voObject1, voParser1, voSourceInfo, voContext)
                Dim vsTextInfo As SimpleTextInfo = Nothing
                voTextParser.CastDataFrom(voObject2, voParser2, vsTextInfo, voContext)
                'Create new object from previous nodes
                Dim voNewInfo As DBTableInfo = New DBTableInfo(voContext.NodeOfElement, voSourceInfo.GenerateForNodeRef())
                'Apply settings of parent table to new object
                With voSourceInfo.Table
                    voNewInfo.Table = .Clone()
                End With
                'Now apply any settings of the current object to the new one
                Dim voDS As DataSet = New DataSet()
                voDS.Tables.Add(voNewInfo.Table)
                Dim voTH As DataTableHelper = New DataTableHelper(voNewInfo.Table)
                voTH.DBName = vsTextInfo.TextValue
                'Return value
                roObjectOut = voNewInfo
            ' Operand 1 is a set of tables and operand 2 the name of one of them. The named table
            ' is found through DataSetHelper.ResolveTable and a schema-only clone of it is
            ' returned. The new DBTableInfo uses the set's "GENTYPE" node reference. An unknown
            ' name throws ApplicationException.
            Case OP_EXTRACT_TABLE
                Dim voTablesParser As DBTables = New DBTables()
                If Not voTablesParser.CanCastDataFrom(voParser1) Then Throw New ApplicationException("Unable to cast '" & voParser1.DisplayName() & "' data to " & voTablesParser.DisplayName())
                If Not voTextParser.CanCastDataFrom(voParser2) Then Throw New ApplicationException("Unable to cast '" & voParser2.DisplayName() & "' data to " & voTextParser.DisplayName())
                Dim vsTextInfo As SimpleTextInfo = Nothing
                voTextParser.CastDataFrom(voObject2, voParser2, vsTextInfo, voContext)
                'Create new object
                Dim voReturn As DBTablesInfo = Nothing
                voTablesParser.CastDataFrom(voObject1, voParser1, voReturn, voContext)
                Dim voNewInfo As DBTableInfo = New DBTableInfo(voContext.NodeOfElement, voReturn.NodeReferences().Item("GENTYPE"))
                Dim voHelper As DBTables.DataSetHelper = New DBTables.DataSetHelper(voReturn.Tables)
                Dim voTable As DataTable = voHelper.ResolveTable(vsTextInfo.TextValue)
                If voTable Is Nothing Then
                    Throw New ApplicationException("Table '" & vsTextInfo.TextValue & "' not found")
                Else
                    voNewInfo.Table = voTable.Clone
                End If
                Dim voDS As DataSet = New DataSet()
                voDS.Tables.Add(voNewInfo.Table)
                roObjectOut = voNewInfo
            ' Operand 2 is a list whose item values name the columns to keep. The list is turned
            ' into a keyed Collection before DBTableUtil.RemoveUnselectedColumns builds the result
            ' from operand 1's table.
            Case "*"
                Dim voList As SimpleList = New SimpleList()
                If Not CanCastDataFrom(voParser1) Then
                    Throw New ApplicationException("Unable to cast '" & voParser1.DisplayName() & "' data to " & DisplayName())
                End If
                If Not voList.CanCastDataFrom(voParser2) Then
                    Throw New ApplicationException("Unable to cast '" & voParser2.DisplayName() & "' data to " & voList.DisplayName())
                End If
                Dim voSourceInfo As SimpleListInfo = Nothing
                voList.CastDataFrom(voObject2, voParser2, voSourceInfo, voContext)
                Dim voTableInfo As DBTableInfo = Nothing
                CastDataFrom(voObject1, voParser1, voTableInfo, voContext)
                If voTableInfo.Table Is Nothing Then
                    Throw New ApplicationException("Source table not yet defined")
                Else
                    Dim voReturnInfo As DBTableInfo = New DBTableInfo(voContext.NodeOfElement, voTableInfo.GenerateForNodeRef())
                    'Create dictionary of selected columns
                    Dim voColDic As Microsoft.VisualBasic.Collection = New Microsoft.VisualBasic.Collection
                    Dim voItem As ListItem
                    For Each voItem In voSourceInfo.ListOfItems
                        'Collection will throw exception on duplicate keys - when this happens the duplicate item is not added
                        Try
                            ' Collection keys are case-insensitive, so "ID" and "Id" count as the
                            ' same key, and only the first is kept.
                            voColDic.Add(voItem, voItem.ItemValue)
                        Catch ex As Exception
                        End Try
                    Next
                    voReturnInfo.Table = DBTableUtil.RemoveUnselectedColumns(voColDic, voTableInfo.Table)
                    roObjectOut = voReturnInfo
                End If
            ' Removes from a full copy of operand 1's table, rows included, every column that
            ' operand 2's table also has by name. If either operand cannot be cast, no branch
            ' runs, nothing is thrown and roObjectOut is left unchanged.
            Case "-"
                If CanCastDataFrom(voParser1) AndAlso CanCastDataFrom(voParser2) Then
                    'Cast input data into objects
                    CastDataFrom(voObject1, voParser1, voTables(1), voContext)
                    CastDataFrom(voObject2, voParser2, voTables(2), voContext)
                    If voTables(1).Table Is Nothing Then
                        Throw New NullReferenceException("The source table from which to remove the fields is not specified")
                    Else
                        'Clone the source table
                        voNewTable = voTables(1).Table.Copy()
                        'Add the table to a dataset so it starts participating in events
                        Dim voDS As New DataSet
                        voDS.Tables.Add(voNewTable)
                    End If

                    'Now loop through the removal fields, if any
                    If Not voTables(2).Table Is Nothing Then
                        Dim voColumn As DataColumn
                        For Each voColumn In voTables(2).Table.Columns
                            Dim voMatchColumn As DataColumn = voNewTable.Columns(voColumn.ColumnName)
                            ' CanRemove is false when a constraint, among other things, uses the
                            ' column. Unique keys containing it are gathered in one loop and
                            ' dropped in a second, because removing them during the For Each over
                            ' Constraints would change the collection being enumerated.
                            If Not voMatchColumn Is Nothing AndAlso Not voNewTable.Columns.CanRemove(voMatchColumn) Then
                                'To remove it, first remove the constraints containing that table
                                Dim voKeysToRemove As Microsoft.VisualBasic.Collection = New Microsoft.VisualBasic.Collection
                                'First find and kill the constraints associated with the column so they were removed
                                Dim voKey As Constraint
                                For Each voKey In voNewTable.Constraints
                                    If TypeOf voKey Is UniqueConstraint Then
                                        Dim voUK As UniqueConstraint = DirectCast(voKey, UniqueConstraint)
                                        If Array.IndexOf(voUK.Columns, voMatchColumn) > -1 Then
                                            voKeysToRemove.Add(voKey)
                                        End If
                                    End If
                                Next
                                'Now remove from primary keys and destroy the constraints
                                For Each voKey In voKeysToRemove
                                    Dim voUK As UniqueConstraint = DirectCast(voKey, UniqueConstraint)
                                    ' For example, with (Id primary key, Name) minus (Id), the
                                    ' primary key is cleared and dropped, leaving (Name) with no
                                    ' key. Anything other than a unique key that still blocks
                                    ' removal makes Columns.Remove throw.
                                    If voUK.IsPrimaryKey Then
                                        Dim voPrimaryKeys As DataColumn() = New DataColumn() {}
                                        voNewTable.PrimaryKey = voPrimaryKeys
                                    End If
                                    voNewTable.Constraints.Remove(voKey)
                                Next
                            End If
                            'Finally remove the column
                            If Not voMatchColumn Is Nothing Then voNewTable.Columns.Remove(voMatchColumn)
                        Next
                    End If

                    'Create new object in which to store the new table
                    roObjectOut = New DBTableInfo(voContext.NodeOfElement, voTables(1).GenerateForNodeRef())
                    CType(roObjectOut, DBTableInfo).Table = voNewTable
                End If
            ' Operand 2 must be an XML document whose root element is MODIFY, matched
            ' case-sensitively by XPath. With any other root the schema-only clone is returned
            ' unchanged. Text that is not XML throws ApplicationException with the parse error as
            ' its inner exception. Operand 1 must hold a table.
            Case OP_MODIFY
                Dim voDBTableParser As DBTable = New DBTable()
                If Not voDBTableParser.CanCastDataFrom(voParser1) Then
                    Throw New ApplicationException("Unable to cast '" & voParser1.DisplayName() & "' data to " & voDBTableParser.DisplayName())
                End If
                If Not voTextParser.CanCastDataFrom(voParser2) Then
                    Throw New ApplicationException("Unable to cast '" & voParser2.DisplayName() & "' data to " & voTextParser.DisplayName())
                End If
                Dim voSourceText As SimpleTextInfo = Nothing
                voTextParser.CastDataFrom(voObject2, voParser2, voSourceText, voContext)
                Dim voSourceInfo As DBTableInfo = Nothing
                voDBTableParser.CastDataFrom(voObject1, voParser1, voSourceInfo, voContext)
                Dim voDoc As XmlDocument = New XmlDocument()
                voDoc.XmlResolver = Nothing
                Try
                    voDoc.LoadXml(voSourceText.TextValue)
                Catch ex As Exception
                    Throw New ApplicationException("The source text is not a valid XML document.", ex)
                End Try
                ' Clone the source table
                Try
                    voNewTable = voSourceInfo.Table.Clone()
                    Dim voDS As New DataSet
                    voDS.Tables.Add(voNewTable)
                Finally
                End Try
                ' Now process the modifications on the cloned table
                Dim voModifyRoot As XmlNode = voDoc.SelectSingleNode(OP_MODIFY)
                If Not voModifyRoot Is Nothing Then
                    voNewTable = foProcessModifyCalculation(voModifyRoot, voNewTable)
                End If
                'Create new DBTableInfo object with cloned reference
                Dim voNewInfo As DBTableInfo = New DBTableInfo(voContext.NodeOfElement, voSourceInfo.GenerateForNodeRef)
                voNewInfo.Table = voNewTable
                roObjectOut = voNewInfo
            Case Else
                MyBase.Combine(voFinder, voObject1, voParser1, vsOperator, voObject2, voParser2, roObjectOut, voContext)
        End Select
    End Sub
    ''' <summary>
    ''' Applies the sections of a MODIFY element in a fixed order. Columns are removed, altered and
    ''' added, then the table is renamed, constraints are cleared, auto-named and added, and finally
    ''' indexes are removed, auto-named and added. Auto-naming runs after the rename, so generated
    ''' names use the new owner and table, and items added after it keep the names given in the XML.
    ''' Returns the table to use from then on, which may be a different object from voNewTable.
    ''' </summary>
    Friend Function foProcessModifyCalculation(ByVal voModifyRoot As XmlNode, ByVal voNewTable As DataTable) As DataTable
        'Remove columns by name
        Dim voCols As XmlNodeList = voModifyRoot.SelectNodes("REMOVECOLUMNS/COLUMN")
        If voCols.Count > 0 Then
            Dim voNewCols As Microsoft.VisualBasic.Collection = New Microsoft.VisualBasic.Collection()
            Dim voDSC As DataColumn
            For Each voDSC In voNewTable.Columns
                voNewCols.Add(voDSC, voDSC.ColumnName)
            Next voDSC
            Dim voCMN As XmlNode
            For Each voCMN In voCols
                Try
                    voNewCols.Remove(GetAttribute(voCMN, "Name"))
                Catch ex As Exception
                End Try
            Next voCMN
            voNewTable = DBTableUtil.RemoveUnselectedColumns(voNewCols, voNewTable)
        End If
        'Alter existing columns
        Dim voAltNode As XmlNode
        ' Each COLUMN names an existing column by its Name attribute and is applied through
        ' pAlterColFromXML; unknown names are skipped.
        Dim voAltCols As XmlNodeList = voModifyRoot.SelectNodes("ALTERCOLUMNS/COLUMN")
        For Each voAltNode In voAltCols
            Dim voAltCol As DataColumn = voNewTable.Columns.Item(GetAttribute(voAltNode, "Name"))
            If Not voAltCol Is Nothing Then
                pAlterColFromXML(voAltCol, voAltNode)
            End If
        Next
        'Now we add new columns if requested
        Dim voAddColRoot As XmlNode
        ' Each new column starts as a nullable Int32 named "NewColumn", with AutoIncrement off but
        ' seed and step set to 1. Its XML then overrides these settings. Two added columns without
        ' a NAME element collide, and Columns.Add throws DuplicateNameException.
        Dim voAddCols As XmlNodeList = voModifyRoot.SelectNodes("ADDCOLUMNS/COLUMN")
        ' Counter required to handle 'top' attribute
        Dim vnSetOrdinal As Integer = 0
        For Each voAddColRoot In voAddCols
            Dim voNewCol As New DataColumn("NewColumn", GetType(System.Int32))
            voNewCol.AllowDBNull = True
            voNewCol.AutoIncrementSeed = 1
            voNewCol.AutoIncrementStep = 1
            pAlterColFromXML(voNewCol, voAddColRoot)
            voNewTable.Columns.Add(voNewCol)
            ' Make sure the new column is first if required
            If Val(GetAttribute(voAddColRoot, "Top")) > 0 Then
                voNewCol.SetOrdinal(vnSetOrdinal)
                vnSetOrdinal += 1
            End If
        Next voAddColRoot
        'OK now we need a datatable helper on the new table
        Dim voNewTableHlpr As DataTableHelper = New DataTableHelper(voNewTable)
        'Check the table name
        Dim voFullNameNode As XmlNode = voModifyRoot.SelectSingleNode("ALTERTABLE/FULLNAME")
        ' FULLNAME replaces all three parts. The elements after it are applied in turn, so
        ' FULLNAME "S.dbo.T" followed by OWNER "x" ends as "S.x.T".
        If Not voFullNameNode Is Nothing Then
            Dim voTableName As DataTableName = New DataTableName(voFullNameNode.InnerText)
            voNewTableHlpr.SetTableName(voTableName)
        End If
        Dim voNewName As XmlNode = voModifyRoot.SelectSingleNode("ALTERTABLE/TABLENAME")
        If Not voNewName Is Nothing Then
            ' Only the last dotted segment is used, so "dbo.T2" changes just the table part to T2.
            Dim voTableName As DataTableName = New DataTableName(voNewName.InnerText)
            voNewTableHlpr.TableName = voTableName.TableName
        End If
        Dim voOwnerNode As XmlNode = voModifyRoot.SelectSingleNode("ALTERTABLE/OWNER")
        If Not voOwnerNode Is Nothing Then
            voNewTableHlpr.Owner = voOwnerNode.InnerText
        End If
        Dim voDBNode As XmlNode = voModifyRoot.SelectSingleNode("ALTERTABLE/DBNAME")
        If Not voDBNode Is Nothing Then
            voNewTableHlpr.DBName = voDBNode.InnerText
        End If
        'Remove all constraints where necessary
        Dim voRemoveConstraints As XmlNode = voModifyRoot.SelectSingleNode("REMOVECONSTRAINTS/@All")
        ' Only a value that Val reads as exactly 1 clears constraints, so "yes" and "2" leave them
        ' alone. The loop always removes item 0 so no enumerator is invalidated, and it clears
        ' PrimaryKey before removing the primary key constraint.
        If Not voRemoveConstraints Is Nothing AndAlso Val(voRemoveConstraints.InnerText) = 1 Then
            While voNewTable.Constraints.Count > 0
                Dim vrKey As Constraint = voNewTable.Constraints.Item(0)
                If TypeOf vrKey Is UniqueConstraint Then
                    Dim vrUK As UniqueConstraint = CType(vrKey, UniqueConstraint)
                    If vrUK.IsPrimaryKey Then
                        voNewTable.PrimaryKey = Nothing
                    End If
                End If
                voNewTable.Constraints.RemoveAt(0)
            End While
        End If
        'Check to see if we should rename keys
        Dim voAutoNameKeys As XmlNode = voModifyRoot.SelectSingleNode("ALTERCONSTRAINTS/AUTONAME/@Value")
        ' Any value that Val reads as non-zero turns renaming on; see fRenameKeysInTable for the
        ' naming scheme.
        If Not voAutoNameKeys Is Nothing AndAlso Val(voAutoNameKeys.InnerText) <> 0 Then
            Me.fRenameKeysInTable(voNewTable)
        End If
        'Add new constraints
        Dim voNewKeyRoc As XmlNode
        ' Each CONSTRAINT becomes a unique key over the named columns that exist. Missing columns
        ' are dropped, and a constraint with none left is skipped. PrimaryKey greater than 0 makes
        ' it the primary key. Any failure to add it, such as a duplicate name or a second primary
        ' key, is swallowed, so that constraint is simply not added.
        Dim voNewKeyRc As XmlNodeList = voModifyRoot.SelectNodes("ADDCONSTRAINTS/CONSTRAINT")
        For Each voNewKeyRoc In voNewKeyRc
            Dim vsNewKeyName As String = GetAttribute(voNewKeyRoc, "Name")
            Dim vsPrimaryKey As String = GetAttribute(voNewKeyRoc, "PrimaryKey")
            Dim voColNodeList As XmlNodeList = voNewKeyRoc.SelectNodes("COLUMNS/COLUMN")
            Dim voColList As ArrayList = New ArrayList()
            Dim voColNode As XmlNode
            For Each voColNode In voColNodeList
                Dim vsColName As String = GetAttribute(voColNode, "Name")
                If (voNewTable.Columns.Contains(vsColName)) Then
                    voColList.Add(voNewTable.Columns(vsColName))
                End If
            Next
            'Only create the constraint if columns exist
            If (voColList.Count > 0) Then
                Dim voNewUK As UniqueConstraint = New UniqueConstraint(vsNewKeyName, DirectCast(voColList.ToArray(GetType(DataColumn)), DataColumn()), (Val(vsPrimaryKey) > 0))
                Try
                    voNewTable.Constraints.AddRange(New Constraint() {voNewUK})
                Catch ex As System.Exception
                End Try
            End If
        Next voNewKeyRoc
        'Remove all indexes where necessary
        Dim voRemIdxAll As XmlNode = voModifyRoot.SelectSingleNode("REMOVEINDEXES/@All")
        ' All="1" empties the collection. Otherwise each INDEX named by its Name attribute is
        ' removed, with the match being case-insensitive. Each removal rewrites the stored index
        ' XML.
        If Not voRemIdxAll Is Nothing AndAlso Val(voRemIdxAll.InnerText) = 1 Then
            While voNewTableHlpr.Indexes.Count > 0
                voNewTableHlpr.Indexes.RemoveAt(0)
            End While
        Else
            Dim voRmIndxRC As XmlNodeList = voModifyRoot.SelectNodes("REMOVEINDEXES/INDEX")
            Dim voRmIndxRoc As XmlNode
            For Each voRmIndxRoc In voRmIndxRC
                Dim vsIdxName As String = GetAttribute(voRmIndxRoc, "Name")
                Dim vrIdxRemove As DataTableHelper.DBTableIndex = Nothing
                If vsIdxName <> "" Then
                    Dim vrIndex As DataTableHelper.DBTableIndex
                    For Each vrIndex In voNewTableHlpr.Indexes
                        If vrIndex.IndexName = vsIdxName Then vrIdxRemove = vrIndex
                    Next
                    If Not vrIdxRemove Is Nothing Then voNewTableHlpr.Indexes.Remove(vrIdxRemove)
                End If
            Next
        End If
        'Rename indexes if necessaey
        Dim voAltIdxAutoN As XmlNode = voModifyRoot.SelectSingleNode("ALTERINDEXES/AUTONAME/@Value")
        If Not voAltIdxAutoN Is Nothing AndAlso Val(voAltIdxAutoN.InnerText) <> 0 Then
            fRenameIndexesInTable(voNewTable)
        End If
        'Add new indexes
        Dim voIdxRC As XmlNodeList = voModifyRoot.SelectNodes("ADDINDEXES/INDEX")
        ' A second helper over the same table, whose collection loads the XML saved by the removal
        ' and renaming steps above. AddFromXML replaces an index of the same name, and any index
        ' whose XML is rejected is skipped.
        Dim voNewIndexHlpr As DataTableHelper = New DataTableHelper(voNewTable)
        Dim voIndexNode As XmlNode
        For Each voIndexNode In voIdxRC
            Try
                voNewIndexHlpr.Indexes.AddFromXML(voIndexNode)
            Catch ex As Exception
            End Try
        Next
        Return voNewTable
    End Function
    ''' <summary>
    ''' Each child element present overrides one property of the column, and absent elements leave
    ''' it unchanged. TYPE is applied before SIZE because the size checks look at the column's
    ''' current DataType name. Numeric values are read with Val, so "12abc" counts as 12 and
    ''' non-numeric text as 0.
    ''' </summary>
    Private Sub pAlterColFromXML(ByVal voCol As DataColumn, ByVal voXML As XmlNode)
        Dim vsName As String = voCol.ColumnName
        Dim vsNewValue As XmlNode
        vsNewValue = voXML.SelectSingleNode("NAME")
        If Not vsNewValue Is Nothing AndAlso vsNewValue.InnerText <> "" Then
            ' Parsed as a dotted name, so "Orders.Amount" renames the column to just "Amount".
            Dim voDTN As DataTableName = New DataTableName(vsNewValue.InnerText)
            voCol.ColumnName = voDTN.TableName
        End If
        'Special handling needed for changing the datatypes of columns
        vsNewValue = voXML.SelectSingleNode("TYPE")
        If Not vsNewValue Is Nothing AndAlso vsNewValue.InnerText <> "" Then
            ' TYPE must be one of the keys of DataGridDBType.GetDisplayTypes; a key that is not
            ' found is caught, and ApplicationException is thrown instead.
            Dim voList As Microsoft.VisualBasic.Collection = DataGridDBType.GetDisplayTypes()
            If vsNewValue.InnerText <> "" Then
                Dim voNewType As System.Type = Nothing
                Try
                    voNewType = DirectCast(voList.Item(vsNewValue.InnerText), System.Type)
                Catch ex As Exception
                End Try
                If voNewType Is Nothing Then Throw New ApplicationException("Unable to change the type of column '" & vsName & "' - Type '" & vsNewValue.InnerText & "' not recognised.")
                voCol.DataType = voNewType
            End If
        End If
        vsNewValue = voXML.SelectSingleNode("SIZE")
        ' A zero or non-numeric SIZE is ignored. Otherwise the value goes to ColumnSize when the
        ' type needs a length, to Precision when it needs precision, or to both.
        If Not vsNewValue Is Nothing AndAlso vsNewValue.InnerText <> "" AndAlso Val(vsNewValue.InnerText) <> 0 Then
            If FieldDataType.RequiresLength(voCol.DataType.ToString) Then
                FieldDataType.ColumnSize(voCol) = CInt(Val(vsNewValue.InnerText))
            End If
            If FieldDataType.RequiresPrecision(voCol.DataType.ToString) Then
                FieldDataType.Precision(voCol) = CInt(Val(vsNewValue.InnerText))
            End If
        End If
        vsNewValue = voXML.SelectSingleNode("SCALE")
        ' A zero or non-numeric SCALE is ignored, so this element cannot set the scale to 0.
        If Not vsNewValue Is Nothing AndAlso vsNewValue.InnerText <> "" AndAlso Val(vsNewValue.InnerText) <> 0 Then
            FieldDataType.Scale(voCol) = CInt(Val(vsNewValue.InnerText))
        End If
        vsNewValue = voXML.SelectSingleNode("NULLS")
        If Not vsNewValue Is Nothing AndAlso vsNewValue.InnerText <> "" Then
            ' Any non-zero number allows nulls, and "0" or non-numeric text makes the column
            ' non-nullable.
            voCol.AllowDBNull = (Val(vsNewValue.InnerText) <> 0)
        End If
        vsNewValue = voXML.SelectSingleNode("DEFAULT")
        ' Applied even when the element is empty, so an empty DEFAULT element passes "" to
        ' FieldDataType.DefaultValue.
        If Not vsNewValue Is Nothing Then
            FieldDataType.DefaultValue(voCol) = vsNewValue.InnerText
        End If
        vsNewValue = voXML.SelectSingleNode("IDENTITY/@Value")
        If Not vsNewValue Is Nothing AndAlso vsNewValue.InnerText <> "" Then
            ' A non-zero Value turns AutoIncrement on, and "0" turns it off.
            voCol.AutoIncrement = (Val(vsNewValue.InnerText) <> 0)
        End If
    End Sub
    ''' <summary>
    ''' Renames every unique constraint from the table's stored owner and table name; other
    ''' constraint types keep their names. The primary key becomes PK_&lt;Owner&gt;_&lt;Table&gt;,
    ''' and the other unique keys become UK_&lt;Owner&gt;_&lt;Table&gt;1, 2… in Constraints order.
    ''' For owner dbo and table Orders that gives PK_dbo_Orders and UK_dbo_Orders1, and an empty
    ''' owner gives PK__Orders.
    ''' </summary>
    Friend Sub fRenameKeysInTable(ByVal voTable As DataTable)
        Dim vnKey As Integer = 0
        Dim voHlpr As DataTableHelper = New DataTableHelper(voTable)
        Dim voKey As Constraint
        For Each voKey In voTable.Constraints
            If TypeOf voKey Is UniqueConstraint Then
                Dim voUK As UniqueConstraint = CType(voKey, UniqueConstraint)
                If voUK.IsPrimaryKey Then
                    voKey.ConstraintName = "PK_" & voHlpr.Owner & "_" & voHlpr.TableName
                Else
                    vnKey += 1
                    voKey.ConstraintName = "UK_" & voHlpr.Owner & "_" & voHlpr.TableName & vnKey.ToString
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Renames all indexes to IDX_&lt;Owner&gt;_&lt;Table&gt;&lt;n&gt;, counting from 0 in
    ''' collection order, so dbo.Orders gets IDX_dbo_Orders0, IDX_dbo_Orders1. New indexes are built
    ''' first, then all old ones are removed, then the new ones are added. This avoids changing the
    ''' collection while it is enumerated, and avoids Add replacing an old index that already had
    ''' one of the new names. Each Remove and Add rewrites the stored XML.
    ''' </summary>
    Friend Sub fRenameIndexesInTable(ByVal voTable As DataTable)
        Dim vnIdxCount As Integer = 0
        Dim voHlpr As DataTableHelper = New DataTableHelper(voTable)
        Dim voNewIdxs As Microsoft.VisualBasic.Collection = New Microsoft.VisualBasic.Collection()
        Dim voOldIdxs As Microsoft.VisualBasic.Collection = New Microsoft.VisualBasic.Collection()
        Dim voIndex As DataTableHelper.DBTableIndex
        For Each voIndex In voHlpr.Indexes
            Dim vsIndxName As String = "IDX_" & voHlpr.Owner & "_" & voHlpr.TableName & vnIdxCount.ToString
            Dim voNewIndex As DataTableHelper.DBTableIndex = New DataTableHelper.DBTableIndex(vsIndxName, voIndex.Columns)
            voNewIdxs.Add(voNewIndex)
            voOldIdxs.Add(voIndex)
            vnIdxCount += 1
        Next
        Dim voRemIdx As DataTableHelper.DBTableIndex
        For Each voRemIdx In voOldIdxs
            voHlpr.Indexes.Remove(voRemIdx)
        Next
        Dim voAddIdx As DataTableHelper.DBTableIndex
        For Each voAddIdx In voNewIdxs
            voHlpr.Indexes.Add(voAddIdx)
        Next
    End Sub
    Private Function poCopyColumn(ByVal voFromCol As DataColumn) As DataColumn
        Return FieldDataType.CopyColumn(voFromCol)
    End Function
    ''' <summary>
    ''' Builds, without adding it, a unique constraint on voToTable with the source's name and
    ''' primary key flag, mapping columns by name. It returns Nothing if any column is missing or
    ''' construction fails, and callers treat that as "skip this key".
    ''' </summary>
    Private Function CopyUniqueKey(ByVal voSourceUK As UniqueConstraint, ByVal voToTable As DataTable) As UniqueConstraint
        Dim voArray As ArrayList = New ArrayList
        Try
            Dim voReturnUC As UniqueConstraint
            Dim voColumn As DataColumn
            For Each voColumn In voSourceUK.Columns
                Dim voMatchColumn As DataColumn = voToTable.Columns(voColumn.ColumnName)
                If voMatchColumn Is Nothing Then Throw New ApplicationException("Column not found")
                voArray.Add(voMatchColumn)
            Next
            voReturnUC = New UniqueConstraint(voSourceUK.ConstraintName, DirectCast(voArray.ToArray(GetType(DataColumn)), DataColumn()), voSourceUK.IsPrimaryKey)
            Return voReturnUC
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Wraps the DataSet's XML schema, not its rows, in a DATASET element under a CAST root, and
    ''' returns the DATASET element.
    ''' </summary>
    Private Function poGetDataFromTable(ByVal dsNew As DataSet) As XmlNode
        Dim xmlDoc2 As XmlDataDocument = New XmlDataDocument()
        xmlDoc2.LoadXml(dsNew.GetXmlSchema())
        Dim xmlRootNode2 As XmlNode = xmlDoc2.DocumentElement
        Dim xmlDoc As XmlDocument = New XmlDocument()
        Dim xmlRootNode As XmlNode = xmlDoc.CreateElement("CAST")
        xmlDoc.AppendChild(xmlRootNode)
        Dim xmlDestNode As XmlNode = AddSingleNode(xmlRootNode, "DATASET")
        Dim xmlSourceNode As XmlNode = xmlDestNode.OwnerDocument.ImportNode(xmlRootNode2, True)
        xmlDestNode.AppendChild(xmlSourceNode)
        Return xmlDestNode
    End Function
    ''' <summary>
    ''' Option Compare Text makes these type names match case-insensitively.
    ''' </summary>
    <Description("Returns true if the data of this type can be cast to the type specified.")> Protected Overrides Function CanCastTo(<Description("The specified data type.")> ByVal vsDataType As String) As Boolean
        Select Case vsDataType
            Case "SimpleText", "List", "DBTables"
                Return True
        End Select
        Return MyBase.CanCastTo(vsDataType)
    End Function
    ''' <summary>
    ''' SimpleText gives the DataTable's TableName, which is the dotted full name once a helper has
    ''' renamed the table. List gives one item per column, with the column name as both text and
    ''' value, and an empty list when there is no table. DBTables wraps the table's DataSet with
    ''' this value's node reference. SimpleText and DBTables throw when no table is defined.
    ''' </summary>
    <Description("Casts Data from the Native format to the type specified.")> Protected Overrides Sub CastTo(<Description("The Data Type to which to data is to be cast.")> ByVal vsDataType As String, <Description("The Object Data in Native format.")> ByVal voCastFromObject As ParserValueObject, <Description("The Object Data to be returned in the new format.")> ByRef roCastObject As ParserValueObject, <Description("The Context in which the casting takes place.")> ByVal voCastingContext As Node)
        Dim voCastTable As DBTableInfo
        Select Case vsDataType
            Case "SimpleText"
                voCastTable = CType(voCastFromObject, DBTableInfo)
                If voCastTable.Table Is Nothing Then Throw New ApplicationException("Database Table not yet defined")
                Dim voReturn As SimpleTextInfo = New SimpleTextInfo(voCastingContext.NodeOfElement)
                voReturn.TextValue = voCastTable.Table.TableName
                roCastObject = voReturn
            Case "List"
                Dim voList As DynamicListInfoItems = New DynamicListInfoItems()
                voCastTable = CType(voCastFromObject, DBTableInfo)
                If Not voCastTable.Table Is Nothing Then
                    Dim voColumn As DataColumn
                    For Each voColumn In voCastTable.Table.Columns
                        Dim voListItem As FENVEVIK.VisualScribe.Extensions.ElmeLia.ListItem = New ListItem(voColumn.ColumnName, voColumn.ColumnName)
                        voList.Add(voListItem)
                    Next
                End If
                Dim voReturn As SimpleListInfo = New SimpleListInfo(voCastingContext.NodeOfElement, voList)
                roCastObject = voReturn
            Case "DBTables"
                Dim voXMLDoc As XmlDocument = New XmlDocument()
                Dim voXMLRoot As XmlNode = voXMLDoc.CreateElement("OTHER")
                voXMLDoc.AppendChild(voXMLRoot)
                voCastTable = CType(voCastFromObject, DBTableInfo)
                If voCastTable.Table Is Nothing Then Throw New ApplicationException("Database Table not yet defined")
                Dim voReturn As DBTablesInfo = New DBTablesInfo( _
                 voCastingContext.NodeOfElement, _
                 voCastTable.Table.DataSet, _
                 voCastTable.GenerateForNodeRef, _
                 New DBTablesInfo.TablesPositionDictionary, _
                 Nothing)
                roCastObject = voReturn
        End Select
    End Sub
    ''' <summary>
    ''' Returns a new settings object for each call.
    ''' </summary>
    <Description("Returns the design-time settings for the specified VarDefinition.  For Property Definitions only.")> Public Overrides Function DesignTimeSettings(<Description("The specified Property definition")> ByVal voPropertyVarDef As VarDefinition) As DesignTimeSettings
        Return New DBTableDesignTimeSettings(voPropertyVarDef)
    End Function
End Class
