' Provides a script parser for System.Data foreign key constraints. FKConstraint is the parser the
' engine calls. FKConstraintInfo is the value object that supplies the constraint, the generation
' target and a column cursor. FKConstraint_Basics dispatches each function by name. On each
' Generate call the parser passes its current ConstraintInfo to a reused FKConstraint_Basics,
' which writes output for the functions it knows and returns False for the rest so the base parser
' handles them. COLUMNS steps the cursor on the shared info object, and the nested COLUMN.*
' functions read it. Option Compare Text makes every function-name comparison case-insensitive.
Option Compare Text

Imports System.Data
Imports FENVEVIK.VisualScribe.Engine

''' -----------------------------------------------------------------------------
''' Summary: The Base class for Foreign key constraint Parsers.
''' -----------------------------------------------------------------------------
<System.ComponentModel.Description("The Base class for Foreign key constraint Parsers.")> _
Public MustInherit Class FKConstraint
  Inherits DalnoRexParser


#Region " Members "

  ''' <summary>
  ''' Created on the first Generate call and reused afterwards; its ConstraintInfo field is
  ''' reassigned on every call, so it carries no constraint between calls.
  ''' </summary>
  Dim moFKBasics As FKConstraint_Basics

#End Region


  ''' -----------------------------------------------------------------------------
  ''' Summary: Returns the Parser value object.
  ''' -----------------------------------------------------------------------------
  <System.ComponentModel.Description("Returns the Parser value object.")> _
  Protected MustOverride Function ConstraintInfo() As FKConstraintInfo


  Public Overrides Function DesignDataObject() As Object

  End Function


  Public Overrides Function DisplayDataObject() As Object

  End Function

  Public Overrides Function EditDataObject() As Object

  End Function


  ''' -----------------------------------------------------------------------------
  ''' Summary: Gets the unique programmatic name of the Parser.
  ''' -----------------------------------------------------------------------------
  <System.ComponentModel.Description("Gets the unique programmatic name of the Parser.")> _
  Public Overrides Function NativeType() As String

    Return "FKC"

  End Function


  ''' -----------------------------------------------------------------------------
  ''' Summary: The User-readable name for the Data Type of the Parser.
  ''' -----------------------------------------------------------------------------
  <System.ComponentModel.Description("The User-readable name for the Data Type of the Parser.")> _
  Public Overrides Function DisplayName() As String

    Return "Foreign Key Constraint"

  End Function


  ''' -----------------------------------------------------------------------------
  ''' Summary: Returns a collection of ParserFunction objects that represent the allowable functions in the Input Script.
  ''' -----------------------------------------------------------------------------
  <System.ComponentModel.Description("Returns a collection of ParserFunction objects that represent the allowable functions in the Input Script.")> _
  Public Overloads Overrides Function FunctionName(<System.ComponentModel.Description("Provides a Script Template context to allow dynamic functions.")> Optional ByVal voContextTemplate As ScriptTemplate = Nothing) As Collection

    ' Starts from the base parser's list and appends the key functions with no prefix and without
    ' the four join functions, so FULLINNERJOIN and the others are not advertised here, though
    ' FKConstraint_Basics.Generate still answers them.
    FunctionName = MyBase.FunctionName(voContextTemplate)

    FKConstraint_Basics.AddScriptFunctions(FunctionName, "", False)

  End Function

  ''' -----------------------------------------------------------------------------
  ''' Summary: Generates the Output Script for a single function.
  ''' -----------------------------------------------------------------------------
  <System.ComponentModel.Description("Generates the Output Script for a single function.")> _
  Public Overrides Sub Generate(<System.ComponentModel.Description("The context in which the Generation is to take place.")> ByVal voContextElement As VisualScribe.Engine.Element, <System.ComponentModel.Description("The Property or Node that identifies the current Parser.")> ByVal voContextVarDef As VisualScribe.Engine.VarDefinition, <System.ComponentModel.Description("The function to be generated.  May or may not be one of the functions from .FunctionName.")> ByVal vsFunction As String, <System.ComponentModel.Description("The collection of XMLNodes that represent inner scripts of the function.")> ByVal vcolScripts As Collection, <System.ComponentModel.Description("The target Output Script.")> ByVal voScript As VisualScribe.Engine.ScriptOutput)

    If moFKBasics Is Nothing Then
      moFKBasics = New FKConstraint_Basics()
    End If

    ' Refreshed before every dispatch because the helper reads the constraint, the generation
    ' target and the column cursor only through this object; a stale value would generate against
    ' the wrong constraint.
    moFKBasics.ConstraintInfo = ConstraintInfo()

    ' False means the name matched none of the foreign key functions, so generation falls back to
    ' the inherited parser functions; True means output was already written and nothing else runs.
    If Not moFKBasics.Generate(voContextElement, voContextVarDef, vsFunction, vcolScripts, voScript) Then
      MyBase.Generate(voContextElement, voContextVarDef, vsFunction, vcolScripts, voScript)
    End If

  End Sub

End Class

''' -----------------------------------------------------------------------------
''' Summary: The base class for Parser value classes for Foreign key constraint parsers.
''' -----------------------------------------------------------------------------
<System.ComponentModel.Description("The base class for Parser value classes for Foreign key constraint parsers.")> _
Public MustInherit Class FKConstraintInfo
  Inherits ParserValueObject


#Region " Members "

  ''' <summary>
  ''' -1 means no COLUMNS loop is active, and COLUMN.* functions raise a script error while it holds
  ''' that value; inside a loop it is the zero-based index used for both Columns and RelatedColumns.
  ''' </summary>
  Dim mnCurrentFKCol As Integer = -1

#End Region


  ''' -----------------------------------------------------------------------------
  ''' Summary: Returns the item that specifies which database to generate for.
  ''' -----------------------------------------------------------------------------
  <System.ComponentModel.Description("Returns the item that specifies which database to generate for.")> _
  Public MustOverride Function GenerateFor() As GenerateForInfo

  ''' -----------------------------------------------------------------------------
  ''' Summary: Returns the foreign key constraint.
  ''' -----------------------------------------------------------------------------
  <System.ComponentModel.Description("Returns the foreign key constraint.")> _
  Public MustOverride ReadOnly Property Constraint() As ForeignKeyConstraint

  ''' -----------------------------------------------------------------------------
  ''' Summary: Creates a new instance of the class
  ''' -----------------------------------------------------------------------------
  <System.ComponentModel.Description("Creates a new instance of the class")> _
  Public Sub New(<System.ComponentModel.Description("The Element to which this Value belongs")> ByVal voBelongsToElement As VisualScribe.Engine.Element, <System.ComponentModel.Description("The Property VarDefinition to which this Value belongs (Property Nodes only)")> Optional ByVal voPropertyVarDef As VisualScribe.Engine.VarDefinition = Nothing)

    MyBase.New(voBelongsToElement, voPropertyVarDef)

  End Sub

  ''' <summary>
  ''' Written only by the COLUMNS loop in FKConstraint_Basics, which saves the old value and
  ''' restores it afterwards, so a nested loop leaves the outer loop's index intact.
  ''' </summary>
  Friend Property CurrentFKCol() As Integer
    Get
      Return mnCurrentFKCol
    End Get
    Set(ByVal value As Integer)
      mnCurrentFKCol = value
    End Set
  End Property

End Class

''' <summary>
''' Holds the function list and the dispatch logic for foreign key functions; ConstraintInfo must be
''' set before Generate is called, because Generate reads it on its first lines.
''' </summary>
Friend Class FKConstraint_Basics

  Public ConstraintInfo As FKConstraintInfo

  ''' <summary>
  ''' vsPrefix is prepended to every name, so a prefix of "FK." yields "FK.KEYNAME" and
  ''' "FK.COLUMN.COLNAME"; Generate itself compares against the unprefixed names.
  ''' </summary>
  Shared Sub AddScriptFunctions(ByVal vcolFns As Collection, ByVal vsPrefix As String, ByVal vbIncludeJoinInfo As Boolean)

    With vcolFns

      .Add(New ParserFunction(vsPrefix & "KEYNAME", "The SQL formatted name of the current Foreign Key"))
      .Add(New ParserFunction(vsPrefix & "KEYNAMERAW", "The raw name of the current Foreign Key"))
      .Add(New ParserFunction(vsPrefix & "TABLENAME", "The child table name of the current Foreign Key"))
      .Add(New ParserFunction(vsPrefix & "TABLENAMERAW", "The raw child table name of the current Foreign Key"))
      .Add(New ParserFunction(vsPrefix & "COLUMNS", "Loops through the columns of the current Foreign Key"))
      .Add(New ParserFunction(vsPrefix & "COLUMNLIST", "Comma separated list of child columns in the current foreign key"))
      .Add(New ParserFunction(vsPrefix & "COLUMNCOUNT", "Returns the number of column pairs in the current Foreign Key"))
      .Add(New ParserFunction(vsPrefix & "COLUMN.COLNAME", "The name of the current child column of the current Foreign Key"))
      .Add(New ParserFunction(vsPrefix & "COLUMN.COLNAMERAW", "The raw name of the current child column of the current Foreign Key"))
      .Add(New ParserFunction(vsPrefix & "COLUMN.COLNAMEQUALIFIED", "The qualfied name of the current child column of the current Foreign Key"))
      .Add(New ParserFunction(vsPrefix & "COLUMN.ISLAST", "True if this is the last column pair in the current Foreign Key"))
      .Add(New ParserFunction(vsPrefix & "COLUMN.ISFIRST", "True if this is the first column pair in the current Foreign Key"))
      .Add(New ParserFunction(vsPrefix & "COLUMN.RELATEDCOLNAME", "The name of the current parent column of the current Foreign Key"))
      .Add(New ParserFunction(vsPrefix & "COLUMN.RELATEDCOLNAMERAW", "The name of the current parent column of the current Foreign Key"))
      .Add(New ParserFunction(vsPrefix & "COLUMN.RELATEDCOLNAMEQUALIFIED", "The qualfied name of the current parent column of the current Foreign Key"))
      .Add(New ParserFunction(vsPrefix & "RELATEDTABLENAME", "The parent table name of the current Foreign Key"))
      .Add(New ParserFunction(vsPrefix & "RELATEDTABLENAMERAW", "The raw parent table name of the current Foreign Key"))
      .Add(New ParserFunction(vsPrefix & "RELATEDCOLUMNLIST", "Comma separated list of parent columns in the current foreign key"))

      ' The join functions are listed only on request; FKConstraint passes False.
      If vbIncludeJoinInfo Then
        .Add(New ParserFunction(vsPrefix & "FULLINNERJOIN", "True if the join is a full inner join"))
        .Add(New ParserFunction(vsPrefix & "FULLOUTERJOIN", "True if the join is a full outer join"))
        .Add(New ParserFunction(vsPrefix & "TABLEISINNER", "True if the Child Table is joined as an INNER join"))
        .Add(New ParserFunction(vsPrefix & "RELATEDTABLEISINNER", "True if the Related Table is joined as an INNER join"))

      End If

    End With

  End Sub

  ''' -----------------------------------------------------------------------------
  ''' Summary: Generates the Output Script for a single function.
  ''' -----------------------------------------------------------------------------
  <System.ComponentModel.Description("Generates the Output Script for a single function.")> _
  Public Function Generate(<System.ComponentModel.Description("The context in which the Generation is to take place.")> ByVal voContextElement As VisualScribe.Engine.Element, <System.ComponentModel.Description("The Property or Node that identifies the current Parser.")> ByVal voContextVarDef As VisualScribe.Engine.VarDefinition, <System.ComponentModel.Description("The function to be generated.  May or may not be one of the functions from .FunctionName.")> ByVal vsFunction As String, <System.ComponentModel.Description("The collection of XMLNodes that represent inner scripts of the function.")> ByVal vcolScripts As Collection, <System.ComponentModel.Description("The target Output Script.")> ByVal voScript As VisualScribe.Engine.ScriptOutput) As Boolean

    ' Set only when the name falls through every case; the result is its negation.
    Dim lbNotHandled As Boolean = False

    ' Read once and used by every case except the join cases, which read ConstraintInfo.Constraint
    ' again.
    Dim voFK As ForeignKeyConstraint = ConstraintInfo.Constraint
    ' Warnings raised while this function generates are routed to the target script; the Finally
    ' block resets this whether generation returns or throws.
    ConstraintInfo.GenerateFor.SetWarningScript(voScript)

    Try
      With voScript
        Select Case vsFunction

          Case "KEYNAME"

            Dim vsName As String = voFK.ConstraintName

            ' The result of the formatting call is discarded, and vsName is what gets written,
            ' formatted as a constraint name for the target server.
            ConstraintInfo.GenerateFor.ServerManager.GetSQLFormattedFieldName(vsName, DBServerGenHandler.ItemType.ConstraintName)

            voScript.ScriptWrite(vsName)

          Case "KEYNAMERAW"

            Dim vsName As String = voFK.ConstraintName

            voScript.ScriptWrite(vsName)

          Case "TABLENAME"

            ' Wraps the child DataTable so the server manager can apply its table-name formatting;
            ' the RAW variant writes the helper's TableName unformatted.
            Dim voTableInfo As New DBTable.DataTableHelper(voFK.Table)

            voScript.ScriptWrite(ConstraintInfo.GenerateFor.ServerManager.GetSQLFormattedTableName(voTableInfo))

          Case "TABLENAMERAW"

            Dim voTableInfo As New DBTable.DataTableHelper(voFK.Table)

            voScript.ScriptWrite(voTableInfo.TableName)

          Case "RELATEDTABLENAME"

            Dim voTableInfo As New DBTable.DataTableHelper(voFK.RelatedTable)

            voScript.ScriptWrite(ConstraintInfo.GenerateFor.ServerManager.GetSQLFormattedTableName(voTableInfo))

          Case "RELATEDTABLENAMERAW"

            Dim voTableInfo As New DBTable.DataTableHelper(voFK.RelatedTable)

            voScript.ScriptWrite(voTableInfo.TableName)

          Case "COLUMNS"

            ' COLUMNS takes exactly one inner script, the body that is generated once per column
            ' pair.
            If vcolScripts.Count <> 1 Then
              .ScriptError(".COLUMNS must contain exactly one parameter")
            End If

            With ConstraintInfo
              ' Saved so that a nested COLUMNS loop, or an exception in the body, returns the
              ' cursor to the enclosing value through the Finally block.
              Dim vnSavedFK As Integer = .CurrentFKCol
              Dim vnFK As Integer

              Try
                ' GetUpperBound(0) is the last zero-based index; for three columns the body runs
                ' with CurrentFKCol set to 0, 1 and 2, and for an empty array (upper bound -1) it
                ' does not run.
                For vnFK = 0 To voFK.Columns.GetUpperBound(0)

                  .CurrentFKCol = vnFK

                  ' The body is generated in the current element's context, so any COLUMN.* call
                  ' inside it resolves against the index set just above.
                  voContextElement.GenerateScript(CType(vcolScripts(1), Xml.XmlNode))

                Next
              Catch Ex As Exception
                LogAndThrow(Ex)
              Finally
                .CurrentFKCol = vnSavedFK
              End Try
            End With

          Case "COLUMNLIST"

            If vcolScripts.Count <> 0 Then
              .ScriptError(".COLUMNLIST must not contain any parameters")
            End If

            With ConstraintInfo

              ' Builds a comma-plus-space list of formatted child column names; for columns A and
              ' B it writes "A, B", because the separator is skipped only at index 0.
              Dim vsList As String = "", vnFK As Integer, vsCol As String

              For vnFK = 0 To voFK.Columns.GetUpperBound(0)

                vsCol = voFK.Columns(vnFK).ColumnName
                .GenerateFor.ServerManager.GetSQLFormattedFieldName(vsCol, DBServerGenHandler.ItemType.FieldName)

                vsList = vsList & IIf(vnFK = 0, "", ", ") & vsCol

              Next

              voScript.ScriptWrite(vsList)

            End With

          Case "RELATEDCOLUMNLIST"

            If vcolScripts.Count <> 0 Then
              .ScriptError(".RELATEDCOLUMNLIST must not contain any parameters")
            End If

            With ConstraintInfo

              Dim vsList As String = "", vnFK As Integer, vsCol As String

              ' The loop is bounded by Columns while it indexes RelatedColumns; a
              ' ForeignKeyConstraint holds equal-length child and parent arrays, so each index
              ' pairs a child column with its parent column.
              For vnFK = 0 To voFK.Columns.GetUpperBound(0)

                vsCol = voFK.RelatedColumns(vnFK).ColumnName
                .GenerateFor.ServerManager.GetSQLFormattedFieldName(vsCol, DBServerGenHandler.ItemType.FieldName)

                vsList = vsList & IIf(vnFK = 0, "", ", ") & vsCol

              Next

              voScript.ScriptWrite(vsList)

            End With

          Case "COLUMNCOUNT"

            ' The count is the upper bound plus one; three columns give 2 + 1 = 3.
            voScript.ScriptWrite(voFK.Columns.GetUpperBound(0) + 1)

          Case "FULLINNERJOIN"

            ' True only when both the child and the parent are inner.
            voScript.ScriptWrite(ForeignKeyJoinExtensions.ChildIsInner(ConstraintInfo.Constraint) And ForeignKeyJoinExtensions.ParentIsInner(ConstraintInfo.Constraint))

          Case "FULLOUTERJOIN"

            ' Not binds tighter than And in Visual Basic, so this is true only when neither side
            ' is inner; a mixed join makes both FULLINNERJOIN and FULLOUTERJOIN false.
            voScript.ScriptWrite(Not ForeignKeyJoinExtensions.ChildIsInner(ConstraintInfo.Constraint) And Not ForeignKeyJoinExtensions.ParentIsInner(ConstraintInfo.Constraint))

          Case "TABLEISINNER"

            voScript.ScriptWrite(ForeignKeyJoinExtensions.ChildIsInner(ConstraintInfo.Constraint))

          Case "RELATEDTABLEISINNER"

            voScript.ScriptWrite(ForeignKeyJoinExtensions.ParentIsInner(ConstraintInfo.Constraint))

          Case Else

            With ConstraintInfo

              ' The prefix test is case-insensitive under Option Compare Text, and Mid from
              ' position 8 drops the seven-character prefix, so "COLUMN.ISLAST" becomes "ISLAST".
              If Left(vsFunction, 7) = "COLUMN." Then

                ' A COLUMN.* call outside a COLUMNS loop still finds the cursor at its initial -1.
                If .CurrentFKCol = -1 Then
                  voScript.ScriptError(".COLUMN must be used inside a .COLUMNS loop")
                End If

                Dim vsSub As String = Mid(vsFunction, 8)

                Select Case vsSub

                  Case "COLNAME"

                    Dim vsCol As String = voFK.Columns(.CurrentFKCol).ColumnName

                    .GenerateFor.ServerManager.GetSQLFormattedFieldName(vsCol, DBServerGenHandler.ItemType.FieldName)

                    voScript.ScriptWrite(vsCol)

                  Case "COLNAMEQUALIFIED"

                    Dim vsCol As String = voFK.Columns(.CurrentFKCol).ColumnName
                    ' Uses the table that owns the column, not voFK.Table, when qualifying the
                    ' name.
                    Dim voTable As New DBTable.DataTableHelper(voFK.Columns(.CurrentFKCol).Table)

                    voScript.ScriptWrite(.GenerateFor.ServerManager.GetSQLFormattedQualifiedFieldName(voTable, vsCol))

                  Case "COLNAMERAW"

                    Dim vsCol As String = voFK.Columns(.CurrentFKCol).ColumnName

                    voScript.ScriptWrite(vsCol)

                  Case "RELATEDCOLNAME"

                    Dim vsCol As String = voFK.RelatedColumns(.CurrentFKCol).ColumnName

                    .GenerateFor.ServerManager.GetSQLFormattedFieldName(vsCol, DBServerGenHandler.ItemType.FieldName)

                    voScript.ScriptWrite(vsCol)

                  Case "RELATEDCOLNAMEQUALIFIED"

                    Dim vsCol As String = voFK.RelatedColumns(.CurrentFKCol).ColumnName
                    Dim voTable As New DBTable.DataTableHelper(voFK.RelatedColumns(.CurrentFKCol).Table)

                    voScript.ScriptWrite(.GenerateFor.ServerManager.GetSQLFormattedQualifiedFieldName(voTable, vsCol))

                  Case "RELATEDCOLNAMERAW"

                    Dim vsCol As String = voFK.RelatedColumns(.CurrentFKCol).ColumnName

                    voScript.ScriptWrite(vsCol)

                  Case "ISFIRST"

                    ' Index 0 is first; for a single-column key, ISFIRST and ISLAST are both true.
                    voScript.ScriptWrite(.CurrentFKCol = 0)

                  Case "ISLAST"

                    ' Compared with the last index of Columns; for three columns only index 2 is
                    ' last.
                    voScript.ScriptWrite(.CurrentFKCol = voFK.Columns.GetUpperBound(0))

                  Case Else
                    ' A name with the COLUMN. prefix but an unknown suffix is left to the base
                    ' parser, just like a name without the prefix.
                    lbNotHandled = True
                End Select

              Else
                lbNotHandled = True
              End If

            End With

        End Select

        ' True tells FKConstraint the output is done and that the base Generate must not run.
        Return Not lbNotHandled

      End With
    Catch Ex As Exception
      ' Errors from any case, including those raised by the COLUMNS body, go through LogAndThrow.
      LogAndThrow(Ex)
    Finally
      ConstraintInfo.GenerateFor.ResetWarningScript()
    End Try

  End Function

End Class
