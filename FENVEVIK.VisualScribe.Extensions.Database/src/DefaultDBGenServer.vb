Imports System.ComponentModel

''' <summary>
''' When overridden, returns a string representing the data in from the Column in the Data Row provided
''' </summary>
''' <remarks>Note that if the Type of the value is DBNull, the word 'null' is returned</remarks>
<Description("When overridden, returns a string representing the data in from the Column in the Data Row provided")> _
Public Class DefaultDBGenServer
    Inherits DBServerGenHandler

    ''' <summary>
    ''' Appends to vsDefault in a fixed order: identity, then nullability, then default. For
    ''' TypeAndSize the input comes back unchanged. Example: "INT" with seed 1, step 1 and nulls
    ''' disallowed gives "INT IDENTITY(1,1) NOT NULL".
    ''' </summary>
    Public Overrides Function GetFieldInfo(ByVal voField As DataColumn, ByVal vsDefault As String, ByVal vnType As FieldInfoType) As String
        Dim sDefault As String = vsDefault
        If vnType = FieldInfoType.CreationSyntax Then
            If voField.AutoIncrement Then
                sDefault = sDefault & " IDENTITY(" & voField.AutoIncrementSeed & "," & voField.AutoIncrementStep & ")"
            End If
            If voField.AllowDBNull = False Then
                sDefault = sDefault & " NOT NULL"
            End If
            If FieldDataType.DefaultValue(voField) <> "" Then
                sDefault = sDefault & " DEFAULT " & FieldDataType.DefaultValue(voField)
            End If
        End If
        Return sDefault
    End Function

    ''' <summary>
    ''' When overridden, returns a string representing the data in from the Column in the Data Row provided
    ''' </summary>
    <Description("When overridden, returns a string representing the data in from the Column in the Data Row provided")> _
    Public Overrides Function SQLDataString( _
                <Description("The row containing the required item of data")> ByVal voRow As DataRow, _
                <Description("The column identifying the item of Data")> ByVal voCol As DataColumn) As String
        Dim oValue As Object
        Dim sDelimiter As String = Delimiter()
        oValue = voRow.Item(voCol)
        ' Checked before the type switch, so a null of any column type becomes the unquoted word
        ' null.
        If IsDBNull(oValue) Then Return "null"
        ' Matching is on the full type name text, so any type not listed here falls to the
        ' delimited string branch.
        Select Case voCol.DataType.ToString
            Case GetType(System.Byte()).ToString
                ' No value is produced for byte arrays; after the warning, control reaches the
                ' empty-string return below.
                OnWarning(New DBServerGenHandler.WarningEventArgs("Unable to Return SQL formatted data for Binary Array data"))
            Case GetType(System.Boolean).ToString
                Return IIf(CBool(oValue), "1", "0")
            Case GetType(System.DateTime).ToString, GetType(System.TimeSpan).ToString
                If TypeOf oValue Is TimeSpan Then oValue = New Date(1900, 1, 1).Add(CType(oValue, TimeSpan))
                Return sDelimiter & Format(oValue, "yyyy-MM-dd HH:mm:ss") & sDelimiter
            Case GetType(System.Int32).ToString, GetType(System.Int64).ToString, GetType(System.Int16).ToString, GetType(System.Byte).ToString, GetType(System.Decimal).ToString, GetType(System.Double).ToString, GetType(System.UInt64).ToString, GetType(System.UInt32).ToString, GetType(System.Single).ToString
                Return Convert.ToString(oValue, System.Globalization.CultureInfo.InvariantCulture)
            Case GetType(System.Guid).ToString
                ' Guid text holds only hex digits and dashes, so it is wrapped without doubling
                ' delimiters.
                Return sDelimiter & oValue.ToString & sDelimiter
            ' Example: with the ' delimiter, O'Neil becomes 'O''Neil'.
            Case Else
                'Apply a Replace of the String Delimiter, in case it needs to be done for this data
                Return sDelimiter & Replace(oValue.ToString, sDelimiter, sDelimiter & sDelimiter, 1, , CompareMethod.Binary) & sDelimiter
        End Select
        Return ""
    End Function

    ''' <summary>
    ''' Returns the SQL representation of the name of the specified database table for the current database server.
    ''' </summary>
    ''' <param name="voTable">The specified database table name</param>
    ''' <returns>The SQL formatted version of the name of the database table.</returns>
    <Description("Returns the SQL representation of the name of the specified database table for the current database server.")> _
    Public Overrides Function GetSQLFormattedTableName( _
                <Description("The specified database table name")> ByVal voTable As DBTable.DataTableName) As String
        ' Empty database and owner parts are left out along with their dot. Example: "Sales",
        ' "dbo", "Order Items" gives Sales.dbo.[Order Items]; with no owner it gives Sales.[Order
        ' Items].
        Dim sDBName As String = voTable.DBName
        Dim sOwner As String = voTable.Owner
        If sDBName <> "" Then
            ' The name is formatted in place through the ByRef argument, and all three parts use
            ' the table-name rule.
            GetSQLFormattedName(sDBName, ItemType.TableName)
            sDBName = sDBName & "."
        End If
        If sOwner <> "" Then
            GetSQLFormattedName(sOwner, ItemType.TableName)
            sOwner = sOwner & "."
        End If
        Dim sTableName As String = voTable.TableName
        GetSQLFormattedName(sTableName, ItemType.TableName)
        Return sDBName & sOwner & sTableName
    End Function

    Public Overrides Function ServerTypeName() As String
        Return "Generic Server"
    End Function
    Public Overrides Function ServerTypeProgName() As String
        Return "Generic"
    End Function

End Class
