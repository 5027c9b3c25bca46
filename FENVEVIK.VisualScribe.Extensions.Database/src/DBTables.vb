' Implements the parser for a data type whose value is a set of database tables held as a DataSet
' inside a DBTablesInfo, which Init or InitFromValues creates or receives. Combine carries out the
' type's operators, and every branch builds its result from a copy or clone of the left operand's
' dataset. Generate serves script functions that loop over tables and foreign keys, swapping the
' current table and key state in and out around each loop. The nested DataSetHelper resolves table
' names with escalating match rules and swaps tables while rebuilding their foreign keys, and both
' Combine and the private helpers rely on it. Because of Option Compare Text, every string "="
' test and string Select Case here ignores case, including operator tokens, function names and
' table names.
Option Compare Text

Imports System.Data.OleDb
Imports FENVEVIK.VisualScribe.Engine
Imports System.IO

<System.ComponentModel.Description("Parser class for 'Database Tables' data type.")> _
Public Class DBTables
    Inherits DalnoRexParser

    ''' <summary>
    ''' The value object for this parser. Init or InitFromValues sets it, ObjectValue and TablesInfo
    ''' return it, and Generate moves its current-table and current-key pointers while loops run.
    ''' </summary>
    Private moTablesInfo As DBTablesInfo
    <System.ComponentModel.Description("Returns the Parser value object.")> _
    Protected Overridable ReadOnly Property TablesInfo() As DBTablesInfo
        Get
            Return moTablesInfo
        End Get
    End Property
    ''' <summary>
    ''' Describes the table of the current TABLES or TABLESREV iteration. It stays Nothing outside
    ''' any loop because each loop puts back the value it found, and TABLE.* functions test for
    ''' Nothing to detect use outside a loop.
    ''' </summary>
    Private moTableBasics As DBTable_Basics

    ''' <summary>
    ''' Describes the key of the current FOREIGNKEYS iteration. It is saved and restored around that
    ''' loop, and FOREIGNKEY.* functions test it for Nothing.
    ''' </summary>
    Private moFKBasics As FKConstraint_Basics

    ''' <summary>
    ''' Operator tokens matched in Combine. Since Option Compare Text is on, "+table" or "modify"
    ''' match as well.
    ''' </summary>
    Private Const OP_ADD_TABLE As String = "+TABLE"
    Private Const OP_SUBSET As String = "*SUBSET"
    Private Const OP_SET_DB As String = "SETDB"
    Private Const OP_SET_GENFOR As String = "SETGENFOR"
    Private Const OP_MODIFY As String = "MODIFY"

    ''' <summary>
    ''' The edit, display and design members each return a new control instance on every call.
    ''' </summary>
    Public Overrides Function EditDataObject() As Object
        Return New ucTablesEdit()
    End Function

    Public Overrides Function DisplayDataObject() As Object
        Return New ucTablesDisplay()
    End Function

    Public Overrides Function DesignDataObject() As Object
        Return New ucTablesDesign()
    End Function

    Public Overrides Function HelpOverviewContext() As String
        Return HelpFileSuffix("dbtables")
    End Function

    <System.ComponentModel.Description("Gets the unique programmatic name of the Parser.")> _
    Public Overrides Function NativeType() As String
        Return "DBTables"
    End Function

    <System.ComponentModel.Description("The User-readable name for the Data Type of the Parser.")> _
    Public Overrides Function DisplayName() As String
        Return "Database Tables"
    End Function

    <System.ComponentModel.Description("Initialises the Parser from Element Property Data.")> _
    Public Overrides Sub Init(<System.ComponentModel.Description("The Element of which the Parser represents a Property.")> ByVal voSourceElement As Engine.Element, _
                              <System.ComponentModel.Description("The Property represented by this Parser.")> ByVal voVarDef As Engine.VarDefinition)
        MyBase.Init(voSourceElement, voVarDef)
        ' Builds the value from the owning element and the property definition, after the base
        ' class has run its own initialisation.
        moTablesInfo = New DBTablesInfo(voSourceElement, voVarDef)
    End Sub

    <System.ComponentModel.Description("Initialises the Parser from calculated Data.")> _
    Public Overrides Sub InitFromValues(<System.ComponentModel.Description("The custom object defined by this Parser.")> ByVal voObject As Engine.ParserValueObject)
        MyBase.InitFromValues(voObject)
        ' CType raises InvalidCastException for any value object that is not a DBTablesInfo, while
        ' Nothing passes through unchanged.
        moTablesInfo = CType(voObject, DBTablesInfo)
    End Sub

    <System.ComponentModel.Description("Gets the object that represents the data of the Parser.")> _
    Public Overrides ReadOnly Property ObjectValue() As Engine.ParserValueObject
        Get
            Return moTablesInfo
        End Get
    End Property

    <System.ComponentModel.Description("Returns a string collection of operators that can be used with this Parser.")> _
    Public Overrides Function CanCalculateFromOperator() As Collection
        ' "+" and "-" sit beside the named operators. Combine handles all seven, and any other
        ' operator goes to the base class.
        Dim lcol As New Collection
        lcol.Add("+")
        lcol.Add("-")
        lcol.Add(OP_ADD_TABLE)
        lcol.Add(OP_SUBSET)
        lcol.Add(OP_SET_DB)
        lcol.Add(OP_SET_GENFOR)
        lcol.Add(OP_MODIFY)
        Return lcol
    End Function

    <System.ComponentModel.Description("Returns a string collection of Data Types can be used in calculations with this Parser.")> _
    Public Overrides Function CanCalculateFromType() As Collection
        ' Extends the base list rather than replacing it, so base-supported types stay combinable.
        Dim lcol As Collection = MyBase.CanCalculateFromType()
        lcol.Add("DBTable")
        lcol.Add("DBTables")
        lcol.Add("SelectableListMulti")
        lcol.Add("SimpleText")
        lcol.Add("DBSelection")
        Return lcol
    End Function

    <System.ComponentModel.Description("Returns true if the data of this type can be cast to the type specified.")> _
    Protected Overrides Function CanCastTo(<System.ComponentModel.Description("The specified data type.")> ByVal vsDataType As String) As Boolean
        ' The base rules are checked first, and "List" is the one extra target this type adds.
        If MyBase.CanCastTo(vsDataType) Then Return True
        Select Case vsDataType
            Case "List" : Return True
        End Select
        Return MyBase.CanCastTo(vsDataType)
    End Function

    '----------------------------------------------------------------------------------------------------
    '
    '   Casts the native type DBTables to the types defined in the CanCastTo
    '
    <System.ComponentModel.Description("Casts Data from the Native format to the type specified.")> _
    Protected Overrides Sub CastTo(<System.ComponentModel.Description("The Data Type to which to data is to be cast.")> ByVal vsDataType As String, _
                                   <System.ComponentModel.Description("The Object Data in Native format.")> ByVal voCastFromObject As Engine.ParserValueObject, _
                                   <System.ComponentModel.Description("The Object Data to be returned in the new format.")> ByRef roCastObject As Engine.ParserValueObject, _
                                   <System.ComponentModel.Description("The Context in which the casting takes place.")> ByVal voCastingContext As Engine.Node)
        ' A "List" cast turns the table set into a simple list with one item per table.
        Select Case vsDataType
            Case "List"
                Dim loItemsList As New ElmeLia.DynamicListInfoItems
                Dim lobjItem As ElmeLia.ListItem
                ' The ListBox only sorts: with Sorted set, items go in ordered by the text the
                ' ListBox shows for each one, and are then copied out in that order.
                Dim loListBox As New ListBox
                loListBox.Sorted = True

                Dim loTable As DataTable
                For Each loTable In TablesInfo.Tables.Tables
                    ' The table name is passed as both constructor arguments, so one string both
                    ' shows the item and identifies it.
                    lobjItem = New ElmeLia.ListItem(loTable.TableName, loTable.TableName)

                    loListBox.Items.Add(lobjItem)
                Next

                For Each lobjItem In loListBox.Items
                    loItemsList.Add(lobjItem)
                Next

                ' The list belongs to the element of the casting context, not to the element this
                ' parser was initialised from.
                roCastObject = New ElmeLia.SimpleListInfo(voCastingContext.NodeOfElement, loItemsList)

            Case Else
                MyBase.CastTo(vsDataType, voCastFromObject, roCastObject, voCastingContext)
        End Select
    End Sub

    <System.ComponentModel.Description("Performs a calculation on two operands using the specified operator.")> _
    Public Overrides Sub Combine(<System.ComponentModel.Description("The set of all loaded objects for the current project.")> ByVal voFinder As Engine.FindObject, _
                                 <System.ComponentModel.Description("The custom object representing the Data for the left operand.")> ByVal voObject1 As Engine.ParserValueObject, _
                                 <System.ComponentModel.Description("The Parser that identifies the Data Type of the left operand.")> ByVal voParser1 As Engine.ParserBaseClass, _
                                 <System.ComponentModel.Description("The operator to determine the type of Combination operation on the operands.")> ByVal vsOperator As String, _
                                 <System.ComponentModel.Description("The custom object representing the Data for the right operand.")> ByVal voObject2 As Engine.ParserValueObject, _
                                 <System.ComponentModel.Description("The Parser that identifies the Data Type of the right operand.")> ByVal voParser2 As Engine.ParserBaseClass, _
                                 <System.ComponentModel.Description("The result as the custom object for the current Parser.")> ByRef roObjectOut As Engine.ParserValueObject, _
                                 <System.ComponentModel.Description("The context in which the Combination is taking place.")> ByVal voContext As Engine.Node)
        ' Each branch checks that both operands can be cast, casts them into the value objects it
        ' needs, and builds a new DBTablesInfo owned by the context's element.
        Select Case vsOperator
            ' Both operators take a multi-select list as the right operand. lbMinus picks the
            ' mode: with tables A, B and C and B selected, "-" leaves A and C, and "*SUBSET"
            ' leaves only B.
            Case OP_SUBSET, "-"
                Dim lbMinus As Boolean = (vsOperator = "-")     '   Minus - selected items are removed
                ' This SelectableListMulti instance only tests and casts the right operand. Its
                ' own value is never used.
                Dim loSelTables As New ElmeLia.SelectableListMulti
                Dim loTables1 As DBTablesInfo
                Dim loCastTest As Boolean = True

                '   Test that objects can cast into this type and the intervention object into a TableList
                Select Case ((Me.CanCastDataFrom(voParser1) AndAlso loSelTables.CanCastDataFrom(voParser2)) = loCastTest)
                    Case True 'Both can cast
                        ' CastDataFrom fills loTables1 through its ByRef argument.
                        CastDataFrom(voObject1, voParser1, loTables1, voContext)
                        Dim loSetInfo As ElmeLia.SelectableListMultiInfo
                        loSelTables.CastDataFrom(voObject2, voParser2, loSetInfo, voContext)

                        Dim lcolTablesToRemove As New Utility.LookupDictionary
                        Dim loDSHelper As New DataSetHelper(loTables1.Tables)

                        Dim loItem As ElmeLia.ListItem
                        Dim loTableToRemove As DataTable

                        ' Each selected value is resolved with DataSetHelper's name-matching
                        ' rules. Any exception from resolving or adding is swallowed, so an
                        ' unmatched or ambiguous name just drops out of the removal set.
                        For Each loItem In loSetInfo.SelectedItems
                            loTableToRemove = Nothing
                            Try
                                loTableToRemove = loDSHelper.ResolveTable(loItem.ItemValue)
                                If loTableToRemove IsNot Nothing Then
                                    lcolTablesToRemove.Add(loTableToRemove, loTableToRemove.TableName)
                                End If
                            Catch ex As Exception
                            End Try
                        Next

                        ' The dataset that comes back is a clone of the left operand's tables, so
                        ' it holds schema and constraints but no rows.
                        Dim olds As DataSet = poRemoveTables(loTables1.Tables, lcolTablesToRemove, lbMinus)
                        ' A new positions dictionary is built from the left operand's positions
                        ' instead of handing the result the left operand's object.
                        Dim loPos As New DBTablesInfo.TablesPositionDictionary(loTables1.TablesPosition)
                        ' The left operand's GenerateFor reference carries over, and the last
                        ' argument is left as Nothing.
                        roObjectOut = New DBTablesInfo(voContext.NodeOfElement, olds, loTables1.GenerateForNodeRef, loPos, Nothing)
                    Case Else
                        Throw New ApplicationException("Unable to perform calculation - operands were incorrect types")
                End Select

            Case OP_SET_DB
                ' The SimpleText parser is looked up through the finder and used only to test and
                ' cast the right operand into text.
                Dim loSetDBParser As ParserBaseClass = CType(voFinder(FindObjectType.fotParser, "SimpleText"), ParserBaseClass)

                Dim loTables1 As DBTablesInfo
                Dim loSetDBObject As ElmeLia.SimpleTextInfo

                ' The left operand is validated before the right one, so when both are wrong the
                ' message names the left one.
                If Not (Me.CanCastDataFrom(voParser1)) Then
                    Throw New ApplicationException("Unable to cast '" & voParser1.DisplayName & "' data to " & DisplayName)
                End If

                If Not (loSetDBParser.CanCastDataFrom(voParser2)) Then
                    Throw New ApplicationException("Unable to cast '" & voParser2.DisplayName & "' data to " & loSetDBParser.DisplayName)
                End If

                '   Test that objects can cast into this type and the intervention object into a TableList
                Me.CastDataFrom(voObject1, voParser1, loTables1, voContext)
                loSetDBParser.CastDataFrom(voObject2, voParser2, loSetDBObject, voContext)

                Dim tblArray As DataSet

                ' Clone copies schema and constraints but no rows. Each cloned table then gets the
                ' right operand's text as its DBName, set through a DataTableHelper.
                tblArray = loTables1.Tables.Clone

                Dim loTable As DataTable
                Dim loThTable As DBTable.DataTableHelper
                For Each loTable In tblArray.Tables
                    loThTable = New DBTable.DataTableHelper(loTable)
                    loThTable.DBName = loSetDBObject.TextValue
                Next
                ' Unlike "-" and "+", this branch passes the left operand's TablesPosition object
                ' straight through.
                roObjectOut = New DBTablesInfo(voContext.NodeOfElement, tblArray, loTables1.GenerateForNodeRef, loTables1.TablesPosition, Nothing)

            Case OP_ADD_TABLE
                ' This DBTable instance only tests and casts the right operand into a single-table
                ' value.
                Dim loTable1 As New DBTable
                Dim loTables1 As DBTablesInfo
                Dim loTable2 As DBTableInfo
                Dim loAddToForm As Boolean = True

                '   Test that objects can cast into this type and the intervention object into a Table
                Select Case (Me.CanCastDataFrom(voParser1) And loTable1.CanCastDataFrom(voParser2)) = loAddToForm
                    Case True 'Both can cast
                        Me.CastDataFrom(voObject1, voParser1, loTables1, voContext)
                        loTable1.CastDataFrom(voObject2, voParser2, loTable2, voContext)
                        Dim loPos As New DBTablesInfo.TablesPositionDictionary(loTables1.TablesPosition)
                        Dim loDSHelper As New DataSetHelper(loTables1.Tables)
                        ' AddTableToDataset works on a copy of the left dataset. A table whose
                        ' name is new is appended, and one with a matching name is replaced while
                        ' its foreign keys are rebuilt.
                        Dim loNewTables As DataSet = loDSHelper.AddTableToDataset(loTable2.Table)
                        roObjectOut = New DBTablesInfo(voContext.NodeOfElement, loNewTables, loTables1.GenerateForNodeRef, _
                            loPos, Nothing)
                    Case Else
                        Throw New ApplicationException("Unable to perform calculation - operands were incorrect types")
                End Select

            Case "+"
                Dim loAddTables As Boolean = True
                Dim loTables1 As DBTablesInfo
                Dim loTables2 As DBTablesInfo

                '   Test that objects can cast into this type
                Select Case (Me.CanCastDataFrom(voParser1) And Me.CanCastDataFrom(voParser2)) = loAddTables
                    Case True 'Both can cast
                        Me.CastDataFrom(voObject1, voParser1, loTables1, voContext)
                        Me.CastDataFrom(voObject2, voParser2, loTables2, voContext)
                        Dim loTable As DataTable

                        ' The merge fails at the first table name found in both sets. With A, B on
                        ' the left and B, C on the right, the exception names B.
                        For Each loTable In loTables1.Tables.Tables
                            If loTables2.Tables.Tables.Contains(loTable.TableName) Then
                                Throw New ApplicationException(String.Format("The table '{0}' exists in both Table collections", loTable.TableName))
                            End If
                        Next

                        ' Copy keeps the left operand's rows. ReadXmlSchema then extends that
                        ' schema with the right operand's tables, so the right tables arrive with
                        ' structure only and no rows.
                        Dim lds As DataSet = loTables1.Tables.Copy()
                        Dim lReader As New StringReader(loTables2.Tables.GetXmlSchema)

                        lds.ReadXmlSchema(lReader)
                        ' Only the left operand's table positions go into the result.
                        Dim loPos As New DBTablesInfo.TablesPositionDictionary(loTables1.TablesPosition)

                        roObjectOut = New DBTablesInfo(voContext.NodeOfElement, lds, loTables1.GenerateForNodeRef, loPos, Nothing)
                    Case Else
                        Throw New ApplicationException("Unable to perform calculation - operands were incorrect types")
                End Select

            Case OP_SET_GENFOR    '   Target 'GenerateFor' pointer to a specific DBSelection pointer
                ' The DBSelection parser comes from the finder and is used to test and cast the
                ' right operand.
                Dim loDBSelectionParser As ParserBaseClass = CType(voFinder(FindObjectType.fotParser, "DBSelection"), ParserBaseClass)
                Dim loTables1 As DBTablesInfo
                Dim loGenerateFor As GenerateForInfo

                If Not (Me.CanCastDataFrom(voParser1)) Then
                    Throw New ApplicationException("Unable to cast '" & voParser1.DisplayName & "' data to " & DisplayName)
                End If

                If Not (loDBSelectionParser.CanCastDataFrom(voParser2)) Then
                    Throw New ApplicationException("Unable to cast '" & voParser2.DisplayName & "' data to " & loDBSelectionParser.DisplayName)
                End If

                Dim loUtil As New Utility.Utility
                ' The search covers the property definitions in scope for the template of the
                ' context's element.
                Dim loVarsInScope As Collection = Utility.Utility.VarDefsInTemplateScope(voContext.NodeOfElement.Template, Nothing, True)
                Dim loVarDef As VarDefinition
                Dim loElement As Element
                Dim loNode As VarDefinition

                Dim loObject As ParserValueObject
                Dim loVarRef As VarDefinitionReference
                Dim loGenForRef As NodeReference = Nothing

                '   Need to find the property that holds 'voObject2' ...
                For Each loVarDef In loVarsInScope
                    '   Only process DBSelection objects
                    If loVarDef.DataType = voParser2.NativeType Then
                        ' GetNodeFromKey fills loElement and loNode through ByRef arguments, and
                        ' loElement stays Nothing when the key does not resolve.
                        loUtil.GetNodeFromKey(voContext.NodeOfElement, loVarDef.Key, loElement, loNode)

                        If loElement IsNot Nothing Then
                            ' Reads the current value object of that property on the element, so
                            ' it can be compared by reference with the right operand.
                            loObject = loElement.Node(loNode.Name, loNode.DefType).ValueObject
                            '   Note voObject2 is both a pointer equality check and effectively a value equality check (because of the flyweight behaviour)
                            If voObject2 Is loObject Then
                                ' The reference is built from the matching property's key and
                                ' labelled "Generate For". The search stops at the first match
                                ' that produces a reference.
                                loVarRef = New VarDefinitionReference(loVarDef.Key, "Generate For")
                                loGenForRef = NodeReference.Create(loVarRef, loObject)
                                If loGenForRef IsNot Nothing Then
                                    Exit For
                                End If
                            End If
                        End If
                    End If
                Next

                ' When no in-scope property of the right operand's type holds that exact object,
                ' the operator fails rather than keeping the old target.
                If loGenForRef Is Nothing Then
                    Throw New ApplicationException("Database Type Selection could not be found in the scope of the current element ('" & voContext.NodeOfElement.Name & "')")
                End If

                Me.CastDataFrom(voObject1, voParser1, loTables1, voContext)
                loDBSelectionParser.CastDataFrom(voObject2, voParser2, loGenerateFor, voContext)

                ' The result holds the left tables' schema without rows, and loGenForRef replaces
                ' the left operand's GenerateFor reference.
                Dim loDS As DataSet = loTables1.Tables.Clone

                Dim loObjectOut As New DBTablesInfo(voContext.NodeOfElement, loDS, loGenForRef, loTables1.TablesPosition, Nothing)

                roObjectOut = loObjectOut

            ' The right operand is XML text with a MODIFY root. Its REMOVETABLES, ADDFOREIGNKEYS,
            ' REMOVEFOREIGNKEYS and MODIFYTABLES sections are applied in that order, and a missing
            ' section yields an empty node list and is skipped.
            Case OP_MODIFY
                ' A new DBTables instance, not Me, does the check and the cast, so this class's
                ' own rules apply even when Me is a derived parser.
                Dim loTargetDBT As New DBTables
                If Not loTargetDBT.CanCastDataFrom(voParser1) Then
                    Throw New ApplicationException("Unable to cast '" & voParser1.DisplayName & "' data to " & loTargetDBT.DisplayName)
                End If

                Dim loModifyText As New ElmeLia.SimpleText
                If Not loModifyText.CanCastDataFrom(voParser2) Then
                    Throw New ApplicationException("Unable to cast '" & voParser2.DisplayName & "' data to " & loModifyText.DisplayName)
                End If

                Dim loModSPec As ElmeLia.SimpleTextInfo
                loModifyText.CastDataFrom(voObject2, voParser2, loModSPec, voContext)

                Dim loTargetDBTables As DBTablesInfo
                loTargetDBT.CastDataFrom(voObject1, voParser1, loTargetDBTables, voContext)
                Dim loXDoc As New Xml.XmlDocument
                ' With no resolver, LoadXml does not fetch external DTDs or entities named in the
                ' modify text.
                loXDoc.XmlResolver = Nothing

                Try
                    ' A parse failure is rethrown as an ApplicationException that keeps the XML
                    ' error as its inner exception.
                    loXDoc.LoadXml(loModSPec.TextValue)
                Catch ex As Exception
                    Throw New ApplicationException("The source text is not a valid XML document.", ex)
                End Try

                Dim loXList As Xml.XmlNodeList
                Dim loXTable As Xml.XmlNode
                ' remove tables
                Dim loRemoveTableList As Utility.LookupDictionary
                Dim loDS As FENVEVIK.VisualScribe.Extensions.Database.DBTables.DataSetHelper
                Dim ldsMod As DataSet
                ' Each entry looks like <MODIFY><REMOVETABLES><TABLE
                ' Name="..."/></REMOVETABLES></MODIFY>.
                loXList = loXDoc.SelectNodes("MODIFY/REMOVETABLES/TABLE")
                loRemoveTableList = New Utility.LookupDictionary()

                loDS = New DBTables.DataSetHelper(loTargetDBTables.Tables)
                For Each loXTable In loXList
                    Try
                        ' Only the table name is supplied here. A missing attribute or a failed
                        ' add is swallowed, and that table stays in place.
                        loRemoveTableList.Add(Nothing, modXML.GetAttribute(loXTable, "Name"))
                    Catch ex As Exception

                    End Try
                Next
                ' Removal mode. The returned clone is the dataset every later section changes, so
                ' the operand's own dataset is left alone.
                ldsMod = poRemoveTables(loTargetDBTables.Tables, loRemoveTableList, True)
                ' Add FKs
                Dim loParentTable As DataTable
                Dim loChildTable As DataTable
                Dim larrPC() As DataColumn
                Dim larrCC() As DataColumn
                Dim loXFK As Xml.XmlNode
                Dim loXParentCols As Xml.XmlNode
                Dim loXChildCols As Xml.XmlNode
                ' This helper resolves the parent and child table names in the FK entries against
                ' the dataset after removal.
                Dim loLDS As New FENVEVIK.VisualScribe.Extensions.Database.DBTables.DataSetHelper(ldsMod)
                loXList = loXDoc.SelectNodes("MODIFY/ADDFOREIGNKEYS/FK")
                ' An FK entry needs PARENTCOLUMNS and CHILDCOLUMNS children, each with a Table
                ' attribute. When either table is missing or does not resolve, the entry is
                ' skipped, but a DuplicateNameException from an ambiguous name is not caught.
                For Each loXFK In loXList
                    loParentTable = Nothing
                    loChildTable = Nothing
                    loXParentCols = loXFK.SelectSingleNode("PARENTCOLUMNS")
                    If loXParentCols IsNot Nothing Then
                        loParentTable = loLDS.ResolveTable(modXML.GetAttribute(loXParentCols, "Table"))
                    End If
                    loXChildCols = loXFK.SelectSingleNode("CHILDCOLUMNS")
                    If loXChildCols IsNot Nothing Then
                        loChildTable = loLDS.ResolveTable(modXML.GetAttribute(loXChildCols, "Table"))
                    End If
                    If loChildTable IsNot Nothing AndAlso loParentTable IsNot Nothing Then
                        ' Column arrays are built in document order, and unknown column names are
                        ' left out.
                        larrPC = paryGetColumns(loParentTable, loXParentCols)
                        larrCC = paryGetColumns(loChildTable, loXChildCols)
                        ' This ConstraintCollection overload builds a ForeignKeyConstraint from
                        ' the parent columns and the child columns and adds it to the child table
                        ' under the FK element's Name.
                        loChildTable.Constraints.Add(modXML.GetAttribute(loXFK, "Name"), larrPC, larrCC)
                    End If

                Next
                ' remove FKs
                loXList = loXDoc.SelectNodes("MODIFY/REMOVEFOREIGNKEYS/FK")
                Dim lsName As String
                ' Each named key is looked up in every table. Constraints.Item returns Nothing
                ' when the name is absent, and TypeOf on Nothing is False, so tables without the
                ' key are left unchanged.
                For Each loXFK In loXList
                    lsName = (modXML.GetAttribute(loXFK, "Name"))
                    For Each loTable As DataTable In ldsMod.Tables
                        Dim FKC As System.Data.Constraint = Nothing

                        FKC = loTable.Constraints.Item(lsName)
                        If Not FKC Is Nothing And TypeOf FKC Is System.Data.ForeignKeyConstraint Then
                            loTable.Constraints.Remove(FKC)
                        End If
                    Next

                Next

                ' modify tables (xml fields => sql)

                loXList = loXDoc.SelectNodes("MODIFY/MODIFYTABLES/TABLE")
                Dim lsTable As String
                Dim loModifiedTable As DataTable
                Dim loDT2 As DataTable
                For Each loXTable In loXList
                    lsTable = (modXML.GetAttribute(loXTable, "Name"))
                    ' DataTableCollection.Item returns Nothing for an unknown name, so such
                    ' entries are ignored.
                    loModifiedTable = ldsMod.Tables.Item(lsTable)
                    If loModifiedTable IsNot Nothing Then
                        ' Clone gives a table with the same columns and constraints but no rows.
                        loDT2 = loModifiedTable.Clone
                        Try
                            ' Puts the clone into its own throwaway DataSet for as long as
                            ' foProcessModifyCalculation works on it.
                            Dim ldsTemp As New DataSet
                            ldsTemp.Tables.Add(loDT2)
                        Finally

                        End Try
                        Dim loDT1 As New DBTable
                        Dim loName1 As DBTable.DataTableName
                        Dim loHelper2 As DBTable.DataTableHelper
                        Dim loHelper1 As DBTable.DataTableHelper

                        ' foProcessModifyCalculation returns the table to use from now on, and
                        ' that table may carry a new name taken from the XML.
                        loDT2 = loDT1.foProcessModifyCalculation(loXTable, loDT2)
                        ' replace loDT in ldsMod with loDT2
                        loName1 = New DBTable.DataTableName
                        ' loHelper1 wraps the table as it is in ldsMod, so its name is the one
                        ' AddTableToDataset must match.
                        loHelper2 = New DBTable.DataTableHelper(loDT2)
                        loHelper1 = New DBTable.DataTableHelper(loModifiedTable)
                        loName1.SetTableName(loHelper2) ' save new table name
                        ' This gives loDT2 the name of the table being modified.
                        ' AddTableToDataset matches by TableName, so it then replaces that
                        ' table instead of adding a second one. The name that came back from
                        ' foProcessModifyCalculation was saved in loName1 just above.
                        loHelper2.SetTableName(loHelper1) ' replace the table name with the new table name.
                        ' AddTableToDataset returns a new dataset, so ldsMod is reassigned and a
                        ' new helper is made over it before the lookup that follows.
                        Dim loDSh As New DBTables.DataSetHelper(ldsMod)

                        ldsMod = loDSh.AddTableToDataset(loDT2)
                        loDSh = New DBTables.DataSetHelper(ldsMod)

                        ' Finds the table that was just put in under the old name. That instance
                        ' is the one now inside ldsMod.
                        loDT2 = loDSh.ResolveTable(loHelper1) ' find the new table
                        loHelper2 = New DBTable.DataTableHelper(loDT2)
                        ' Example: if the spec renames Orders to Orders2, the modified table
                        ' briefly carries the name Orders, replaces Orders in the dataset, and is
                        ' then renamed Orders2 here.
                        loHelper2.SetTableName(loName1) ' replace the table name with the new table name.
                    End If

                Next

                ' Create a new DT
                Dim loOutputTable As New DBTablesInfo(voContext.NodeOfElement, ldsMod, loTargetDBTables.GenerateForNodeRef, loTargetDBTables.TablesPosition, Nothing)
                ' The result keeps the target's GenerateFor reference and its positions object.
                roObjectOut = loOutputTable
            Case Else
                ' Any other operator, including ones the base class lists, is handled by the base
                ' implementation.
                MyBase.Combine(voFinder, voObject1, voParser1, vsOperator, voObject2, voParser2, roObjectOut, voContext)
        End Select
    End Sub
    Private Function paryGetColumns(ByVal voForTable As DataTable, ByVal voXML As Xml.XmlNode) As DataColumn()
        Dim larr As New ArrayList
        Dim loNode As Xml.XmlNode
        ' The XPath selects attribute nodes, so InnerText is the attribute value itself.
        Dim loXNodes As Xml.XmlNodeList = voXML.SelectNodes("COLUMN/@Name")
        Dim lcol As DataColumn

        For Each loNode In loXNodes
            lcol = voForTable.Columns(loNode.InnerText)
            If lcol IsNot Nothing Then larr.Add(lcol)
        Next

        ' ToArray with an element type gives a typed DataColumn array, which the constraint
        ' constructors need.
        Return CType(larr.ToArray(GetType(DataColumn)), DataColumn())
    End Function
    ''' <summary>
    ''' Returns a clone of voTables, schema only, without the tables listed in vcolTables. When
    ''' vbRemoveTables is False, the list is instead the set of tables to keep.
    ''' </summary>
    Private Function poRemoveTables(ByVal voTables As DataSet, ByVal vcolTables As Utility.LookupDictionary, ByVal vbRemoveTables As Boolean) As DataSet
        Dim lds As DataSet = voTables.Clone
        Dim loDSH As New DataSetHelper(voTables)
        Dim loEntry As DictionaryEntry

        ' In subset mode, the tables that were not selected are the ones removed.
        If Not vbRemoveTables Then
            ' Entries that fail to resolve are left out of the keep list. A Nothing from an
            ' unmatched name never equals a real table in the Contains test below.
            Dim lcolKeep As New System.Collections.Generic.List(Of DataTable)
            For Each loEntry In vcolTables
                Try
                    lcolKeep.Add(loDSH.ResolveTable(loEntry.Key))
                Catch ex As Exception
                End Try
            Next
            Dim lcolUnselected As New Utility.LookupDictionary
            For Each loTable As DataTable In voTables.Tables
                If Not lcolKeep.Contains(loTable) Then lcolUnselected.Add(loTable, loTable.TableName)
            Next
            ' The unselected tables are removed by calling this function again in removal mode,
            ' which never reaches this block, so the recursion is one level deep.
            Return poRemoveTables(voTables, lcolUnselected, True)
        End If

        ' Each entry is resolved against the original dataset by its key, and a resolve failure
        ' leaves loTableRef as Nothing.
        For Each loEntry In vcolTables
            Dim loTableRef As DataTable = Nothing
            Dim loNewTable As DataTable
            Dim lcol As Collection
            Try
                loTableRef = loDSH.ResolveTable(loEntry.Key)
            Catch ex As Exception
            End Try

            If vbRemoveTables AndAlso loTableRef IsNot Nothing Then
                '   If the given table exists - remove it
            ElseIf Not vbRemoveTables AndAlso loTableRef Is Nothing Then
            Else
                ' An entry whose table was not found goes no further.
                Continue For   '   Table exists but has already been added
            End If

            '   Find table in dataset that matches
            loNewTable = lds.Tables(loTableRef.TableName)

            ' CanRemove is False when constraints tie the table to others. Every foreign key in
            ' the clone that points to or from it is then dropped first so Remove can succeed.
            If loNewTable IsNot Nothing AndAlso lds.Tables.CanRemove(loNewTable) = False Then

                For Each loTable As DataTable In lds.Tables
                    ' Matching constraints are collected first and removed after the scan, because
                    ' removing during For Each would change the collection being enumerated.
                    lcol = New Collection
                    '   Check loop for all constraints
                    For Each loC As Constraint In loTable.Constraints
                        If TypeOf loC Is ForeignKeyConstraint Then
                            If CType(loC, ForeignKeyConstraint).RelatedTable Is loNewTable Then
                                lcol.Add(loC)
                            ElseIf CType(loC, ForeignKeyConstraint).Table Is loNewTable Then
                                lcol.Add(loC)
                            End If
                        End If
                    Next

                    For Each loC As Constraint In lcol
                        loTable.Constraints.Remove(loC)
                    Next
                Next
            End If

            lds.Tables.Remove(loNewTable)
        Next


        Return lds
    End Function

    <System.ComponentModel.Description("Returns a collection of ParserFunction objects that represent the allowable functions in the Input Script.")> _
    Public Overrides Function FunctionName(<System.ComponentModel.Description("Provides a Script Template context to allow dynamic functions.")> Optional ByVal voContextTemplate As ScriptTemplate = Nothing) As Collection
        ' The base functions come first, then this type's own, then the TABLE. and FOREIGNKEY.
        ' functions added by the helper classes. The last argument is True only when Me is a
        ' QueryBuilder.
        Dim loNames As Collection = MyBase.FunctionName(voContextTemplate)

        loNames.Add(New ParserFunction("TABLES", "Loops through the tables in order of most dependent first to least dependent last"))
        loNames.Add(New ParserFunction("TABLE.ISFIRST", "True if this is the first table in the the set of tables"))
        loNames.Add(New ParserFunction("TABLE.ISLAST", "True if this is the last table in the the set of tables"))
        loNames.Add(New ParserFunction("TABLECOUNT", "True if this is the first table in the the set of tables"))
        loNames.Add(New ParserFunction("TABLESREV", "Loops through the tables in order of least dependent first to most dependent last"))
        loNames.Add(New ParserFunction("FOREIGNKEYS", "Loops through the foreign Keys for the current table"))
        loNames.Add(New ParserFunction("FOREIGNKEYCOUNT", "Returns the number of Foreign keys for the current table"))
        loNames.Add(New ParserFunction("FOREIGNKEY.ISFIRST", "True if this is the first foreign key for the current table"))
        loNames.Add(New ParserFunction("FOREIGNKEY.ISLAST", "True if this is the last foreign key for the current table"))
        loNames.Add(New ParserFunction("SCHEMA", "Produces the XSD Schema of the tables"))

        DBTable_Basics.AddScriptFunctions(loNames, "TABLE.")
        FKConstraint_Basics.AddScriptFunctions(loNames, "FOREIGNKEY.", TypeOf Me Is QueryBuilder)
        Return loNames
    End Function

    <System.ComponentModel.Description("Generates the Output Script for a single function.")> _
    Public Overrides Sub Generate(<System.ComponentModel.Description("The context in which the Generation is to take place.")> ByVal voContextElement As Engine.Element, _
                                  <System.ComponentModel.Description("The Property or Node that identifies the current Parser.")> ByVal voContextVarDef As Engine.VarDefinition, _
                                  <System.ComponentModel.Description("The function to be generated.  May or may not be one of the functions from .FunctionName.")> ByVal vsFunction As String, _
                                  <System.ComponentModel.Description("The collection of XMLNodes that represent inner scripts of the function.")> ByVal vcolScripts As Collection, _
                                  <System.ComponentModel.Description("The target Output Script.")> ByVal voScript As Engine.ScriptOutput)

        ' Set when no branch here handles the function. The base Generate is then tried once at
        ' the end.
        Dim lbBasicsError As Boolean = False

        Select Case vsFunction
            Case "TABLES"

                ' Exactly one inner script is expected, and it is run once per table.
                If vcolScripts.Count <> 1 Then
                    voScript.ScriptError(".TABLES must be specified with 1 <inner-script> parameter")
                End If

                Dim loTabInfo As DBTablesInfo = Me.TablesInfo
                Dim lcolOldList As Collection
                Dim loTable As DataTable
                Dim lnTableNo As Integer
                Dim loOldTableInfo As DBTableInfo
                Dim loOldBasics As DBTable_Basics

                '   Get ordered table list
                lcolOldList = loTabInfo.OrderedTables
                '   Save current info
                loOldTableInfo = loTabInfo.CurrentTableInfo
                lnTableNo = loTabInfo.CurrentTableNo
                ' The outer state is kept so that a nested TABLES loop or one that fails leaves
                ' the enclosing loop where it was.
                loOldBasics = moTableBasics

                Try
                    ' Tables are numbered from 1 inside the loop, which is the numbering
                    ' TABLE.ISFIRST and TABLE.ISLAST compare against.
                    loTabInfo.CurrentTableNo = 0    '   Initialise
                    For Each loTable In lcolOldList
                        loTabInfo.CurrentTableNo += 1
                        loTabInfo.fSetCurrentTable(loTable)
                        moTableBasics = New DBTable_Basics(Me.TablesInfo.CurrentTableInfo)
                        ' The inner script runs with moTableBasics and the current table set to
                        ' this table, so TABLE.* and FOREIGNKEY* calls inside it refer to it.
                        voContextElement.GenerateScript(CType(vcolScripts(1), System.Xml.XmlNode))
                    Next
                Catch ex As Exception
                    modError.LogAndThrow(ex)
                Finally
                    ' The Finally block puts back the table number, the basics and the current
                    ' table info whatever LogAndThrow does with the exception.
                    loTabInfo.CurrentTableNo = lnTableNo    '   Restore settings
                    moTableBasics = loOldBasics
                    loTabInfo.fSetCurrentTableInfo(loOldTableInfo)
                End Try
                loTabInfo = Nothing

            Case "TABLECOUNT"
                ' Writes the count of OrderedTables as text.
                voScript.ScriptWrite(CType(Me.TablesInfo.OrderedTables.Count, String))

            Case "TABLE.ISFIRST", "TABLE.ISLAST"
                ' A table number of -1 is read here as being outside any loop.
                If Me.TablesInfo.CurrentTableNo = -1 Then
                    voScript.ScriptError(vsFunction & " may only be used inside a TABLES or TABLESREV loop.")
                End If

                If Microsoft.VisualBasic.Right(vsFunction, 6) = "ISLAST" Then
                    ' Boolean-to-string conversion writes "True" or "False". With 3 tables the
                    ' third iteration has number 3, which equals the count, so ISLAST writes True.
                    voScript.ScriptWrite(CType(Me.TablesInfo.CurrentTableNo = Me.TablesInfo.OrderedTables.Count, String))
                Else
                    voScript.ScriptWrite(CType(Me.TablesInfo.CurrentTableNo = 1, String))
                End If

            Case "TABLESREV"

                If vcolScripts.Count <> 1 Then
                    voScript.ScriptError(".TABLES must be specified with 1 <inner-script> parameter")
                End If

                With Me.TablesInfo
                    Dim lcolOldList As Collection
                    Dim lnT As Integer
                    Dim loOldTableInfo As DBTableInfo
                    Dim lnTableNo As Integer

                    '   Get ordered table list
                    lcolOldList = .OrderedTables
                    '   Save current info
                    loOldTableInfo = .CurrentTableInfo
                    lnTableNo = .CurrentTableNo
                    Dim loOldBasics As DBTable_Basics = moTableBasics

                    Try
                        .CurrentTableNo = 0    '   Initialise
                        ' The table list is walked backwards while the table number still counts
                        ' up. With 3 tables the indices are 3, 2, 1 and the numbers 1, 2, 3, so
                        ' ISFIRST is true for the first table emitted.
                        For lnT = lcolOldList.Count To 1 Step -1
                            .CurrentTableNo += 1
                            .fSetCurrentTable(CType(lcolOldList.Item(lnT), DataTable))
                            moTableBasics = New DBTable_Basics(Me.TablesInfo.CurrentTableInfo)
                            voContextElement.GenerateScript(CType(vcolScripts(1), System.Xml.XmlNode))
                        Next
                    Catch ex As Exception
                        modError.LogAndThrow(ex)
                    Finally
                        ' Restores the state saved before this loop, as TABLES does.
                        .fSetCurrentTableInfo(loOldTableInfo)
                        .CurrentTableNo = lnTableNo    '   Restore settings
                        moTableBasics = loOldBasics
                    End Try
                End With

            Case "FOREIGNKEYCOUNT"
                '----------------------------------------------------------------------------------------------------
                '   Ensure that current table and keys are both available/set
                '
                If Me.TablesInfo.CurrentTableInfo Is Nothing OrElse Me.TablesInfo.CurrentTableConstraints Is Nothing Then
                    voScript.ScriptError("FOREIGNKEYCOUNT can only be used inside a .TABLES or .TABLESREV loop")
                End If

                ' Writes the number of entries in the current table's constraint collection.
                voScript.ScriptWrite(CType(Me.TablesInfo.CurrentTableConstraints.Count, String))

            Case "SCHEMA"
                ' Writes the dataset's XSD as produced by DataSet.GetXmlSchema.
                voScript.ScriptWrite(Me.TablesInfo.Tables.GetXmlSchema())

            Case Else

                With Me.TablesInfo
                    ' TABLE.ISFIRST and TABLE.ISLAST were matched earlier, so other TABLE.* names
                    ' land here. Mid from 7 drops the six-character prefix, and a False from the
                    ' basics falls through to the base class.
                    If Microsoft.VisualBasic.Left(vsFunction, 6) = "TABLE." Then
                        If moTableBasics Is Nothing Then
                            voScript.ScriptError(vsFunction & " can only be used inside a .TABLES or .TABLESREV loop.")
                        End If

                        vsFunction = Microsoft.VisualBasic.Mid(vsFunction, 7)
                        lbBasicsError = moTableBasics.Generate(voContextElement, voContextVarDef, vsFunction, vcolScripts, voScript) = False

                    ElseIf Microsoft.VisualBasic.Left(vsFunction, 11) = "FOREIGNKEYS" Then
                        '----------------------------------------------------------------------------------------------------
                        '   Ensure that current table and keys are both available/set
                        '
                        If .CurrentTableInfo Is Nothing OrElse .CurrentTableConstraints Is Nothing Then
                            voScript.ScriptError("FOREIGNKEYS can only be used inside a .TABLES or .TABLESREV loop")
                        End If

                        ' Mid from 13 takes what follows "FOREIGNKEYS.". Plain FOREIGNKEYS gives
                        ' "" and runs the loop, while any other suffix goes to the base class.
                        Dim lsPostfix As String = Microsoft.VisualBasic.Mid(vsFunction, 13)

                        Select Case lsPostfix
                            Case ""
                                Dim lnOld As Integer
                                Dim loOldFKBasics As FKConstraint_Basics
                                Dim lnI As Integer

                                If vcolScripts.Count <> 1 Then
                                    voScript.ScriptError(".FOREIGNKEYS must contain exactly one parameter")
                                End If

                                lnOld = .CurrentFKNo
                                loOldFKBasics = moFKBasics

                                Try
                                    ' Keys are numbered from 1, and each one gets a new
                                    ' FKConstraint_Basics whose CurrentFKConstraintInfo is built
                                    ' over TablesInfo after CurrentFKNo was set.
                                    For lnI = 1 To .CurrentTableConstraints.Count
                                        .CurrentFKNo = lnI
                                        moFKBasics = New FKConstraint_Basics
                                        Dim loInfo As New CurrentFKConstraintInfo(Me.TablesInfo.BelongsToElement, Me.TablesInfo)
                                        moFKBasics.ConstraintInfo = loInfo
                                        voContextElement.GenerateScript(CType(vcolScripts(1), System.Xml.XmlNode))
                                    Next
                                Catch ex As Exception
                                    modError.LogAndThrow(ex)
                                Finally
                                    ' Restores the outer key number and basics so a nested or
                                    ' failed loop leaves the enclosing one where it was.
                                    .CurrentFKNo = lnOld
                                    moFKBasics = loOldFKBasics
                                End Try
                            Case Else
                                lbBasicsError = True
                        End Select

                    Else
                        If .CurrentTableInfo IsNot Nothing Then
                            ' FOREIGNKEY.ISFIRST and FOREIGNKEY.ISLAST are answered here, and Exit
                            ' Sub skips the base fallback once one is written.
                            If pbProcessKey(vsFunction, "FOREIGNKEY", .CurrentTableConstraints, .CurrentFKNo, voScript) Then
                                Exit Sub
                            End If
                        End If


                        ' Mid from 12 drops "FOREIGNKEY.", and moFKBasics handles the rest. Any
                        ' other name goes to the base Generate.
                        If Microsoft.VisualBasic.Left(vsFunction, 11) = "FOREIGNKEY." Then
                            If moFKBasics Is Nothing Then
                                voScript.ScriptError(vsFunction & " can only be used inside a .FOREIGNKEYS loop")
                            End If

                            vsFunction = Microsoft.VisualBasic.Mid(vsFunction, 12)
                            lbBasicsError = moFKBasics.Generate(voContextElement, voContextVarDef, vsFunction, vcolScripts, voScript) = False
                        Else
                            lbBasicsError = True
                        End If
                    End If
                End With

        End Select

        If lbBasicsError Then
            MyBase.Generate(voContextElement, voContextVarDef, vsFunction, vcolScripts, voScript)
        End If
    End Sub

    ''' <summary>
    ''' Writes "True" or "False" for prefix.ISFIRST or prefix.ISLAST and returns True. It returns
    ''' False for any other name so the caller can keep dispatching.
    ''' </summary>
    Private Function pbProcessKey(ByVal vsFunction As String, ByVal vsPrefix As String, ByVal vcolKeys As Collection, _
        ByVal vnItemNum As Integer, ByVal voScript As Engine.ScriptOutput) As Boolean

        '   Process Item or Constraint
        Dim lbHandled As Boolean = True
        Dim lnLen As Integer
        Dim lsKeys As String = vsPrefix & "S"

        ' The plural name and the prefix plus dot have the same length. "FOREIGNKEYS" and
        ' "FOREIGNKEY." are both 11 characters, so lnLen slices exactly the prefix and the dot.
        lnLen = Len(lsKeys)

        If Microsoft.VisualBasic.Left(vsFunction, lnLen) = vsPrefix & "." Then
            If Me.TablesInfo.CurrentForeignKey Is Nothing Then
                voScript.ScriptError("." & vsPrefix & " can only be used inside a ." & lsKeys & " loop")
            End If

            Dim lsFunction As String

            ' Everything after the dot, for example "ISLAST" from "FOREIGNKEY.ISLAST".
            lsFunction = Microsoft.VisualBasic.Mid(vsFunction, lnLen + 1)

            Select Case lsFunction
                Case "ISFIRST"
                    voScript.ScriptWrite(CType(vnItemNum = 1, String))
                Case "ISLAST"
                    ' ISLAST compares the item number with the key count, so in a table with 2
                    ' keys it is true on item 2.
                    voScript.ScriptWrite(CType(vnItemNum = vcolKeys.Count, String))

                Case Else
                    lbHandled = False
            End Select
        Else
            lbHandled = False
        End If

        Return lbHandled
    End Function

    <System.ComponentModel.Description("Returns the design-time settings for the specified VarDefinition.  For Property Definitions only.")> _
    Public Overrides Function DesignTimeSettings(<System.ComponentModel.Description("The specified Property definition")> ByVal voPropertyVarDef As Engine.VarDefinition) As Engine.DesignTimeSettings
        Return New DBTablesDesignTimeSettings(voPropertyVarDef)
    End Function

    '========================================================================================================
    '
    '   Dataset helper class
    '
    <System.ComponentModel.Description("A utility class to assist in managing special rules associated with 'Database Tables' datasets")> _
    Public Class DataSetHelper

        ''' <summary>
        ''' The dataset is held by reference. The lookups read it, and AddTableToDataset works on a
        ''' copy.
        ''' </summary>
        Private moDs As DataSet

        <System.ComponentModel.Description("Creates a new instance associated with the specified dataset")> _
        Public Sub New(<System.ComponentModel.Description("The dataset")> ByVal voDataset As DataSet)
            moDs = voDataset
        End Sub

        <System.ComponentModel.Description("Returns the table in the dataset that matches the Table name supplied using special DB Name/table name matching rules.")> _
        Public Function ResolveTable(<System.ComponentModel.Description("The qualified Table name")> ByVal voTable As DBTable.DataTableName) As DataTable
            Return poMatchName(voTable)
        End Function

        <System.ComponentModel.Description("Returns the table in the dataset that matches the Table name supplied using special DB Name/table name matching rules.")> _
        Public Function ResolveTable(<System.ComponentModel.Description("The qualified Table name")> ByVal vsQualifiedTableName As String) As DataTable
            ' An exact collection lookup is tried first. Only when it returns Nothing is the
            ' string parsed into a DataTableName and matched by the stricter rules.
            Dim loTable As DataTable = moDs.Tables.Item(vsQualifiedTableName)
            If loTable IsNot Nothing Then Return loTable
            Dim loName As New DBTable.DataTableName(vsQualifiedTableName)
            Return poMatchName(loName)
        End Function

        ''' <summary>
        ''' Matching starts with TableName mode and returns on exactly one match or none. With two
        ''' or more matches it retries with TableNameAndOwner and then ExactMatch, and throws
        ''' DuplicateNameException if ExactMatch still matches several.
        ''' </summary>
        Private Function poMatchName(ByVal voName As DBTable.DataTableName) As DataTable
            Dim lnCount As Integer = 0
            Dim loFoundTable As DataTable = Nothing
            Dim leMatchMode As DBTable.DataTableNameMatchMode = DBTable.DataTableNameMatchMode.TableName

            Do While True
                ' The count is reset on each pass. A stricter pass that finds no table returns
                ' Nothing, even though a looser pass found two.
                lnCount = 0
                loFoundTable = Nothing
                For Each loTable As DataTable In moDs.Tables
                    Dim loTHelper As New DBTable.DataTableHelper(loTable)
                    If loTHelper.IsEqual(voName, leMatchMode) Then
                        loFoundTable = loTable
                        lnCount += 1
                        ' Counting stops at 2, since only none, one or several matter.
                        If lnCount > 1 Then Exit For
                    End If
                Next
                Select Case lnCount
                    Case 1 : Return loFoundTable
                    Case 0 : Return Nothing
                End Select
                Select Case leMatchMode
                    Case DBTable.DataTableNameMatchMode.TableName
                        leMatchMode = DBTable.DataTableNameMatchMode.TableNameAndOwner
                    Case DBTable.DataTableNameMatchMode.TableNameAndOwner
                        leMatchMode = DBTable.DataTableNameMatchMode.ExactMatch
                    Case DBTable.DataTableNameMatchMode.ExactMatch
                        Throw New DuplicateNameException("Unable to find table name '" & voName.FullTableName & "' - multiple tables found with this name.")
                End Select
            Loop
        End Function

        <System.ComponentModel.Description("Creates a new dataset with a copy of the specified table added.")> _
        Public Function AddTableToDataset(<System.ComponentModel.Description("The table to add/replace in the new dataset.")> ByVal voAddTable As DataTable) As DataSet
            ' Copy keeps schema and rows, so the helper's own dataset is left unchanged.
            Dim lds As DataSet = moDs.Copy

            '   Find table if matches
            Dim loOldTable As DataTable = lds.Tables.Item(voAddTable.TableName)

            If loOldTable Is Nothing Then
                ' A new name means a plain append of a copy of the table.
                lds.Tables.Add(voAddTable.Copy)
            Else
                Dim lcolFKCsToDelete As New Collection
                ' The constraints that RemoveFKCs returns for the old table are gathered here so
                ' they can be rebuilt around the replacement.
                lcolFKCsToDelete = modDalnoRex.RemoveFKCs(loOldTable)
                ' logic for FK handling.
                ' 1 - remove FK for (*) table
                '   - need to hold ref to FK
                Dim lcolReplace As New Collection
                Dim lloldT As DataTable
                Dim lloldC As DataTable
                ' The copy that will replace the old table, made once so every rebuilt constraint
                ' can point at it.
                Dim lnewT As DataTable = voAddTable.Copy
                Dim loFK As ForeignKeyConstraint

                For Each loFK In lcolFKCsToDelete

                    Try

                        ' The parent table is found by name in the copied dataset, and the new
                        ' table stands in when the parent is the one being replaced. A failed
                        ' lookup is swallowed and that key is dropped.
                        lloldT = lds.Tables.Item(loFK.RelatedColumns(0).Table.TableName)

                        If lloldT.TableName = lnewT.TableName Then
                            lloldT = lnewT
                        End If
                        ' The child side follows the same rule, so a key from the replaced table
                        ' to itself ends up on the new table at both ends.
                        lloldC = lds.Tables.Item(loFK.Columns(0).Table.TableName)

                        If lloldC.TableName = lnewT.TableName Then
                            lloldC = lnewT
                        End If

                        Dim loQFK As New FKHolder
                        Dim loTC As New DBTable.DataTableHelper(lloldT)
                        Dim loCC As New DBTable.DataTableHelper(lloldC)

                        ' The column arrays are mapped onto the tables the rebuilt constraint will
                        ' join, since the old constraint's columns belong to the old tables.
                        loQFK.ParentCols = loTC.GetColsFromTable(loFK.RelatedColumns)
                        loQFK.ChildCols = loCC.GetColsFromTable(loFK.Columns)
                        loQFK.FKC = loFK
                        lcolReplace.Add(loQFK)
                    Catch ex As Exception

                    End Try

                Next

                ' The old table leaves the copied dataset before its replacement goes in under the
                ' same name.
                lds.Tables.Remove(voAddTable.TableName)
                lds.Tables.Add(lnewT)

                ' Each saved key is recreated with its old name. A key whose columns no longer fit
                ' is dropped silently by the empty Catch.
                For Each loFKh As FKHolder In lcolReplace

                    Try
                        Dim loFK2 As ForeignKeyConstraint = loFKh.GetNewFKC

                        ' The constraint goes on the table of its first child column, which is
                        ' where a foreign key lives.
                        loFKh.ChildCols(0).Table.Constraints.Add(loFK2)
                    Catch ex As Exception

                    End Try


                Next

            End If

            Return lds
        End Function

    End Class


    ''' <summary>
    ''' Pairs an original foreign key, kept for its name, with parent and child columns remapped
    ''' onto the tables in the new dataset.
    ''' </summary>
    Private Class FKHolder
        Public FKC As ForeignKeyConstraint
        Public ChildCols() As DataColumn
        Public ParentCols() As DataColumn

        Public Function GetNewFKC() As ForeignKeyConstraint
            ' Builds the new key from the saved name, the parent columns and then the child
            ' columns. The original's delete, update and accept/reject rules are not passed on, so
            ' the new key takes the constructor's defaults.
            Dim lFKC As New ForeignKeyConstraint(FKC.ConstraintName, ParentCols, ChildCols)

            Return lFKC
        End Function
    End Class
End Class
