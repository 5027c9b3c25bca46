Option Compare Text

Imports System.ComponentModel
Imports FENVEVIK.VisualScribe.Engine

''' <summary>
''' Design-time settings for a single-table selector. They hold the source-tables reference and the
''' AUTOCHECK flag, which is saved as "1" or "0".
''' </summary>
<Description("'Database Table' data type design time settings.")> _
Public Class DBTableSelectorDesignTimeSettings
    Inherits DesignTimeSettings

    '''<summary>References the design time settings that indicate whether to select the table, even if it is the only one.</summary> 
    Private mbAutoCheck As Boolean
    '''<summary>References the design time settings that indicate whether to select the table, even if it is the only one.</summary> 
    '''<remarks>The reference is: Configuration("AUTOCHECK")("Value")</remarks>
    Private moAutoCheck As CustomProperty

    <Description("Creates a new instance.")> _
    Sub New(<Description("The Property definition for which to obtain the design time settings.")> ByVal voPropertyVarDef As VarDefinition)
        MyBase.New(voPropertyVarDef)

        Dim loRef As VarDefinitionReference

        'Create references to all available data sources (or note that no data sources are available)
        loRef = New VarDefinitionReference(voPropertyVarDef, "TABLESSOURCE", "Source Tables")
        ' The key "TABLESSOURCE" must match the one SourceTablesNodeRef looks up in
        ' NodeReferences. If the two differ, the source tables cannot be found.
        Me.References.Add(loRef, "TABLESSOURCE")

        moAutoCheck = voPropertyVarDef.Configuration.SubItem("AUTOCHECK")
        ' Val turns text that does not start with a number into 0, which gives False. Any non-zero
        ' number, such as "2" or "-1", gives True.
        Me.mbAutoCheck = Val(moAutoCheck.Value("Value")) <> 0
    End Sub

    '''<summary>Sets/gets value that indicates if an item should be automatically selected if only one item is present in the list.</summary>
    <Description("Sets/gets value that indicates if an item should be automatically selected if only one item is present in the list.")> _
    Property AutoCheck() As Boolean
        Get
            Return Me.mbAutoCheck
        End Get
        Set(ByVal Value As Boolean)
            Me.mbAutoCheck = Value
        End Set
    End Property

#Region "IImplemented Methods"
    Protected Overrides Sub SaveToProperty()
        ' This writes "1" or "0", so reading it back through Val in the constructor gives the same
        ' flag.
        Me.moAutoCheck.Value("Value") = IIf(Me.mbAutoCheck, "1", "0")
    End Sub
#End Region

End Class

''' <summary>
''' Value object for one selected table. The table is resolved lazily from the saved SELECTEDVALUE
''' and kept as a detached copy.
''' </summary>
<Description("'Database Table Selector' data type Value Object.")> _
Public Class DBTableSelectorInfo
    Inherits DBTableInfo

    '''<summary>Holds the selected database table</summary> 
    Private moTable As System.Data.DataTable
    '''<summary>True if table should be auto-selected if only one table is present.</summary> 
    Private mbAutoSelect As Boolean

    Public Sub New(ByVal voBelongsToElement As Element, ByVal voPropertyVarDef As VarDefinition)
        MyBase.New(voBelongsToElement, voPropertyVarDef)
        ' The property's DesignTimeSettings must be a DBTableSelectorDesignTimeSettings. If they
        ' are any other type, this cast throws.
        Me.mbAutoSelect = CType(voPropertyVarDef.DesignTimeSettings, DBTableSelectorDesignTimeSettings).AutoCheck
    End Sub

    <Description("Returns true if a table is selected")> _
    Function IsSelected() As Boolean
        ' This resolves the table from the saved XML on first use. A restore clears moTable, so
        ' the next call resolves it again.
        If Me.moTable Is Nothing Then Me.pGetSelectedTable()
        Return Me.moTable IsNot Nothing
    End Function


    '''<summary>Gets the selected table</summary>
    Private Sub pGetSelectedTable()
        Dim loHelper As DBTables.DataSetHelper
        Dim loTable As System.Data.DataTable
        loHelper = New DBTables.DataSetHelper(Me.SourceTables.Tables)
        loTable = Nothing
        ' With nothing saved, a table is chosen only when AutoCheck is on and the source holds
        ' exactly one table.
        If Me.psSelValue = "" Then
            'No item is selected, auto-select if relevant
            If mbAutoSelect Then
                With Me.SourceTables.Tables.Tables
                    ' With zero tables, or two or more, nothing is selected and moTable stays
                    ' Nothing.
                    If .Count = 1 Then loTable = .Item(0)
                End With
            End If
        Else
            loTable = loHelper.ResolveTable(Me.psSelValue)
        End If

        ' If nothing resolves, moTable stays Nothing, so IsSelected returns False and the Table
        ' getter throws.
        If loTable IsNot Nothing Then pSetTable(loTable)
    End Sub

    Private Sub pSetTable(ByVal voTable As System.Data.DataTable)
        'Put the DataTable in a dataset, then copy so that this table's .DataSet property points to this 1-table dataset, not to the whole structure's dataset
        Dim loDS As DataSet

        ' The copy is what gets stored. It never belongs to the source DataSet, so later edits to
        ' it do not reach the source tables.
        Me.moTable = voTable.Copy()
        'Never EVER let the table be a member of a dataset
        'This is CRITICAL to prevent screw-ups where adding a row which violates constraints
        'suddenly throws exceptions in what appears to be totally unrelated table structures
        loDS = New DataSet()
        loDS.Tables.Add(Me.moTable)
    End Sub

    <Description("Sets/Gets the database table.")> _
    Overrides Property Table() As System.Data.DataTable
        Get
            If Me.moTable Is Nothing Then
                pGetSelectedTable()
                ' Callers that may have no selection should check IsSelected first, because
                ' reading Table without a selection throws.
                If Me.moTable Is Nothing Then Throw New ApplicationException("Table not yet selected")
            End If

            Return Me.moTable
        End Get
        Set(ByVal Value As System.Data.DataTable)
            If Value IsNot Nothing Then
                ' Only a table whose DataSet is the source DataSet itself is accepted. A table
                ' read back from Table sits in its own one-table DataSet, so passing it in is
                ' rejected.
                If Value.DataSet IsNot Me.SourceTables.Tables Then
                    '' For the 2.0 upgrade, other mechanisms will now guarantee that the table passed is
                    '' from one of the listed dataSets - but DON'T DISABLE THIS ERROR CHECK.
                    Throw New ArgumentException("The specified table is not one of the source tables")
                End If
                pSetTable(Value)
            Else
                Me.moTable = Nothing
                Me.psSelValue = ""
            End If
        End Set
    End Property

    '''<summary>Gets the value of the selected item</summary>
    '''<remarks>This Value is a Unique Table Identifier: a delimited Child path.</remarks>
    Private Property psSelValue() As String
        Get
            Return GetAttribute(AddSingleNode(PropertyXML, "SELECTEDVALUE"), "Value")
        End Get
        Set(ByVal sNewValue As String)
            SetAttribute(AddSingleNode(Me.PropertyXML, "SELECTEDVALUE"), "Value", sNewValue)
        End Set
    End Property

    '''<summary>Saves the table selection</summary>
    '''<remarks>ORDER OF PRIORITY: Datatable object.</remarks>
    Protected Overrides Sub OnSave()
        ' IsSelected may resolve the selection from the existing XML, or auto-select a lone table,
        ' before the value is overwritten here. An auto-selected table is therefore saved by name
        ' and stays selected after more tables are added.
        If Not Me.IsSelected() Then
            psSelValue = ""
        Else
            ' The table name is what ResolveTable receives again after a restore.
            psSelValue = Me.moTable.TableName
        End If
    End Sub

    Protected Overrides Sub OnRestoreFromPropertyXML()
        ' Dropping the cached table forces it to be resolved again from the restored XML on the
        ' next access.
        Me.moTable = Nothing
    End Sub

    <Description("Returns a node reference that refers to the item that contains the source tables")>
    Public Overridable Function SourceTablesNodeRef() As NodeReference
        Return NodeReferences.Item("TABLESSOURCE")
    End Function

    <Description("Returns the source tables")>
    Public Overridable Function SourceTables() As DBTablesInfo
        ' This expects the referenced node to expose a "DBTables" value object of type
        ' DBTablesInfo. Any other type makes the cast throw.
        Return CType(SourceTablesNodeRef.FindNodeRef.ValueObject("DBTables"), DBTablesInfo)
    End Function

    <Description("Returns a node reference that refers to the item that specifies which database to generate for.")>
    Public Overrides Function GenerateForNodeRef() As NodeReference
        ' Delegating here means the selection always targets the same database as its source
        ' tables.
        Return Me.SourceTables().GenerateForNodeRef()
    End Function

    <Description("Returns a node reference to a database connection.")>
    Public Overrides Function DBConnectionNodeRef() As NodeReference
        Return Me.SourceTables().DBConnectionNodeRef()
    End Function

End Class

''' <summary>
''' Parser for the multi-table selector. It casts to a DBTablesInfo or to a multi-select list, and
''' adds the NONESELECTED script function.
''' </summary>
<Description("Parser class for 'Database Tables Selector' data type.")> Public Class DBTablesSelector
    Inherits DBTables

    Private moTablesInfo As DBTablesSelectorInfo

    <Description("Returns true if the data of this type can be cast to the type specified.")> _
    Protected Overrides Function CanCastTo(<Description("The specified data type.")> ByVal vsDataType As String) As Boolean
        Select Case vsDataType
            ' CastTo handles both of these targets. If a new target is added here, it also needs a
            ' branch there.
            Case MyBase.NativeType, "SelectableListMulti"
                Return True
            Case Else
                Return MyBase.CanCastTo(vsDataType)
        End Select
    End Function
    '''<summary>Can cast data from the specified storage type.</summary>
    Protected Overrides Function CanCastFrom(ByVal vsDataType As String) As Boolean
        Select Case vsDataType
            Case MyBase.NativeType
                Return True
            Case Else
                Return MyBase.CanCastFrom(vsDataType)
        End Select
    End Function

    '''<summary>Casts Data from the specified format to the native format.</summary>
    <Description("Casts Data from the specified format to the native format.")> _
    Protected Overrides Sub CastFrom(<Description("The type from which to cast the data.")> ByVal vsDataType As String, <Description("The Object data in the specified format.")> ByVal voCastForeignObject As Engine.ParserValueObject, <Description("The cast Object data to be returned in the native format.")> ByRef roCastNativeObject As Engine.ParserValueObject, <Description("The context in which the casting takes place.")> ByVal voCastingContext As Node)
        Dim loForeignCastFrom, loForeignCastTo As DBTableInfo

        Select Case vsDataType
            Case Me.NativeType
                'Cast from a DBTableInfo object
                loForeignCastFrom = DirectCast(voCastForeignObject, DBTableInfo)
                ' The GenerateFor reference is cloned, so the new object does not share its
                ' reference with the source object.
                loForeignCastTo = New DBTableInfo(voCastingContext.NodeOfElement, loForeignCastFrom.GenerateForNodeRef.Clone)
                loForeignCastTo.Table = loForeignCastFrom.Table
                roCastNativeObject = loForeignCastTo
            Case Else
                MyBase.CastFrom(vsDataType, voCastForeignObject, roCastNativeObject, voCastingContext)
                'Recursive call based on the retunred result
                Me.CastFrom(Me.NativeType, roCastNativeObject, roCastNativeObject, voCastingContext)
        End Select
    End Sub

    '''<summary>Casts Data from the Native format to the type specified.</summary>
    '''<param name="voCastFromObject">The VisualScribe object that emulates the value of the parser, and is in the Native data format.</param>
    '''<param name="roCastObject">The VisualScribe object that emulates the value of the parser. IN THE BRACKETED VARIABLE TYPE.</param>
    '''<param name="voCastingContext">The context of the Node from which the </param>
    <Description("Casts Data from the Native format to the type specified.")> _
    Protected Overrides Sub CastTo(<Description("The Data Type to which to data is to be cast.")> ByVal vsDataType As String, <Description("The Object Data in Native format.")> ByVal voCastFromObject As Engine.ParserValueObject, <Description("The Object Data to be returned in the new format.")> ByRef roCastObject As Engine.ParserValueObject, <Description("The Context in which the casting takes place.")> ByVal voCastingContext As Node)
        Dim lcolItems As ElmeLia.DynamicListInfoItems
        Dim loInfo As DBTablesSelectorInfo
        Dim loBasicListInfo As ElmeLia.DynamicListMultiInfo
        Dim loTable As System.Data.DataTable
        Dim loNames As System.Collections.ArrayList
        Dim lsTableName As String
        Dim loSLItem As ElmeLia.ListItem

        Select Case vsDataType
            Case Me.NativeType
                'Cast From Native
                Dim loTablesInfo As DBTablesInfo
                Dim loCastFrom As DBTablesSelectorInfo
                Dim loDS As DataSet

                loCastFrom = CType(voCastFromObject, DBTablesSelectorInfo)
                ' The native cast produces a plain DBTablesInfo that holds only the selected
                ' tables, built from the selection's dataset.
                loDS = loCastFrom.TableSelection.CreateAsDataset
                loTablesInfo = New DBTablesInfo(loCastFrom.BelongsToElement, loDS, loCastFrom.GenerateForNodeRef, loCastFrom.TablesPosition, Nothing)

                roCastObject = loTablesInfo
            Case "SelectableListMulti"
                lcolItems = New ElmeLia.DynamicListInfoItems
                'Cast From Native
                loInfo = CType(voCastFromObject, DBTablesSelectorInfo)
                loBasicListInfo = New ElmeLia.DynamicListMultiInfo(voCastFromObject.BelongsToElement, lcolItems)
                If loInfo.SourceTables IsNot Nothing AndAlso loInfo.SourceTables.Tables IsNot Nothing Then
                    'Add only non-deferred parent items (for now)
                    'Sort them - the parent items will not display sorted otherwise
                    '   But the children should not be sorted!
                    'Also, we're not adding the parents - just the child elements which have no children themselves
                    loNames = New System.Collections.ArrayList
                    For Each loTable In loInfo.SourceTables.Tables.Tables
                        loNames.Add(loTable.TableName)
                    Next
                    ' Items are listed in sorted name order, not in the source order. For example,
                    ' source tables C, A, B are listed as A, B, C.
                    loNames.Sort()
                    For Each lsTableName In loNames
                        loTable = loInfo.SourceTables.Tables.Tables.Item(lsTableName)
                        loSLItem = New ElmeLia.ListItem(loTable.TableName, loTable.TableName)
                        lcolItems.Add(loSLItem)
                        ' Membership is checked against the source table object. An item shows as
                        ' selected only if the selection holds that same table.
                        If loInfo.TableSelection.Tables.Contains(loTable) Then loBasicListInfo.SelectedItems.Add(loSLItem)

                    Next
                End If
                roCastObject = loBasicListInfo
            Case Else
                MyBase.CastTo(vsDataType, voCastFromObject, roCastObject, voCastingContext)
                'Recursive call based on the retunred result
                Me.CastTo(Me.NativeType, roCastObject, roCastObject, voCastingContext)
        End Select
    End Sub

    '''<summary>Returns a string collection of operators that can be used with this Parser.</summary>
    <Description("Returns a string collection of operators that can be used with this Parser.")> _
    Public Overrides Function CanCalculateFromOperator() As Microsoft.VisualBasic.Collection
        ' An empty collection means no operators can be used with this type in calculations.
        Return New Microsoft.VisualBasic.Collection
    End Function

    '''<summary>Returns a string collection of Data Types can be used in calculations with this Parser.</summary>
    <Description("Returns a string collection of Data Types can be used in calculations with this Parser.")> _
    Public Overrides Function CanCalculateFromType() As Microsoft.VisualBasic.Collection
        Return New Microsoft.VisualBasic.Collection
    End Function

    Public Overrides Function HelpOverviewContext() As String
        Return Me.HelpFileSuffix("seltables")
    End Function

    <Description("Gets the unique programmatic name of the Parser.")> _
    Public Overrides Function NativeType() As String
        Return "DBTablesSelect"
    End Function

    <Description("The User-readable name for the Data Type of the Parser.")> _
    Public Overrides Function DisplayName() As String
        Return "Database Tables Selector"
    End Function

    <Description("Returns the design-time settings for the specified VarDefinition.  For Property Definitions only.")> _
    Public Overrides Function DesignTimeSettings(<Description("The specified Property definition")> ByVal voPropertyVarDef As VarDefinition) As DesignTimeSettings
        Return New DBTablesSelectorDesignTimeSettings(voPropertyVarDef)
    End Function

    Public Overrides Function DesignDataObject() As Object
        Return New ucDBTablesSelectorDesign
    End Function

    Public Overrides Function EditDataObject() As Object
        Return New ucDBTablesSelectorEdit
    End Function

    <Description("Initialises the Parser from Element Property Data.")> _
    Public Overrides Sub Init(<Description("The Element of which the Parser represents a Property.")> ByVal voSourceElement As Element, <Description("The Property represented by this Parser.")> ByVal voVarDef As VarDefinition)
        Dim lptInfo As New DBTablesSelectorInfo(voSourceElement, voVarDef)
        Me.moTablesInfo = lptInfo
    End Sub

    <Description("Initialises the Parser from calculated Data.")> _
    Public Overrides Sub InitFromValues(<Description("The custom object defined by this Parser.")> ByVal voObject As ParserValueObject)
        MyBase.InitFromValues(voObject)
        ' The value must be a DBTablesSelectorInfo, because Generate and TablesInfo treat
        ' moTablesInfo as one.
        Me.moTablesInfo = CType(voObject, DBTablesSelectorInfo)
    End Sub

    <Description("Gets the object that represents the data of the Parser.")> _
    Public Overrides ReadOnly Property ObjectValue() As ParserValueObject
        Get
            Return Me.moTablesInfo
        End Get
    End Property

    <Description("Returns the Parser value object.")> _
    Protected Overrides ReadOnly Property TablesInfo() As DBTablesInfo
        Get
            Return Me.moTablesInfo
        End Get
    End Property

    '''<summary>Returns a collection of ParserFunction objects that represent the allowable functions in the Input Script.</summary>
    <Description("Returns a collection of ParserFunction objects that represent the allowable functions in the Input Script.")> _
    Public Overrides Function FunctionName(<Description("Provides a Script Template context to allow dynamic functions.")> Optional ByVal voContextTemplate As ScriptTemplate = Nothing) As Microsoft.VisualBasic.Collection
        Dim lcolFunctions As Microsoft.VisualBasic.Collection

        lcolFunctions = MyBase.FunctionName(voContextTemplate)
        ' NONESELECTED is added on top of the base functions. Generate handles it, and every other
        ' name goes to the base class.
        lcolFunctions.Add(New ParserFunction("NONESELECTED", "Returns true if no table(s) have been selected"))

        Return lcolFunctions
    End Function

    '''<summary>Generates the Output Script for a single function.</summary>
    <Description("Generates the Output Script for a single function.")> _
    Public Overrides Sub Generate(<Description("The context in which the Generation is to take place.")> ByVal voContextElement As Engine.Element, <Description("The Property or Node that identifies the current Parser.")> ByVal voContextVarDef As Engine.VarDefinition, <Description("The function to be generated.  May or may not be one of the functions from .FunctionName.")> ByVal vsFunction As String, <Description("The collection of XMLNodes that represent inner scripts of the function.")> ByVal vcolScripts As Microsoft.VisualBasic.Collection, <Description("The target Output Script.")> ByVal voScript As Engine.ScriptOutput)
        Select Case vsFunction
            Case "NONESELECTED"
                With CType(Me.TablesInfo, DBTablesSelectorInfo)
                    ' This writes True only when the selection holds zero tables.
                    voScript.ScriptWrite(.TableSelection.Tables.Count = 0)
                End With
            Case Else
                MyBase.Generate(voContextElement, voContextVarDef, vsFunction, vcolScripts, voScript)
        End Select

    End Sub

End Class

''' <summary>
''' Design-time settings for the multi-table selector. They hold the RETAINFKS and DEFAULTUNSELECTED
''' flags, each saved as "1" or "0".
''' </summary>
<Description("'Database Tables Selector' data type design time settings.")> Public Class DBTablesSelectorDesignTimeSettings
    Inherits DesignTimeSettings

    '''<summary>Holds config info for the RetainAllForeignKeys flag.</summary>
    Private moAllFKs As CustomProperty
    '''<summary>See <see>RetainAllForeignKeys</see> Property.</summary>
    Private mbAllFKs As Boolean
    '''<summary>Holds config info for default startvalue of each child element.</summary>
    Private moDefaultUnSel As CustomProperty
    Private mbDefaultUnsel As Boolean


    <Description("Creates a new instance.")> _
    Sub New(<Description("The Property definition for which to obtain the design time settings.")> ByVal voPropertyVarDef As VarDefinition)
        MyBase.New(voPropertyVarDef)

        Dim loRef As VarDefinitionReference

        'Create references to all available data sources (or note that no data sources are available)
        loRef = New VarDefinitionReference(voPropertyVarDef, "TABLESSOURCE", "Source Tables")
        ' The key must match NodeReferences.Item("TABLESSOURCE") in DBTablesSelectorInfo.
        Me.References.Add(loRef, "TABLESSOURCE")

        moAllFKs = voPropertyVarDef.Configuration.SubItem("RETAINFKS")
        mbAllFKs = Val(moAllFKs.Value("Value")) <> 0

        moDefaultUnSel = voPropertyVarDef.Configuration.SubItem("DEFAULTUNSELECTED")
        ' The same Val rule applies as for RETAINFKS: any non-zero leading number means True.
        mbDefaultUnsel = Val(moDefaultUnSel.Value("Value")) <> 0

    End Sub

    '''<summary>Sets/gets a value that indicates whether to retain all foreign keys from the original set of tables.</summary>
    <Description("Sets/gets a value that indicates whether to retain all foreign keys from the original set of tables.")> _
    Property RetainAllForeignKeys() As Boolean
        Get
            Return mbAllFKs
        End Get
        Set(ByVal Value As Boolean)
            Me.mbAllFKs = Value
        End Set
    End Property

    <Description("Sets/gets a value indicating if, by default, all items are initially unselected.")> _
    Property DefaultUnSelected() As Boolean
        Get
            Return Me.mbDefaultUnsel
        End Get
        Set(ByVal Value As Boolean)
            Me.mbDefaultUnsel = Value
        End Set
    End Property


#Region "IImplemented Methods"
    Protected Overrides Sub SaveToProperty()
        Me.moAllFKs.Value("Value") = IIf(Me.mbAllFKs, "1", "0")
        Me.moDefaultUnSel.Value("Value") = IIf(Me.mbDefaultUnsel, "1", "0")
    End Sub
#End Region
End Class

''' <summary>
''' Value object for a multi-table selection. The selection is created lazily from PropertyXML and
''' rebuilt after each restore.
''' </summary>
<Description("'Database Tables Selector' data type Value Object.")> Public Class DBTablesSelectorInfo
    Inherits DBTablesInfo

    Private mcolTables As TableList.TablesSelectionAutoFKs
    Private mbAllFKs As Boolean
    Private mbDefaultUnsel As Boolean

    Public Sub New(ByVal voBelongsToElement As Element, ByVal voPropertyVarDef As VarDefinition)
        MyBase.New(voBelongsToElement, voPropertyVarDef)

        With CType(voPropertyVarDef.DesignTimeSettings, DBTablesSelectorDesignTimeSettings)
            Me.mbAllFKs = .RetainAllForeignKeys
            Me.mbDefaultUnsel = .DefaultUnSelected
        End With
    End Sub

    <Description("Returns the Selection of Tables")> _
    ReadOnly Property TableSelection() As TableList.TablesSelectionAutoFKs
        Get
            If Me.mcolTables Is Nothing Then
                ' The third argument is the inverse of DefaultUnSelected. The selection is built
                ' once and then reused until a restore clears it.
                Me.mcolTables = New TableList.TablesSelectionAutoFKs(Me.SourceTables.Tables, Me.PropertyXML, Not Me.mbDefaultUnsel)
            End If
            Return Me.mcolTables
        End Get
    End Property


    Public Overridable Function SourceTablesNodeRef() As NodeReference
        Return NodeReferences.Item("TABLESSOURCE")
    End Function

    Public Overridable Function SourceTables() As DBTablesInfo
        Return CType(SourceTablesNodeRef.FindNodeRef.ValueObject("DBTables"), DBTablesInfo)
    End Function

    <Description("Returns a node reference that refers to the item that specifies which database to generate for.")> _
    Public Overrides Function GenerateForNodeRef() As NodeReference
        Return Me.SourceTables().GenerateForNodeRef()
    End Function


    <Description("Returns a node reference to a database connection.")> _
    Public Overrides Function DBConnectionNodeRef() As NodeReference
        Return Me.SourceTables().DBConnectionNodeRef()
    End Function

    '''<summary>Stores the data to the XML</summary>
    Protected Overrides Sub OnSave()
        ' Reading TableSelection creates the selection if needed, so saving always has an object
        ' to write from.
        Me.TableSelection.fSave()
    End Sub

    Protected Overrides Sub OnRestoreFromPropertyXML()
        ' Clearing the selection makes the next TableSelection read rebuild it from the restored
        ' PropertyXML.
        Me.mcolTables = Nothing
    End Sub


    <Description("Gets the subset of tables selected tables, with only foreign keys associated with the included tables.")> _
    Public Overrides Property Tables() As System.Data.DataSet
        Get
            ' CreateAsDataset is called on every read of this property.
            Return Me.TableSelection.CreateAsDataset
        End Get
        Set(ByVal Value As System.Data.DataSet)
            ' The property is read-only. Any assignment throws.
            Throw New ApplicationException("Unable to set the Database Tables - Property is read only")
        End Set
    End Property

    <Description("Returns a collection of all the tables in the DataSet, in the order of their dependency (least dependent is item 1 in the collection")> _
    Public Overrides Function OrderedTables() As Microsoft.VisualBasic.Collection
        Dim lcolInitial As Microsoft.VisualBasic.Collection
        Dim lcolOut As Microsoft.VisualBasic.Collection
        Dim loTable As System.Data.DataTable
        Dim loSelected As System.Data.DataTable

        lcolInitial = MyBase.OrderedTables
        'If we are not to retain all foreign keys, then servers (if any) returned the correct tables in the correct order.
        '... or nobody cares in the first place (if no servers).
        If Not Me.mbAllFKs Then
            ' Without RetainAllForeignKeys, the base ordering is returned unchanged.
            Return lcolInitial
        End If

        'Output in the same order as the returned input, but exclude the non-selected
        lcolOut = New Microsoft.VisualBasic.Collection
        For Each loTable In lcolInitial
            ' Tables are matched by name in the selection's DataSet. Any table not found there, or
            ' not selected, is left out.
            loSelected = Me.TableSelection.DataSet.Tables.Item(loTable.TableName)
            If loSelected IsNot Nothing AndAlso Me.TableSelection.Tables.Contains(loSelected) Then
                ' The base order is kept. For example, a base order of A, B, C with B unselected
                ' gives A, C.
                lcolOut.Add(loTable)
            End If
        Next

        Return lcolOut
    End Function

    <Description("The dataset that provides a superset of selected tables, with foreign keys.")> _
    Protected Overrides ReadOnly Property TablesWithForeignKeys() As DataSet
        Get
            If Me.mbAllFKs Then
                ' With RetainAllForeignKeys on, the full source DataSet is returned, so foreign
                ' keys to unselected tables are kept.
                Return Me.SourceTables.Tables
            Else
                Return Me.TableSelection.CreateAsDataset
            End If
        End Get
    End Property

End Class
