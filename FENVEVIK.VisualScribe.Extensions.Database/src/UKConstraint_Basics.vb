' Provides the script functions for a unique-key constraint. AddScriptFunctions registers their
' names and descriptions, and GenerateUK evaluates one call against the UniqueConstraint held in
' the shared UConstraintInfo. The COLUMN.* functions read CurrentUKCol, which the COLUMNS loop
' sets for each column while it runs the inner script and restores afterwards. GenerateUK returns
' False only for names it does not recognise, and it attaches a warning script for the length of
' each call. Option Compare Text makes function-name matching case-insensitive.
Option Compare Text

Imports System.ComponentModel
Imports System.Data
Imports FENVEVIK.VisualScribe.Engine
Imports FENVEVIK.VisualScribe.Extensions

Friend Class UKConstraint_Basics

#Region " Script Function Generation "

	''' <summary>
	''' AddColumnFunctions also adds a COLUMNLIST entry, so this name appears twice in vcolFns.
	''' </summary>
	Public Shared Sub AddScriptFunctions(vcolFns As Collection, vsPrefix As String)
		With vcolFns
        .Add(New ParserFunction(vsPrefix & "KEYNAME", "The SQL formatted name of the unique Key"))
        .Add(New ParserFunction(vsPrefix & "KEYNAMERAW", "The raw name of the unique Key"))

        .Add(New ParserFunction(vsPrefix & "TABLENAME", "The child table name of the unique Key"))
        .Add(New ParserFunction(vsPrefix & "TABLENAMERAW", "The raw child table name of the unique Key"))

        .Add(New ParserFunction(vsPrefix & "COLUMNS", "Loops through the columns of the unique Key"))
        .Add(New ParserFunction(vsPrefix & "COLUMNLIST", "Comma separated list of columns in the unique key"))

        AddColumnFunctions(vcolFns, vsPrefix, "unique key")
        End With
    End Sub

    ''' <summary>
    ''' vsWhat is used only in the description text. Each name is vsPrefix followed by a fixed
    ''' suffix; for example, prefix "UK." gives "UK.COLUMN.ISLAST".
    ''' </summary>
    Public Shared Sub AddColumnFunctions(vcolFns As Collection, vsPrefix As String, ByVal vsWhat As String)
        With vcolFns
            .Add(New ParserFunction(vsPrefix & "COLUMNLIST", "Comma separated list of columns in the " & vsWhat))
            .Add(New ParserFunction(vsPrefix & "COLUMNCOUNT", "Returns the number of column pairs in the  " & vsWhat))

            .Add(New ParserFunction(vsPrefix & "COLUMN.COLNAME", "The name of the current column of the current  " & vsWhat))
            .Add(New ParserFunction(vsPrefix & "COLUMN.COLNAMERAW", "The raw name of the current column of the current  " & vsWhat))
            .Add(New ParserFunction(vsPrefix & "COLUMN.COLNAMEQUALIFIED", "The qualfied name of the current child column of the current " & vsWhat))
            .Add(New ParserFunction(vsPrefix & "COLUMN.ISLAST", "True if this is the last column in the current " & vsWhat))
            .Add(New ParserFunction(vsPrefix & "COLUMN.ISFIRST", "True if this is the first column in the current  " & vsWhat))
        End With
    End Sub

    ''' <summary>
    ''' GenerateUK both reads the constraint from this info object and moves its CurrentUKCol column
    ''' cursor.
    ''' </summary>
    Public Sub New(ByVal voInfo As UConstraintInfo)
        ConstraintInfo = voInfo
    End Sub

    <Description("Generates the Output Script for a single function.")> _
    Public Function GenerateUK( _
        <Description("The context in which the Generation is to take place.")> ByVal voContextElement As FENVEVIK.VisualScribe.Engine.Element, _
        <Description("The Property or Node that identifies the current Parser.")> ByVal voContextVarDef As FENVEVIK.VisualScribe.Engine.VarDefinition, _
        <Description("The function to be generated.  May or may not be one of the functions from .FunctionName.")> ByVal vsFunction As String, _
        <Description("The collection of XMLNodes that represent inner scripts of the function.")> ByVal vcolScripts As Collection, _
        <Description("The target Output Script.")> ByVal voScript As FENVEVIK.VisualScribe.Engine.ScriptOutput) As Boolean

        Dim vbInvalidFunction As Boolean = False
        ' Warnings raised during this call go to voScript until the outer Finally resets the
        ' warning script.
        ConstraintInfo.GenerateFor().SetWarningScript(voScript)
        Dim uc As UniqueConstraint = ConstraintInfo.Constraint
        Try
            ' Every function here needs a constraint, so this check runs before any function is
            ' dispatched.
            If uc Is Nothing Then voScript.ScriptError("This function is only valid inside the .UNIQUEKEYS or .PRIMARYKEY loop of the related table.")
            Try
                Select Case vsFunction
                    Case "KEYNAME"
                        Dim strKeyName As String = uc.ConstraintName
                        ' The name written below is the same variable passed to the formatter, so
                        ' the formatted result is expected to come back through that argument;
                        ' COLUMNLIST and COLNAME work the same way.
                        ConstraintInfo.GenerateFor().ServerManager().GetSQLFormattedFieldName(strKeyName, DBServerGenHandler.ItemType.ConstraintName)
                        voScript.ScriptWrite(Strkeyname) 

                    Case "KEYNAMERAW"
                        voScript.ScriptWrite(uc.ConstraintName)

                    Case "TABLENAME"
                        Dim helper As New DBTable.DataTableHelper(uc.Table)
                        voScript.ScriptWrite(ConstraintInfo.GenerateFor().ServerManager().GetSQLFormattedTableName(helper))

                    Case "TABLENAMERAW"
                        Dim helper As New DBTable.DataTableHelper(uc.Table)
                        voScript.ScriptWrite(helper.TableName)

                    Case "COLUMNS"
                        ' The single inner script is run once for each key column.
                        If vcolScripts.Count <> 1 Then
                            voScript.ScriptError(".COLUMNS must contain exactly one parameter")
                        End If
                        With ConstraintInfo
                            ' The previous index is saved so that an enclosing COLUMNS loop keeps
                            ' its position, and Finally restores it even when generation throws.
                            Dim iUndoInfo As Integer = .CurrentUKCol
                            Try
                                Dim i As Integer
                                ' Columns is zero-based, so three columns set CurrentUKCol to 0, 1
                                ' and 2 in turn.
                                For i = 0 To uc.Columns.GetUpperBound(0)
                                    .CurrentUKCol = i
                                    voContextElement.GenerateScript(vcolScripts(1))
                                Next
                            Catch ex As Exception
                                LogAndThrow(ex)
                            Finally
                                .CurrentUKCol = iUndoInfo
                            End Try
                        End With

                    Case "COLUMNLIST"
                        If vcolScripts.Count <> 0 Then
                            voScript.ScriptError(".COLUMNLIST must not contain any parameters")
                        End If
                        With ConstraintInfo
                            Dim strColumns As String = ""
                            Dim iLokal As Integer
                            For iLokal = 0 To uc.Columns.GetUpperBound(0)
                                Dim strKeyColumn As String = uc.Columns(iLokal).ColumnName
                                .GenerateFor().ServerManager().GetSQLFormattedFieldName(strKeyColumn, DBServerGenHandler.ItemType.FieldName)
                                ' Columns A and B produce "A, B", with each name formatted first.
                                strColumns += IIf(iLokal = 0, "", ", ") & strKeyColumn
                            Next

                            voScript.ScriptWrite(strColumns)
                        End With

                    Case "COLUMNCOUNT"
                        ' The upper bound plus one equals the number of columns.
                        voScript.ScriptWrite(uc.Columns.GetUpperBound(0) + 1)

                    Case Else
                        'handle the [COLUMN] requests
                        If Left(vsFunction, 7) = "COLUMN." Then
                            ' A CurrentUKCol of -1 is treated as being outside any COLUMNS loop.
                            If ConstraintInfo.CurrentUKCol = -1 Then voScript.ScriptError(".COLUMN must be used inside a .COLUMNS loop")

                            ' Taking the text from position 8 strips the "COLUMN." prefix, so
                            ' "COLUMN.ISLAST" becomes "ISLAST".
                            Select Case Mid(vsFunction, 8)
                                Case "COLNAMERAW"
                                    voScript.ScriptWrite(uc.Columns(ConstraintInfo.CurrentUKCol).ColumnName)

                                Case "COLNAME"
                                    Dim strColumnName As String = uc.Columns(ConstraintInfo.CurrentUKCol).ColumnName
                                    ConstraintInfo.GenerateFor().ServerManager().GetSQLFormattedFieldName(strColumnName, DBServerGenHandler.ItemType.FieldName)
                                    voScript.ScriptWrite(strColumnName)

                                Case "COLNAMEQUALIFIED"
                                    ' The qualified name is built from the column's own table
                                    ' together with the column name.
                                    With uc.Columns(ConstraintInfo.CurrentUKCol)

                                        Dim strColumnName As String = .ColumnName
                                        Dim helper As New DBTable.DataTableHelper(.Table)
                                        Dim strQualifiedName As String = ConstraintInfo.GenerateFor().ServerManager().GetSQLFormattedQualifiedFieldName(helper, strColumnName)
                                        voScript.ScriptWrite(strQualifiedName)

                                    End With

                                Case "ISFIRST"
                                    voScript.ScriptWrite(ConstraintInfo.CurrentUKCol = 0)

                                Case "ISLAST"
                                    ' With a single column, ISFIRST and ISLAST are both true.
                                    voScript.ScriptWrite(ConstraintInfo.CurrentUKCol = uc.Columns.GetUpperBound(0))

                                Case Else
                                    vbInvalidFunction = True

                            End Select

                        Else
                            vbInvalidFunction = True

                        End If

                        ' Only the default branch returns here, with False for an unknown name;
                        ' the Finally block still resets the warning script.
                        Return Not vbInvalidFunction

                End Select

            Catch ex As Exception
                LogAndThrow(ex)
            End Try

        Finally
            ConstraintInfo.GenerateFor().ResetWarningScript()
        End Try

        ' Every function that was handled ends up returning True.
        Return True
    End Function
#End Region

    ''' <summary>
    ''' This field is set by the constructor and holds the column cursor that COLUMNS and COLUMN.*
    ''' share.
    ''' </summary>
    Public ConstraintInfo As UConstraintInfo
End Class
