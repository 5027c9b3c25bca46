' Expands the 'Where Clause' script functions into generated output. AddScriptFunctions registers
' the function names under a caller-given prefix, and Generate handles each name and returns False
' for names it does not own. Whole-clause and list functions pass straight to
' WhereInfo.WhereString. The loop functions ORs, ANDs and FIELDSUNUSED run their one inner script
' once per item, and they publish the current OR index, current field and loop kind in instance
' fields so that nested FIELD*, LASTAND and LASTITEM calls can read them. Each loop saves those
' fields before it starts and restores them in Finally, so loops can nest. The list of unused
' fields is built once and then cached.
Option Compare Text

Imports System.ComponentModel
Imports FENVEVIK.VisualScribe.Extensions
Imports FENVEVIK.VisualScribe.Engine

Friend Class WhereClause_Basics

    ''' <summary>
    ''' Holds the current OR row, counting from 1 up to CriteriaCount. Outside an ORs loop it is -1,
    ''' and ANDs and LASTITEM test for that value.
    ''' </summary>
    Private mnOrCount As Integer = -1
    ''' <summary>
    ''' Holds the field being visited by an ANDs or FIELDSUNUSED loop, and it is the subject of
    ''' every FIELD* function.
    ''' </summary>
    Private moCurField As WhereClauseInfo.Field
    ' Indicates if we are in an AND loop, and processing each field
    Private mnCurrentFieldLoop As CurrentLoop = CurrentLoop.None
    ''' <summary>
    ''' Lets the shared field functions tell whether moCurField came from an ANDs loop, from a
    ''' FIELDSUNUSED loop, or from no loop.
    ''' </summary>
    Private Enum CurrentLoop As Integer
        None
        AndLoop
        NotSelectedLoop
    End Enum
    ''' <summary>
    ''' Holds the fields that have criteria in the current OR row, in visiting order. LASTAND
    ''' compares the current field against the last one.
    ''' </summary>
    Private mcolAndFields As Collection
    ''' <summary>
    ''' Built lazily by pInitFieldsNotUsed and kept for the life of this instance, so later changes
    ''' to the criteria are not reflected.
    ''' </summary>
    Private mcolFieldsNotUsed As Collection
    Public WhereInfo As WhereClauseInfo

    Public Sub New(ByVal voInfo As WhereClauseInfo)
        WhereInfo = voInfo
    End Sub

    ''' <summary>
    ''' The names registered here must match the Case labels in Generate, and the prefix is added
    ''' only for registration.
    ''' </summary>
    Public Shared Sub AddScriptFunctions(ByVal vcolFns As Collection, ByVal vsPrefix As String)
        With vcolFns
            .Add(New ParserFunction(vsPrefix & "WHERECLAUSE", "The full 'Where' clause"))
            .Add(New ParserFunction(vsPrefix & "WHERECLAUSEQUALIFIED", "The full 'Where' clause, with qualified fields"))
            .Add(New ParserFunction(vsPrefix & "FIELDLISTNOCRITERIA", _
                "Qualified list of fields not used in the criteria"))

            .Add(New ParserFunction(vsPrefix & "HAVINGCLAUSE", "The full 'Having' clause"))
            .Add(New ParserFunction(vsPrefix & "HAVINGCLAUSEQUALIFIED", "The full 'Having' clause, with qualified fields"))
            .Add(New ParserFunction(vsPrefix & "HAVINGCLAUSEALIAS", "The full 'Having' clause, using aliases if where specified"))
            .Add(New ParserFunction(vsPrefix & "FIELDLISTNOHAVING", _
                "Qualified list of fields not used in the 'Having' clause"))

            .Add(New ParserFunction(vsPrefix & "SETCLAUSE", "The clause as used in a 'Set' statement"))
            .Add(New ParserFunction(vsPrefix & "SETCLAUSEQUALIFIED", _
            "The clause as used in a 'Set' statement with qualified field names"))

            .Add(New ParserFunction(vsPrefix & "ORs", "Loop through each statement seperated by 'OR'"))
            .Add(New ParserFunction(vsPrefix & "ANDs", "Loop through each statement seperated by 'AND'"))
            .Add(New ParserFunction(vsPrefix & "LASTITEM", _
               "True if we are at the last 'OR' in the 'OR' loop, or last field in the 'FIELDSUNUSED' loop"))
            .Add(New ParserFunction(vsPrefix & "LASTAND", "True if we are at the last 'AND' in the 'AND' loop"))

            .Add(New ParserFunction(vsPrefix & "FIELDNAME", "The name of the current field"))
            .Add(New ParserFunction(vsPrefix & "FIELDNAMEQUALIFIED", "The qualified name of the current field"))
            .Add(New ParserFunction(vsPrefix & "FIELDNAMERAW", "The raw name of the current field"))
            .Add(New ParserFunction(vsPrefix & "FIELDTABLE", "The table of the current field"))
            .Add(New ParserFunction(vsPrefix & "FIELDHASTABLE", "True if the field is a regular field associated with a table."))
            .Add(New ParserFunction(vsPrefix & "FIELDRAWTABLE", "The raw table of the current field"))
            .Add(New ParserFunction(vsPrefix & "FIELDCRITERIA", "The criteria for the current field"))

            .Add(New ParserFunction(vsPrefix & "CLAUSEEXISTS", "True if any criteria has been set"))
            .Add(New ParserFunction(vsPrefix & "FIELDLIST", "Comma seperated list of fields involved with the criteria"))
            .Add(New ParserFunction(vsPrefix & "FIELDLISTQUALIFIED", "Comma seperated list of fully qualified fields involved with the criteria"))
            .Add(New ParserFunction(vsPrefix & "CRITERIALIST", "Comma seperated list of criteria involved"))
            .Add(New ParserFunction(vsPrefix & "FIELDSUNUSED", _
               "Loop through each field in the table(s) that are not used in any criteria"))
            .Add(New ParserFunction(vsPrefix & "CRITERIASETFORALL", "'True' if every field has criteria associated with it"))

            .Add(New ParserFunction(vsPrefix & "HAVINGEXISTS", "True if any 'Having' has been set"))
        End With
    End Sub

    <Description("Generates the Output Script for a single function.")> _
    Public Function Generate _
     ( _
                <Description("The context in which the Generation is to take place.")> _
                ByVal voContextElement As Element, _
                <Description("The Property or Node that identifies the current Parser.")> _
                ByVal voContextVarDef As VarDefinition, _
                <Description("The function to be generated.  May or may not be one of the functions from .FunctionName.")> _
                ByVal vsFunction As String, _
                <Description("The collection of XMLNodes that represent inner scripts of the function.")> _
                ByVal vcolScripts As Collection, _
                <Description("The target Output Script.")> _
                ByVal voScript As ScriptOutput _
    ) As Boolean

        ' The warning script is swapped in for the whole call and reset in Finally, even when
        ' generation throws.
        WhereInfo.GenerateFor.SetWarningScript(voScript)
        Try

            ' Under Option Compare Text these string cases match without regard to case, so "ors"
            ' selects the same branch as "ORs".
            Select Case vsFunction

                Case "HAVINGCLAUSE"
                    ' Across these calls, the third argument is True for the 'Having' variants and
                    ' False for the 'Where' and 'Set' ones. The first argument is True for whole
                    ' clauses and False for the list outputs further down.
                    voScript.ScriptWrite(WhereInfo.WhereString(True, WhereClauseInfo.OutputMode.WhereClause, True))

                Case "HAVINGCLAUSEQUALIFIED"
                    voScript.ScriptWrite(WhereInfo.WhereString(True, WhereClauseInfo.OutputMode.WhereClauseQualified, True))

                Case "HAVINGCLAUSEALIAS"
                    voScript.ScriptWrite(WhereInfo.WhereString(True, WhereClauseInfo.OutputMode.WhereClauseAlias, True))

                Case "WHERECLAUSE"
                    voScript.ScriptWrite(WhereInfo.WhereString(True, WhereClauseInfo.OutputMode.WhereClause, False))

                Case "WHERECLAUSEQUALIFIED"
                    voScript.ScriptWrite(WhereInfo.WhereString(True, WhereClauseInfo.OutputMode.WhereClauseQualified, False))

                Case "SETCLAUSE"
                    voScript.ScriptWrite(WhereInfo.WhereString(True, WhereClauseInfo.OutputMode.SetClause, False))

                Case "SETCLAUSEQUALIFIED"
                    voScript.ScriptWrite(WhereInfo.WhereString(True, WhereClauseInfo.OutputMode.SetClauseQualified, False))

                Case "CLAUSEEXISTS"
                    ' Writes a Boolean that is true when at least one criteria field exists.
                    voScript.ScriptWrite(WhereInfo.AllCriteriaFields.Count > 0)

                Case "HAVINGEXISTS"
                    voScript.ScriptWrite(WhereInfo.AllHavingFields.Count > 0)

                Case "CRITERIASETFORALL"
                    voScript.ScriptWrite(WhereInfo.CritSetForAll)

                Case "FIELDLIST"
                    voScript.ScriptWrite(WhereInfo.WhereString(False, WhereClauseInfo.OutputMode.FieldList, False))

                Case "CRITERIALIST"
                    voScript.ScriptWrite(WhereInfo.WhereString(False, WhereClauseInfo.OutputMode.ValuesList, False))

                Case "FIELDLISTQUALIFIED"
                    voScript.ScriptWrite(WhereInfo.WhereString(False, WhereClauseInfo.OutputMode.FieldListQual, False))

                Case "FIELDLISTNOCRITERIA"
                    voScript.ScriptWrite(WhereInfo.WhereString(False, WhereClauseInfo.OutputMode.NotUsed, False))

                Case "FIELDLISTNOHAVING"
                    voScript.ScriptWrite(WhereInfo.WhereString(False, WhereClauseInfo.OutputMode.NotUsed, True))

                Case "ORs", "ANDs", "FIELDSUNUSED"

                    ' Each loop body is the single inner script in vcolScripts, which is run once
                    ' per iteration.
                    If vcolScripts.Count <> 1 Then voScript.ScriptError(vsFunction & " requires exactly one script inside it")

                    Select Case vsFunction

                        Case "ORs"
                            ' The OR counter itself serves as the For variable, so nested calls
                            ' see the live index. For example, with CriteriaCount 3 the body runs
                            ' with mnOrCount at 1, 2 and 3, and then Finally restores the saved
                            ' value, which is -1 at top level, instead of leaving the post-loop
                            ' value of 4.
                            Dim nOrCount As Integer = mnOrCount

                            Try
                                For mnOrCount = 1 To WhereInfo.AllCriteriaFields.CriteriaCount
                                    voContextElement.GenerateScript(vcolScripts.Item(1))
                                Next
                            Catch oEx As Exception
                                LogAndThrow(oEx)
                            Finally
                                mnOrCount = nOrCount
                            End Try

                        Case "ANDs"

                            ' ANDs indexes each field's criteria by mnOrCount, so it needs an
                            ' enclosing ORs loop to have set it.
                            If mnOrCount = -1 Then
                                voScript.ScriptError("'ANDs' loop must be used inside an 'ORs' loop.")
                            End If

                            ' The outer loop state is saved so that an ANDs nested inside a
                            ' FIELDSUNUSED loop, or inside another ANDs, gets its own field and
                            ' list back afterwards.
                            Dim oSaveFld As WhereClauseInfo.Field = moCurField
                            Dim eCurrentFieldLoopSave As CurrentLoop = mnCurrentFieldLoop
                            Dim colAndFieldsSave As Collection = mcolAndFields

                            mcolAndFields = New Collection
                            mnCurrentFieldLoop = CurrentLoop.AndLoop

                            Try
                                ' We can have an 'AND' where data was missing from some sql originally.. 
                                For Each moCurField In WhereInfo.AllCriteriaFields
                                    ' A field may have no criteria for this OR row, either Nothing
                                    ' or an empty entry, and such a field is skipped. For example,
                                    ' with fields A, B and C where row 2 has criteria only on A
                                    ' and C, mcolAndFields becomes {A, C}.
                                    If moCurField.Criteria.Item(mnOrCount) IsNot Nothing AndAlso moCurField.Criteria.Item(mnOrCount).Count <> 0 Then
                                        ' Remember fields with criteria so we can work out which is the last
                                        mcolAndFields.Add(moCurField)
                                    End If
                                Next

                                ' The second pass runs the body only over the collected fields, so
                                ' LASTAND can be decided while it runs. In the A, C example,
                                ' LASTAND is True only while moCurField is C.
                                For Each moCurField In mcolAndFields
                                    voContextElement.GenerateScript(vcolScripts.Item(1))
                                Next
                            Catch oEx As Exception
                                LogAndThrow(oEx)
                            Finally
                                moCurField = oSaveFld
                                mnCurrentFieldLoop = eCurrentFieldLoopSave
                                mcolAndFields = colAndFieldsSave
                            End Try

                        Case "FIELDSUNUSED"
                            ' The unused list is built on first use and then reused, and it is not
                            ' replaced here, so only the field and the loop kind need saving.
                            pInitFieldsNotUsed()

                            Dim oSaveFld As WhereClauseInfo.Field = moCurField
                            Dim eCurrentFieldLoopSave As CurrentLoop = mnCurrentFieldLoop

                            mnCurrentFieldLoop = CurrentLoop.NotSelectedLoop

                            Try
                                For Each moCurField In mcolFieldsNotUsed
                                    voContextElement.GenerateScript(vcolScripts.Item(1))
                                Next
                            Catch oEx As Exception
                                LogAndThrow(oEx)
                            Finally
                                mnCurrentFieldLoop = eCurrentFieldLoopSave
                                moCurField = oSaveFld
                            End Try
                    End Select

                Case "LASTITEM"
                    If mnCurrentFieldLoop = CurrentLoop.NotSelectedLoop Then
                        ' The Collection is 1-based, so Item(Count) is the last unused field. The
                        ' comparison is by reference.
                        voScript.ScriptWrite(moCurField Is mcolFieldsNotUsed.Item(mcolFieldsNotUsed.Count))
                    Else
                        ' Outside a FIELDSUNUSED loop, which includes inside an ANDs loop,
                        ' LASTITEM reports whether the enclosing ORs loop is on its final row.
                        If mnOrCount > 0 Then
                            voScript.ScriptWrite(mnOrCount = WhereInfo.AllCriteriaFields.CriteriaCount)
                        Else
                            voScript.ScriptError(vsFunction & " must be used inside an 'ORs' or 'FIELDSUNUSED' loop.")
                        End If
                    End If

                Case "LASTAND", _
                     "FIELDNAME", "FIELDNAMERAW", "FIELDCRITERIA", _
                     "FIELDTABLE", "FIELDRAWTABLE", "FIELDHASTABLE", _
                     "FIELDNAMEQUALIFIED"

                    ' Every field function reads moCurField, which only an ANDs or FIELDSUNUSED
                    ' loop sets.
                    If mnCurrentFieldLoop = CurrentLoop.None Then
                        voScript.ScriptError(vsFunction & " must be used inside an 'ANDs' or 'FIELDSUNUSED' loop.")
                    End If

                    Select Case vsFunction

                        ' These two functions depend on mcolAndFields and on the current OR row,
                        ' and a FIELDSUNUSED loop provides neither.
                        Case "LASTAND", "FIELDCRITERIA"
                            If mnCurrentFieldLoop <> CurrentLoop.AndLoop Then
                                voScript.ScriptError(vsFunction & " must be used inside an 'ANDs' loop.")
                            End If
                    End Select

                    Select Case vsFunction

                        Case "LASTAND"
                            voScript.ScriptWrite(moCurField Is mcolAndFields.Item(mcolAndFields.Count))

                        Case "FIELDNAME", "FIELDNAMERAW", "FIELDTABLE", "FIELDCRITERIA", _
                             "FIELDRAWTABLE", "FIELDHASTABLE", _
                             "FIELDNAMEQUALIFIED"
                            Select Case vsFunction

                                Case "FIELDNAME"
                                    ' FieldString's second argument separates the formatted name
                                    ' (True) from the raw name that FIELDNAMERAW writes (False).
                                    Dim sOut As String = moCurField.Col.FieldString(WhereInfo.GenerateFor.ServerManager, True)

                                    voScript.ScriptWrite(sOut)

                                Case "FIELDNAMEQUALIFIED"
                                    voScript.ScriptWrite(moCurField.Col.QualifiedSQLString(WhereInfo.GenerateFor.ServerManager))

                                Case "FIELDNAMERAW"
                                    voScript.ScriptWrite(moCurField.Col.FieldString(WhereInfo.GenerateFor.ServerManager, False))

                                Case "FIELDTABLE"
                                    ' Only columns derived from ColumnInfoTableBase carry a table.
                                    ' Other column kinds cannot give a table name and raise an
                                    ' error naming the field instead.
                                    Select Case True
                                        Case TypeOf moCurField.Col Is WhereClauseInfo.ColumnInfoTableBase
                                            Dim oTableHelper As New DBTable.DataTableHelper(DirectCast(moCurField.Col, WhereClauseInfo.ColumnInfoTableBase).Table)

                                            voScript.ScriptWrite(WhereInfo.GenerateFor.ServerManager.GetSQLFormattedTableName(oTableHelper))

                                        Case Else
                                            Throw New ApplicationException("Unable to generate .FIELDTABLE - The field " & _
                                                    moCurField.Col.EditFieldString & " is not associated with any Table")
                                    End Select
                                Case "FIELDHASTABLE"
                                    voScript.ScriptWrite(TypeOf moCurField.Col Is WhereClauseInfo.ColumnInfoTableBase)

                                Case "FIELDCRITERIA"
                                    ' The criterion for the current OR row is rendered to SQL text
                                    ' for the target server and then passed through
                                    ' GetFormattedCriteria together with its field.
                                    voScript.ScriptWrite(WhereInfo _
                                                                 .GetFormattedCriteria _
                                                                     (moCurField.Criteria.Item(mnOrCount).SQLText(WhereInfo.GenerateFor.ServerManager), _
                                                                      moCurField, False, False, False))

                                Case "FIELDRAWTABLE"
                                    Select Case True
                                        Case TypeOf moCurField.Col Is WhereClauseInfo.ColumnInfoTableBase
                                            voScript.ScriptWrite(DirectCast(moCurField.Col, WhereClauseInfo.ColumnInfoTableBase) _
                                                        .Table.TableName)

                                        Case Else
                                            Throw New ApplicationException("Unable to generate .FIELDRAWTABLE - The field " & _
                                                         moCurField.Col.EditFieldString & " is not associated with any Table")
                                    End Select

                                Case Else
                                    voScript.ScriptError("Function '" & vsFunction & "' not recognised")
                            End Select

                        Case Else
                            voScript.ScriptError("Function '" & vsFunction & "' not recognised")
                    End Select

                Case Else
                    ' A name this class does not handle is reported as not generated, so that the
                    ' caller can offer it elsewhere.
                    Return False
            End Select
        Catch oEx As Exception
            ' Errors are logged and rethrown, and the Finally block still resets the warning
            ' script.
            LogAndThrow(oEx)
        Finally
            WhereInfo.GenerateFor.ResetWarningScript()
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Collects every column of every table in SelFields, keyed "table/column", and then removes
    ''' the columns that have criteria. For example, table Orders with columns Id and Date and a
    ''' criterion on Orders.Date gives keys "Orders/Id" and "Orders/Date", and "Orders/Date" is
    ''' removed, leaving only Id.
    ''' </summary>
    Private Sub pInitFieldsNotUsed()
        Dim colFldsNotUsed As Collection

        If mcolFieldsNotUsed Is Nothing Then
            colFldsNotUsed = New Collection

            ' Loop through each selected field, adding it to our list of unused fields.
            For Each oFld In WhereInfo.SelFields.Tables
                ' Each entry of SelFields.Tables is taken as a DictionaryEntry whose Value is the
                ' DataTable.
                Dim tblCol As DictionaryEntry = oFld
                Dim tblDataTable As DataTable = tblCol.Value

                For Each dcCol As DataColumn In tblDataTable.Columns
                    Dim oColFld As New WhereClauseInfo.Field(New WhereClauseInfo.ColumnInfoSingle(dcCol))
                    colFldsNotUsed.Add(oColFld, dcCol.Table.TableName & "/" & dcCol.ColumnName)
                Next
            Next

            ' Remove fields currently used 
            For Each oFld As WhereClauseInfo.Field In WhereInfo.AllCriteriaFields()
                ' Only single-column criteria are matched and removed, so columns referenced in
                ' some other way stay in the unused list.
                Select Case True
                    Case TypeOf oFld.Col Is WhereClauseInfo.ColumnInfoSingle
                        With DirectCast(oFld.Col, WhereClauseInfo.ColumnInfoSingle)
                            ' A criteria column whose key is not in the list throws on Remove, and
                            ' the empty Catch skips it.
                            Try
                                colFldsNotUsed.Remove(.Table.TableName & "/" & .Column.ColumnName)
                            Catch
                            End Try
                        End With
                End Select
            Next

            ' The cache is stored only after a complete build, so an exception part-way through
            ' leaves it Nothing and the next FIELDSUNUSED call rebuilds it.
            mcolFieldsNotUsed = colFldsNotUsed
        End If
    End Sub


End Class
