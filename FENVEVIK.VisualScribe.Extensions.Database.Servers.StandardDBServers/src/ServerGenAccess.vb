' Generates MS Access SQL: it maps DataColumn types to Access column type names, renders row
' values as Access literals, translates aggregate tokens and brackets table or field names that
' Access would misread. Name bracketing checks a reserved-word Collection, built once on first use
' and shared by every instance, and a per-instance set of punctuation characters. Lossy type
' conversions are reported through OnWarning from the base handler and generation carries on,
' while an unsupported aggregate throws. Option Compare Text makes the string comparisons in this
' file case-insensitive, including the Select Case on type names.
Option Compare Text

<System.ComponentModel.Description("Handler to Generate for Ms-Access syntax")> _
Public Class ServerGenAccess
    Inherits DBServerGenHandler

    ''' <summary>
    ''' Characters that force a name into brackets. The set includes the space and the underscore,
    ''' so Order Date and first_name both come out bracketed.
    ''' </summary>
    Private mchBadChars() As Char = "`~!@#$%^&()-_=+\|[{]};:'"",<.>/? ".ToCharArray
    ''' <summary>
    ''' Reserved words keyed by their upper-case form. The field stays Nothing until pcReserved
    ''' first runs.
    ''' </summary>
    Private Shared mcolReservedWords As Collection    ' As string


    ''' <summary>
    ''' Builds the reserved-word list on the first call and returns the cached Collection on later
    ''' calls. The list mixes Jet SQL keywords, data type names, aggregate functions and names such
    ''' as TableDef or SetFocus, and each of them is bracketed when used as an identifier.
    ''' </summary>
    Private Shared Function pcReserved() As Collection
        If mcolReservedWords Is Nothing Then
            Dim lcol As New Collection
            pAddCol(lcol, "ACTION")
            pAddCol(lcol, "ADD")
            pAddCol(lcol, "ALL")
            pAddCol(lcol, "Alphanumeric")
            pAddCol(lcol, "ALTER")
            pAddCol(lcol, "Application")
            pAddCol(lcol, "AND")
            pAddCol(lcol, "ANY")
            pAddCol(lcol, "AS")
            pAddCol(lcol, "ASC")
            pAddCol(lcol, "Assistant")
            pAddCol(lcol, "AUTOINCREMENT")
            pAddCol(lcol, "Avg")
            pAddCol(lcol, "BETWEEN")
            pAddCol(lcol, "BINARY")
            pAddCol(lcol, "BIT")
            pAddCol(lcol, "BOOLEAN")
            pAddCol(lcol, "BY")
            pAddCol(lcol, "BYTE")
            pAddCol(lcol, "CHAR")
            pAddCol(lcol, "CHARACTER")
            pAddCol(lcol, "COLUMN")
            pAddCol(lcol, "CompactDatabase")
            pAddCol(lcol, "CONSTRAINT")
            pAddCol(lcol, "Container")
            pAddCol(lcol, "Count")
            pAddCol(lcol, "COUNTER")
            pAddCol(lcol, "CREATE")
            pAddCol(lcol, "CreateDatabase")
            pAddCol(lcol, "CreateField")
            pAddCol(lcol, "CreateGroup")
            pAddCol(lcol, "CreateIndex")
            pAddCol(lcol, "CreateObject")
            pAddCol(lcol, "CreateProperty")
            pAddCol(lcol, "CreateRelation")
            pAddCol(lcol, "CreateTableDef")
            pAddCol(lcol, "CreateUser")
            pAddCol(lcol, "CreateWorkspace")
            pAddCol(lcol, "CURRENCY")
            pAddCol(lcol, "CurrentUser")
            pAddCol(lcol, "DATABASE")
            pAddCol(lcol, "DATE")
            pAddCol(lcol, "DATETIME")
            pAddCol(lcol, "DELETE")
            pAddCol(lcol, "DESC")
            pAddCol(lcol, "Description")
            pAddCol(lcol, "DISALLOW")
            pAddCol(lcol, "DISTINCT")
            pAddCol(lcol, "DISTINCTROW")
            pAddCol(lcol, "Document")
            pAddCol(lcol, "DOUBLE")
            pAddCol(lcol, "DROP")
            pAddCol(lcol, "Echo")
            pAddCol(lcol, "Else")
            pAddCol(lcol, "End")
            pAddCol(lcol, "Eqv")
            pAddCol(lcol, "Error")
            pAddCol(lcol, "EXISTS")
            pAddCol(lcol, "Exit")
            pAddCol(lcol, "FALSE")
            pAddCol(lcol, "Field")
            pAddCol(lcol, "FillCache")
            pAddCol(lcol, "FLOAT")
            pAddCol(lcol, "FOREIGN")
            pAddCol(lcol, "Form")
            pAddCol(lcol, "FROM")
            pAddCol(lcol, "Full")
            pAddCol(lcol, "FUNCTION")
            pAddCol(lcol, "GENERAL")
            pAddCol(lcol, "GetObject")
            pAddCol(lcol, "GetOption")
            pAddCol(lcol, "GotoPage")
            pAddCol(lcol, "GROUP")
            pAddCol(lcol, "GUID")
            pAddCol(lcol, "HAVING")
            pAddCol(lcol, "Idle")
            pAddCol(lcol, "IEEEDOUBLE")
            pAddCol(lcol, "IEEESINGLE")
            pAddCol(lcol, "IF")
            pAddCol(lcol, "IGNORE")
            pAddCol(lcol, "Imp")
            pAddCol(lcol, "INDEX")
            pAddCol(lcol, "Input")
            pAddCol(lcol, "Indexes")
            pAddCol(lcol, "INNER")
            pAddCol(lcol, "INSERT")
            pAddCol(lcol, "InsertText")
            pAddCol(lcol, "INT")
            pAddCol(lcol, "INTEGER")
            pAddCol(lcol, "INTEGER1")
            pAddCol(lcol, "INTEGER2")
            pAddCol(lcol, "INTEGER4")
            pAddCol(lcol, "INTO")
            pAddCol(lcol, "IS")
            pAddCol(lcol, "JOIN")
            pAddCol(lcol, "KEY")
            pAddCol(lcol, "LastModified")
            pAddCol(lcol, "LEFT")
            pAddCol(lcol, "Level")
            pAddCol(lcol, "Like")
            pAddCol(lcol, "LOGICAL")
            pAddCol(lcol, "LOGICAL1")
            pAddCol(lcol, "LONG")
            pAddCol(lcol, "LONGBINARY")
            pAddCol(lcol, "LONGTEXT")
            pAddCol(lcol, "Macro")
            pAddCol(lcol, "Match")
            pAddCol(lcol, "Max")
            pAddCol(lcol, "Min")
            pAddCol(lcol, "Mod")
            pAddCol(lcol, "MEMO")
            pAddCol(lcol, "Module")
            pAddCol(lcol, "MONEY")
            pAddCol(lcol, "Move")
            pAddCol(lcol, "NAME")
            pAddCol(lcol, "NewPassword")
            pAddCol(lcol, "NO")
            pAddCol(lcol, "Not")
            pAddCol(lcol, "NULL")
            pAddCol(lcol, "NUMBER")
            pAddCol(lcol, "NUMERIC")
            pAddCol(lcol, "Object")
            pAddCol(lcol, "OLEOBJECT")
            pAddCol(lcol, "OFF")
            pAddCol(lcol, "ON")
            pAddCol(lcol, "OpenRecordset")
            pAddCol(lcol, "OPTION")
            pAddCol(lcol, "OR")
            pAddCol(lcol, "ORDER")
            pAddCol(lcol, "Outer")
            pAddCol(lcol, "OWNERACCESS")
            pAddCol(lcol, "Parameter")
            pAddCol(lcol, "PARAMETERS")
            pAddCol(lcol, "Partial")
            pAddCol(lcol, "PERCENT")
            pAddCol(lcol, "PIVOT")
            pAddCol(lcol, "PRIMARY")
            pAddCol(lcol, "PROCEDURE")
            pAddCol(lcol, "Property")
            pAddCol(lcol, "Queries")
            pAddCol(lcol, "Query")
            pAddCol(lcol, "Quit")
            pAddCol(lcol, "REAL")
            pAddCol(lcol, "Recalc")
            pAddCol(lcol, "Recordset")
            pAddCol(lcol, "REFERENCES")
            pAddCol(lcol, "Refresh")
            pAddCol(lcol, "RefreshLink")
            pAddCol(lcol, "RegisterDatabase")
            pAddCol(lcol, "Relation")
            pAddCol(lcol, "Repaint")
            pAddCol(lcol, "RepairDatabase")
            pAddCol(lcol, "Report")
            pAddCol(lcol, "Reports")
            pAddCol(lcol, "Requery")
            pAddCol(lcol, "RIGHT")
            pAddCol(lcol, "SCREEN")
            pAddCol(lcol, "SECTION")
            pAddCol(lcol, "SELECT")
            pAddCol(lcol, "SET")
            pAddCol(lcol, "SetFocus")
            pAddCol(lcol, "SetOption")
            pAddCol(lcol, "SHORT")
            pAddCol(lcol, "SINGLE")
            pAddCol(lcol, "SMALLINT")
            pAddCol(lcol, "SOME")
            pAddCol(lcol, "SQL")
            pAddCol(lcol, "StDev")
            pAddCol(lcol, "StDevP")
            pAddCol(lcol, "STRING")
            pAddCol(lcol, "Sum")
            pAddCol(lcol, "TABLE")
            pAddCol(lcol, "TableDef")
            pAddCol(lcol, "TableDefs")
            pAddCol(lcol, "TableID")
            pAddCol(lcol, "TEXT")
            pAddCol(lcol, "TIME")
            pAddCol(lcol, "TIMESTAMP")
            pAddCol(lcol, "TOP")
            pAddCol(lcol, "TRANSFORM")
            pAddCol(lcol, "TRUE")
            pAddCol(lcol, "Type")
            pAddCol(lcol, "UNION")
            pAddCol(lcol, "UNIQUE")
            pAddCol(lcol, "UPDATE")
            pAddCol(lcol, "User")
            pAddCol(lcol, "VALUE")
            pAddCol(lcol, "VALUES")
            pAddCol(lcol, "Var")
            pAddCol(lcol, "VarP")
            pAddCol(lcol, "VARBINARY")
            pAddCol(lcol, "VARCHAR")
            pAddCol(lcol, "WHERE")
            pAddCol(lcol, "WITH")
            pAddCol(lcol, "Workspace")
            pAddCol(lcol, "Xor")
            pAddCol(lcol, "Year")
            pAddCol(lcol, "YES")
            pAddCol(lcol, "YESNO")

            ' The shared field is assigned only after the list is complete, so it never holds a
            ' partly filled Collection.
            mcolReservedWords = lcol
        End If
        Return mcolReservedWords
    End Function
    ''' <summary>
    ''' Stores the word upper-cased as both item and key. A word listed twice would make
    ''' Collection.Add throw, because keys must be unique.
    ''' </summary>
    Private Shared Sub pAddCol(ByVal vcol As Collection, ByVal vsWord As String)
        vcol.Add(vsWord.ToUpper, vsWord.ToUpper)
    End Sub
    ''' <summary>
    ''' Tests membership by key lookup. The Collection indexer throws when the key is absent, and
    ''' that exception becomes False. For example, order is looked up as ORDER and returns True.
    ''' </summary>
    Private Function pbIsReservedWord(ByVal vsWord As String) As Boolean
        Dim lsItem As String
        Try
            lsItem = pcReserved()(vsWord.ToUpper)

        Catch lexErr As Exception
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Returns the Access type text for a column. The .NET type chooses the base name, and types
    ''' with no case here, such as Date, keep vsDefault. For CreationSyntax the autonumber,
    ''' nullability and default clauses are then applied.
    ''' </summary>
    Public Overrides Function GetFieldInfo(ByVal voField As System.Data.DataColumn, ByVal vsDefault As String, ByVal vnType As FieldInfoType) As String
        Dim lsInfo As String = vsDefault
        Dim lsDef As String
        ' The match is on the type's full name string, e.g. System.String.
        Select Case voField.DataType.ToString
            Case (GetType(String).ToString)

                ' Strings are sized by ColumnSize. A size of 2^29-2 (536,870,910) or more becomes
                ' memo, 255 up to that becomes longtext, and anything shorter keeps its length, so
                ' a size of 50 gives text(50).
                If FieldDataType.ColumnSize(voField) >= (2 ^ 29 - 2) Then
                    lsInfo = "memo"
                ElseIf FieldDataType.ColumnSize(voField) >= 255 Then
                    lsInfo = "longtext"
                Else
                    lsInfo = "text"
                    lsInfo &= "(" & FieldDataType.ColumnSize(voField) & ")"
                End If
            Case (GetType(Boolean).ToString) : lsInfo = "bit"
            Case (GetType(Double).ToString) : lsInfo = "float"
            ' Int32 and Int64 both map to number, while Int16 maps to int.
            Case (GetType(Int32).ToString), (GetType(Int64).ToString) : lsInfo = "number"
            Case (GetType(Int16).ToString) : lsInfo = "int"
            ' A TimeSpan column is declared as an Access date/time, matching how SQLDataString
            ' writes such values as times on 1899/12/30.
            Case (GetType(TimeSpan).ToString) : lsInfo = "DateTime"
            Case (GetType(Guid).ToString) : lsInfo = "guid"
            Case (GetType(Byte).ToString) : lsInfo = "byte"
            Case (GetType(Decimal).ToString)
                ' Only precision 19 with scale 4 is taken as money. Any other decimal becomes
                ' plain numeric, and a warning reports the qualifiers from GetNumericQualifiers
                ' that Access cannot keep.
                If FieldDataType.Precision(voField) = 19 And FieldDataType.Scale(voField) = 4 Then
                    lsInfo = "money"
                Else
                    lsInfo = "numeric"
                    OnWarning(New WarningEventArgs("Unable to specify Precision and Scale " & GetNumericQualifiers(voField) & " for this field in MS-Access"))
                End If
            ' Unsigned 64-bit columns become number after a warning that names ServerTypeName.
            Case (GetType(UInt64).ToString)
                OnWarning(New WarningEventArgs("Datatype 'unsignedlongint' does not exist in " & ServerTypeName() & "'.  Datatype 'unsignedlongint' converted to 'number'"))
                lsInfo = "number"
            ' Unsigned 32-bit columns become int after a warning.
            Case (GetType(UInt32).ToString)
                OnWarning(New WarningEventArgs("Datatype 'unsignedint' does not exist in " & ServerTypeName() & "'.  Datatype 'unsignedlongint' converted to 'number'"))
                lsInfo = "int"
            Case (GetType(Single).ToString) : lsInfo = "real"

            ' Byte arrays of 511 bytes or more become longbinary. Smaller ones keep vsDefault as
            ' the type name with the size appended, so a vsDefault of varbinary with size 16 gives
            ' varbinary(16).
            Case (GetType(Byte()).ToString)
                If FieldDataType.ColumnSize(voField) >= 511 Then
                    lsInfo = "longbinary"
                Else
                    lsInfo &= "(" & FieldDataType.ColumnSize(voField) & ")"
                End If
        End Select


        ' The creation-only clauses apply in a fixed order. counter replaces whatever type was
        ' chosen above, then NOT NULL and DEFAULT are appended, so a non-null auto-increment
        ' column yields counter NOT NULL.
        If vnType = FieldInfoType.CreationSyntax Then
            If voField.AutoIncrement Then lsInfo = "counter"
            If Not voField.AllowDBNull Then lsInfo &= " NOT NULL"
            If FieldDataType.DefaultValue(voField) <> "" Then
                lsDef = FieldDataType.DefaultValue(voField).Trim
                ' A default wrapped in single quotes is unwrapped by dropping the first character
                ' and then the last. A default of 'N/A', quotes included, is emitted as DEFAULT
                ' N/A.
                If Left(lsDef, 1) = "'" And Right(lsDef, 1) = "'" Then
                    lsDef = Mid(lsDef, 2)
                    lsDef = Mid(lsDef, 1, Len(lsDef) - 1)
                End If
                lsInfo &= " DEFAULT " & lsDef
            End If
        End If
        Return lsInfo
    End Function
    ''' <summary>
    ''' Display name used in the warning and exception texts of this handler.
    ''' </summary>
    Public Overrides Function ServerTypeName() As String
        Return "MS Access"
    End Function
    Public Overrides Function ServerTypeProgName() As String
        Return "MSAccess"
    End Function
    ''' <summary>
    ''' Renders one row value as an Access SQL literal. DBNull becomes the keyword null before any
    ''' type test.
    ''' </summary>
    <System.ComponentModel.Description("When overridden, returns a string representing the data from the Column in the Data Row provided")> _
    Public Overrides Function SQLDataString(<System.ComponentModel.Description("The row containing the required item of data")> ByVal voRow As System.Data.DataRow, <System.ComponentModel.Description("The column identifying the item of Data")> ByVal voCol As System.Data.DataColumn) As String
        Dim lvLit As Object
        Dim lsDELIM As String = "'"

        lvLit = voRow(voCol)
        If IsDBNull(lvLit) Then Return "null"
        Select Case voCol.DataType.ToString
            Case (GetType(Byte()).ToString)
                ' Binary data has no literal form here. After the warning the Select ends, and the
                ' function falls through to the empty string at its end.
                OnWarning(New WarningEventArgs("Unable to Return SQL formatted data for Binary Array data"))

            ' Booleans are written as 1 or 0.
            Case (GetType(Boolean).ToString) : Return CType(IIf(lvLit, "1", "0"), String)
            ' Dates are wrapped in # delimiters with a four-digit year and 24-hour time.
            Case (GetType(Date).ToString) : Return "#" & Format(lvLit, "yyyy/MM/dd HH:mm:ss") & "#"
            ' A TimeSpan is added to 30 December 1899, the Access zero date, so 1 hour 30 minutes
            ' becomes #1899/12/30 01:30:00#. Spans of a day or more move the date part forward.
            Case (GetType(TimeSpan).ToString) : Return "#" & Format(New Date(1899, 12, 30).Add(CType(lvLit, TimeSpan)), "yyyy/MM/dd HH:mm:ss") & "#"
            Case (GetType(Int32).ToString), (GetType(Int64).ToString), (GetType(Int16).ToString), (GetType(Byte).ToString), (GetType(Decimal).ToString), (GetType(Double).ToString), (GetType(UInt64).ToString), (GetType(UInt32).ToString), (GetType(Single).ToString)

                ' Invariant culture keeps the point as the decimal separator on any locale, so 2.5
                ' never becomes 2,5.
                Return Convert.ToString(lvLit, System.Globalization.CultureInfo.InvariantCulture)
            ' GUIDs are quoted without escaping, since their text holds no quote characters.
            Case (GetType(Guid).ToString) : Return lsDELIM & lvLit.ToString & lsDELIM
            ' Every other type is treated as text, and embedded single quotes are doubled, so it's
            ' becomes 'it''s'.
            Case Else : Return lsDELIM & Replace(lvLit.ToString, lsDELIM, lsDELIM & lsDELIM) & lsDELIM
        End Select
        ' Only the byte-array case reaches this line.
        Return ""
    End Function
    ''' <summary>
    ''' Maps aggregate kinds to Access function names. Standard deviation becomes StDev,
    ''' count-distinct is refused with an ApplicationException naming the server, and every other
    ''' kind uses the base handler's token.
    ''' </summary>
    Protected Overrides Function GetGroupByToken(ByVal voGroupByType As WhereClauseInfo.Field.GroupByType) As String
        Select Case voGroupByType
            Case WhereClauseInfo.Field.GroupByType.StdDev : Return "StDev"
            Case WhereClauseInfo.Field.GroupByType.CountDistinct
                Throw New System.ApplicationException("Count(distinct) is not supported by " & ServerTypeName())
            Case Else
                Return MyBase.GetGroupByToken(voGroupByType)
        End Select
    End Function
    <System.ComponentModel.Description("Corrects a Table/Field name that is not compatable with the SQL for the current database server.")> _
    Protected Overrides Sub GetSQLFormattedName(<System.ComponentModel.Description("The table/field name to be corrected")> ByRef rsName As String, ByVal vnType As ItemType)
        ' A name already starting with [ is taken as bracketed, and * must stay bare, so both are
        ' left as they are.
        If rsName.StartsWith("[") Then
        ElseIf rsName = "*" Then
        Else
            ' AndAlso binds tighter than OrElse. A name is therefore bracketed when it contains a
            ' character from mchBadChars, when it is non-empty and starts with a digit, or when it
            ' is a reserved word. For example, 2ndQtr becomes [2ndQtr] and Name becomes [Name],
            ' written back through the ByRef argument.
            If rsName.IndexOfAny(mchBadChars) <> -1 OrElse _
              (rsName.Length > 0 AndAlso _
              Char.IsNumber(rsName(0)) OrElse pbIsReservedWord(rsName)) Then
                rsName = "[" & rsName & "]"
            End If
        End If
    End Sub
    <System.ComponentModel.Description("Returns the SQL representation of the name of the specified database table for the current database server.")> _
    Public Overrides Function GetSQLFormattedTableName(<System.ComponentModel.Description("The specified database table")> ByVal voTable As DBTable.DataTableName) As String
        Dim lsName As String
        'ACCESS has only one database
        lsName = voTable.TableName
        ' Only a local copy of TableName is formatted, so the ByRef call leaves voTable unchanged
        ' and no database name part is emitted.
        GetSQLFormattedName(lsName, ItemType.TableName)
        Return lsName
    End Function
    Private Sub pStripDBName(ByVal varyNames() As DBTable.DataTableName)
        Dim lvName As DBTable.DataTableName
        For Each lvName In varyNames
            lvName.DBName = ""
        Next
    End Sub
End Class
