' Generates Oracle SQL text and reads SQL Server schema details through OLE DB. ServerGenOracle
' maps DataColumn .NET types to Oracle column types, renders row values as SQL literals, and
' formats identifiers into the owner.table@db form. Its formatting methods all pass names through
' GetSQLFormattedName, which shares the mchBadChars set. ServerOLEDBImportSQLServer corrects
' column types reported by the provider, loads UNIQUE constraints into an already-built DataTable,
' lists views, and names ServerGenSQLServer as its paired generator. Option Compare Text makes
' every = and <> string comparison here case-insensitive.
Option Compare Text

Imports System.ComponentModel
Imports FENVEVIK.VisualScribe.Extensions.Database
Imports FENVEVIK.VisualScribe.Extensions.Database.DatabaseInfo
Imports FENVEVIK.VisualScribe.Extensions.Database.DataTypes
Imports FENVEVIK.VisualScribe.Extensions.Database.Formats
Imports FENVEVIK.VisualScribe.Extensions.Database.Handlers

<Description("Handles OLE DB Provider OraOLEDB.Oracle.1 and Generates for Oracle syntax")> _
Public Class ServerGenOracle
        Inherits DBServerGenHandler

    ''' <summary>
    ''' If a name contains any of these characters, GetSQLFormattedName wraps it in double quotes.
    ''' The set includes the trailing space, and the doubled quote inside the literal stands for one
    ''' double quote character.
    ''' </summary>
    Private mchBadChars As Char() = "`~!@#$%^&()-_=+\|[{]};:'"",<.>/? ".ToCharArray()

#Region " ServerTypeName() "
    Public Overrides Function ServerTypeName() As String
        Return "Oracle"
    End Function

    Public Overrides Function ServerTypeProgName() As String
        Return "Oracle"
    End Function
#End Region

#Region " GetFieldInfo() "
    ''' <summary>
    ''' Starts from vsDefault and replaces it only for the types listed in the Select, so any other
    ''' type (Int16 or Char, for example) returns vsDefault. The NOT NULL and DEFAULT parts are
    ''' added only when creation syntax is asked for.
    ''' </summary>
    Public Overrides Function GetFieldInfo(ByVal voField As System.Data.DataColumn, ByVal vsDefault As String, _
                                  <Description("The type of information to return about the field, such as field name, size, precision, scale.")> _
                                  ByVal vnType As FieldInfoType) As String
        Dim sTypeName As String = vsDefault

        'the default if all other conditions fail
        Dim sBasicType As String = voField.DataType.ToString
        ' Cases match on full type names such as "System.String", compared without regard to case
        ' because of Option Compare Text.
        Select Case sBasicType
            Case GetType(Boolean).ToString
                sTypeName = "smallint"
            Case GetType(String).ToString
                ' The order matters: 1073741823 must be tested before the > 4000 test, or it would
                ' give "long" instead of "clob". For example, size 50 gives "varchar2(50)", size
                ' 8000 gives "long", and Int32.MaxValue gives "long".
                If _
                    FieldDataType.ColumnSize(voField) = Int32.MaxValue OrElse
                    FieldDataType.ColumnSize(voField) = 536870910 Then
                    sTypeName = "long"
                ElseIf FieldDataType.ColumnSize(voField) = 1073741823 Then
                    sTypeName = "clob"
                ElseIf FieldDataType.ColumnSize(voField) > 4000 Then
                    sTypeName = "long"
                Else
                    sTypeName = "varchar2"
                    sTypeName = sTypeName & "(" & FieldDataType.ColumnSize(voField) & ")"
                End If
            Case GetType(Decimal).ToString
                sTypeName = "numeric"
                ' Oversized precision or scale is clamped and reported through OnWarning, so
                ' generation goes on. For example, precision 40 with scale 10 gives "numeric(38,
                ' 10)" plus a warning, and precision 10 with scale 2 takes the
                ' GetNumericQualifiers branch.
                If FieldDataType.Precision(voField) > 38 And _
                  FieldDataType.Scale(voField) > 127 Then
                    sTypeName &= "(38, 127)"
                    OnWarning( _
                      New WarningEventArgs( _
                        "A numeric datatype in Oracle cannot have a size > 38 or a scale > 127.  Size changed to 38.  Scale changed to 127."))
                ElseIf FieldDataType.Precision(voField) > 38 And _
                  FieldDataType.Scale(voField) < 127 Then
                    sTypeName &= "(38, " & FieldDataType.Scale(voField) & ")"
                    OnWarning( _
                      New WarningEventArgs( _
                        "A numeric datatype in Oracle cannot have a size > 38.  Size changed to 38."))
                ElseIf FieldDataType.Precision(voField) < 38 And _
                  FieldDataType.Scale(voField) > 127 Then
                    sTypeName &= "(" & FieldDataType.Precision(voField) & ", 127)"
                    OnWarning( _
                      New WarningEventArgs( _
                        "A numeric datatype in Oracle cannot have a scale > 127.  Scale changed to 127."))
                Else
                    sTypeName &= GetNumericQualifiers(voField)
                End If
            ' Long is the same type as Int64, so this label repeats it; all the 64-bit and 32-bit
            ' integer types end up as "int".
            Case GetType(Int64).ToString, GetType(Long).ToString, _
                  GetType(UInt64).ToString
                sTypeName = "int"
            Case GetType(Integer).ToString, GetType(UInteger).ToString
                sTypeName = "int"
            ' Single always becomes numeric(19, 4) and Double numeric(38, 4), whatever the
            ' column's own precision.
            Case GetType(Single).ToString
                sTypeName = "numeric"
                sTypeName &= "(19, 4)"
            ' TimeSpan is stored as a Date; SQLDataString turns a TimeSpan value into a date on 1
            ' Jan 1900 to match.
            Case GetType(TimeSpan).ToString
                sTypeName = "Date"
            Case GetType(DateTime).ToString
                sTypeName = "Date"
            Case GetType(Byte()).ToString
                ' Binary sizes: Int32.MaxValue or 1073741823 give "blob", anything over 2000 gives
                ' "long raw", and otherwise size 16 gives "raw(16)".
                If _
                    FieldDataType.ColumnSize(voField) = Int32.MaxValue Or _
                    FieldDataType.ColumnSize(voField) = 1073741823 Then
                    sTypeName = "blob"
                ElseIf FieldDataType.ColumnSize(voField) > 2000 Then
                    sTypeName = "long raw"
                Else
                    sTypeName = "raw"
                    sTypeName = sTypeName & "(" & FieldDataType.ColumnSize(voField) & ")"
                End If
            Case GetType(Guid).ToString
                sTypeName = "rowid"
            Case GetType(Byte).ToString  ' tinyint seems to come back as a byte as I read the Access 2000 OLEDB driver
                sTypeName = "smallint"
            Case GetType(Double).ToString
                sTypeName = "numeric"
                sTypeName &= "(38, 4)"
        End Select

        ' With creation syntax, a non-nullable column whose default text is 'x' becomes, for
        ' example, "varchar2(50) NOT NULL DEFAULT 'x'". The default text is appended exactly as
        ' FieldDataType.DefaultValue returns it.
        If vnType = FieldInfoType.CreationSyntax Then
            If voField.AllowDBNull = False Then
                sTypeName &= " NOT NULL"
            End If
            If FieldDataType.DefaultValue(voField) <> "" Then
                sTypeName &= " DEFAULT " & FieldDataType.DefaultValue(voField)
            End If
        End If


        Return sTypeName
    End Function
#End Region

#Region " SQLDataString method "
    ''' <summary>
    ''' Renders one cell as an Oracle literal that can be placed directly into generated INSERT or
    ''' UPDATE text.
    ''' </summary>
    <Description("When overridden, returns a string representing the data from the Column in the Data Row provided")> _
    Public Overrides Function SQLDataString( _
      <Description("The row containing the required item of data")> ByVal voRow As System.Data.DataRow, _
              <Description("The column identifying the item of Data")> _
              ByVal voCol As System.Data.DataColumn) As String
        Dim sStringBoundary As String = "'"


        Dim StringType As String

        Dim DataValue As Object
        DataValue = voRow.Item(voCol)
        ' The DBNull check comes before the type dispatch, so a null of any column type gives the
        ' bare keyword null.
        If IsDBNull(DataValue) Then
            Return "null"
        End If

        StringType = voCol.DataType.ToString
        Select Case StringType
            ' After the warning, control leaves the Select and reaches the final Return, so binary
            ' data yields an empty string.
            Case GetType(Byte()).ToString
                OnWarning( _
                   New WarningEventArgs( _
                     "Unable to Return SQL formatted data for Binary Array data"))
            Case GetType(Boolean).ToString
                ' Booleans are written as 1 or 0, matching the smallint that GetFieldInfo chooses
                ' for Boolean columns.
                Return IIf(DataValue, "1", "0")
            Case GetType(DateTime).ToString, GetType(TimeSpan).ToString
                ' A span of 1 hour 30 minutes becomes 01-Jan-1900 01:30:00. The MMM month
                ' abbreviation is read back by the MON element of the Oracle mask.
                If TypeOf DataValue Is TimeSpan Then DataValue = New Date(1900, 1, 1).Add(CType(DataValue, TimeSpan))
                Return _
                  "TO_DATE(" & sStringBoundary & Format(DataValue, "dd-MMM-yyyy HH:mm:ss") & _
                  sStringBoundary & ", " & sStringBoundary & "DD-MON-YYYY HH24:MI:SS" & sStringBoundary & ")"
            ' The invariant culture fixes the decimal separator as ".", so 3.5 is written as 3.5
            ' whatever the current culture.
            Case GetType(Int32).ToString, GetType(Int64).ToString, GetType(Int16).ToString, _
              GetType(Byte).ToString, GetType(Decimal).ToString, GetType(Double).ToString, _
              GetType(UInt64).ToString, GetType(UInt32).ToString, GetType(Single).ToString
                Return Convert.ToString(DataValue, System.Globalization.CultureInfo.InvariantCulture)
            Case GetType(Guid).ToString
                ' A Guid's text form contains no single quotes, so it is quoted without escaping.
                Return sStringBoundary & DataValue.ToString & sStringBoundary
            Case Else
                ' Any other type is quoted, with embedded quotes doubled: O'Neil becomes
                ' 'O''Neil'.
                Return sStringBoundary & Replace(DataValue.ToString, sStringBoundary, sStringBoundary & sStringBoundary) & sStringBoundary
        End Select
        ' Reached only from the binary branch, which has no Return of its own.
        Return ""
    End Function
#End Region

#Region " psGetConstraintQuery() "
    ''' <summary>Returns the SQL string for finding constraints of a specified type</summary>
    ''' <param name="voTableName">The Table for which to find constraints</param>
    ''' <param name="vsConstType">The type of constraint (ex: PRIMARY KEY)</param>
    ''' <returns>The SQL string statement</returns>
    Private Function psGetConstraintQuery(ByVal voTableName As DBTable.DataTableName, _
      ByVal vsConstType As String) As String
        ' Joins the constraint columns to the constraints by both table and constraint name. The
        ' owner filter is added only for a non-empty owner. Quotes are doubled in the table and
        ' owner names, but vsConstType is inserted as given.
        Return "SELECT COLUMN_NAME, USER_CONSTRAINTS.CONSTRAINT_NAME, " & _
          "USER_CONSTRAINTS.TABLE_NAME FROM ALL_CONS_COLUMNS, USER_CONSTRAINTS " & _
          "WHERE ALL_CONS_COLUMNS.TABLE_NAME = USER_CONSTRAINTS.TABLE_NAME AND " & _
          "ALL_CONS_COLUMNS.CONSTRAINT_NAME = USER_CONSTRAINTS.CONSTRAINT_NAME AND " & _
          "CONSTRAINT_TYPE = '" & vsConstType & "' " & _
          "AND USER_CONSTRAINTS.TABLE_NAME = '" & _
          voTableName.TableName.Replace("'", "''") & "'" & _
          IIf(voTableName.Owner = "", "", _
          " AND USER_CONSTRAINTS.OWNER = '" & _
          voTableName.Owner.Replace("'", "''") & "'")
    End Function
#End Region

#Region " GetGroupByToken() "
    Protected Overrides Function GetGroupByToken(ByVal voGroupByType As WhereClauseInfo.Field.GroupByType) As String
        ' Var maps to Oracle's Variance, and CountDistinct raises an error. Every other kind uses
        ' the base class token.
        Select Case voGroupByType
            Case WhereClauseInfo.Field.GroupByType.Var
                Return "Variance"
            Case WhereClauseInfo.Field.GroupByType.CountDistinct
                ' The distinct form is rejected outright, and the message names it by the base
                ' class token.
                Throw New ApplicationException( _
                  "'" & MyBase.GetGroupByToken(voGroupByType) & "' is not available for " & ServerTypeName())
            Case Else
                Return MyBase.GetGroupByToken(voGroupByType)
        End Select
    End Function
#End Region

#Region " GetSQLFormattedName "
    <Description("Corrects a Table/Field name that is not compatable with the SQL for the current database server.")> _
    Protected Overrides Sub GetSQLFormattedName( _
      <Description("The table/field name to be corrected")> ByRef rsName As String, _
      ByVal vnType As ItemType)
        ' The name is changed in place through ByRef. A name that already starts with a double
        ' quote is taken as already formatted and is neither cut nor re-quoted.
        If Not rsName.StartsWith("""") Then
            Select Case vnType
                ' Field names are not cut to 30 characters; table names (also database and owner
                ' names) and any other kind are.
                Case ItemType.FieldName
                Case ItemType.TableName
                    rsName = Left(rsName, 30)
                Case Else
                    rsName = Left(rsName, 30)
            End Select
            ' A bare * is never quoted, so it still works as a select-all.
            If rsName <> "*" Then
                ' The name is quoted if it has a bad character or is not all upper case.
                ' String.Compare with False is case-sensitive whatever Option Compare says. For
                ' example, EMP stays as it is, while Emp becomes "Emp". Cutting happens first, so
                ' a quoted name can be 32 characters long.
                If rsName.IndexOfAny(mchBadChars) <> -1 OrElse _
                  String.Compare(rsName.ToUpper, rsName, False) <> 0 Then
                    rsName = """" & rsName & """"
                End If
            End If
        End If
    End Sub
#End Region

#Region " GetSQLFormattedTableName() "
    <Description("Returns the SQL representation of the name of the specified database table for " & _
                "the current database server.")> _
    Public Overrides Function GetSQLFormattedTableName( _
      <Description("The specified database table")> ByVal voTable As DBTable.DataTableName) _
          As String
        ' Builds owner.table@db, leaving out each empty part. For example, owner SALES, table
        ' ORDERS and database REMOTE give SALES.ORDERS@REMOTE. Owner and database use the
        ' TableName rules, so they are also cut to 30 characters.
        Dim sDB As String = voTable.DBName
        If sDB <> "" Then
            GetSQLFormattedName(sDB, ItemType.TableName)
            sDB = "@" & sDB
        End If
        Dim sOwner As String = voTable.Owner
        If sOwner <> "" Then
            GetSQLFormattedName(sOwner, ItemType.TableName)
            sOwner &= "."
        End If
        Dim sTable As String = voTable.TableName
        GetSQLFormattedName(sTable, ItemType.TableName)
        Return sOwner & sTable & sDB
    End Function
#End Region

#Region " GetSQLFormattedQualifiedFieldName "
    Public Overrides Function GetSQLFormattedQualifiedFieldName( _
      <Description("The specified database table")> ByVal voTable As DBTable.DataTableName, _
      <Description("The field name")> ByVal vsFieldName As String) As String
        ' With no database name, the base class formats the name. Otherwise the result takes the
        ' form SALES.ORDERS.ID@REMOTE, and the field name is not cut.
        Dim sDB As String = voTable.DBName
        If sDB = "" Then _
              Return MyBase.GetSQLFormattedQualifiedFieldName(voTable, vsFieldName)
        ' the above line is a cop-out because Oracle does not instantly support
        ' referencing the field in a different database
        Dim sOwner As String = voTable.Owner
        If sOwner <> "" Then
            GetSQLFormattedName(sOwner, ItemType.TableName)
            sOwner &= "."
        End If
        GetSQLFormattedName(sDB, ItemType.TableName)
        sDB = "@" & sDB
        Dim sTable As String = voTable.TableName
        GetSQLFormattedName(sTable, ItemType.TableName)
        GetSQLFormattedName(vsFieldName, ItemType.FieldName)
        Return sOwner & sTable & "." & vsFieldName & sDB
    End Function
#End Region

End Class

<Description("Handles OLE DB Provider SQLOLEDB.1 and Generates for SQL-Server syntax")> _
Public Class ServerOLEDBImportSQLServer
        Inherits DBServerOLEDBImportHandler

#Region " CorrectType "
    ''' <summary>
    ''' Adjusts, through ByRef, the type, precision, scale and size the provider reported for one
    ''' schema column.
    ''' </summary>
    Protected Overrides Sub CorrectType( _
      ByRef roType As System.Type, ByRef rnPrecision As Integer, ByRef rnScale As Integer, _
      ByRef rnColSize As Integer, ByRef rsOrigType As String, ByVal voSchemaRow As DataRow)
        Dim bErrWarnReq As Boolean = True ' all types require warnings

        ' bErrWarnReq is True, so this acts as Select Case True: the first Case whose type test is
        ' True runs, and only that one.
        Select Case bErrWarnReq
            Case roType Is GetType(Decimal)  'vNumeric
                ' A scale of 255 is replaced by 4.
                If rnScale = 255 Then
                    rnScale = 4
                End If
            Case roType Is GetType(Byte())  'vBinary
                ' BUG! in the OLEDB driver interpretes a 'datetime' as a byte array,
                '      the precision and the scale are both set to 255 as well
                '      the column size is set to 8
                If rnColSize = 8 AndAlso rnPrecision = 255 AndAlso rnScale = 255 Then
                    ' Only the type changes here; size 8 and the 255 precision and scale stay as
                    ' reported, and the DateTime case below does not run for this column.
                    roType = GetType(Date)
                End If
            Case roType Is GetType(DateTime) 'vDateTime 
                ' the schema table TO BE buggy -- it returns a column size of 16, but really they are 8!
                If rnColSize = 16 And rnPrecision = 16 Then
                    ' 6 marks a smalldatetime for ServerGenSQLServer.GetFieldInfo. Any other
                    ' DateTime column is set to 16.
                    rnColSize = 6
                Else
                    rnColSize = 16
                End If
            Case roType Is GetType(Object) 'vVariant 
                ' A 16-byte Object column becomes a String with size Integer.MaxValue - 2; Object
                ' columns of other sizes are left unchanged.
                If rnColSize = 16 Then
                    roType = GetType(String)
                    rnColSize = Integer.MaxValue - 2
                End If
        End Select
    End Sub
#End Region

#Region " GetUniqueConstraints "
    ''' <summary>
    ''' Reads the table's UNIQUE constraints from INFORMATION_SCHEMA and adds them to voForTable.
    ''' The table must already hold columns whose names match the reported COLUMN_NAME values.
    ''' </summary>
    Protected Overrides Sub GetUniqueConstraints( _
      ByVal voFromDB As System.Data.Common.DbConnection, _
      ByVal voForTable As System.Data.DataTable)
        Dim helper As DBTable.DataTableHelper = New DBTable.DataTableHelper(voForTable)
        Dim oTN As DBTable.DataTableName = New DBTable.DataTableName
        oTN.SetTableName(helper)
        oTN.DBName = ""
        Dim sTbl As String = RelatedGenHandler().GetSQLFormattedTableName(oTN)

        ' Ordering by the constraint name (column 2) keeps each constraint's rows together, which
        ' the grouping loop below depends on. Quotes are doubled in the table and owner names.
        Dim oCmd As New OleDb.OleDbCommand( _
          "SELECT TC.TABLE_NAME, TC.CONSTRAINT_NAME, COLUMN_NAME " & _
          "FROM INFORMATION_SCHEMA.CONSTRAINT_COLUMN_USAGE CCU inner join INFORMATION_SCHEMA.TABLE_CONSTRAINTS TC " & _
          "on TC.TABLE_NAME = CCU.TABLE_NAME and TC.CONSTRAINT_NAME = CCU.CONSTRAINT_NAME where TC.TABLE_NAME = '" & _
          oTN.TableName.Replace("'", "''") & "' " & _
          "and CONSTRAINT_TYPE= 'UNIQUE' " & _
          IIf(oTN.Owner = "", "", " and TC.TABLE_SCHEMA = '" & oTN.Owner.Replace("'", "''") & "'") & " order by 2 ", DirectCast(voFromDB, OleDb.OleDbConnection))
        Dim oSets As New DalnoRexSettings
        ' The timeout comes from the settings object, not from the connection.
        oCmd.CommandTimeout = oSets.CommandTimeoutSeconds
        Dim myDA As OleDb.OleDbDataAdapter = New OleDb.OleDbDataAdapter(oCmd)
        Dim myDT As DataTable = New DataTable
        Dim myDR As DataRow
        myDA.Fill(myDT)
        Dim curConstraintName As String = ""
        Dim oColl As ArrayList = Nothing

        ' Rows are grouped by constraint name: (UQ_A,X), (UQ_A,Y), (UQ_B,Z) give UQ_A(X,Y), added
        ' when the UQ_B row arrives, and UQ_B(Z), added after the loop.
        For Each myDR In myDT.Rows
            ' The first row always differs from the empty starting name, and Option Compare Text
            ' makes the name test case-insensitive.
            If myDR.Item("CONSTRAINT_NAME") <> curConstraintName Then
                If Not oColl Is Nothing Then
                    Dim oConstraint As UniqueConstraint = _
                    New UniqueConstraint(curConstraintName, _
                                         DirectCast(oColl.ToArray(GetType(DataColumn)), DataColumn()), _
                                         False)
                    ' A DataException from Add is swallowed, so a clashing constraint does not
                    ' stop the other constraints from loading.
                    Try
                        voForTable.Constraints.Add(oConstraint)
                    Catch myEx As DataException
                        ' Ignore silly errors then
                    End Try
                    oColl = Nothing
                End If
                curConstraintName = CStr(myDR.Item("CONSTRAINT_NAME"))
            End If
            If oColl Is Nothing Then
                oColl = New ArrayList
            End If
            oColl.Add(voForTable.Columns.Item(myDR.Item("COLUMN_NAME")))
        Next
        ' Adds the last group; with no rows, oColl is still Nothing and nothing is added.
        If Not oColl Is Nothing Then
            Dim oConstraint As UniqueConstraint = _
            New UniqueConstraint(curConstraintName, _
                                 DirectCast(oColl.ToArray(GetType(DataColumn)), DataColumn()), _
                                 False)
            Try
                voForTable.Constraints.Add(oConstraint)
            Catch myEx As DataException
                ' Ignore silly errors then
            End Try
            oColl = Nothing
        End If
    End Sub
#End Region

#Region " ExistingViews "

    <Description("Returns a list of existing views in the specified database as a string array of view names.")> _
    Public Overloads Overrides Function ExistingViews(ByVal voFromDB As System.Data.Common.DbConnection) As DBTable.DataTableName()
        Dim oColl As ArrayList

        ' Lists every view outside the INFORMATION_SCHEMA schema, ordered by view name.
        Dim oCmd As New OleDb.OleDbCommand( _
          "select TABLE_NAME  , TABLE_CATALOG, TABLE_SCHEMA  " & _
          "from INFORMATION_SCHEMA.VIEWS " & _
          "where TABLE_SCHEMA <> 'INFORMATION_SCHEMA' order by 1", DirectCast(voFromDB, OleDb.OleDbConnection))
        Dim oSets As New DalnoRexSettings
        oCmd.CommandTimeout = oSets.CommandTimeoutSeconds
        Dim myDA As OleDb.OleDbDataAdapter = New OleDb.OleDbDataAdapter(oCmd)
        Dim myDT As DataTable = New DataTable
        Dim myDR As DataRow
        myDA.Fill(myDT)
        oColl = New ArrayList

        For Each myDR In myDT.Rows
            ' Appending "" turns a DBNull into an empty string. "Table_Name" still finds
            ' TABLE_NAME because DataRow column lookup falls back to a case-insensitive match. The
            ' database part is left empty.
            oColl.Add(New DBTable.DataTableName(myDR.Item("Table_Name") & "", myDR.Item("TABLE_SCHEMA") & "", ""))
        Next

        ' Returns an empty array when there are no views.
        Return DirectCast(oColl.ToArray(GetType(DBTable.DataTableName)), DBTable.DataTableName())
    End Function

#End Region

    ''' <summary>
    ''' Returns a new generator on each call; GetUniqueConstraints uses it to format the table name.
    ''' </summary>
    Public Overrides Function RelatedGenHandler() As DBServerGenHandler
        Return New ServerGenSQLServer
    End Function

    Public Overrides Function ImportServerName() As String
        Return "SQL Server"
    End Function

    ''' <summary>
    ''' For display only, prefixes the data source: a base name Sales on source DBSRV shows as
    ''' DBSRV\Sales.
    ''' </summary>
    Public Overrides Function DBConnectionName(ByVal voDBConnection As System.Data.Common.DbConnection, ByVal vbForDisplay As Boolean) As String
        Dim retval As String = MyBase.DBConnectionName(voDBConnection, vbForDisplay)
        If vbForDisplay Then
            Dim myServer As String = Me.DatabaseInfo(voDBConnection).DataSource
            retval = myServer & "\" & retval
        End If
        Return retval
    End Function

End Class
