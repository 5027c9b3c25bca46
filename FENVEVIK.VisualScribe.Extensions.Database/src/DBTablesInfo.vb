' Holds the value of a 'Database Tables' property: a DataSet of table schemas read from the
' DATASET node of the property XML, the screen position of each table, and node references under
' DB and GENTYPE for the connection and the generate-for target. OnRestoreFromPropertyXML reloads
' the schema and positions, and OnSave writes the schema, the positions and any
' script-building-time connection back. The connection is resolved lazily and once, either through
' the DB reference or, when that reference's key is _SBT, through a node named in the property
' XML. A current-table cursor, set through Friend setters that raise CurrentTableChanged, drives
' CurrentTableConstraints and CurrentForeignKey. OrderedTables sorts the tables so that referenced
' ones come before the tables that refer to them.
Option Compare Text
Option Strict On


Imports System.ComponentModel
Imports System.Xml
Imports FENVEVIK.VisualScribe.Engine


<Description("'Database Tables' data type Value Object.")> Public Class DBTablesInfo : Inherits ParserValueObject

    Private moTables As DataSet
    Private moCurrentTableInfo As DBTableInfo
    ''' <summary>
    ''' Cache of foreign-key collections keyed by table name and read by CurrentTableConstraints; a
    ''' missing key sends that method to scan the table's constraints instead.
    ''' </summary>
    Private mcolTableForeignKeys As New Collection
    ''' <summary>
    ''' 1-based index into CurrentTableConstraints used by CurrentForeignKey; -1 means no key is
    ''' current and makes that lookup return Nothing.
    ''' </summary>
    Private mnCurrentFK As Integer = -1
    Private mnCurTableNo As Integer = -1
    Private mcolOrderedTables As Collection
    Private mcolPosition As TablesPositionDictionary

    ''' <summary>
    ''' Script-building-time connection state: the resolved connection node, whether the DB
    ''' reference's key is _SBT, the XML attribute holding the node's name, and a flag so
    ''' pInitConnection resolves only once.
    ''' </summary>
    Private moSBTConnectionNode As Node
    Private mbSBTConnection As Boolean = False
    Private moSBTConnection As XmlNode
    Private mbSBTConDone As Boolean = False

    <Description("Fired when the current table changes.")> Event CurrentTableChanged(ByVal sender As Object, ByVal e As EventArgs)

    <Description("Creates a new instance of the class")> Public Sub New(<Description("The Element to which this Value belongs")> ByVal voBelongsToElement As Element, <Description("The Property VarDefinition to which this Value belongs (Property Nodes only)")> ByVal voPropertyVarDef As VarDefinition)

        MyBase.New(voBelongsToElement, voPropertyVarDef)

        pInit()

    End Sub

    <Description("Creates a new instance of the class")> Public Sub New( _
                    <Description("The Element to which this Value belongs")> ByVal voBelongsToElement As Element, _
                    <Description("The set of tables as a dataset")> ByVal voTables As DataSet, _
                    <Description("The Element to which this Value belongs")> ByVal voGenFor As NodeReference, _
                    ByVal vcolTablesPosition As TablesPositionDictionary, _
                    Optional ByVal voDB As NodeReference = Nothing)

        ' No property definition is passed, so nothing is read from property XML here; the DataSet
        ' and position dictionary are used as supplied, and the dictionary's own XML node decides
        ' whether OnSave can persist positions.
        MyBase.New(voBelongsToElement, Nothing)

        ' A missing connection reference is replaced by an empty placeholder so
        ' DBConnectionNodeRef finds a DB entry; supplied references are cloned.
        If voDB Is Nothing Then
            Me.NodeReferences.Add(NodeReference.Empty("DB Connection", Me), "DB")
        Else
            Me.NodeReferences.Add(voDB.Clone, "DB")
        End If

        moTables = voTables
        mcolPosition = vcolTablesPosition
        Me.NodeReferences.Add(voGenFor.Clone, "GENTYPE")

    End Sub

    Friend Property CurrentTableNo() As Integer
        Get
            Return Me.mnCurTableNo
        End Get
        Set(ByVal Value As Integer)
            Me.mnCurTableNo = Value
        End Set
    End Property

    Friend Property CurrentFKNo() As Integer
        Get
            Return Me.mnCurrentFK
        End Get
        Set(ByVal Value As Integer)
            Me.mnCurrentFK = Value
        End Set
    End Property

    <Description("Returns Table Positioning as shown in the User interface")> _
    Public ReadOnly Property TablesPosition() As TablesPositionDictionary
        Get
            Return Me.mcolPosition
        End Get
    End Property

    Private Sub pInit()

        ' Replaces the DataSet and the position dictionary from the current property XML; any
        ' unsaved tables or positions held in memory are dropped.
        moTables = poGetTables(Me.PropertyXML)
        mcolPosition = New TablesPositionDictionary(Me.PositionXML)

    End Sub

    Private Sub pInitConnection()

        If Me.mbSBTConDone = False Then

            'Determine whether we're dealing with a dynamic connection:
            Try
                ' If any part of the reference chain throws, the error is swallowed and the
                ' connection is treated as not _SBT.
                Me.mbSBTConnection = (Me.DBConnectionNodeRef.VarDefinitionReference.ReferenceKey = "_SBT")
            Catch loEx As Exception
            End Try

            Me.moSBTConnectionNode = Nothing

            If (Me.mbSBTConnection = True) Then
                ' In the _SBT case the connection is named by the Connection attribute of the DB
                ' child, and a non-empty name is resolved to its node through the owning element.
                Me.moSBTConnection = AddAttribute(AddSingleNode(Me.PropertyXML, "DB"), "Connection")
                If Me.moSBTConnection.InnerText <> "" Then
                    Dim loNR As NameResolver = Me.BelongsToElement.FindNode("", Me.moSBTConnection.InnerText, True, Nothing)
                    Me.moSBTConnectionNode = loNR.oNode
                End If
            End If

            ' Marks resolution as done, so later calls keep whatever node
            ' SetScriptBuildingTimeConnection stored instead of re-reading the XML.
            Me.mbSBTConDone = True

        End If

    End Sub

    <Description("Provides the XML to which the graphical positioning information is stored.")> Protected Overridable Function PositionXML() As XmlNode

        Return AddSingleNode(AddSingleNode(Me.PropertyXML, "OTHER"), "POSITIONS")

    End Function

    <Description("The Element to which this Value belongs")> _
    Public Overridable Function GenerateFor() As GenerateForInfo

        Return CType(Me.GenerateForNodeRef.FindNodeRef.ValueObject("DBSelection"), GenerateForInfo)

    End Function

    <Description("Returns a node reference that refers to the item that specifies which database to generate for.")> _
    Public Overridable Function GenerateForNodeRef() As NodeReference

        Return Me.NodeReferences.Item("GENTYPE")

    End Function

    <Description("Returns a database connection.")> Public Overridable Function DBConnection() As DBConnectionInfo

        Me.pInitConnection()

        ' For an _SBT connection with no resolved node, the function falls through and returns
        ' Nothing.
        If Me.mbSBTConnection = True Then
            If Not Me.moSBTConnectionNode Is Nothing Then Return CType(Me.moSBTConnectionNode.ValueObject("OLEDBConnection"), DBConnectionInfo)
        Else
            Return CType(Me.DBConnectionNodeRef.FindNodeRef.ValueObject("OLEDBConnection"), DBConnectionInfo)
        End If

    End Function

    <Description("Returns a node reference to a database connection.")> Public Overridable Function DBConnectionNodeRef() As NodeReference

        Return Me.NodeReferences.Item("DB")

    End Function

    <Description("Sets/gets the set of tables.")> Public Overridable Property Tables() As DataSet

        Get
            Return moTables
        End Get
        Set(ByVal Value As DataSet)
            moTables = Value
        End Set

    End Property

    <Description("The dataset that provides all the tables, with foreign keys.")> _
    Protected Overridable ReadOnly Property TablesWithForeignKeys() As DataSet
        Get
            Return moTables
        End Get
    End Property

    ''' <summary>
    ''' Works through a to-do list. From the first remaining table it follows the first
    ''' still-pending foreign-key target. It stops at a table with none pending, at one that depends
    ''' on itself, or at a table the walk has already visited, and emits that table. Example: Orders has a
    ''' key to Customers, so Orders leads to Customers, which is emitted first, then Orders.
    ''' </summary>
    <Description("Returns a collection of all the tables in the DataSet, in the order of their dependency (least dependent is item 1 in the collection")> Public Overridable Function OrderedTables() As Collection

        Dim loEnd As New Collection
        Dim loTable As DataTable
        Dim loTables As Collection = New Collection

        For Each loTable In Me.TablesWithForeignKeys.Tables
            ' Keyed by table name so that finished tables can be dropped from the to-do list and
            ' looked up by poDependentNotDone.
            loTables.Add(loTable, loTable.TableName)
        Next

        Do While loTables.Count > 0

            loTable = CType(loTables.Item(1), DataTable)
            Dim loVisited As New Collection
            loVisited.Add(loTable, loTable.TableName)

            Do

                Dim loDependencies As Collection = Me.pcolGetDependencies(loTable)
                Dim loNotDone As DataTable = Me.poDependentNotDone(loDependencies, loTables)

                If Not loNotDone Is Nothing Then
                    ' A table whose first pending dependency is itself is emitted at once, so a
                    ' self-referencing key does not loop.
                    If loNotDone Is loTable Then Exit Do

                    ' Cycle example: Alpha references Beta and Beta references Alpha; the walk
                    ' goes from Alpha to Beta, finds Alpha already visited and emits Beta, and the
                    ' next pass emits Alpha, whose dependency is no longer pending.
                    If Not loVisited.Contains(loNotDone.TableName) Then
                        'Do the dependents thing:
                        loTable = loNotDone
                        loVisited.Add(loTable, loTable.TableName)
                    Else
                        'We're back at a table already visited
                        Exit Do
                    End If

                Else
                    'We're done
                    Exit Do
                End If

            Loop

            loEnd.Add(loTable, loTable.TableName)
            ' Each outer pass removes exactly one table, so the loop ends after as many passes as
            ' there are tables.
            loTables.Remove(loTable.TableName)

        Loop

        Return loEnd

    End Function

    Private Function poDependentNotDone(ByVal vcolDep As Collection, ByVal vcolToDo As Collection) As DataTable

        Dim loTable As DataTable

        For Each loTable In vcolDep
            Try
                ' Collection.Item throws for a key that is not present, and the caught error means
                ' that dependency was already emitted; so the first dependency still on the to-do
                ' list is returned, or Nothing if there is none.
                Return CType(vcolToDo.Item(loTable.TableName), DataTable)
            Catch
            End Try
        Next

        Return Nothing

    End Function

    Private Function pcolGetDependencies(ByVal voTable As DataTable) As Collection

        Dim loConstraint As Constraint
        Dim loFK As ForeignKeyConstraint
        Dim loEx As Exception
        Dim loEnd As New Collection

        For Each loConstraint In voTable.Constraints

            If TypeOf loConstraint Is ForeignKeyConstraint Then

                loFK = CType(loConstraint, ForeignKeyConstraint)
                Try
                    ' Keyed by the related table's name, so several keys to the same table yield
                    ' one entry; the duplicate Add throws and is ignored. Self-references are
                    ' included and are handled by OrderedTables.
                    loEnd.Add(loFK.RelatedTable, loFK.RelatedTable.TableName)
                Catch loEx
                End Try

            End If

        Next

        Return loEnd

    End Function

    <Description("Fires the CurrentTableChanged event.")> Protected Overridable Sub OnCurrentTableChanged()

        RaiseEvent CurrentTableChanged(Me, EventArgs.Empty)

    End Sub

    <Description("Returns the current foreign key.")> Public Function CurrentForeignKey() As ForeignKeyConstraint

        ' If there is no current table or the index is outside the 1-based collection, the lookup
        ' fails, the error is skipped and the function returns Nothing.
        On Error Resume Next
        Return CType(Me.CurrentTableConstraints.Item(Me.mnCurrentFK), ForeignKeyConstraint)

    End Function

    <Description("Returns the current table info.")> Public Function CurrentTableInfo() As DBTableInfo

        Return Me.moCurrentTableInfo

    End Function

    Friend Sub fSetCurrentTable(ByVal voTable As DataTable)
        ' Both Friend setters change state before raising CurrentTableChanged, so handlers already
        ' see the new table.
        Me.SetCurrentTable(voTable)
        Me.OnCurrentTableChanged()
    End Sub

    Friend Sub fSetCurrentTableInfo(ByVal voTableInfo As DBTableInfo)
        Me.moCurrentTableInfo = voTableInfo
        Me.OnCurrentTableChanged()
    End Sub

    <Description("Sets the current table.")> Protected Overridable Sub SetCurrentTable(ByVal voTable As DataTable)

        ' The new table info is given this object's own GENTYPE reference, not a clone.
        Me.moCurrentTableInfo = New DBTableInfo(Me.BelongsToElement, Me.GenerateForNodeRef)
        Me.moCurrentTableInfo.Table = voTable

    End Sub

    <Description("Returns a collection of foreign key constraints for the current table.")> Public Overridable Function CurrentTableConstraints() As Collection

        Dim loEnd As Collection
        Dim loEx As Exception

        Try
            ' Requires a current table, since the fallback in the Catch also reads
            ' CurrentTableInfo.Table. The scanned collection is not stored back in the cache, and
            ' its order, that of the table's constraints, is what CurrentFKNo indexes from 1.
            loEnd = CType(mcolTableForeignKeys.Item(Me.CurrentTableInfo.Table.TableName), Collection)
        Catch loEx
            loEnd = New Collection
            Dim loConstraint As Constraint
            For Each loConstraint In Me.CurrentTableInfo.Table.Constraints
                If TypeOf loConstraint Is ForeignKeyConstraint Then
                    loEnd.Add(loConstraint)
                End If
            Next
        End Try

        Return loEnd

    End Function

    Private Function poGetTables(ByVal voPropertyXML As XmlNode) As DataSet

        Dim lsSchema As String = ""

        ' Only a schema is stored under DATASET, so the rebuilt DataSet has tables, columns and
        ' constraints but no rows; an empty node gives an empty DataSet.
        lsSchema = AddSingleNode(voPropertyXML, "DATASET").InnerXml
        poGetTables = New DataSet

        If lsSchema <> "" Then
            Dim loSettings As New XmlReaderSettings
            ' The reader ignores any DTD and has no resolver, so reading the schema does not fetch
            ' external resources.
            loSettings.DtdProcessing = DtdProcessing.Ignore
            loSettings.XmlResolver = Nothing
            poGetTables.ReadXmlSchema(XmlReader.Create(New System.IO.StringReader(lsSchema), loSettings))
        End If

    End Function

    Protected Overrides Sub OnRestoreFromPropertyXML()

        pInit()

    End Sub

    Protected Overrides Sub OnSave()

        Dim loEl As Element = Me.BelongsToElement
        Dim loXNode As XmlNode
        Dim lonode As XmlNode
        Dim loXML As XmlNode = Me.PropertyXML
        Dim loDoc As XmlDataDocument

        'Delete all nodes first
        loDoc = New XmlDataDocument

        ' The DATASET node is removed and re-created so no earlier schema survives; the schema is
        ' then written only when Tables is set.
        lonode = AddSingleNode(loXML, "DATASET")
        lonode.ParentNode.RemoveChild(lonode)

        lonode = AddSingleNode(loXML, "DATASET")

        If Not Me.Tables Is Nothing Then
            ' GetXmlSchema is parsed in a separate document, so its root must be imported into the
            ' property XML's document before it can be appended.
            loDoc.LoadXml(Me.Tables.GetXmlSchema)

            loXNode = loDoc.DocumentElement
            loXNode = lonode.OwnerDocument.ImportNode(loXNode, True)
            lonode.AppendChild(loXNode)
        End If

        ' Positions and the script-building-time connection are saved after the schema; each
        ' writes back to the node it was bound to.
        Me.mcolPosition.Save()

        Me.SaveSBTConnection()

    End Sub

    <Description("Sets the Node that provides the Script Building Time Database Connection.")> Public Overridable Sub SetScriptBuildingTimeConnection(ByVal voDBNode As Node)

        ' Resolving first sets the done flag, so a later DBConnection or pInitConnection call
        ' cannot replace the node stored here.
        Me.pInitConnection()
        Me.moSBTConnectionNode = voDBNode

    End Sub

    <Description("Saves any Script Building Time DB Connection information to the Template.")> Protected Sub SaveSBTConnection()

        ' Exits when no Connection attribute was obtained, which is the case unless
        ' pInitConnection ran with an _SBT reference.
        If Me.moSBTConnection Is Nothing Then Exit Sub

        If Me.moSBTConnectionNode Is Nothing Then
            Me.moSBTConnection.InnerText = ""
        Else
            ' Stores the key of the node's property definition, which pInitConnection later
            ' resolves through FindNode; with no node the name is cleared.
            Me.moSBTConnection.InnerText = Me.moSBTConnectionNode.NodeOfVarDef.Key
        End If

    End Sub




    ''' <summary>
    ''' Maps table names to rectangles for the diagram layout, loaded from and saved to TABLE
    ''' children of a positions XML node.
    ''' </summary>
    <Description("Provides positioning information for multiple tables.")> Public Class TablesPositionDictionary

        Inherits DictionaryBase

        Private moXML As XmlNode

        <Description("Creates a new instance by copying information from existing instance.")> Public Sub New(ByVal voCopyFrom As TablesPositionDictionary)

            ' Copies the entries into new rectangles but not the XML node, so Save on the copy
            ' does nothing.
            For Each loItem As DictionaryEntry In voCopyFrom
                Dim loPos As Rectangle = CType(loItem.Value, Rectangle)
                Dim loNewPos As New Rectangle(loPos.X, loPos.Y, loPos.Width, loPos.Height)
                Me.Add(loNewPos, CType(loItem.Key, String))
            Next

        End Sub

        <Description("Creates a new instance with no items present.")> Public Sub New()

            'Do nothing 

        End Sub

        <Description("Creates a new instance and extracts positioning information from the xml provided.")> Public Sub New( _
                        <Description("An XML node containing positioning information.")> ByVal voSourceXML As XmlNode)

            Dim loNodes As XmlNodeList
            Dim loNode As XmlNode
            Dim loPos As Rectangle
            Dim loXN As XmlNode

            moXML = voSourceXML

            loNodes = voSourceXML.SelectNodes("TABLE")

            For Each loNode In loNodes
                loXN = AddSingleNode(loNode, "POS")
                ' Each TABLE child gives one entry from the X, Y, W and H attributes of its POS
                ' child; Val yields 0 for text that does not start with a number, so missing
                ' values become 0.
                loPos = New Rectangle(CInt(Val(GetAttribute(loXN, "X"))), CInt(Val(GetAttribute(loXN, "Y"))), CInt(Val(GetAttribute(loXN, "W"))), CInt(Val(GetAttribute(loXN, "H"))))
                Me.Add(loPos, GetAttribute(loNode, "Name"))
            Next

        End Sub

        <Description("Adds positioning information for the specified table.")> Public Sub Add( _
            <Description("The positioning information.")> ByVal voItem As Rectangle, _
            <Description("The name of the table to which the information applies.")> ByVal vsTableName As String)

            ' Assigning through the indexer replaces an existing entry instead of throwing, so a
            ' repeated table name keeps the last rectangle.
            Me.Dictionary.Item(vsTableName) = voItem

        End Sub

        <Description("Removes positioning information for the specified table.")> Public Sub Remove(<Description("The name of the table.")> ByVal vsTableName As String)

            Me.Dictionary.Remove(vsTableName)

        End Sub

        <Description("Returns positioning information for the specified table.")> Public Function Item(<Description("The name of the table.")> ByVal vsTableName As String) As Rectangle

            Dim loRect As Object = Me.Dictionary.Item(vsTableName)
            Dim loNew As New Rectangle

            ' An unknown table name returns a new empty Rectangle rather than failing.
            If loRect Is Nothing Then
                Return loNew
            Else
                Return CType(loRect, Rectangle)
            End If

        End Function

        <Description("Saves the information to the XML node specified when the instance was created.")> Public Sub Save()

            Dim loEn As IDictionaryEnumerator
            Dim loXN As XmlNode
            Dim loItem As DictionaryEntry
            Dim loBound As Rectangle
            Dim loPos As XmlNode

            If Me.moXML Is Nothing Then Exit Sub

            ' Clears the whole node, attributes included, then writes one TABLE per entry; Left
            ' and Top equal X and Y, so the constructor reads back the same values.
            Me.moXML.RemoveAll()
            loEn = Me.GetEnumerator

            Do While loEn.MoveNext = True
                loItem = CType(loEn.Current, DictionaryEntry)
                loBound = CType(loItem.Value, Rectangle)
                loXN = AddUniqueNode(Me.moXML, "TABLE", "Name", CStr(loItem.Key))
                loPos = AddSingleNode(loXN, "POS")
                SetAttribute(loPos, "X", CStr(loBound.Left))
                SetAttribute(loPos, "Y", CStr(loBound.Top))
                SetAttribute(loPos, "W", CStr(loBound.Width))
                SetAttribute(loPos, "H", CStr(loBound.Height))
            Loop

        End Sub

    End Class

End Class
