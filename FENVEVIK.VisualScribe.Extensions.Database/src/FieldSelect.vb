' Parses a "Table Field Selection" property: it holds a FieldSelectInfo built by Init or
' InitFromValues and exposes the script functions it understands. In Generate it writes field
' lists, counts and per-field details to the output script. The per-field functions read
' moCurField and mnCurField, which are set only while a FIELDS loop runs its inner script, so
' those calls must come from inside that loop. Combine joins two selections with "+" by casting
' each to a DBTable and pointing the selected fields at the copies. CastTo turns a selection into
' a table, a simple list or a multi-select list. Option Compare Text makes the Select Case matches
' on function names, data types and operators case-insensitive.
Option Compare Text
Option Explicit On

Imports FENVEVIK.VisualScribe.Engine
Imports System.ComponentModel
Imports System.Xml
Imports System.Data

<Description("Parser class for 'Table Field Selection' data type.")> _
Public Class FieldSelect
  Inherits DalnoRexParser

  ''' <summary>
  ''' Each call returns a new control instance, so no state is shared between the design, display
  ''' and edit views.
  ''' </summary>
  Public Overrides Function DesignDataObject() As Object
    Return New ucFieldSelectDesignControl
  End Function

  Public Overrides Function DisplayDataObject() As Object
    Return New ucFieldSelectDisplay()
  End Function

  <Description("The User-readable name for the Data Type of the Parser.")> _
  Public Overrides Function DisplayName() As String
    Return "Table Field Selection"
  End Function

  Public Overrides Function EditDataObject() As Object
    Return New ucFieldSelect()
  End Function

  Public Overrides Function HelpOverviewContext() As String
    Return HelpFileSuffix("select")
  End Function

  <Description("Gets the unique programmatic name of the Parser.")> _
  Public Overrides Function NativeType() As String
    Return "DBFieldSelection"
  End Function

  <Description("Returns true if the data of this type can be cast to the type specified.")> _
  Protected Overrides Function CanCastTo(<Description("The specified data type.")> ByVal vsDataType As String) As Boolean
    ' The three names accepted here are exactly the branches handled in CastTo; every other type
    ' is left to the base parser.
    Select Case vsDataType
      Case "DBTable", "List", "SelectableListMulti"
        Return True
      Case Else
        Return MyBase.CanCastTo(vsDataType)
    End Select
  End Function

  <Description("Returns a collection of ParserFunction objects that represent the allowable functions in the Input Script.")> _
  Public Overrides Function FunctionName(<Description("Provides a Script Template context to allow dynamic functions.")> Optional ByVal voContextTemplate As VisualScribe.Engine.ScriptTemplate = Nothing) As Microsoft.VisualBasic.Collection
    Dim lcolFunctions As Microsoft.VisualBasic.Collection
    ' Starts from the base collection so inherited functions stay available. The names added here
    ' must match the Case labels in Generate, or the function will be listed but then reported as
    ' unknown.
    lcolFunctions = MyBase.FunctionName(voContextTemplate)
    lcolFunctions.Add(New ParserFunction("FIELDS", "Loops through each Field in the Selected List"))
    lcolFunctions.Add(New ParserFunction("FIELDLIST", "Comma seperated list of the selected fields"))
    lcolFunctions.Add(New ParserFunction("FIELDLISTQUALIFIED", "Comma seperated list of fully qualified selected fields"))
    lcolFunctions.Add(New ParserFunction("FIELDLISTNOTSELECTED", "Comma seperated list of fields not selected"))
    lcolFunctions.Add(New ParserFunction("FIELDLISTNOTSELECTEDQUALIFIED", "Comma seperated list of fully qualified fields not selected"))
    lcolFunctions.Add(New ParserFunction("FIELD.NAME", "The name of the current field"))
    lcolFunctions.Add(New ParserFunction("FIELD.NAMEQUALIFIED", "The qualified name of the current field"))
    lcolFunctions.Add(New ParserFunction("FIELD.NAMERAW", "The raw name of the current field"))
    lcolFunctions.Add(New ParserFunction("FIELD.TABLE", "The table from where the current field came"))
    lcolFunctions.Add(New ParserFunction("FIELD.TABLERAW", "The raw table from where the current field came"))
    lcolFunctions.Add(New ParserFunction("FIELD.TABLEDBRAW", "The raw name of the associated database from where the current field came"))
    lcolFunctions.Add(New ParserFunction("FIELD.TYPE", "The datatype of the current field"))
    lcolFunctions.Add(New ParserFunction("FIELD.TYPEDEF", "The datatype definition of the current field, for the current Database Type"))
    lcolFunctions.Add(New ParserFunction("FIELD.FIELDDEF", "The full field definition of the current field as used in a CREATE TABLE statement"))
    lcolFunctions.Add(New ParserFunction("FIELD.HASSIZE", "'True' if the current Field has a size associated with it"))
    lcolFunctions.Add(New ParserFunction("FIELD.SIZE", "The size of the current field"))
    lcolFunctions.Add(New ParserFunction("FIELD.ISLAST", "'True' if the current field is the last in the table"))
    lcolFunctions.Add(New ParserFunction("FIELD.ISFIRST", "'True' if the current field is the first in the table"))
    lcolFunctions.Add(New ParserFunction("FIELD.NULLS", "'True' if nulls are allowed in the data of the current field"))
    lcolFunctions.Add(New ParserFunction("FIELD.PRECISION", "The Precision of the current field, if applicable"))
    lcolFunctions.Add(New ParserFunction("FIELD.SCALE", "The Precision of the current field, if applicable"))
    lcolFunctions.Add(New ParserFunction("FIELDCOUNT", "The number of selected fields"))
    Return lcolFunctions
  End Function

  <Description("Generates the Output Script for a single function.")> _
  Public Overrides Sub Generate(<Description("The context in which the Generation is to take place.")> ByVal voContextElement As VisualScribe.Engine.Element, <Description("The Property or Node that identifies the current Parser.")> ByVal voContextVarDef As VisualScribe.Engine.VarDefinition, <Description("The function to be generated.  May or may not be one of the functions from .FunctionName.")> ByVal vsFunction As String, <Description("The collection of XMLNodes that represent inner scripts of the function.")> ByVal vcolScripts As Microsoft.VisualBasic.Collection, <Description("The target Output Script.")> ByVal voScript As VisualScribe.Engine.ScriptOutput)

    Dim lnCurField As Integer
    Dim loInfo As GenerateForInfo
    ' Requires Init or InitFromValues to have set moInfo first. Warnings go to voScript until the
    ' Finally block resets them, so a failing call does not leave later warnings pointing at this
    ' script.
    loInfo = moInfo.GenerateFor
    loInfo.SetWarningScript(voScript)
    Try
      Select Case vsFunction
        Case "FIELDLIST", "FIELDLISTQUALIFIED"
          Dim lsFields As String
          Dim lbQualified As Boolean
          lsFields = ""
          lbQualified = vsFunction = "FIELDLISTQUALIFIED"
          For Each loField As MultiTableFields.FieldInfo In moInfo.FieldInfo.SelectedFields
            Dim lsField As String
            lsField = loField.Column.ColumnName
            loInfo.ServerManager.GetSQLFormattedFieldName(lsField, DBServerGenHandler.ItemType.FieldName)
            Dim loHelper As New DBTable.DataTableHelper(loField.Column.Table)
            Dim lsQField As String
            If lbQualified Then
              ' The qualified form is built from a helper over the column's own source table, so
              ' fields drawn from different tables each carry their own table name.
              lsQField = moInfo.GenerateFor.ServerManager.GetSQLFormattedQualifiedFieldName(loHelper, loField.Column.ColumnName)
            Else
              lsQField = loField.Column.ColumnName
              moInfo.GenerateFor.ServerManager.GetSQLFormattedFieldName(lsQField, DBServerGenHandler.ItemType.FieldName)
            End If
            ' Joins with ", " only between items; for example, selected fields A and B give "A,
            ' B", and an empty selection writes an empty string.
            lsFields += IIf(lsFields = "", "", ", ") & lsQField
          Next
          voScript.ScriptWrite(lsFields)
        Case "FIELDLISTNOTSELECTED", "FIELDLISTNOTSELECTEDQUALIFIED"
          ' Collects every column of every source table, keyed as "Table.Column", so that selected
          ' fields can be removed by the same key. A repeated key would make Collection.Add raise.
          Dim lflds As New Collection
          Dim lbQualified As Boolean
          lbQualified = vsFunction = "FIELDLISTNOTSELECTEDQUALIFIED"
          For Each ltmp As DictionaryEntry In moInfo.FieldInfo.Tables
            Dim ltbl As DataTable = CType(ltmp.Value, DataTable)
            For Each lcol As DataColumn In ltbl.Columns
              lflds.Add(lcol, lcol.Table.TableName & "." & lcol.ColumnName)
            Next
          Next
          ' Each selected field is removed by its key. A field whose key is not present raises
          ' inside the inner Try and is skipped. For example, table T with columns A, B and C and
          ' a selection of B leaves "A, C".
          For Each loField As MultiTableFields.FieldInfo In moInfo.FieldInfo.SelectedFields
            Dim lcol As DataColumn = Nothing
            Try
              lcol = loField.Column
              lflds.Remove(lcol.Table.TableName & "." & lcol.ColumnName)
            Catch ex As Exception

            End Try
          Next
          Dim lsFieldList As String
          lsFieldList = ""
          For Each lfld As DataColumn In lflds
            Dim loTableHelper As New DBTable.DataTableHelper(lfld.Table)
            Dim lsField As String
            If lbQualified Then
              lsField = moInfo.GenerateFor.ServerManager.GetSQLFormattedQualifiedFieldName(loTableHelper, lfld.ColumnName)
            Else
              lsField = lfld.ColumnName
              moInfo.GenerateFor.ServerManager.GetSQLFormattedFieldName(lsField, DBServerGenHandler.ItemType.FieldName)
            End If
            lsFieldList += IIf(lsFieldList = "", "", ", ") & lsField
          Next
          voScript.ScriptWrite(lsFieldList)
        Case "FIELDS"
          ' Only the first inner script is generated for each field, so anything other than
          ' exactly one is reported.
          If vcolScripts.Count <> 1 Then
            voScript.ScriptError(".FIELDS must contain exactly one paramter")
          End If

          ' The previous cursor and index are saved and restored in Finally, so a nested FIELDS
          ' loop hands the outer loop back its own field, even when generation fails.
          Dim loFldOld As MultiTableFields.FieldInfo
          loFldOld = moCurField
          lnCurField = mnCurField
          Try
            mnCurField = 0   ' Start the Count
            ' The loop variable is the field moCurField itself, so FIELD.* calls made while
            ' generating the inner script read the current field. mnCurField counts from zero;
            ' with 3 fields it takes 0, 1 and 2.
            For Each moCurField In moInfo.FieldInfo.SelectedFields
              voContextElement.GenerateScript(CType(vcolScripts.Item(1), XmlNode))
              mnCurField += 1
            Next
          Catch ex As Exception
            LogAndThrow(ex)
          Finally
            moCurField = loFldOld
            mnCurField = lnCurField
          End Try
        Case "FIELDCOUNT"
          voScript.ScriptWrite(CStr(moInfo.FieldInfo.SelectedFields.Count))
        Case Else
          ' Outside any FIELDS loop moCurField is Nothing, because the Finally above restores the
          ' value it had before the loop.
          If moCurField Is Nothing Then
            voScript.ScriptError("The ." & vsFunction & " function must be used inside a .FIELDS loop.")
          End If
          Select Case vsFunction
            Case "FIELD.NAME"
              Dim lsFieldName As String
              lsFieldName = moCurField.Column.ColumnName
              ' The same variable is written after the call, so the server manager's formatting
              ' reaches the output through this argument.
              loInfo.ServerManager.GetSQLFormattedFieldName(lsFieldName, DBServerGenHandler.ItemType.FieldName)
              voScript.ScriptWrite(lsFieldName)
            Case "FIELD.NAMEQUALIFIED"
              Dim lsFieldName As String
              lsFieldName = moCurField.Column.ColumnName
              Dim loHelper As New DBTable.DataTableHelper(moCurField.Column.Table)
              voScript.ScriptWrite(loInfo.ServerManager.GetSQLFormattedQualifiedFieldName(loHelper, lsFieldName))
            Case "FIELD.NAMERAW"
              voScript.ScriptWrite(moCurField.Column.ColumnName)
            Case "FIELD.TABLE"
              Dim loHelper As New DBTable.DataTableHelper(moCurField.Column.Table)
              voScript.ScriptWrite(loInfo.ServerManager.GetSQLFormattedTableName(loHelper))
            Case "FIELD.TABLERAW"
              voScript.ScriptWrite(moCurField.Column.Table.TableName)
            Case "FIELD.TABLEDBRAW"
              Dim loHelper As New DBTable.DataTableHelper(moCurField.Column.Table)
              voScript.ScriptWrite(loHelper.DBName)
            Case "FIELD.TYPE"
              ' The column's .NET type name is looked up in the GetTypes map and the result is
              ' upper-cased.
              voScript.ScriptWrite(UCase(GenerateForInfo.GetTypes()(moCurField.Column.DataType.ToString)))
            Case "FIELD.TYPEDEF"
              voScript.ScriptWrite(loInfo.GetFieldInfo(moCurField.Column, DBServerGenHandler.FieldInfoType.TypeAndSize))
            Case "FIELD.FIELDDEF"
              Dim lsFieldInfo As String
              lsFieldInfo = moCurField.Column.ColumnName
              loInfo.ServerManager.GetSQLFormattedFieldName(lsFieldInfo, DBServerGenHandler.ItemType.FieldName)
              lsFieldInfo &= " "
              ' The definition is the formatted field name, a single space, then the server's
              ' creation syntax for the column.
              lsFieldInfo &= loInfo.GetFieldInfo(moCurField.Column, DBServerGenHandler.FieldInfoType.CreationSyntax)
              voScript.ScriptWrite(lsFieldInfo)
            Case "FIELD.PRECISION"
              ' A failure to read precision is swallowed, so nothing is written for columns where
              ' it does not apply; Scale below behaves the same way.
              Try
                voScript.ScriptWrite(CStr(FieldDataType.Precision(moCurField.Column)))
              Catch
              End Try

            Case "FIELD.SCALE"
              Try
                voScript.ScriptWrite(CStr(FieldDataType.Scale(moCurField.Column)))
              Catch
              End Try
            Case "FIELD.HASSIZE"
              voScript.ScriptWrite(CStr(FieldDataType.RequiresLength(moCurField.Column.DataType.ToString)))
            Case "FIELD.SIZE"
              ' A size is written only for types that require a length; otherwise a warning is
              ' raised through the warning script set at the start of Generate.
              If Not FieldDataType.RequiresLength(moCurField.Column.DataType.ToString) Then
                voScript.Warning("Field length not available for field '" & moCurField.Column.ColumnName & "'")
              Else
                voScript.ScriptWrite(CStr(FieldDataType.ColumnSize(moCurField.Column)))
              End If
            Case "FIELD.NULLS"
              ' CStr on a Boolean writes "True" or "False", as do HASSIZE, ISLAST and ISFIRST.
              voScript.ScriptWrite(CStr(moCurField.Column.AllowDBNull))
            Case "FIELD.ISLAST"
              ' True only on the last iteration; with 3 selected fields, 2 = 3 - 1.
              voScript.ScriptWrite(CStr(mnCurField = moInfo.FieldInfo.SelectedFields.Count - 1))
            Case "FIELD.ISFIRST"
              voScript.ScriptWrite(CStr(mnCurField = 0))
            Case Else
              ' The property name is put in front of the function, for example "Unknown function
              ' Cols.FIELD.FOO".
              voScript.ScriptError("Unknown function " & voContextVarDef.Name & "." & vsFunction)
          End Select
      End Select
    Catch ex As Exception
      LogAndThrow(ex)
    Finally
      loInfo.ResetWarningScript()
    End Try
  End Sub

  <Description("Initialises the Parser from Element Property Data.")> _
  Public Overrides Sub Init(<Description("The Element of which the Parser represents a Property.")> ByVal voSourceElement As VisualScribe.Engine.Element, <Description("The Property represented by this Parser.")> ByVal voVarDef As VisualScribe.Engine.VarDefinition)
    MyBase.Init(voSourceElement, voVarDef)
    ' The base class is initialised first, then a fresh selection is built from the element and
    ' its property definition.
    moInfo = New FieldSelectInfo(voSourceElement, voVarDef)
  End Sub

  <Description("Initialises the Parser from calculated Data.")> _
  Public Overrides Sub InitFromValues(<Description("The custom object defined by this Parser.")> ByVal voObject As VisualScribe.Engine.ParserValueObject)
    MyBase.InitFromValues(voObject)
    ' The value object must be a FieldSelectInfo; any other type makes CType raise.
    moInfo = CType(voObject, FieldSelectInfo)
  End Sub

  <Description("Gets the object that represents the data of the Parser.")> _
  Public Overrides ReadOnly Property ObjectValue() As VisualScribe.Engine.ParserValueObject
    Get
      Return moInfo
    End Get
  End Property

#Region "Combination"
  <Description("Returns a string collection of operators that can be used with this Parser.")> _
  Public Overrides Function CanCalculateFromOperator() As Microsoft.VisualBasic.Collection
    Dim lcolOperators As Microsoft.VisualBasic.Collection
    lcolOperators = MyBase.CanCalculateFromOperator()
    ' Only "+" is added, and it is the only operator Combine accepts.
    lcolOperators.Add("+")
    Return lcolOperators
  End Function

  <Description("Returns a string collection of Data Types can be used in calculations with this Parser.")> _
  Public Overrides Function CanCalculateFromType() As Microsoft.VisualBasic.Collection
    Dim lcolTypes As Microsoft.VisualBasic.Collection
    lcolTypes = MyBase.CanCalculateFromType()
    ' DBTable operands are accepted because CastDataFrom in Combine turns each operand into a
    ' field selection before merging.
    lcolTypes.Add("DBTable")
    Return lcolTypes
  End Function

  <Description("Performs a calculation on two operands using the specified operator.")> _
  Public Overrides Sub Combine(<Description("The set of all loaded objects for the current project.")> ByVal voFinder As VisualScribe.Engine.FindObject, <Description("The custom object representing the Data for the left operand.")> ByVal voObject1 As VisualScribe.Engine.ParserValueObject, <Description("The Parser that identifies the Data Type of the left operand.")> ByVal voParser1 As VisualScribe.Engine.ParserBaseClass, <Description("The operator to determine the type of Combination operation on the operands.")> ByVal vsOperator As String, <Description("The custom object representing the Data for the right operand.")> ByVal voObject2 As VisualScribe.Engine.ParserValueObject, <Description("The Parser that identifies the Data Type of the right operand.")> ByVal voParser2 As VisualScribe.Engine.ParserBaseClass, <Description("The result as the custom object for the current Parser.")> ByRef roObjectOut As VisualScribe.Engine.ParserValueObject, <Description("The context in which the Combination is taking place.")> ByVal voContext As VisualScribe.Engine.Node)
    Dim lnSides As Integer
    ' The arrays are indexed 1 to 2 so that the side number matches the operand number.
    Dim loTables(2) As DBTableInfo
    Dim loInfo1(2) As FieldSelectInfo
    Select Case vsOperator
      Case "+"
        CastDataFrom(voObject1, voParser1, loInfo1(1), voContext)
        CastDataFrom(voObject2, voParser2, loInfo1(2), voContext)
        For lnSides = 1 To 2
          ' An operand that could not be turned into a field selection stops the combination here,
          ' before either side is cast.
          If loInfo1(lnSides) Is Nothing Then
            Err.Raise(-2147221504, , "Unable to cast to '" & DisplayName() & "' - Table information not found")
          End If
        Next
        ' Each side becomes a table holding only its selected columns, via the DBTable branch of
        ' CastTo. A side that selects the same column name twice raises there.
        CastTo("DBTable", loInfo1(1), loTables(1), voContext)
        CastTo("DBTable", loInfo1(2), loTables(2), voContext)
        ' Distinct names keep the keys of the two copies apart, for example "NewTable1.Id" and
        ' "NewTable2.Id", in FIELDLISTNOTSELECTED and the multi-select cast.
        loTables(1).Table.TableName = "NewTable1"
        loTables(2).Table.TableName = "NewTable2"
        Dim laTbls(1) As DataTable
        laTbls(0) = loTables(1).Table
        laTbls(1) = loTables(2).Table
        Dim loFldSet As New MultiTableFieldsTableList(laTbls)
        ' The result takes the left operand's GenerateForNodeRef, so the target server settings
        ' come from the left side.
        Dim loSelected As New FieldSelectInfo(voContext.NodeOfElement, loFldSet, loInfo1(1).GenerateForNodeRef)
        For lnSides = 1 To 2
          ' Each selected field is pointed at the copy by column name. For example, selecting A
          ' and B on the left and C on the right gives NewTable1.A, NewTable1.B and NewTable2.C,
          ' all selected.
          For Each loFrom As MultiTableFields.FieldInfo In loInfo1(lnSides).FieldInfo.SelectedFields
            Dim loTo As MultiTableFields.FieldInfo
            loTo = New MultiTableFields.FieldInfo(loTables(lnSides).Table, loFrom.Column.ColumnName)
            loSelected.FieldInfo.SelectedFields.Add(loTo)
          Next
        Next
        roObjectOut = loSelected
      Case Else
        Err.Raise(-2147221504, , "Unknown operator '" & vsOperator & "'")
    End Select
  End Sub
#End Region

  <Description("Returns the default name for the new sub-set table.")> _
  Protected Overridable Function DefaultTableName() As String
    ' Overridable, so a subclass can change the name CastTo gives to the table it builds.
    Return "NewTable"
  End Function

  <Description("Casts Data from the Native format to the type specified.")> _
  Protected Overrides Sub CastTo(<Description("The Data Type to which to data is to be cast.")> ByVal vsDataType As String, <Description("The Object Data in Native format.")> ByVal voCastFromObject As VisualScribe.Engine.ParserValueObject, <Description("The Object Data to be returned in the new format.")> ByRef roCastObject As VisualScribe.Engine.ParserValueObject, <Description("The Context in which the casting takes place.")> ByVal voCastingContext As VisualScribe.Engine.Node)
    Dim loInfo As FieldSelectInfo
    Try
      ' A value object of the wrong type is turned into a raised error with a readable message
      ' instead of the cast exception.
      loInfo = CType(voCastFromObject, FieldSelectInfo)
    Catch ex As Exception
      Err.Raise(-2147221504, , "Invalid Cast Data supplied - data is not compatible with Field Selection format")
    End Try
    Select Case vsDataType
      Case "DBTable"
        Dim lTbl As New DataTable
        Dim lSet As New DataSet
        If loInfo.FieldInfo Is Nothing Then
          Err.Raise(-2147221504, , "Source table(s) not defined")
        End If
        Dim loTblInfo As MultiTableFields = loInfo.FieldInfo
        For Each loField As MultiTableFields.FieldInfo In loTblInfo.SelectedFields
          If Not loField Is Nothing Then
            Dim lcol As DataColumn
            lcol = Nothing
            Try
              ' Looking a column up by name yields Nothing when the name is absent; a hit means
              ' the name is already taken.
              lcol = lTbl.Columns(loField.Column.ColumnName)
            Catch
            End Try
            If Not lcol Is Nothing Then
              ' Column names must be unique in the new table, so selecting Id from two source
              ' tables makes this cast fail.
              Err.Raise(-2147221504, , "Field '" & lcol.ColumnName & "' occurs multiple times")
            Else
              Dim lColSrc As DataColumn
              lColSrc = loField.Column
              lcol = New DataColumn(lColSrc.ColumnName, lColSrc.DataType)
              ' The size is marked -1 only when the source has no MaxLength and no "Size" extended
              ' property; otherwise it is copied.
              If lColSrc.MaxLength = -1 AndAlso lColSrc.ExtendedProperties.Item("Size") Is Nothing Then
                FieldDataType.ColumnSize(lcol) = -1
              Else
                FieldDataType.ColumnSize(lcol) = FieldDataType.ColumnSize(lColSrc)
              End If
              lcol.AllowDBNull = lColSrc.AllowDBNull
              ' Precision, scale and AutoIncrement are copied on a best-effort basis; a failure
              ' leaves the new column's own value.
              Try
                FieldDataType.Precision(lcol) = FieldDataType.Precision(lColSrc)
              Catch
              End Try
              Try
                FieldDataType.Scale(lcol) = FieldDataType.Scale(lColSrc)
              Catch
              End Try

              FieldDataType.DefaultValue(lcol) = FieldDataType.DefaultValue(lColSrc)
              Try
                lcol.AutoIncrement = lColSrc.AutoIncrement
              Catch
              End Try
              lcol.AutoIncrementSeed = lColSrc.AutoIncrementSeed
              lcol.AutoIncrementStep = lColSrc.AutoIncrementStep
              lTbl.Columns.Add(lcol)
            End If
          End If
        Next
        loTblInfo = Nothing
        lTbl.TableName = DefaultTableName()
        ' The new table is given a containing DataSet before it is wrapped.
        lSet.Tables.Add(lTbl)
        ' The new table info is bound to the selection's "GENTYPE" node reference.
        Dim loNewTable As New DBTableInfo(voCastingContext.NodeOfElement, loInfo.NodeReferences.Item("GENTYPE"))
        loNewTable.Table = lTbl
        roCastObject = loNewTable
      Case "List"
        Dim loList As New ElmeLia.DynamicListInfoItems
        If loInfo.FieldInfo Is Nothing Then
          Err.Raise(-2147221504, , "Source table(s) not defined")
        End If
        Dim loTblInfo As MultiTableFields = loInfo.FieldInfo
        For Each loField As MultiTableFields.FieldInfo In loTblInfo.SelectedFields
          Dim lcol As DataColumn
          lcol = loField.Column
          ' Items use the bare column name for both text and value, so same-named fields from
          ' different tables give duplicate items.
          Dim loNewItem As New ElmeLia.ListItem(lcol.ColumnName, lcol.ColumnName)
          loList.Add(loNewItem)
        Next
        loTblInfo = Nothing
        Dim loNewList As New ElmeLia.SimpleListInfo(voCastingContext.NodeOfElement, loList)
        roCastObject = loNewList
      Case "SelectableListMulti"
        Dim loList As New ElmeLia.DynamicListInfoItems
        If loInfo.FieldInfo Is Nothing Then
          Err.Raise(-2147221504, , "Source table(s) not defined")
        End If
        Dim loTblInfo As MultiTableFields = loInfo.FieldInfo
        Dim lcolColumns As New Collection
        ' The table name is added only when there is more than one source table. For example,
        ' Orders and Customers both having Id give "Orders.Id" and "Customers.Id"; a single table
        ' gives just "Id".
        Dim lbMulti As Boolean = loInfo.FieldInfo.Tables.Count > 1
        For Each ltmp As DictionaryEntry In loTblInfo.Tables
          Dim loTbl As DataTable = CType(ltmp.Value, DataTable)
          For Each lcol As DataColumn In loTbl.Columns
            Dim lsCol As String = IIf(lbMulti, loTbl.TableName & ".", "") & lcol.ColumnName
            Dim loListItem As New ElmeLia.ListItem(lsCol, lsCol)
            loList.Add(loListItem)
            ' Items are keyed with the same rule used for the selected fields below, so each
            ' selected field finds its own item. A field missing from the tables makes that lookup
            ' raise.
            lcolColumns.Add(loListItem, lsCol)
          Next
        Next
        Dim loNewList As New ElmeLia.DynamicListMultiInfo(voCastingContext.NodeOfElement, loList)
        For Each loField As MultiTableFields.FieldInfo In loTblInfo.SelectedFields
          Dim lcol As DataColumn
          lcol = loField.Column
          Dim lsField As String = IIf(lbMulti, lcol.Table.TableName & ".", "") & lcol.ColumnName
          Dim loItem As ElmeLia.ListItem
          loItem = CType(lcolColumns(lsField), ElmeLia.ListItem)
          ' The selected items are the same ListItem objects held in the full list, not copies.
          loNewList.SelectedItems().Add(loItem)
        Next
        roCastObject = loNewList
        loTblInfo = Nothing
    End Select

  End Sub

  <Description("Returns the design-time settings for the specified VarDefinition.  For Property Definitions only.")> _
  Public Overrides Function DesignTimeSettings(<Description("The specified Property definition")> ByVal voPropertyVarDef As VisualScribe.Engine.VarDefinition) As VisualScribe.Engine.DesignTimeSettings
    ' A new settings object is returned for each property definition.
    Return New FieldSelectDesignTimeSettings(voPropertyVarDef)
  End Function

  ''' <summary>
  ''' Current field of the running FIELDS loop; Nothing outside a loop.
  ''' </summary>
  Private moCurField As MultiTableFields.FieldInfo
  ''' <summary>
  ''' Zero-based position of moCurField within the selected fields, used by ISFIRST and ISLAST.
  ''' </summary>
  Private mnCurField As Integer
  ''' <summary>
  ''' Selection data set by Init or InitFromValues and returned by ObjectValue; Generate depends on
  ''' it.
  ''' </summary>
  Private moInfo As FieldSelectInfo


End Class
