Option Compare Text
Option Explicit On
Imports FENVEVIK.VisualScribe.Engine
Imports System.Windows.Forms
Imports System.Xml
Imports System.Data
Imports Microsoft.VisualBasic

''' <summary>
''' Parser class for 'Query Builder' data type.
''' </summary>
''' <remarks></remarks>
Public Class QueryBuilder
    Inherits DBTables

    ''' <summary>
    ''' moInfo serves as both ObjectValue and TablesInfo, so Init and InitFromValues replace
    ''' what both return.
    ''' </summary>
    Private moInfo As QueryBuilderInfo
    Private moCurrentField As WhereClauseInfo.Field
    Private mcolCurrentLoop As WhereClauseInfo.FieldsCollection
    Private mcolOrdered, mcolOrderedJoins As Collection

    Private moWhereBasics As WhereClause_Basics

    ''' <summary>
    ''' Creates a new instance
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        MyBase.New()
    End Sub

    Public Overrides Function DesignDataObject() As Object
        Return New ucQueryBuilderDesignControl
    End Function
    ''' <summary>
    ''' This function has no body, so it returns Nothing.
    ''' </summary>
    Public Overrides Function DisplayDataObject() As Object

    End Function
    Public Overrides Function EditDataObject() As Object
        Return New ucQueryBuilderEdit
    End Function

    ''' <summary>
    ''' The User-readable name for the Data Type of the Parser.
    ''' </summary>
    ''' <returns>The User-Readable name for this type.</returns>
    ''' <remarks></remarks>
    Public Overrides Function DisplayName() As String
        Return "Query Builder"
    End Function
    Public Overrides Function HelpOverviewContext() As String
        Return HelpFileSuffix("queryb")
    End Function
    ''' <summary>
    ''' Gets the unique programmatic name of the Parser.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Function NativeType() As String
        Return "QueryBuilder"
    End Function
    ''' <summary>
    ''' Gets the object that represents the data of the Parser.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides ReadOnly Property ObjectValue() As ParserValueObject
        Get
            Return moInfo
        End Get
    End Property
    ''' <summary>
    ''' Initialises the Parser from Element Property Data.
    ''' </summary>
    ''' <param name="voSourceElement">The Element of which the Parser represents a Property.</param>
    ''' <param name="voVarDef">The Property represented by this Parser.</param>
    ''' <remarks></remarks>
    Public Overrides Sub Init(ByVal voSourceElement As Element, ByVal voVarDef As VarDefinition)

        moInfo = New QueryBuilderInfo(voSourceElement, voVarDef)

    End Sub
    ''' <summary>
    ''' Initialises the Parser from calculated Data.
    ''' </summary>
    ''' <param name="voObject">The custom object defined by this Parser.</param>
    ''' <remarks></remarks>
    Public Overrides Sub InitFromValues(ByVal voObject As ParserValueObject)
        MyBase.InitFromValues(voObject)
        ' This cast throws InvalidCastException unless the value is a QueryBuilderInfo.
        moInfo = DirectCast(voObject, QueryBuilderInfo)
    End Sub
    ''' <summary>
    ''' Returns true if the data of this type can be cast to the type specified.
    ''' </summary>
    ''' <param name="vsDataType">The specified data type.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides Function CanCastTo(ByVal vsDataType As String) As Boolean
        Select Case vsDataType
            ' Any other type name reaches the end of the function and returns the default
            ' value, False.
            Case "DBTables", "DBWhereClause", "DBTable" : Return True
        End Select
    End Function
    ''' <summary>
    ''' Casts Data from the Native format to the type specified.
    ''' </summary>
    ''' <param name="vsDataType">The Data Type to which to data is to be cast.</param>
    ''' <param name="voCastFromObject">The Object Data in Native format.</param>
    ''' <param name="roCastObject">The Object Data to be returned in the new format.</param>
    ''' <param name="voCastingContext">The Context in which the casting takes place.</param>
    ''' <remarks></remarks>
    Protected Overrides Sub CastTo(ByVal vsDataType As String, ByVal voCastFromObject As ParserValueObject, ByRef roCastObject As ParserValueObject, ByVal voCastingContext As Node)
        Select Case vsDataType
            Case "DBTable"
                'Convert to a DBTable
                'Copy and pase from modDatabase.validateDBTables
                Dim moInfo2 As QueryBuilderInfo = DirectCast(voCastFromObject, QueryBuilderInfo)
                Dim dt As DataTable
                Dim oCol As DataColumn
                Dim ods As DataSet
                Dim osBase As String


                '**** THIS IS A COPY AND PASTE FROM GenerateColumns in WhereClauseInfo *****


                dt = New DataTable
                dt.TableName = "QueryResult"
                ods = New DataSet("Results")
                ods.Tables.Add(dt)
                ' This builds one column per visible field, in AllVisibleFields order, in a
                ' standalone "QueryResult" table inside a "Results" DataSet.
                For Each f As WhereClauseInfo.Field In moInfo2.WhereData.AllVisibleFields()
                    oCol = New DataColumn
                    If TypeOf f.Col Is WhereClauseInfo.ColumnInfoAll Then
                        oCol.DataType = GetType(Integer)
                        oCol.AllowDBNull = False
                    ElseIf TypeOf f.Col Is WhereClauseInfo.ColumnInfoSingle Then
                        With CType(f.Col, WhereClauseInfo.ColumnInfoSingle)
                            oCol.ColumnName = .Column.ColumnName
                            oCol.AllowDBNull = .Column.AllowDBNull
                            oCol.DefaultValue = .Column.DefaultValue
                            ' The source MaxLength is copied only when it is not -1, which
                            ' DataColumn uses to mean no length limit.
                            If .Column.MaxLength <> -1 Then oCol.MaxLength = .Column.MaxLength
                            osBase = .Column.ColumnName
                            oCol.DataType = .Column.DataType
                        End With
                    ElseIf TypeOf f.Col Is WhereClauseInfo.ColumnInfoFreeText Then
                        ' Free-text columns are named from the field alias and typed as
                        ' non-null String, limited to 255 characters.
                        With CType(f.Col, WhereClauseInfo.ColumnInfoFreeText)
                            oCol.ColumnName = f.FieldAlias
                            oCol.AllowDBNull = False
                            oCol.DataType = GetType(String)
                            oCol.MaxLength = 255
                            osBase = oCol.ColumnName
                        End With
                    Else
                        Throw New ApplicationException("Column type " & f.Col.GetType.ToString & " not yet implemented")
                    End If
                    ' An alias overrides the base name for every column kind, so aliased
                    ' fields are named after the alias before the uniqueness check.
                    If f.HasFieldAlias Then osBase = f.FieldAlias
                    'We may be selecting a different column than the one in the original table.
                    'I'm not sure if we want to do this - it could make the column larger
                    'than the old one.  Hmm.
                    ' AggCol handling
                    If moInfo2.WhereData.HasGroupBy Then
                        Select Case f.GroupBy
                            Case WhereClauseInfo.Field.GroupByType.Count
                                FieldDataType.ColumnSize(oCol) = -1
                                oCol.DataType = GetType(Long)
                            Case Else
                                ' The cast to ColumnInfoSingle throws for free-text and
                                ' all-column fields. The Catch absorbs that, so those columns
                                ' keep the type already set above.
                                Try
                                    With CType(f.Col, WhereClauseInfo.ColumnInfoSingle)
                                        If FieldDataType.RequiresPrecision(oCol) Then
                                            FieldDataType.Precision(oCol) = FieldDataType.Precision(.Column)
                                            FieldDataType.Scale(oCol) = FieldDataType.Scale(.Column)
                                        End If
                                    End With
                                Catch ex As Exception
                                    ' Leave the column type alone.
                                End Try
                        End Select
                    End If
                    'Generate a unqiue column name (in case there are two identically named tables)
                    Dim nameCounter As Integer = 0
                    Dim orgName As String
                    Dim cat As DataColumn
                    ' This picks a unique column name by appending a counter that starts at 1.
                    ' For example, three fields based on "Name" become "Name", "Name1" and
                    ' "Name2". The loop always ends because the counter rises until a free
                    ' name is found.
                    Do While True
                        orgName = osBase & IIf(nameCounter = 0, "", CStr(nameCounter))
                        cat = dt.Columns(orgName)
                        If cat Is Nothing Then
                            oCol.ColumnName = orgName
                            Exit Do
                        Else
                            nameCounter += 1
                        End If
                    Loop
                    ' Adding happens only after a free name is found, because adding a column
                    ' whose name is already in the DataColumnCollection throws
                    ' DuplicateNameException.
                    dt.Columns.Add(oCol)
                Next

                'Create a new Database Table Info
                Dim moDatabaseInfo As New DBTableInfo(voCastingContext.NodeOfElement, moInfo2.GenerateForNodeRef)
                'Store the Table fromt the WhereClause.
                moDatabaseInfo.Table = dt
                roCastObject = moDatabaseInfo


            ' This returns the same QueryBuilderInfo instance rather than a copy, so changes
            ' through the cast object are visible here.
            Case "DBTables"
                'Cast directly to moInfo
                Dim moInfo2 As QueryBuilderInfo = DirectCast(voCastFromObject, QueryBuilderInfo)
                roCastObject = moInfo2

            ' This returns the WhereData object held by the info itself.
            Case "DBWhereClause"
                Dim moInfo2 As QueryBuilderInfo = DirectCast(voCastFromObject, QueryBuilderInfo)
                Dim oWhereInfo As WhereClauseInfo = moInfo2.WhereData
                roCastObject = oWhereInfo

            Case Else
                MyBase.CastTo(vsDataType, voCastFromObject, roCastObject, voCastingContext)
        End Select

    End Sub

    ''' <summary>
    ''' Returns a collection of ParserFunction objects that represent the allowable functions in the Input Script.
    ''' </summary>
    ''' <param name="voContextTemplate">Provides a Script Template context to allow dynamic functions.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function FunctionName(Optional ByVal voContextTemplate As ScriptTemplate = Nothing) As Collection
        Dim corScripts As Collection
        corScripts = MyBase.FunctionName(voContextTemplate)
        With corScripts
            .Add(New ParserFunction("HASGROUPBY", "True if this is a GROUP BY query"))
            .Add(New ParserFunction("HASGROUPBYFIELDS", "True if this is a GROUP BY query, and we are to GROUP BY 1 or more columns"))
            .Add(New ParserFunction("HASSORT", "True if sort order is specified"))
            .Add(New ParserFunction("HASSELECTDISTINCT", "True if 'Select DISTINCT' is required."))
            .Add(New ParserFunction("GROUPBYFIELDS", "Loops through the fields to GROUP BY"))
            .Add(New ParserFunction("SELECTFIELDS", "Loops through the SELECT fields"))
            .Add(New ParserFunction("SORTFIELDS", "Loops through the fields to ORDER BY"))
            .Add(New ParserFunction("FIELD.FIELDNAME", "The name of the current field"))
            .Add(New ParserFunction("FIELD.FIELDNAMEQUALIFIED", "The qualified name of the current field"))
            .Add(New ParserFunction("FIELD.FIELDNAMERAW", "The raw name of the current field"))
            .Add(New ParserFunction("FIELD.HASALIAS", "True if the current field has an alias"))
            .Add(New ParserFunction("FIELD.FIELDTABLE", "The SQL table name of the current field"))
            .Add(New ParserFunction("FIELD.FIELDRAWTABLE", "The table of the current field"))
            .Add(New ParserFunction("FIELD.ALIAS", "The alias of the current field"))
            .Add(New ParserFunction("FIELD.GROUPBYNAME", "The field name (including any aggregate function) of the current field"))
            .Add(New ParserFunction("FIELD.ISFIRST", "True if the current field is the first in the current field loop."))
            .Add(New ParserFunction("FIELD.ISLAST", "True if the current field is the last in the current field loop."))
            .Add(New ParserFunction("FIELD.SORTDIRECTION", "Returns the direction of the sort for this column. Returns 'asc', 'desc' or '' (not sorted)"))

            ' The TABLE. functions read the current table and its constraints, which are set
            ' only inside a TABLES or TABLESREV loop.
            .Add(New ParserFunction("TABLE.JOINTYPE", "Returns the type of join between the current table and the previous tables in the loop.  Returns INNER, LEFT or RIGHT"))
            .Add(New ParserFunction("TABLE.ISALIAS", "True if this table is actually table renamed with an an alias "))
            .Add(New ParserFunction("TABLE.ORIGINALNAME", "Returns the Original name of the table."))

            ' The WHERE. functions are registered with the same prefix that Generate strips
            ' before delegating to WhereClause_Basics.
            WhereClause_Basics.AddScriptFunctions(corScripts, "WHERE.")
        End With
        Return corScripts
    End Function
    ''' <summary>
    ''' Generates the Output Script for a single function.
    ''' </summary>
    ''' <param name="voContextElement">The context in which the Generation is to take place.</param>
    ''' <param name="voContextVarDef">The Property or Node that identifies the current Parser.</param>
    ''' <param name="vsFunction">The function to be generated.  May or may not be one of the functions from .FunctionName.</param>
    ''' <param name="vcolScripts">The collection of XMLNodes that represent inner scripts of the function.</param>
    ''' <param name="voScript">The target Output Script.</param>
    ''' <remarks></remarks>
    Public Overrides Sub Generate(ByVal voContextElement As Element, ByVal voContextVarDef As VarDefinition, ByVal vsFunction As String, ByVal vcolScripts As Collection, ByVal voScript As ScriptOutput)
        Dim oInfo As QueryBuilderInfo = DirectCast(Me.TablesInfo, QueryBuilderInfo)
        With oInfo
            'Set warning ScriptOutput 
            .GenerateFor.SetWarningScript(voScript)
            Try
                With oInfo
                    ' Option Compare Text makes this Select Case and the Left prefix tests
                    ' below case-insensitive, so "field.alias" matches "FIELD.ALIAS".
                    Select Case vsFunction
                        Case "HASSELECTDISTINCT" : voScript.ScriptWrite(.SelectDistinct)
                        Case "HASGROUPBY" : voScript.ScriptWrite(.WhereData.HasGroupBy)
                        ' This is false for a GROUP BY query that has no grouping columns,
                        ' such as one that selects only aggregates.
                        Case "HASGROUPBYFIELDS" : voScript.ScriptWrite(.WhereData.HasGroupBy AndAlso .WhereData.AllGroupFields.Count > 0)
                        Case "HASSORT" : voScript.ScriptWrite(.WhereData.AllSortfields().Count > 0)
                        Case "GROUPBYFIELDS"
                            pLoopFields(voScript, .WhereData.AllGroupFields, vcolScripts, vsFunction, voContextElement)
                        Case "SELECTFIELDS"
                            pLoopFields(voScript, .WhereData.AllVisibleFields, vcolScripts, vsFunction, voContextElement)
                        Case "SORTFIELDS"
                            pLoopFields(voScript, .WhereData.AllSortfields, vcolScripts, vsFunction, voContextElement)
                        Case "TABLE.JOINTYPE"
                            Dim colFKC As Collection = oInfo.CurrentTableConstraints
                            If oInfo.CurrentTableConstraints Is Nothing Then voScript.ScriptError(vsFunction & " can only be used inside a TABLES or TABLESREV loop.")

                            ' An empty constraint collection marks the first table in the
                            ' loop, which is written as INNER. Otherwise only the first
                            ' constraint decides the join: fully inner gives INNER, an inner
                            ' child gives RIGHT, and anything else gives LEFT.
                            If colFKC.Count = 0 Then
                                ' First table in the loop
                                voScript.ScriptWrite("INNER")
                            Else
                                Dim fkc As ForeignKeyConstraint = CType(colFKC.Item(1), ForeignKeyConstraint)
                                Select Case True
                                    Case ForeignKeyJoinExtensions.IsFullInner(fkc)       ' Completely inner
                                        voScript.ScriptWrite("INNER")
                                    Case ForeignKeyJoinExtensions.ChildIsInner(fkc)
                                        voScript.ScriptWrite("RIGHT")
                                    Case Else
                                        voScript.ScriptWrite("LEFT")
                                End Select

                            End If
                        Case "TABLE.ISALIAS", "TABLE.ORIGINALNAME"
                            'True if this table is aliased, eranme by the where clause.
                            If oInfo.CurrentTableInfo Is Nothing Then voScript.ScriptError(vsFunction & " can only used inside a TABLES or TABLESREV loop")
                            ' A table counts as aliased when its name appears in
                            ' DuplicateTables. ORIGINALNAME then formats the source table
                            ' behind the alias rather than the aliased one.
                            Dim bTableHasAlias As Boolean = oInfo.DuplicateTables().Contains(oInfo.CurrentTableInfo.Table.TableName())
                            If vsFunction = "TABLE.ISALIAS" Then
                                voScript.ScriptWrite(bTableHasAlias)
                            Else
                                Dim oTable As DataTable
                                If bTableHasAlias Then
                                    oTable = oInfo.DuplicateTables().SourceTable(oInfo.CurrentTableInfo.Table.TableName)
                                Else
                                    oTable = oInfo.CurrentTableInfo.Table
                                End If
                                ' The name is formatted by the target server manager, so
                                ' quoting follows the database being generated for.
                                Dim osTable As String = oInfo.GenerateFor.ServerManager.GetSQLFormattedTableName(New DBTable.DataTableHelper(oTable))
                                voScript.ScriptWrite(osTable)
                            End If

                        Case Else
                            Dim bDone As Boolean = True
                            ' Mid from position 7 drops the six-character "FIELD." or "WHERE."
                            ' prefix before the member name is matched.
                            If Left(vsFunction, 6) = "FIELD." Then
                                Dim sField As String = Mid(vsFunction, 7)
                                If moCurrentField Is Nothing Then voScript.ScriptError(vsFunction & " is not available outside a field loop")
                                With moCurrentField
                                    'Code to save the field object in the property
                                    'First the ones that need a field selected
                                    Select Case sField
                                        Case "HASALIAS" : voScript.ScriptWrite(.HasFieldAlias)
                                        Case "ALIAS"
                                            Dim osTable As String = .FieldAlias
                                            oInfo.GenerateFor.ServerManager.GetSQLFormattedFieldName(osTable, DBServerGenHandler.ItemType.FieldName)
                                            voScript.ScriptWrite(osTable)
                                        ' ISFIRST and ISLAST compare references against the
                                        ' first and last items of the current loop, which is
                                        ' indexed from zero here.
                                        Case "ISFIRST" : voScript.ScriptWrite(moCurrentField Is mcolCurrentLoop.Item(0))
                                        Case "ISLAST" : voScript.ScriptWrite(moCurrentField Is mcolCurrentLoop.Item(mcolCurrentLoop.Count - 1))
                                        Case "SORTDIRECTION"
                                            ' An unsorted field writes nothing, so templates
                                            ' receive an empty result rather than a keyword.
                                            Select Case moCurrentField.Sort
                                                Case WhereClauseInfo.Field.SortType.Ascending : voScript.ScriptWrite("asc")
                                                Case WhereClauseInfo.Field.SortType.Descending : voScript.ScriptWrite("desc")
                                                Case Else
                                                    ' No sort direction
                                            End Select
                                        Case "FIELDNAMERAW"
                                            'Removes scribe-style escaping, Used for those odd time when you want to use something wierd in SQL
                                            voScript.ScriptWrite(.Col.FieldString(oInfo.GenerateFor.ServerManager, False))
                                        Case "FIELDNAMEQUALIFIED"
                                            voScript.ScriptWrite(.Col.QualifiedSQLString(oInfo.GenerateFor.ServerManager))
                                        Case "FIELDNAME"
                                            ' FIELDNAME returns the un-escaped name.
                                            Dim fieldName = .Col.FieldString(oInfo.GenerateFor.ServerManager, True)
                                            voScript.ScriptWrite(fieldName)
                                        Case "GROUPBYNAME"
                                            'This reutrns the amalgamated field name 
                                            voScript.ScriptWrite(oInfo.GenerateFor.ServerManager.GetGroupByName(.Col, .GroupBy))
                                        Case "FIELDTABLE"
                                            Select Case True
                                                Case TypeOf .Col Is WhereClauseInfo.ColumnInfoTableBase
                                                    Dim oTable As New DBTable.DataTableHelper((CType(.Col, WhereClauseInfo.ColumnInfoTableBase).Table))
                                                    Dim osTable As String = oInfo.GenerateFor.ServerManager.GetSQLFormattedTableName(oTable)
                                                    voScript.ScriptWrite(osTable)
                                                Case Else
                                                    Throw New ApplicationException("Unable to generate .FIELDTABLE - The field " & .Col.EditFieldString & " is not associated with any Table")
                                            End Select

                                        Case "FIELDRAWTABLE" 'Raw table name from the database.
                                            Select Case True
                                                Case TypeOf .Col Is WhereClauseInfo.ColumnInfoTableBase
                                                    Dim osTable As String = CType(.Col, WhereClauseInfo.ColumnInfoTableBase).Table.TableName
                                                    voScript.ScriptWrite(osTable)
                                                Case Else
                                                    Throw New ApplicationException("Unable to generate .FIELDRAWTABLE - The field " & .Col.EditFieldString & " is not associated with any Table")
                                            End Select

                                        Case Else
                                            bDone = False
                                    End Select
                                End With
                            ElseIf Left(vsFunction, 6) = "WHERE." Then
                                ' WhereClause_Basics is created on the first WHERE. function
                                ' from the WhereData at that moment, and the same instance is
                                ' reused on later calls.
                                If moWhereBasics Is Nothing Then
                                    moWhereBasics = New WhereClause_Basics(oInfo.WhereData)
                                End If
                                bDone = moWhereBasics.Generate(voContextElement, voContextVarDef, Mid(vsFunction, 7), vcolScripts, voScript)
                            Else
                                bDone = False
                            End If
                            ' Anything not handled here falls through to DBTables.Generate,
                            ' including FIELD. and WHERE. names this class does not recognise.
                            If Not bDone Then
                                MyBase.Generate(voContextElement, voContextVarDef, vsFunction, vcolScripts, voScript)
                            End If
                    End Select
                End With
            Catch ex As Exception
                modError.LogAndThrow(ex)
            Finally
                .GenerateFor.ResetWarningScript()
            End Try
        End With
    End Sub

    Private Sub pLoopFields(ByVal voScript As ScriptOutput, ByVal vcolFields As WhereClauseInfo.FieldsCollection, ByVal vcolScripts As Collection, ByVal vsFunction As String, ByVal voElement As Element)
        ' Exactly one inner script is required, and it is generated once for each field in the
        ' collection.
        If vcolScripts.Count <> 1 Then Throw New ApplicationException(vsFunction & " must contain exactly one parameter")
        ' The outer field and loop are saved here and restored in Finally, even when
        ' generation throws. This lets a field loop nested inside another leave the outer
        ' loop's current field and ISFIRST/ISLAST state intact.
        Dim moCurrentFieldOld As WhereClauseInfo.Field = moCurrentField
        Dim mcolCurrentLoopOld As WhereClauseInfo.FieldsCollection = mcolCurrentLoop
        Try
            mcolCurrentLoop = vcolFields
            ' Using moCurrentField as the For Each variable assigns it on every pass, and the
            ' FIELD. functions read it during GenerateScript.
            For Each moCurrentField In mcolCurrentLoop
                voElement.GenerateScript(CType(vcolScripts.Item(1), XmlNode))
            Next
        Catch ex As Exception
            modError.LogAndThrow(ex)
        Finally
            ' Once the outermost loop ends these return to their earlier values, which are
            ' Nothing outside any loop. That is why FIELD. functions used outside a loop
            ' report an error.
            moCurrentField = moCurrentFieldOld
            mcolCurrentLoop = mcolCurrentLoopOld
        End Try
    End Sub

    Protected Overrides ReadOnly Property TablesInfo() As DBTablesInfo
        Get
            Return moInfo
        End Get
    End Property

    ''' <summary>
    ''' Returns the design-time settings for the specified VarDefinition.  For Property Definitions only.
    ''' </summary>
    ''' <param name="voPropertyVarDef">The specified Property definition</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function DesignTimeSettings(ByVal voPropertyVarDef As VarDefinition) As DesignTimeSettings
        Return New QueryBuilderDesignTimeSettings(voPropertyVarDef)
    End Function
End Class
