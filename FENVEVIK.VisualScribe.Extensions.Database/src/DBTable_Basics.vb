' Option Compare Text makes every string comparison here case-insensitive, so function names such
' as "fieldlist" match the upper-case literals. The code implements the table-level functions of a
' script generator over a DataTable. AddScriptFunctions registers the function names, and Generate
' dispatches on the name to write table, field, constraint and index text through the server
' manager's SQL formatting. The looping functions (FIELDS, FIELD, UNIQUEKEYS, PRIMARYKEY, INDEXES,
' INDEX.COLUMNS) set a current item, either in member fields or in the shared DBTableInfo, and run
' the inner XmlNode script once per item. They restore the previous item in a Finally block, so
' nested loops get back their outer state. The per-item functions read that state and report an
' error when used outside their loop, and unrecognized names return False.
Option Compare Text

Imports FENVEVIK.VisualScribe.Engine
Imports FENVEVIK.VisualScribe.Util
Imports FENVEVIK.VisualScribe.Util.ErrorLog
Imports System.Xml
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlDbType
Imports System.ComponentModel

' ------------------------------------------------------------
Friend Class DBTable_Basics

  ' ------------------------------------------------------------
  ' ------------------------------------------------------------
  Public Sub New(ByVal voTableInfo As DBTableInfo)
    ' The table info is kept for the object's lifetime, and every Generate call reads its Table,
    ' GenerateFor and the index and key counters.
    moTableInfo = voTableInfo
  End Sub

  ' ------------------------------------------------------------
  Public Shared Sub AddScriptFunctions(ByVal vcolFns As Collection, ByVal vsPrefix As String)
    ' Each name is the prefix followed by the function, so a prefix "T." gives "T.FIELDS".
    ' Generate compares names without any prefix, while the KEY. and INDEX. families keep their
    ' sub-prefix.
    With vcolFns
      .Add(New ParserFunction(vsPrefix & "FIELDS", "Loops through each Field in the Table"))
      .Add(New ParserFunction(vsPrefix & "FIELDLIST", "Comma seperated list of the Fields in the Table"))
      .Add(New ParserFunction(vsPrefix & "FIELDLISTQUALIFIED", "Comma seperated list of fully Qualified Fields in the Table"))
      .Add(New ParserFunction(vsPrefix & "TABLENAME", "The name of the Table"))
      .Add(New ParserFunction(vsPrefix & "RAWTABLENAME", "The original, raw name of the Table"))
      .Add(New ParserFunction(vsPrefix & "NAME", "The fully qualified SQL formatted name of the Table"))
      .Add(New ParserFunction(vsPrefix & "RAWNAME", "The original, raw name of the Table"))
      .Add(New ParserFunction(vsPrefix & "DBNAME", "The name of the associated Database"))
      .Add(New ParserFunction(vsPrefix & "RAWDBNAME", "The original, raw name of the associated Database"))
      .Add(New ParserFunction(vsPrefix & "OWNER", "The name of the table owner"))
      .Add(New ParserFunction(vsPrefix & "RAWOWNER", "The original, raw name of the table owner"))
      .Add(New ParserFunction(vsPrefix & "FIELD.NAME", "The name of the current field"))
      .Add(New ParserFunction(vsPrefix & "FIELD", "Specifies the current field"))
      .Add(New ParserFunction(vsPrefix & "FIELD.NAMEQUALIFIED", "The qualified name of the current field"))
      .Add(New ParserFunction(vsPrefix & "FIELD.NAMERAW", "The name of the current field"))
      .Add(New ParserFunction(vsPrefix & "FIELD.TYPE", "The generic datatype of the current field"))
      .Add(New ParserFunction(vsPrefix & "FIELD.TYPEDEF", "The datatype definition of the current field, for the current Database Type"))
      .Add(New ParserFunction(vsPrefix & "FIELD.FIELDDEF", "The full field definition as used in a CREATE TABLE statement"))
      .Add(New ParserFunction(vsPrefix & "FIELD.PRECISION", "The Precision of the current field, if applicable"))
      .Add(New ParserFunction(vsPrefix & "FIELD.SCALE", "The Precision of the current field, if applicable"))
      .Add(New ParserFunction(vsPrefix & "FIELD.HASSIZE", "'True' if the current Field has a size associated with it"))
      .Add(New ParserFunction(vsPrefix & "FIELD.SIZE", "The size of the current field"))
      .Add(New ParserFunction(vsPrefix & "FIELD.ISLAST", "'True' if the current field is the last in the table"))
      .Add(New ParserFunction(vsPrefix & "FIELD.ISFIRST", "'True' if the current field is the first in the table"))
      .Add(New ParserFunction(vsPrefix & "FIELD.NULLS", "'True' if nulls are allowed in the data of the current field"))
      .Add(New ParserFunction(vsPrefix & "FIELD.DEFAULTVALUE", "The default value of the current field, if any"))
      .Add(New ParserFunction(vsPrefix & "FIELD.ISIDENTITY", "'True' if this is an identity column"))
      .Add(New ParserFunction(vsPrefix & "FIELD.IDENTITYSEED", "The Identity Seed (for Identity columns only)"))
      .Add(New ParserFunction(vsPrefix & "FIELD.IDENTITYSTEP", "The Identity Step/Increment (for Identity columns only)"))
      .Add(New ParserFunction(vsPrefix & "FIELDCOUNT", "The number of fields"))
      .Add(New ParserFunction(vsPrefix & "FIELD.POSITION", "The position of the field within the list of fields (1-based)"))
      .Add(New ParserFunction(vsPrefix & "UNIQUEKEYS", "Loops through the set of unique keys for this table"))
      .Add(New ParserFunction(vsPrefix & "UNIQUEKEYCOUNT", "The number of Unique Keys in thee table"))
      .Add(New ParserFunction(vsPrefix & "UNIQUEKEY.ISLAST", "'True' if the current unique key is the last in the table"))
      .Add(New ParserFunction(vsPrefix & "UNIQUEKEY.ISFIRST", "'True' if the current unique key is the first in the table"))
      .Add(New ParserFunction(vsPrefix & "HASPRIMARYKEY", "'True' if a primary key is defined for the table"))
      .Add(New ParserFunction(vsPrefix & "PRIMARYKEY", "Sets the current Unique Key to the Primary Key"))
      .Add(New ParserFunction(vsPrefix & "HASIDENTITYCOLUMN", "'True' if the table contains an identity column"))
      .Add(New ParserFunction(vsPrefix & "INDEXES", "Loops through each Index associated with the table"))
      .Add(New ParserFunction(vsPrefix & "INDEX.NAME", "The SQL name of the current Index"))
      .Add(New ParserFunction(vsPrefix & "INDEX.NAMERAW", "The raw name of the current Index"))
      .Add(New ParserFunction(vsPrefix & "INDEX.ISFIRST", "'True' if the current Index is the first in the table"))
      .Add(New ParserFunction(vsPrefix & "INDEX.ISLAST", "'True' if the current Index is the last in the table"))
      .Add(New ParserFunction(vsPrefix & "INDEX.COLUMNS", "Loops through the columns of the current Index"))
      .Add(New ParserFunction(vsPrefix & "INDEX.CREATECOLUMNLIST", "Comma separated list of columns as it would appear in a CREATE INDEX statement"))

      ' Registers the per-column functions under "INDEX." with the "current Index" wording.
      ' Generate serves these through its "INDEX.COLUMN." prefix branch.
      UKConstraint_Basics.AddColumnFunctions(vcolFns, vsPrefix & "INDEX.", "current Index")
      ' The unique-key functions are registered under "KEY.", which matches the "KEY." branch in
      ' Generate that strips those four characters before delegating to the current
      ' UKConstraint_Basics.
      UKConstraint_Basics.AddScriptFunctions(vcolFns, vsPrefix & "KEY.")
    End With
  End Sub

  ' ------------------------------------------------------------
  Public ReadOnly Property TableInfo() As DBTableInfo
    Get
      Return moTableInfo
    End Get
  End Property

  ' ------------------------------------------------------------
  Public ReadOnly Property CurrentField() As DataColumn
    Get
      ' This is Nothing unless a .FIELDS or .FIELD body is being generated, because both functions
      ' restore the saved value when they finish.
      Return moCurField
    End Get
  End Property

  ' ------------------------------------------------------------
  Public ReadOnly Property CurrentFieldNo() As Integer
    Get
      ' This is a 1-based position that is meaningful only while a field loop is running.
      Return mnCurField
    End Get
  End Property

  ' ------------------------------------------------------------
  <Description("Generates the Output Script for a single function.")> _
  Public Function Generate( _
            <Description("The context in which the Generation is to take place.")> _
            ByVal voContextElement As Element, _
            <Description("The Property or Node that identifies the current Parser.")> _
            ByVal voContextVarDef As VarDefinition, _
            <Description("The function to be generated.  May or may not be one of the functions from .FunctionName.")> _
            ByVal vsFunction As String, _
            <Description("The collection of XMLNodes that represent inner scripts of the function.")> _
            ByVal vcolScripts As Collection, _
            <Description("The target Output Script.")> _
            ByVal voScript As ScriptOutput) As Boolean

    Dim loTableInfo As DBTableInfo
    Dim loTable As DataTable

    ' The missing-table check happens before any function is dispatched. It uses the output
    ' script's error reporting instead of returning False.
    If TableInfo Is Nothing OrElse TableInfo.Table Is Nothing Then _
      voScript.ScriptError("No table is available")
    loTableInfo = TableInfo
    loTable = loTableInfo.Table

    ' Warnings go to this output script while a function is generated. The outer Finally calls
    ' ResetWarningScript, so the redirection is undone even when generation throws.
    loTableInfo.GenerateFor.SetWarningScript(voScript)
    Try

      If vsFunction = "FIELDLIST" OrElse vsFunction = "FIELDLISTQUALIFIED" Then
        Dim lbQualify As Boolean
        Dim lnFld As Integer
        Dim loCol As DataColumn
        Dim lsList, lsCol As String

        ' The qualified variant differs only in the formatter used for each column name.
        lbQualify = (vsFunction = "FIELDLISTQUALIFIED")
        lsList = ""
        Dim loHelper As DBTable.DataTableHelper = New DBTable.DataTableHelper(loTable)

        ' we want the items in the proper order
        For lnFld = 0 To loTable.Columns.Count - 1
          ' Walking Columns by index keeps the list in the table's column order.
          loCol = loTable.Columns(lnFld)
          lsCol = loCol.ColumnName
          If lbQualify Then
            lsCol = loTableInfo.GenerateFor.ServerManager.GetSQLFormattedQualifiedFieldName(loHelper, lsCol)
          Else
            ' The formatter is called on lsCol itself, and lsCol is what is appended below, so the
            ' unqualified list uses whatever text the variable holds after the call.
            loTableInfo.GenerateFor.ServerManager.GetSQLFormattedFieldName(lsCol, DBServerGenHandler.ItemType.FieldName)
          End If

          ' The separator is added only after the first item. For columns ID and Name this gives
          ' "ID, Name", and an empty table writes an empty string.
          lsList += IIf(lnFld = 0, "", ", ") & lsCol
        Next lnFld
        voScript.ScriptWrite(lsList)

      ElseIf vsFunction = "FIELDS" OrElse vsFunction = "FIELD" Then
        Dim loColSave As DataColumn
        Dim lnColSave As Integer
        Dim lbFieldsFunction As Boolean
        Dim loResult As ScriptResult
        Dim lsField As String

        ' The current field and position are saved so that a FIELDS or FIELD block inside another
        ' field loop hands the outer field back afterwards.
        loColSave = moCurField
        lnColSave = mnCurField
        lbFieldsFunction = (vsFunction = "FIELDS")

        ' check the number of parameters
        If lbFieldsFunction AndAlso vcolScripts.Count <> 1 Then voScript.ScriptError("." & vsFunction & " must contain exactly one parameter")
        If Not lbFieldsFunction AndAlso vcolScripts.Count <> 2 Then voScript.ScriptError("." & vsFunction & " must contain exactly two parameters")

        Try
          If lbFieldsFunction Then
            ' The member field itself is the loop counter, so FIELD.POSITION, ISFIRST and ISLAST
            ' inside the body see the live 1-based position. With 3 columns, positions 1 to 3
            ' select Columns(0) to Columns(2).
            For mnCurField = 1 To loTable.Columns.Count
              moCurField = loTable.Columns.Item(mnCurField - 1)
              ' Generate the script
              voContextElement.GenerateScript(CType(vcolScripts.Item(1), XmlNode))
            Next mnCurField

          Else ' .FIELD is just like a Fields loop with a single field
            ' evaluate the first parameter and try to find a matching field
            loResult = voContextElement.GenerateTestScript(CType(vcolScripts.Item(1), XmlNode))
            ' The generated text of the first parameter is used as the column name to look up.
            lsField = loResult.Script
            ' Looking up a DataColumnCollection by a missing name returns Nothing. The next line
            ' turns that into an explicit "not found" error.
            moCurField = loTable.Columns.Item(lsField)
            If moCurField Is Nothing Then Throw New ApplicationException("Field '" & lsField & "' not found")
            ' The table's 0-based index plus one gives the field its real position, so a column at
            ' index 2 reports position 3 and ISLAST is judged against the whole table.
            mnCurField = loTable.Columns.IndexOf(moCurField) + 1

            voContextElement.GenerateScript(CType(vcolScripts.Item(2), XmlNode))
          End If
        Catch ex As Exception
          LogAndThrow(ex)
        Finally
          ' The restore is in Finally, so an error inside the body still leaves the outer field
          ' state as it was.
          moCurField = loColSave
          mnCurField = lnColSave
        End Try

        ' ---------- Constraints
      ElseIf vsFunction = "FIELDCOUNT" Then
        ' The count covers every column in the table, not only those visited by a loop.
        voScript.ScriptWrite(CStr(loTable.Columns.Count))

      ElseIf vsFunction = "UNIQUEKEYCOUNT" Then
        Dim lnKeys As Integer
        Dim loConstraint As Constraint
        lnKeys = 0
        ' Only unique constraints that are not the primary key are counted. This is the same
        ' filter UNIQUEKEYS uses, so the number equals that loop's iteration count.
        For Each loConstraint In TableInfo.Table.Constraints
          If TypeOf loConstraint Is UniqueConstraint AndAlso Not CType(loConstraint, UniqueConstraint).IsPrimaryKey Then
            lnKeys = lnKeys + 1
          End If
        Next loConstraint
        voScript.ScriptWrite(CStr(lnKeys))

      ElseIf vsFunction = "HASPRIMARYKEY" Then
        ' CStr of a Boolean writes "True" or "False", the form the registered descriptions refer
        ' to.
        voScript.ScriptWrite(CStr(poGetPrimaryKey() IsNot Nothing))

      ElseIf vsFunction = "HASIDENTITYCOLUMN" Then
        Dim loCol As DataColumn
        Dim lbFound As Boolean = False
        For Each loCol In TableInfo.Table.Columns
          ' An AutoIncrement column counts as an identity column, and the search stops at the
          ' first one found.
          If loCol.AutoIncrement Then
            lbFound = True
            Exit For
          End If
        Next
        voScript.ScriptWrite(CStr(lbFound))

      ElseIf vsFunction = "PRIMARYKEY" Then
        Dim loPKSave As Constraint
        Dim loTable2 As DBTableInfo
        Dim loCurrentKeySave As UKConstraint_Basics
        Dim loNewInfo As CurrentUConstraintInfo

        If vcolScripts.Count <> 1 Then voScript.ScriptError(".PRIMARYKEY must contain exactly one parameter")

        ' TableInfo.PrimaryKey and moCurUK are both saved before being replaced. KEY.* functions
        ' inside the body then work on the primary key, and the previous key context returns
        ' afterwards.
        loTable2 = TableInfo
        loPKSave = loTable2.PrimaryKey
        loCurrentKeySave = moCurUK
        ' The primary key is set before the Try, but the missing-key check is inside it, so the
        ' Finally restore runs even when no key exists.
        loTable2.PrimaryKey = poGetPrimaryKey()
        loNewInfo = New CurrentUConstraintInfo(TableInfo.ContextElement, TableInfo)
        ' A fresh UKConstraint_Basics is built over the table info that was just updated, so later
        ' KEY.* calls go through it.
        moCurUK = New UKConstraint_Basics(loNewInfo)
        Try
          If loTable2.PrimaryKey Is Nothing Then _
            voScript.ScriptError("No Primary Key exists for the table '" & TableInfo.Table.TableName & "'")

          voContextElement.GenerateScript(CType(vcolScripts.Item(1), XmlNode))

        Catch ex As Exception
          LogAndThrow(ex)
        Finally
          ' The saved value is typed as Constraint and must be cast back to UniqueConstraint for
          ' the property.
          loTable2.PrimaryKey = CType(loPKSave, UniqueConstraint)
          moCurUK = loCurrentKeySave
        End Try

        loTable2 = Nothing


        ' ---------- Table helper properties
        ' - name
        ' - tablename
        ' - dbname
        ' - owner
      ElseIf vsFunction = "NAME" Then
        Dim loHelper As DBTable.DataTableHelper = New DBTable.DataTableHelper(loTable)
        ' NAME gets the fully qualified, SQL-formatted table name from the server manager, using a
        ' helper built over the DataTable.
        voScript.ScriptWrite(loTableInfo.GenerateFor.ServerManager.GetSQLFormattedTableName(loHelper))

      ElseIf vsFunction = "TABLENAME" Then
        Dim loHelper As DBTable.DataTableHelper = New DBTable.DataTableHelper(loTable)

        Dim lsTableName As String = loHelper.TableName
        ' The helper's TableName is formatted in place and the variable is written. DBNAME and
        ' OWNER below follow the same pattern with their own helper values.
        loTableInfo.GenerateFor.ServerManager.GetSQLFormattedFieldName(lsTableName, DBServerGenHandler.ItemType.TableName)
        voScript.ScriptWrite(lsTableName)


      ElseIf vsFunction = "RAWTABLENAME" Then
        Dim loHelper As DBTable.DataTableHelper = New DBTable.DataTableHelper(loTable)
        ' This writes the helper's TableName without formatting. RAWNAME below writes the
        ' DataTable's own TableName instead, and the two strings can differ.
        voScript.ScriptWrite(loHelper.TableName)


      ElseIf vsFunction = "RAWNAME" Then
        voScript.ScriptWrite(loTable.TableName)


      ElseIf vsFunction = "DBNAME" Then
        Dim loHelper As DBTable.DataTableHelper = New DBTable.DataTableHelper(loTable)

        Dim lsDBName As String = loHelper.DBName
        loTableInfo.GenerateFor.ServerManager.GetSQLFormattedFieldName(lsDBName, DBServerGenHandler.ItemType.TableName)
        voScript.ScriptWrite(lsDBName)

      ElseIf vsFunction = "RAWDBNAME" Then
        Dim loHelper As DBTable.DataTableHelper = New DBTable.DataTableHelper(loTable)
        voScript.ScriptWrite(loHelper.DBName)

      ElseIf vsFunction = "OWNER" Then
        Dim loHelper As DBTable.DataTableHelper = New DBTable.DataTableHelper(loTable)

        Dim lsOwner As String = loHelper.Owner
        loTableInfo.GenerateFor.ServerManager.GetSQLFormattedFieldName(lsOwner, DBServerGenHandler.ItemType.TableName)
        voScript.ScriptWrite(lsOwner)

      ElseIf vsFunction = "RAWOWNER" Then
        Dim loHelper As DBTable.DataTableHelper = New DBTable.DataTableHelper(loTable)
        voScript.ScriptWrite(loHelper.Owner)

        ' ---------- Field properties
        ' - fields
        ' - field.*
      ElseIf vsFunction = "FIELD.NAME" OrElse vsFunction = "FIELD.NAMERAW" OrElse vsFunction = "FIELD.TYPE" OrElse _
             vsFunction = "FIELD.HASSIZE" OrElse vsFunction = "FIELD.SIZE" OrElse vsFunction = "FIELD.NULLS" OrElse _
             vsFunction = "FIELD.ISLAST" OrElse vsFunction = "FIELD.ISFIRST" OrElse _
             vsFunction = "FIELD.TYPEDEF" OrElse vsFunction = "FIELD.PRECISION" OrElse vsFunction = "FIELD.SCALE" OrElse _
             vsFunction = "FIELD.POSITION" OrElse vsFunction = "FIELD.NAMEQUALIFIED" OrElse vsFunction = "FIELD.FIELDDEF" OrElse _
             vsFunction = "FIELD.DEFAULTVALUE" OrElse vsFunction = "FIELD.ISIDENTITY" OrElse _
             vsFunction = "FIELD.IDENTITYSEED" OrElse vsFunction = "FIELD.IDENTITYSTEP" Then

        ' The check relies on moCurField being Nothing outside field loops. That holds because it
        ' starts as Nothing and every loop restores it.
        If moCurField Is Nothing Then _
          voScript.ScriptError("The ." & vsFunction & " function must be used inside a .FIELDS loop.")

        Select Case vsFunction
          Case "FIELD.NAMERAW"
            voScript.ScriptWrite(moCurField.ColumnName)
          Case "FIELD.NAME"
            Dim lsName As String
            lsName = moCurField.ColumnName
            loTableInfo.GenerateFor.ServerManager.GetSQLFormattedFieldName(lsName, DBServerGenHandler.ItemType.FieldName)
            voScript.ScriptWrite(lsName)

          Case "FIELD.NAMEQUALIFIED"
            Dim lsName As String = moCurField.ColumnName
            Dim loHelper As DBTable.DataTableHelper = New DBTable.DataTableHelper(moCurField.Table)
            ' The helper is built from the current field's own table, which the server manager
            ' uses to qualify the column name.
            voScript.ScriptWrite(loTableInfo.GenerateFor.ServerManager.GetSQLFormattedQualifiedFieldName(loHelper, lsName))

          Case "FIELD.TYPE"
            ' The key is the column's full .NET type name, such as "System.Int32", which is looked
            ' up in the generic type table and written as text.
            voScript.ScriptWrite(CStr(GenerateForInfo.GetTypes.Item(moCurField.DataType.ToString)))
          Case "FIELD.TYPEDEF"
            voScript.ScriptWrite(loTableInfo.GenerateFor.GetFieldInfo(moCurField, DBServerGenHandler.FieldInfoType.TypeAndSize))

          Case "FIELD.FIELDDEF"
            Dim lsName As String
            lsName = moCurField.ColumnName
            ' FIELDDEF writes the formatted column name, one space, and then the creation syntax
            ' from GetFieldInfo, giving a complete column definition.
            loTableInfo.GenerateFor.ServerManager.GetSQLFormattedFieldName(lsName, DBServerGenHandler.ItemType.FieldName)
            lsName += " "
            lsName += loTableInfo.GenerateFor.GetFieldInfo(moCurField, DBServerGenHandler.FieldInfoType.CreationSyntax)
            voScript.ScriptWrite(lsName)
          Case "FIELD.HASSIZE"
            voScript.ScriptWrite(CStr(FieldDataType.RequiresLength(moCurField.DataType.ToString)))

          Case "FIELD.SIZE"
            ' A size is written only for types that require a length. Other types produce a
            ' warning and no output.
            If Not FieldDataType.RequiresLength(moCurField.DataType.ToString) Then
              voScript.Warning("Field length not available for field '" & moCurField.ColumnName & "'")
            Else
              voScript.ScriptWrite(CStr(FieldDataType.ColumnSize(moCurField)))
            End If

          Case "FIELD.PRECISION"
            ' When FieldDataType cannot give a precision (or a scale, below), the exception is
            ' swallowed and nothing is written, so generation goes on.
            Try
              voScript.ScriptWrite(CStr(FieldDataType.Precision(moCurField)))
            Catch
            End Try
          Case "FIELD.SCALE"
            Try
              voScript.ScriptWrite(CStr(FieldDataType.Scale(moCurField)))
            Catch
            End Try

          Case "FIELD.NULLS"
            voScript.ScriptWrite(CStr(moCurField.AllowDBNull))

          Case "FIELD.ISLAST"
            ' The 1-based position is compared with the column count, so with 4 columns only
            ' position 4 is last.
            voScript.ScriptWrite(CStr(mnCurField = loTable.Columns.Count))

          Case "FIELD.ISFIRST"
            voScript.ScriptWrite(CStr(mnCurField = 1))

          Case "FIELD.POSITION"
            voScript.ScriptWrite(CStr(mnCurField))

          Case "FIELD.DEFAULTVALUE"
            voScript.ScriptWrite(FieldDataType.DefaultValue(moCurField))
          Case "FIELD.ISIDENTITY"
            voScript.ScriptWrite(CStr(moCurField.AutoIncrement))
          Case "FIELD.IDENTITYSEED"
            ' The seed and step come straight from the DataColumn and are written whether or not
            ' the column is an identity column.
            voScript.ScriptWrite(CStr(moCurField.AutoIncrementSeed))
          Case "FIELD.IDENTITYSTEP"
            voScript.ScriptWrite(CStr(moCurField.AutoIncrementStep))

          Case Else
            voScript.ScriptError("Unknown function " & voContextVarDef.Name & "." & vsFunction)
        End Select
        ' --------------------
      ElseIf vsFunction = "UNIQUEKEYS" Then
        Dim loMyInfo As DBTableInfo
        Dim lnUKeyNo, lnUKeySave As Integer
        Dim loUKeysSave As Collection
        Dim loNewInfo As CurrentUConstraintInfo
        Dim loCurrentKeySave As UKConstraint_Basics

        If vcolScripts.Count <> 1 Then voScript.ScriptError(".UNIQUEKEYS must contain exactly one parameter")

        loMyInfo = TableInfo
        ' The table info's key number and key collection are saved, along with moCurUK, because
        ' this loop replaces all three and nested loops need them back.
        lnUKeySave = loMyInfo.UniqueKeyNo
        loUKeysSave = loMyInfo.UniqueKeys
        loCurrentKeySave = moCurUK

        ' The key collection is rebuilt on each call from the table's non-primary unique
        ' constraints, in constraint order.
        loMyInfo.UniqueKeys = New Collection
        For Each loConstraint As Constraint In TableInfo.Table.Constraints
          If TypeOf loConstraint Is UniqueConstraint AndAlso TypeOf loConstraint Is UniqueConstraint AndAlso Not CType(loConstraint, UniqueConstraint).IsPrimaryKey Then
            loMyInfo.UniqueKeys.Add(loConstraint)
          End If
        Next loConstraint
        Try
          ' UniqueKeyNo is 1-based and matches the 1-based VB Collection. A new
          ' UKConstraint_Basics is created for each key after the number is set, so KEY.* calls in
          ' the body see the current key.
          For lnUKeyNo = 1 To loMyInfo.UniqueKeys.Count
            loMyInfo.UniqueKeyNo = lnUKeyNo
            loNewInfo = New CurrentUConstraintInfo(TableInfo.ContextElement, TableInfo)
            moCurUK = New UKConstraint_Basics(loNewInfo)

            voContextElement.GenerateScript(CType(vcolScripts.Item(1), XmlNode))
          Next

        Catch ex As Exception
          LogAndThrow(ex)
        Finally
          ' The previous number, collection and key context are restored in Finally. Outside any
          ' loop UniqueKeys therefore goes back to its earlier value, and UNIQUEKEY.ISLAST checks
          ' that value for Nothing.
          loMyInfo.UniqueKeyNo = lnUKeySave
          loMyInfo.UniqueKeys = loUKeysSave
          moCurUK = loCurrentKeySave
        End Try

        loMyInfo = Nothing

      ElseIf vsFunction = "UNIQUEKEY.ISFIRST" Then
        ' This compares the current 1-based key number with 1, so the second of three keys gives
        ' "False".
        voScript.ScriptWrite(CStr(TableInfo.UniqueKeyNo = 1))

      ElseIf vsFunction = "UNIQUEKEY.ISLAST" Then
        If TableInfo.UniqueKeys Is Nothing Then _
          Throw New ApplicationException(".UNIQUEKEY.ISLAST must be used inside a .UNIQUEKEYS loop")
        ' The last key is the one whose number equals the collection count, so key 3 of 3 gives
        ' "True".
        voScript.ScriptWrite(CStr(TableInfo.UniqueKeyNo = TableInfo.UniqueKeys.Count))

        ' ---------- INDEX support
        ' - .INDEXES
        ' - .INDEX.NAME(.INDEX.)
        ' - .INDEX.ISFIRST
        ' - .INDEX.ISLAST
        ' - .INDEX.COLUMNS
        '   - .INDEX.COL.COLNAME(.INDEX.COL.)
      ElseIf vsFunction = "INDEXES" Then
        Dim loMyInfo As DBTableInfo
        Dim lnIndexSave As Integer
        Dim loIndexSave As DBTable.DataTableHelper.DBTableIndex
        Dim lnIndex As Integer
        Dim loIndex As DBTable.DataTableHelper.DBTableIndex

        If vcolScripts.Count <> 1 Then voScript.ScriptError(".INDEXES must contain exactly one parameter")

        loMyInfo = TableInfo
        ' The index number and current index are saved so that nested or repeated INDEXES calls
        ' get back the outer state.
        lnIndexSave = loMyInfo.CurrentIndexNo
        loIndexSave = moCurIndex

        Try
          ' For Each gives no position, so a separate 1-based counter feeds CurrentIndexNo, which
          ' INDEX.ISFIRST and INDEX.ISLAST read.
          lnIndex = 1
          ' due to some unexpected quirk, need to un-generify the foreach (weak on generics...)
          Dim loHelp As DBTable.DataTableHelper = New DBTable.DataTableHelper(loMyInfo.Table)
          For Each loIndex In loHelp.Indexes
            loMyInfo.CurrentIndexNo = lnIndex
            moCurIndex = loIndex

            voContextElement.GenerateScript(CType(vcolScripts.Item(1), XmlNode))
            ' The counter goes up only after the body has run, so the body sees 1 for the first
            ' index.
            lnIndex += 1
          Next loIndex

        Catch ex As Exception
          LogAndThrow(ex)
        Finally
          loMyInfo.CurrentIndexNo = lnIndexSave
          moCurIndex = loIndexSave
        End Try

        loMyInfo = Nothing

      ElseIf vsFunction = "INDEX.NAME" OrElse vsFunction = "INDEX.NAMERAW" OrElse vsFunction = "INDEX.ISFIRST" OrElse vsFunction = "INDEX.ISLAST" OrElse vsFunction = "INDEX.COLUMNS" OrElse vsFunction = "INDEX.COLUMNLIST" OrElse vsFunction = "INDEX.CREATECOLUMNLIST" OrElse vsFunction = "INDEX.COLUMNCOUNT" Then
        ' CurrentIndexNo = -1 is treated as being outside an INDEXES loop. Any other value is
        ' taken as a valid position, with moCurIndex set.
        If TableInfo.CurrentIndexNo = -1 Then _
          Throw New ApplicationException("You can only use " & vsFunction & " inside a .INDEXES loop")

        Dim lsName As String
        Select Case vsFunction
          Case "INDEX.NAME"
            lsName = moCurIndex.IndexName
            loTableInfo.GenerateFor.ServerManager.GetSQLFormattedFieldName(lsName, DBServerGenHandler.ItemType.IndexName)
            voScript.ScriptWrite(lsName)

          Case "INDEX.NAMERAW"
            voScript.ScriptWrite(moCurIndex.IndexName)

          Case "INDEX.ISFIRST"
            voScript.ScriptWrite(CStr(TableInfo.CurrentIndexNo = 1))

          Case "INDEX.ISLAST"
            Dim loHelper As DBTable.DataTableHelper = New DBTable.DataTableHelper(TableInfo.Table)
            ' A fresh helper's index count is compared with the current number, so with 3 indexes
            ' the third gives "True".
            voScript.ScriptWrite(CStr(TableInfo.CurrentIndexNo = loHelper.Indexes.Count))

          Case "INDEX.COLUMNS"
            If vcolScripts.Count <> 1 Then voScript.ScriptError(vsFunction & " must contain exactly one parameter")
            Dim loSaveInd As DataColumn
            Dim loInd As DataColumn

            ' The current index column is saved and restored in Finally, so INDEX.COLUMN.*
            ' functions outside this loop see the earlier value.
            loSaveInd = moCurIndexCol
            Try
              ' The index's column array is walked in order, and each column becomes the current
              ' index column for the body script.
              For Each loInd In moCurIndex.Columns
                moCurIndexCol = loInd
                voContextElement.GenerateScript(CType(vcolScripts.Item(1), XmlNode))
              Next loInd
            Finally
              moCurIndexCol = loSaveInd
            End Try
          Case "INDEX.COLUMNLIST"
            If vcolScripts.Count <> 0 Then voScript.ScriptError(".COLUMNLIST must not contain any parameters")
            lsName = ""
            For Each loInd As DataColumn In moCurIndex.Columns
              Dim lsCurInd As String = loInd.ColumnName
              loTableInfo.GenerateFor.ServerManager.GetSQLFormattedFieldName(lsCurInd, DBServerGenHandler.ItemType.FieldName)
              ' Formatted names are joined with ", ", so columns A and B give "A, B". An index
              ' with no columns writes an empty string.
              lsName += IIf(lsName = "", "", ", ") & lsCurInd
            Next loInd
            voScript.ScriptWrite(lsName)
          Case "INDEX.CREATECOLUMNLIST"
            If vcolScripts.Count <> 0 Then voScript.ScriptError(".CREATECOLUMNLIST must not contain any parameters")
            lsName = ""
            For Each loInd As DataColumn In moCurIndex.Columns
              ' The server manager supplies the whole text of each column entry for a CREATE INDEX
              ' list, and the entries are joined with ", " as above.
              Dim lsCurInd As String = TableInfo.GenerateFor.ServerManager.GetSQLFormattedIndexColumn(loInd)
              lsName += IIf(lsName = "", "", ", ") & lsCurInd
            Next loInd
            voScript.ScriptWrite(lsName)
          Case "INDEX.COLUMNCOUNT"
            ' Columns is an array, so its Length is the count.
            voScript.ScriptWrite(CStr(moCurIndex.Columns.Length))
        End Select

      ElseIf vsFunction = "" Then
        voScript.ScriptError("No function/property name provided")

      ElseIf Left(vsFunction, 13) = "INDEX.COLUMN." Then

        If moCurIndexCol Is Nothing Then voScript.ScriptError(".INDEX.COLUMN functions must be used inside a .INDEX.COLUMNS loop")
        Dim lsFunc As String

        lsFunc = Mid(vsFunction, 14)
        Select Case lsFunc
          Case "COLNAMERAW"
            voScript.ScriptWrite(moCurIndexCol.ColumnName)
          Case "COLNAME"
            Dim lsColName As String

            lsColName = moCurIndexCol.ColumnName
            loTableInfo.GenerateFor.ServerManager.GetSQLFormattedFieldName(lsColName, DBServerGenHandler.ItemType.FieldName)

            voScript.ScriptWrite(lsColName)

          Case "COLNAMEQUALIFIED"
            With moCurIndexCol
              Dim lsColName, lsQualName As String
              Dim loHelper As DBTable.DataTableHelper
              lsColName = .ColumnName
              loHelper = New DBTable.DataTableHelper(.Table)
              lsQualName = loTableInfo.GenerateFor.ServerManager.GetSQLFormattedQualifiedFieldName(loHelper, lsColName)
              voScript.ScriptWrite(lsQualName)
            End With

          Case "ISFIRST"
            ' These are reference comparisons against the first and last array elements, so
            ' position is decided by object identity, not by column name.
            voScript.ScriptWrite(CStr(moCurIndex.Columns(0) Is moCurIndexCol))
          Case "ISLAST"
            voScript.ScriptWrite(CStr(moCurIndex.Columns(moCurIndex.Columns.Length - 1) Is moCurIndexCol))

          Case Else
            ' An unknown column sub-function returns False so the caller sees it as unhandled. The
            ' Finally block still resets the warning script.
            Return False
        End Select

      ElseIf Left(vsFunction, 4) = "KEY." Then
        ' KEY.* needs a key context set by UNIQUEKEYS or PRIMARYKEY. "KEY.NAME" is cut to "NAME"
        ' and handed to GenerateUK, whose result is returned as this function's result.
        If moCurUK Is Nothing Then Throw New ApplicationException(vsFunction & " must be used inside .UNIQUEKEYS or .PRIMARYKEY")
        vsFunction = Mid(vsFunction, 5)
        Return moCurUK.GenerateUK(voContextElement, voContextVarDef, vsFunction, vcolScripts, voScript)

      Else
        ' Any name not handled above returns False instead of raising, which leaves it to other
        ' handlers.
        Return False
      End If

    Catch ex As Exception
      LogAndThrow(ex)
    Finally
      loTableInfo.GenerateFor.ResetWarningScript()
    End Try

    ' Reaching this point means the function was recognized and generated.
    Return True
  End Function

  ' ------------------------------------------------------------
  Private Function poGetPrimaryKey() As UniqueConstraint
    Dim loConstraint As Constraint

    ' The table's constraints are scanned, and the first unique constraint marked as the primary
    ' key is returned. A table without one gives Nothing.
    For Each loConstraint In TableInfo.Table.Constraints
      If TypeOf loConstraint Is UniqueConstraint AndAlso _
         CType(loConstraint, UniqueConstraint).IsPrimaryKey Then _
        Return CType(loConstraint, UniqueConstraint)
    Next loConstraint

    Return Nothing
  End Function

  ' ---------- Members
  Private moTableInfo As DBTableInfo
  ''' <summary>
  ''' This is the current field for FIELD.* functions. It is set only while a FIELDS or FIELD body
  ''' runs and is Nothing otherwise.
  ''' </summary>
  Private moCurField As DataColumn = Nothing
  ''' <summary>
  ''' This is the 1-based position of moCurField in the table. ISFIRST, ISLAST and POSITION use it.
  ''' </summary>
  Private mnCurField As Integer
  ''' <summary>
  ''' This is the unique-key context used for KEY.* functions. UNIQUEKEYS and PRIMARYKEY replace it
  ''' and then restore it.
  ''' </summary>
  Private moCurUK As UKConstraint_Basics

  ''' <summary>
  ''' This is the index being visited by an INDEXES loop. It is paired with
  ''' TableInfo.CurrentIndexNo, which the INDEX.* functions check.
  ''' </summary>
  Private moCurIndex As DBTable.DataTableHelper.DBTableIndex = Nothing
  ''' <summary>
  ''' This is the column being visited by INDEX.COLUMNS. The INDEX.COLUMN.* functions require it to
  ''' be set.
  ''' </summary>
  Private moCurIndexCol As DataColumn = Nothing

End Class
