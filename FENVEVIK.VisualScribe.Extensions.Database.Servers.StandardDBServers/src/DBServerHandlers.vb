' Supplies three database-specific handlers, for SQL Server, Oracle and MySQL, each deriving from
' DBServerHandler and overriding the same hooks. CorrectType adjusts a column's .NET type and size
' figures as the provider reported them. GetFieldType turns a DataColumn back into that server's
' column type text for generated definitions, and SQLDataString renders one row value as a literal
' for generated statements. Sizes the target cannot hold are clamped and reported through
' OnWarning, whose texts use ServerTypeName, rather than raising an error. Option Compare Text
' makes the type-name comparisons in the string Select Case blocks case-insensitive.
Option Compare Text

Imports FENVEVIK.VisualScribe
Imports FENVEVIK.VisualScribe.Schema

''' <summary>
''' Handler for SQL Server: its type names, numeric limits of 28 and quoted literal format.
''' </summary>
<ComponentModel.DescriptionAttribute("Handles OLE DB Provider SQLOLEDB.1 and Generates for SQL-Server syntax")> Public Class ServerTypeSQLServer

    Inherits DBServerHandler
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Uses Select Case True, so only the first branch whose test is True runs, and the ByRef
    ''' arguments are changed in place for the caller. A Decimal whose scale came back as 255 gets
    ''' scale 4. A byte array reported with size 8, precision 255 and scale 255 is retyped as
    ''' DateTime. Any other combination passes through unchanged.
    ''' </summary>
    Public Overrides Sub CorrectType(ByRef roType As System.Type, ByRef rnPrecision As Integer, ByRef rnScale As Integer, ByRef rnColSize As Integer)
        'Sql server has no boolean type.  Must be treated as Bit so long as Null is being used
        Dim Temp As Boolean = True
        Select Case Temp
            Case roType Is GetType(Decimal)
                If rnScale = 255 Then rnScale = 4
            Case roType Is GetType(Byte())
                If rnColSize = 8 AndAlso rnPrecision = 255 AndAlso rnScale = 255 Then
                    roType = GetType(DateTime)
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Starts from vsDefault, so a type with no branch here, or a small byte array, comes back as
    ''' the caller's default name. vbFullDef decides whether a size or precision suffix is appended;
    ''' without it only the bare type name is returned.
    ''' </summary>
    Public Overrides Function GetFieldType(ByVal voField As System.Data.DataColumn, ByVal vsDefault As String, ByVal vbFullDef As Boolean) As String
        GetFieldType = vsDefault
        Select Case voField.DataType.ToString
            Case GetType(String).ToString
                ' String size exactly 1073741823 gives ntext and anything above 8000 gives text,
                ' neither with a suffix. Otherwise varchar is used, e.g. size 50 with full
                ' definition gives varchar(50).
                If Me.ColumnSize(voField) = 1073741823 Then
                    GetFieldType = "ntext"
                ElseIf Me.ColumnSize(voField) > 8000 Then
                    GetFieldType = "text"
                Else
                    GetFieldType = "varchar"
                    If vbFullDef Then
                        GetFieldType &= "(" & Me.ColumnSize(voField) & ")"
                    End If
                End If
            Case GetType(Boolean).ToString
                GetFieldType = "bit"
            Case GetType(Double).ToString
                GetFieldType = "float"
            ' The Long branch maps to int.
            Case GetType(Long).ToString, GetType(Long).ToString
                GetFieldType = "int"
            Case GetType(TimeSpan).ToString
                GetFieldType = "DateTime"
            Case GetType(Guid).ToString
                GetFieldType = "uniqueidentifier"
            Case GetType(Byte).ToString
                GetFieldType = "smallint"
            Case GetType(Decimal).ToString
                GetFieldType = "numeric"
                If vbFullDef Then
                    ' Precision and scale are each capped at 28 and a warning is raised. For
                    ' precision 30 and scale 2 the second branch yields numeric(28, 2). When
                    ' neither value passes the limit, or either equals 28 exactly, the suffix
                    ' comes from GetNumericQualifiers instead.
                    If Me.Precision(voField) > 28 And Me.Scale(voField) > 28 Then
                        GetFieldType &= "(28, 28)"
                        OnWarning(New DBServerHandler.WarningEventArgs("A numeric datatype in SQL Server cannot have a size > 28 or a scale > 28.  Size changed to 28.  Scale changed to 28."))
                    ElseIf Me.Precision(voField) > 28 And Me.Scale(voField) < 28 Then
                        GetFieldType &= "(28, " & Me.Scale(voField) & ")"
                        OnWarning(New DBServerHandler.WarningEventArgs("A numeric datatype in SQL Server cannot have a size > 28.  Size changed to 28."))
                    ElseIf Me.Precision(voField) < 28 And Me.Scale(voField) > 28 Then
                        GetFieldType &= "(" & Me.Precision(voField) & ", 28)"
                        OnWarning(New DBServerHandler.WarningEventArgs("A numeric datatype in SQL Server cannot have a scale > 28.  Scale changed to 28."))
                    Else
                        GetFieldType &= Me.GetNumericQualifiers(voField)
                    End If
                End If
            ' The unsigned types have no SQL Server counterpart, so both map to int after a
            ' warning that names the server through ServerTypeName.
            Case GetType(ULong).ToString
                OnWarning(New DBServerHandler.WarningEventArgs("Datatype 'unsignedlongint' does not exist in " & Me.ServerTypeName & "'.  Datatype 'unsignedlongint' converted to 'int'"))
                GetFieldType = "int"
            Case GetType(UInteger).ToString
                OnWarning(New DBServerHandler.WarningEventArgs("Datatype 'unsignedint' does not exist in " & Me.ServerTypeName & "'.  Datatype 'unsignedlongint' converted to 'int'"))
                GetFieldType = "int"
            Case GetType(Single).ToString
                GetFieldType = "real"
            ' Byte arrays above 8000 become Image with no suffix. Smaller ones keep the default
            ' name, with the size appended only for a full definition, e.g. size 16 gives the
            ' default followed by (16).
            Case GetType(Byte()).ToString
                If Me.ColumnSize(voField) > 8000 Then
                    GetFieldType = "Image"
                ElseIf vbFullDef Then
                    GetFieldType &= "(" & Me.ColumnSize(voField) & ")"
                End If
        End Select
    End Function
    Public Overrides Function ServerTypeName() As String
        Return "SQL Server"
    End Function
    <ComponentModel.DescriptionAttribute("When overridden, returns a string representing the data from the Column in the Data Row provided")> _
    Public Overrides Function SQLDataString(<ComponentModel.DescriptionAttribute("The row containing the required item of data")> ByVal voRow As System.Data.DataRow, <ComponentModel.DescriptionAttribute("The column identifying the item of Data")> ByVal voCol As System.Data.DataColumn) As String
        Dim vsTick As String
        Dim voData As Object
        vsTick = "'"
        voData = voRow.Item(voCol)
        'check whether the data is DBNull
        If IsDBNull(voData) Then
            Return "null"
        Else
            'Return the data according to its data type
            Select Case voCol.DataType.ToString
                Case GetType(Byte()).ToString
                    ' Binary data cannot be rendered as a literal here, so the caller receives an
                    ' empty string after the warning, not a value.
                    OnWarning(New WarningEventArgs("Unable to Return SQL formatted data for Binary Array data"))
                    Return ""
                Case GetType(Boolean).ToString
                    ' Booleans are written as unquoted 1 or 0, matching the bit type GetFieldType
                    ' chooses for them.
                    Return IIf(CType(voData, Boolean), "1", "0")
                Case GetType(Date).ToString, GetType(TimeSpan).ToString
                    ' Dates and TimeSpans share one quoted "yyyy-MM-dd HH:mm:ss" pattern. A TimeSpan
                    ' is written as an offset from 1900-01-01, the date SQL Server gives a bare time.
                    If TypeOf voData Is TimeSpan Then voData = New Date(1900, 1, 1).Add(CType(voData, TimeSpan))
                    ' For example, a TimeSpan of 1 hour 30 minutes becomes '1900-01-01 01:30:00'.
                    Return vsTick & Format(voData, "yyyy-MM-dd HH:mm:ss") & vsTick
                Case GetType(Integer).ToString, GetType(Long).ToString, GetType(Short).ToString, GetType(Byte).ToString, GetType(Decimal).ToString, GetType(Double).ToString, GetType(ULong).ToString, GetType(UInteger).ToString, GetType(Single).ToString
                    ' The invariant culture keeps the decimal separator a period whatever the
                    ' machine locale, so 3.5 is written as 3.5, unquoted.
                    Return Convert.ToString(voData, Globalization.CultureInfo.InvariantCulture)
                Case GetType(Guid).ToString
                    ' Guid text is quoted as it stands.
                    Return vsTick & voData.ToString & vsTick
                Case Else
                    ' Strings and any type not listed are quoted, with each embedded single quote
                    ' doubled, so O'Brien becomes 'O''Brien'.
                    Return vsTick & Replace(voData.ToString, vsTick, vsTick & vsTick) & vsTick
            End Select
        End If
    End Function
End Class

''' <summary>
''' Handler for Oracle: its type names, numeric limits of 38 and 127, and the dd-MMM-yyyy literal
''' date format.
''' </summary>
<ComponentModel.DescriptionAttribute("Handles OLE DB Provider OraOLEDB.Oracle.1 and Generates for Oracle syntax")> Public Class ServerTypeOracle

    Inherits DBServerHandler
    Public Sub New()
    End Sub

    ''' <summary>
    ''' A Decimal with precision 38 and scale 0 becomes Integer, and a Decimal with scale 255 gets
    ''' scale 4. An Integer with size 3, precision 255 and scale 255 becomes DateTime. Select Case
    ''' True runs one branch, so a Decimal just retyped to Integer is not tested again by the
    ''' Integer branch in the same call.
    ''' </summary>
    Public Overrides Sub CorrectType(ByRef roType As System.Type, ByRef rnPrecision As Integer, ByRef rnScale As Integer, ByRef rnColSize As Integer)
        'Also correct 38,0 to type int
        Dim Temp As Boolean = True
        Select Case Temp
            Case roType Is GetType(Decimal)
                If rnPrecision = 38 AndAlso rnScale = 0 Then
                    roType = GetType(Integer)
                ElseIf rnScale = 255 Then
                    rnScale = 4
                End If
            Case roType Is GetType(Integer)
                If rnColSize = 3 AndAlso rnPrecision = 255 AndAlso rnScale = 255 Then
                    roType = GetType(System.DateTime)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Booleans return smallint at once. Every other branch assigns the function result, and types
    ''' with no branch keep vsDefault.
    ''' </summary>
    Public Overrides Function GetFieldType(ByVal voField As System.Data.DataColumn, ByVal vsDefault As String, ByVal vbFullDef As Boolean) As String
        GetFieldType = vsDefault
        Select Case voField.DataType.ToString
            Case GetType(Boolean).ToString
                Return "smallint"
            Case GetType(String).ToString
                ' String sizes 2147483647 and 536870910 give long and 1073741823 gives clob. Any
                ' other size above 4000 also gives long. Otherwise varchar2 is used, e.g. size 100
                ' with full definition gives varchar2(100).
                If Me.ColumnSize(voField) = 2147483647 OrElse Me.ColumnSize(voField) = 536870910 Then
                    GetFieldType = "long"
                ElseIf Me.ColumnSize(voField) = 1073741823 Then
                    GetFieldType = "clob"
                ElseIf Me.ColumnSize(voField) > 4000 Then
                    GetFieldType = "long"
                Else
                    GetFieldType = "varchar2"
                    If vbFullDef Then
                        GetFieldType &= "(" & Me.ColumnSize(voField) & ")"
                    End If
                End If
            Case GetType(Decimal).ToString
                GetFieldType = "numeric"
                If vbFullDef Then
                    ' Precision is capped at 38 and scale at 127, each with a warning. Precision
                    ' 40 with scale 2 gives numeric(38, 2). Values within the limits, or equal to
                    ' them, take their suffix from GetNumericQualifiers.
                    If Me.Precision(voField) > 38 And Me.Scale(voField) > 127 Then
                        GetFieldType &= "(38, 127)"
                        OnWarning(New DBServerHandler.WarningEventArgs("A numeric datatype in Oracle cannot have a size > 38 or a scale > 127.  Size changed to 38.  Scale changed to 127."))
                    ElseIf Me.Precision(voField) > 38 And Me.Scale(voField) < 127 Then
                        GetFieldType &= "(38, " & Me.Scale(voField) & ")"
                        OnWarning(New DBServerHandler.WarningEventArgs("A numeric datatype in Oracle cannot have a size > 38.  Size changed to 38."))
                    ElseIf Me.Precision(voField) < 38 And Me.Scale(voField) > 127 Then
                        GetFieldType &= "(" & Me.Precision(voField) & ", 127)"
                        OnWarning(New DBServerHandler.WarningEventArgs("A numeric datatype in Oracle cannot have a scale > 127.  Scale changed to 127."))
                    Else
                        GetFieldType &= Me.GetNumericQualifiers(voField)
                    End If
                End If
            ' Every integer width, signed or unsigned, maps to int with no warning.
            Case GetType(Long).ToString, GetType(Long).ToString, GetType(ULong).ToString
                GetFieldType = "int"
            Case GetType(Integer).ToString, GetType(UInteger).ToString
                GetFieldType = "int"
            Case GetType(Single).ToString
                ' Single gets a fixed numeric(19, 4) on full definition, whatever the column's own
                ' precision.
                GetFieldType = "numeric"
                If vbFullDef Then
                    GetFieldType &= "(19, 4)"
                End If
            ' Both time of day and full dates are stored as Date.
            Case GetType(TimeSpan).ToString
                GetFieldType = "Date"
            Case GetType(DateTime).ToString
                GetFieldType = "Date"
            Case GetType(Byte()).ToString
                ' Byte array sizes 2147483647 and 1073741823 give blob. Any other size above 2000
                ' gives long raw, e.g. 3000. Otherwise raw is used, e.g. size 100 with full
                ' definition gives raw(100).
                If Me.ColumnSize(voField) = 2147483647 Or Me.ColumnSize(voField) = 1073741823 Then
                    GetFieldType = "blob"
                ElseIf Me.ColumnSize(voField) > 2000 Then
                    GetFieldType = "long raw"
                Else
                    GetFieldType = "raw"
                    If vbFullDef Then
                        GetFieldType &= "(" & Me.ColumnSize(voField) & ")"
                    End If
                End If
            Case GetType(Guid).ToString
                ' Guids map to rowid.
                GetFieldType = "rowid"
            Case GetType(Byte).ToString
                GetFieldType = "smallint"
            Case GetType(Double).ToString
                GetFieldType = "numeric"
                If vbFullDef Then
                    ' Double gets a fixed numeric(38, 4) on full definition.
                    GetFieldType &= "(38, 4)"
                End If
        End Select
    End Function
    Public Overrides Function ServerTypeName() As String
        Return "Oracle"
    End Function

    <ComponentModel.DescriptionAttribute("When overridden, returns a string representing the data from the Column in the Data Row provided")> _
    Public Overrides Function SQLDataString(<ComponentModel.DescriptionAttribute("The row containing the required item of data")> ByVal voRow As System.Data.DataRow, <ComponentModel.DescriptionAttribute("The column identifying the item of Data")> ByVal voCol As System.Data.DataColumn) As String
        Dim vsTick As String
        Dim voData As Object
        vsTick = "'"
        voData = voRow.Item(voCol)
        'check whether the data is DBNull
        If IsDBNull(voData) Then
            Return "null"
        Else
            'Return the data according to its data type
            Select Case voCol.DataType.ToString
                Case GetType(Byte()).ToString
                    OnWarning(New WarningEventArgs("Unable to Return SQL formatted data for Binary Array data"))
                    Return ""
                Case GetType(Boolean).ToString
                    Return IIf(CType(voData, Boolean), "1", "0")
                Case GetType(Date).ToString, GetType(TimeSpan).ToString
                    If TypeOf voData Is TimeSpan Then voData = New Date(1900, 1, 1).Add(CType(voData, TimeSpan))
                    ' The MMM month abbreviation is taken from the current culture's month names.
                    ' A TimeSpan of 1 hour 30 minutes becomes '01-Jan-1900 01:30:00' under an
                    ' English culture.
                    Return vsTick & Format(voData, "dd-MMM-yyyy HH:mm:ss") & vsTick
                Case GetType(Integer).ToString, GetType(Long).ToString, GetType(Short).ToString, GetType(Byte).ToString, GetType(Decimal).ToString, GetType(Double).ToString, GetType(ULong).ToString, GetType(UInteger).ToString, GetType(Single).ToString
                    Return Convert.ToString(voData, Globalization.CultureInfo.InvariantCulture)
                Case GetType(Guid).ToString
                    Return vsTick & voData.ToString & vsTick
                Case Else
                    Return vsTick & Replace(voData.ToString, vsTick, vsTick & vsTick) & vsTick
            End Select
        End If
    End Function

End Class

''' <summary>
''' Handler for MySQL: it also trims table names and maps unsigned integers to native unsigned
''' types.
''' </summary>
<ComponentModel.DescriptionAttribute("Handles OLE DB Provider MySqlProv.3.0 and Generates for MySQL 3.0 syntax")> Public Class ServerTypeMySQL

    Inherits DBServerHandler
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Removes one trailing character whose code is 0 from the table name. The name must be
    ''' non-empty, since its last character is read directly.
    ''' </summary>
    Public Overrides Sub CorrectTableName(ByRef rsTableName As String)
        If Asc(rsTableName.Chars(rsTableName.Length - 1)) = 0 Then
            rsTableName = Left$(rsTableName, Len(rsTableName) - 1)
        End If
    End Sub

    ''' <summary>
    ''' A Short with size 1, precision 1 and scale 0 becomes Byte. A Decimal with 20, 20 and 0
    ''' becomes ULong, and a Decimal with scale 255 gets scale 4. A Long with 4, 4 and 0 becomes
    ''' UInteger. Select Case True runs only the first matching branch.
    ''' </summary>
    Public Overrides Sub CorrectType(ByRef roType As System.Type, ByRef rnPrecision As Integer, ByRef rnScale As Integer, ByRef rnColSize As Integer)
        Dim Temp As Boolean = True
        Select Case Temp
            Case roType Is GetType(Short)
                If rnColSize = 1 AndAlso rnPrecision = 1 AndAlso rnScale = 0 Then
                    roType = GetType(Byte)
                End If
            Case roType Is GetType(Decimal)
                If rnColSize = 20 AndAlso rnPrecision = 20 AndAlso rnScale = 0 Then
                    roType = GetType(ULong)
                ElseIf rnScale = 255 Then
                    rnScale = 4
                End If
            Case roType Is GetType(Long)
                If rnColSize = 4 AndAlso rnPrecision = 4 AndAlso rnScale = 0 Then
                    roType = GetType(UInteger)
                End If
            Case roType Is GetType(DateTime)
                If rnColSize = 6 Then
                    If rnPrecision = 6 Then
                        If rnScale = 0 Then
                            roType = GetType(System.DateTime)
                        End If
                    End If
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Types with no branch here, including Integer, Short, Double and DateTime, return vsDefault
    ''' unchanged.
    ''' </summary>
    Public Overrides Function GetFieldType(ByVal voField As System.Data.DataColumn, ByVal vsDefault As String, ByVal vbFullDef As Boolean) As String
        GetFieldType = vsDefault
        Select Case voField.DataType.ToString
            Case GetType(Boolean).ToString
                GetFieldType = "bool"
            Case GetType(Single).ToString
                GetFieldType = "float"
            Case GetType(Decimal).ToString
                GetFieldType = "decimal"
                If vbFullDef Then
                    ' Precision and scale are each capped at 253 with a warning. Precision 300
                    ' with scale 2 gives decimal(253, 2). Otherwise GetNumericQualifiers supplies
                    ' the suffix.
                    If Me.Precision(voField) > 253 And Me.Scale(voField) > 253 Then
                        GetFieldType &= "(253, 253)"
                        OnWarning(New DBServerHandler.WarningEventArgs("A numeric datatype in MYSQL cannot have a size > 253 or a scale > 253.  Size changed to 253.  Scale changed to 253."))
                    ElseIf Me.Precision(voField) > 253 And Me.Scale(voField) < 253 Then
                        GetFieldType &= "(253, " & Me.Scale(voField) & ")"
                        OnWarning(New DBServerHandler.WarningEventArgs("A numeric datatype in MYSQL cannot have a size > 253.  Size changed to 253."))
                    ElseIf Me.Precision(voField) < 253 And Me.Scale(voField) > 253 Then
                        GetFieldType &= "(" & Me.Precision(voField) & ", 253)"
                        OnWarning(New DBServerHandler.WarningEventArgs("A numeric datatype in MYSQL cannot have a scale > 253.  Scale changed to 253."))
                    Else
                        GetFieldType &= Me.GetNumericQualifiers(voField)
                    End If
                End If
            Case GetType(TimeSpan).ToString
                GetFieldType = "time"
            Case GetType(Guid).ToString
                ' Guids have no native type here, so they are stored as text after a warning,
                ' varchar(255) on full definition.
                Me.OnWarning(New DBServerHandler.WarningEventArgs("Datatype 'UniqueID' does not exist in " & Me.ServerTypeName & "'.  Datatype 'UniqueID' converted to 'varchar(255)'"))
                GetFieldType = "varchar"
                If vbFullDef Then
                    GetFieldType &= "(255)"
                End If
            Case GetType(Long).ToString
                GetFieldType = "bigint"
            Case GetType(ULong).ToString
                ' Unsigned widths keep their range through MySQL's unsigned modifier.
                GetFieldType = "bigint unsigned"
            Case GetType(UInteger).ToString
                GetFieldType = "int unsigned"
            Case GetType(String).ToString
                ' Strings longer than 255 characters become longtext, e.g. size 300. Anything
                ' shorter is varchar, e.g. size 80 gives varchar(80).
                If Me.ColumnSize(voField) > &HFF Then
                    GetFieldType = "longtext"
                Else
                    GetFieldType = "varchar"
                    If vbFullDef Then
                        GetFieldType &= "(" & Me.ColumnSize(voField) & ")"
                    End If
                End If
            Case GetType(Byte()).ToString
                ' Byte arrays under 256 keep the default name, with the size appended on full
                ' definition. Sizes up to 65535 give blob and sizes up to 16777215 give
                ' mediumblob, e.g. 70000. Anything larger gives longblob.
                If Me.ColumnSize(voField) < &H100 Then
                    If vbFullDef Then
                        GetFieldType &= "(" & Me.ColumnSize(voField) & ")"
                    End If
                ElseIf Me.ColumnSize(voField) < &H10000 Then
                    GetFieldType = "blob"
                ElseIf Me.ColumnSize(voField) < &H1000000 Then
                    GetFieldType = "mediumblob"
                Else
                    GetFieldType = "longblob"
                End If
        End Select
    End Function
    Public Overrides Function ServerTypeName() As String
        Return "MySQL 4.0"
    End Function
    <ComponentModel.DescriptionAttribute("When overridden, returns a string representing the data from the Column in the Data Row provided")> _
    Public Overrides Function SQLDataString(<ComponentModel.DescriptionAttribute("The row containing the required item of data")> ByVal voRow As System.Data.DataRow, <ComponentModel.DescriptionAttribute("The column identifying the item of Data")> ByVal voCol As System.Data.DataColumn) As String
        Dim vsTick As String
        Dim voData As Object
        vsTick = "'"
        voData = voRow.Item(voCol)
        'check whether the data is DBNull
        If IsDBNull(voData) Then
            Return "null"
        Else
            'Return the data according to its data type
            Select Case voCol.DataType.ToString
                Case GetType(Byte()).ToString
                    OnWarning(New WarningEventArgs("Unable to Return SQL formatted data for Binary Array data"))
                    Return ""
                Case GetType(Boolean).ToString
                    ' Booleans are written as unquoted 1 or 0, which fits the bool type
                    ' GetFieldType chooses.
                    Return IIf(CType(voData, Boolean), "1", "0")
                Case GetType(Date).ToString, GetType(TimeSpan).ToString
                    If TypeOf voData Is TimeSpan Then voData = New Date(1900, 1, 1).Add(CType(voData, TimeSpan))
                    Return vsTick & Format(voData, "yyyy-MM-dd HH:mm:ss") & vsTick
                Case GetType(Integer).ToString, GetType(Long).ToString, GetType(Short).ToString, GetType(Byte).ToString, GetType(Decimal).ToString, GetType(Double).ToString, GetType(ULong).ToString, GetType(UInteger).ToString, GetType(Single).ToString
                    ' The invariant culture keeps a period as the decimal separator on every
                    ' locale.
                    Return Convert.ToString(voData, Globalization.CultureInfo.InvariantCulture)
                Case GetType(Guid).ToString
                    Return vsTick & voData.ToString & vsTick
                Case Else
                    Return vsTick & Replace(voData.ToString, vsTick, vsTick & vsTick) & vsTick
            End Select
        End If
    End Function
End Class
