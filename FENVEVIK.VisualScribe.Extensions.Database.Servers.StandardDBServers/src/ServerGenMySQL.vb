' Builds MySQL-specific SQL fragments: it maps .NET column types to MySQL type strings, renders
' row values as SQL literals, and wraps table, field and index names in backticks when needed.
' Name quoting relies on a reserved-word collection shared by all instances and built lazily on
' first lookup. GetSQLFormattedTableName passes each name part through GetSQLFormattedName.
' GetSQLFormattedIndexColumn builds on GetFieldInfo to decide whether an index prefix length is
' needed. Lossy conversions raise warnings through OnWarning rather than failing. Option Compare
' Text makes every string comparison and Select Case on strings here case-insensitive.
Option Compare Text
Option Strict On
Imports FENVEVIK.VisualScribe.Extensions.DB
<System.ComponentModel.Description("Handles OLE DB Provider MySqlProv.3.0 and Generates for MySQL 3.0 syntax")> _
Public Class ServerGenMySQL

    Inherits DBServerGenHandler

    ''' <summary>
    ''' Any of these characters, including the space, anywhere in a name forces backtick quoting.
    ''' </summary>
    Private mchBadChars() As Char = "`~!@#$%^&()-_=+\|[{]};:'"",<.>/? ".ToCharArray
    ''' <summary>
    ''' Stays Nothing until pcReserved first runs, then holds the same collection for every
    ''' instance.
    ''' </summary>
    Private Shared mcolReservedWords As Collection

    ''' <summary>
    ''' Builds the collection only on the first call; later calls return the cached one unchanged.
    ''' </summary>
    Private Shared Function pcReserved() As Collection
        If mcolReservedWords Is Nothing Then
            Dim col As New Collection
            'Put New KeyWords HERE - Yea! this is Great -- data driven SQL keyword conversions!
            pAddCol(col, "ACTION")
            pAddCol(col, "BIT")
            pAddCol(col, "DATE")
            pAddCol(col, "ENUM")
            pAddCol(col, "NO")
            pAddCol(col, "TEXT")
            pAddCol(col, "TIME")
            pAddCol(col, "TIMESTAMP")
            mcolReservedWords = col
        End If
        Return mcolReservedWords
    End Function
    Private Shared Sub pAddCol(ByVal vcol As Collection, ByVal vsWord As String)
        ' Each word is stored as its own key so it can be found by key lookup; adding the same
        ' word twice would throw, so each word is listed once.
        vcol.Add(vsWord, vsWord)
    End Sub
    Private Function pbIsReservedWord(ByVal vsWord As String) As Boolean
        Try
            ' Collection.Item throws when the key is absent, and the Catch turns that into False;
            ' for example "date" becomes "DATE", is found, and returns True.
            Dim s As String = CStr(pcReserved.Item(vsWord.ToUpper()))
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Starts from vsDefault and replaces it only for the types handled below, so Integer, Double
    ''' and any other unlisted type come back as vsDefault.
    ''' </summary>
    Public Overrides Function GetFieldInfo(ByVal voField As DataColumn, ByVal vsDefault As String, <System.ComponentModel.Description("The type of information to return about the field, such as field name, size, precision, scale.")> ByVal vnType As FieldInfoType) As String
        'Return the datatype for the specified gentype
        Dim sType As String
        sType = vsDefault
        Select Case voField.DataType.ToString()
            Case GetType(Boolean).ToString()
                sType = "bool"
            Case GetType(Single).ToString()
                sType = "float"
            Case GetType(Decimal).ToString()
                sType = "decimal"
                ' Precision and scale are capped at 253 each; for example precision 300 with scale
                ' 10 gives "decimal(253, 10)" plus a warning. A value of exactly 253 matches none
                ' of the strict comparisons and reaches the Else branch.
                If FieldDataType.Precision(voField) > 253 And FieldDataType.Scale(voField) > 253 Then
                    sType = sType & "(253, 253)"
                    OnWarning(New WarningEventArgs("A numeric datatype in MYSQL cannot have a size > 253 or a scale > 253.  Size changed to 253.  Scale changed to 253."))
                ElseIf FieldDataType.Precision(voField) > 253 And FieldDataType.Scale(voField) < 253 Then
                    sType = sType & "(253, " & FieldDataType.Scale(voField) & ")"
                    OnWarning(New WarningEventArgs("A numeric datatype in MYSQL cannot have a size > 253.  Size changed to 253."))
                ElseIf FieldDataType.Precision(voField) < 253 And FieldDataType.Scale(voField) > 253 Then
                    sType = sType & "(" & FieldDataType.Precision(voField) & ", 253)"
                    OnWarning(New WarningEventArgs("A numeric datatype in MYSQL cannot have a scale > 253.  Scale changed to 253."))
                Else
                    sType = sType & GetNumericQualifiers(voField)
                End If
            'Time datatype
            Case GetType(TimeSpan).ToString
                sType = "time"
            Case GetType(Guid).ToString()
                ' UNIQUEID not supported
                OnWarning(New WarningEventArgs("Datatype 'UniqueID' does not exist in " & ServerTypeName() & "'.  Datatype 'UniqueID' converted to 'varchar(255)'"))
                sType = "varchar(255)"
            Case GetType(Long).ToString()
                sType = "bigint"
            Case GetType(ULong).ToString()
                sType = "bigint unsigned"
            Case GetType(UInteger).ToString()
                sType = "int unsigned"
            Case GetType(String).ToString
                ' A column size of 50 gives "varchar(50)"; any size over 255 gives "longtext" with
                ' no size.
                If FieldDataType.ColumnSize(voField) > 255 Then
                    sType = "longtext"
                Else
                    sType = "varchar"
                    sType = sType + "(" & FieldDataType.ColumnSize(voField) & ")"
                End If
            Case GetType(Byte()).ToString
                ' Sizes under 256 append the size to whatever vsDefault holds; larger sizes choose
                ' a blob type by the 64K and 16M limits.
                If FieldDataType.ColumnSize(voField) < 256 Then
                    sType = sType & "(" & FieldDataType.ColumnSize(voField) & ")"
                ElseIf FieldDataType.ColumnSize(voField) < 65536 Then
                    sType = "blob"
                ElseIf FieldDataType.ColumnSize(voField) < 16777216 Then
                    sType = "mediumblob"
                Else
                    sType = "longblob"
                End If
            Case GetType(Date).ToString()
                ' A size of 10 or less fits a date without a time. Otherwise "timestamp" is used
                ' only when the original type was timestamp, and any other value keeps vsDefault.
                If FieldDataType.ColumnSize(voField) <= 10 Then
                    sType = "date"
                ElseIf FieldDataType.OriginalType(voField, Me) = "timestamp" Then
                    sType = "timestamp"
                End If
        End Select

        ' Creation syntax adds modifiers in a fixed order, for example "bigint AUTO_INCREMENT NOT
        ' NULL DEFAULT 0".
        If vnType = FieldInfoType.CreationSyntax Then
            If voField.AutoIncrement Then
                sType += " AUTO_INCREMENT"
            End If
            If Not (voField.AllowDBNull) Then
                sType += " NOT NULL"
            End If

            ' The default value is inserted verbatim with no quoting or escaping.
            If FieldDataType.DefaultValue(voField) <> "" Then
                sType += " DEFAULT " + FieldDataType.DefaultValue(voField)
            End If
        End If
        Return sType
    End Function

    Public Overrides Function ServerTypeName() As String
        ' This text also appears in the Guid conversion warning.
        Return "MySQL 4.0"
    End Function

    Public Overrides Function ServerTypeProgName() As String
        Return "MySQL"
    End Function

    <System.ComponentModel.Description("When overridden, returns a string representing the data from the Column in the Data Row provided")> _
    Public Overrides Function SQLDataString(<System.ComponentModel.Description("The row containing the required item of data")> ByVal voRow As System.Data.DataRow, <System.ComponentModel.Description("The column identifying the item of Data")> ByVal voCol As System.Data.DataColumn) As String
        Dim sDelim As String = "'"
        Dim vData As Object = voRow(voCol)

        ' DBNull is rendered as an unquoted null literal.
        If IsDBNull(vData) Then Return "null"

        Select Case voCol.DataType.ToString
            Case GetType(Byte()).ToString
                ' After the warning, control leaves the Select and the function returns an empty
                ' string.
                OnWarning(New WarningEventArgs("Unable to Return SQL formatted data for Binary Array data"))
            Case GetType(Boolean).ToString
                Return CStr(IIf(CBool(vData), "1", "0"))
            Case GetType(Date).ToString
                Return sDelim & Format(vData, "yyyy-MM-dd HH:mm:ss") & sDelim
            Case GetType(TimeSpan).ToString
                Dim ts As TimeSpan = CType(vData, TimeSpan)
                ' Hours are total hours, so they can exceed 24, and the sign is placed before the
                ' magnitude; for example minus 1 day 2:03:04 gives '-26:03:04'.
                Return sDelim & CStr(IIf(ts < TimeSpan.Zero, "-", "")) & CLng(Math.Floor(ts.Duration.TotalHours)).ToString & ":" & ts.Duration.Minutes.ToString("00") & ":" & ts.Duration.Seconds.ToString("00") & sDelim
            Case GetType(Integer).ToString, GetType(Long).ToString, GetType(Short).ToString, _
                    GetType(Byte).ToString, GetType(Decimal).ToString, GetType(Double).ToString, _
                    GetType(ULong).ToString, GetType(UInteger).ToString, GetType(Single).ToString
                ' The invariant culture always uses a period as the decimal separator, whatever
                ' the machine's locale.
                Return Convert.ToString(vData, System.Globalization.CultureInfo.InvariantCulture)
            Case GetType(Guid).ToString
                Return sDelim & vData.ToString & sDelim
            Case Else
                ' Backslashes are doubled and single quotes are doubled, so It's\ becomes
                ' 'It''s\\'.
                Return sDelim & Replace(Replace(vData.ToString, "\", "\\"), sDelim, sDelim & sDelim, , , CompareMethod.Text) & sDelim
        End Select
        Return ""
    End Function
    ''' <summary>
    ''' Every grouping type is handed to the base class.
    ''' </summary>
    Protected Overrides Function GetGroupByToken(ByVal voGroupByType As WhereClauseInfo.Field.GroupByType) As String
        Select Case voGroupByType
            Case Else
                Return MyBase.GetGroupByToken(voGroupByType)
        End Select
    End Function

    <System.ComponentModel.Description("Corrects a Table/Field name that is not compatable with the SQL for the current database server.")> _
    Protected Overrides Sub GetSQLFormattedName(<System.ComponentModel.Description("The table/field name to be corrected")> ByRef rsName As String, ByVal vnType As DBServerGenHandler.ItemType)
        ' Names already wrapped in backticks, and the "*" wildcard, are left unchanged apart from
        ' trimming.
        rsName = rsName.Trim
        If rsName.StartsWith("`") And rsName.EndsWith("`") Then Exit Sub
        If rsName = "*" Then Exit Sub

        ' A name is quoted when it has a bad character, starts with a digit, or is reserved, so
        ' "order date", "1abc" and "text" all get backticks. Embedded backticks are doubled inside
        ' the quotes.
        If rsName.IndexOfAny(mchBadChars) <> -1 OrElse (rsName.Length > 0 AndAlso Char.IsNumber(rsName.Chars(0))) OrElse pbIsReservedWord(rsName) Then
            rsName = "`" + rsName.Replace("`", "``") + "`"
        End If
    End Sub

    <System.ComponentModel.Description("Returns the SQL representation of the name of the specified database table for the current database server.")> _
    Public Overrides Function GetSQLFormattedTableName(<System.ComponentModel.Description("The specified database table")> ByVal voTable As DBTable.DataTableName) As String
        ' The database and table parts are quoted separately, so database "my db" and table "t"
        ' give `my db`.t.
        Dim sDBName As String = voTable.DBName
        If sDBName <> "" Then
            GetSQLFormattedName(sDBName, ItemType.TableName)
            sDBName = sDBName & "."
        End If
        Dim sTable As String = voTable.TableName
        GetSQLFormattedName(sTable, ItemType.TableName)
        Return sDBName & sTable
    End Function

    Public Overrides Function GetSQLFormattedIndexColumn(ByRef voColumn As DataColumn) As String
        Dim sName As String = voColumn.ColumnName
        Dim sIndex As String = ""
        ' The default type comes from GenerateForInfo.GetTypes, keyed by the column's .NET type
        ' name.
        Dim sDefType As String = CStr(GenerateForInfo.GetTypes()(voColumn.DataType.ToString))
        Dim sDefinition As String = GetFieldInfo(voColumn, sDefType, DBServerGenHandler.FieldInfoType.TypeAndSize)
        GetSQLFormattedFieldName(sName, ItemType.IndexName)
        ' Only the first word of the type is tested. Because comparison is case-insensitive,
        ' lowercase results such as "longtext" or "blob" still match these cases.
        Select Case sDefinition.Split(New Char() {" "c})(0)
            Case "BLOB", "TEXT", "LONGTEXT", "MEDIUMBLOB", "LONGBLOB"
                ' BLOB and TEXT type index columns get a prefix length of 10.
                sIndex = "(10)"
        End Select
        GetSQLFormattedFieldName(sName, ItemType.IndexName)
        Return sName & sIndex
    End Function


End Class
