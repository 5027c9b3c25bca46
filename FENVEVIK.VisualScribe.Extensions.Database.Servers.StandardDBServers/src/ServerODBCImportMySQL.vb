' Imports a MySQL schema over an ODBC connection into DataTables by overriding steps of the ODBC
' import handler. Table and view lists, column layouts and index rows come from information_schema
' through pdtQuery, and data types come from an embedded XML resource. pGetFKNames reads foreign
' key rows from information_schema.key_column_usage and serves two callers: GetForeignKeys builds
' the constraints from them, and ProcessIndexesForIndexes drops indexes that share a foreign key's
' name. GetTableFromSchema adds auto-increment flags and column defaults from a desc query after
' the base class builds the table. Option Compare Text makes every = string test below
' case-insensitive.
Option Compare Text

Imports System.ComponentModel
Imports System.Data.Common

Imports SystemHelper
Imports FENVEVIK.VisualScribe.Extensions.FieldDataTypes
Imports FENVEVIK.VisualScribe.ModelInfo
Imports FENVEVIK.VisualScribe.Extensions.Database.Servers
Imports FENVEVIK.VisualScribe.Extensions.Database.DBTable
Imports FENVEVIK.VisualScribe.Extensions.DBTables

Imports Microsoft.VisualBasic.Compatibility


Public Class ServerODBCImportMySQL
   Inherits DBServerODBCImportHandler

#Region "From DBServerImportMySQL"

   ''' <summary>
   ''' Generator handler cached by RelatedGenHandler; GetTableFromSchema uses it to format the table
   ''' name for the desc query.
   ''' </summary>
   Private moRelatedGenHandler As DBServerGenHandler

#End Region

   Public Overrides Function RelatedGenHandler() As DBServerGenHandler
      ' Created on first use, so every later call returns the same instance.
      If moRelatedGenHandler Is Nothing Then
         moRelatedGenHandler = New ServerGenMySQL()
      End If
      Return moRelatedGenHandler
   End Function

   <Description("Returns a list of existing views in the specified database as a string array of view names.")> _
   Public Overrides Function ExistingViews(ByVal voFromDB As System.Data.Common.DbConnection) As DataTableName()
      Try
         Dim loRes As DataTableName() = MyBase.ExistingViews(voFromDB)
         ' Shared helper from ServerOLEDBImportMySQL that blanks the Owner of each listed name.
         ServerOLEDBImportMySQL.fStripOwner(loRes)
         Return loRes
      Catch ex As ArgumentException
         'oledb4odbc seem to have a bug when it has no permissions to list tables.
         If voFromDB.State = ConnectionState.Open Then
            ' The connection is closed only if it is still open, and callers get an empty list
            ' instead of the exception.
            voFromDB.Close()
         End If
         Return New DataTableName() {}
      End Try
   End Function
   <Description("Returns a list of existing tables in the specified database as a string array of table names.")> _
   Public Overrides Function ExistingTables(<Description("The database connection from which to provide the list of tables")> _
                                     ByVal voFromDB As System.Data.Common.DbConnection) As DataTableName()
      ' No ArgumentException handling here, unlike ExistingViews, so listing errors reach the
      ' caller.
      Dim loRes As DataTableName() = MyBase.ExistingTables(voFromDB)
      ServerOLEDBImportMySQL.fStripOwner(loRes)
      Return loRes
   End Function
   Protected Overrides Function ExcludeTableFromImport(ByVal vbIsTable As Boolean, ByVal voTableName As DataTableName, ByVal voFromDataRow As System.Data.DataRow) As Boolean
      ' System tables are excluded before the base rules run; because of Option Compare Text, any
      ' letter case matches.
      If voFromDataRow("TABLE_TYPE") = "SYSTEM TABLE" Then
         Return True
      End If
      Return MyBase.ExcludeTableFromImport(vbIsTable, voTableName, voFromDataRow)
   End Function
   ''' <summary>
   ''' The first call collects keys where this table is the referenced table; the second collects
   ''' keys declared on this table. A self-referencing key matches both queries and is added by
   ''' the first call only.
   ''' </summary>
   Public Overrides Function GetForeignKeys(ByVal voFromDB As System.Data.Common.DbConnection, ByVal voForTable As System.Data.DataTable) As System.Data.ForeignKeyConstraint()
      Dim loRes As New ArrayList
      'Do relating to parents
      pGetForeignKeys(voFromDB, voForTable, False, loRes)
      'Do relating to children
      pGetForeignKeys(voFromDB, voForTable, True, loRes)
      ' Typed array of every constraint both passes added; it is empty when neither query found a
      ' key.
      Return CType(loRes.ToArray(GetType(ForeignKeyConstraint)), ForeignKeyConstraint())
   End Function
   ''' <summary>
   ''' Returns through ByRef the distinct foreign key constraint names and the raw query rows;
   ''' vbParent True selects keys declared on the table, False selects keys that reference it.
   ''' </summary>
   Private Sub pGetFKNames(ByVal voFromDB As System.Data.Common.DbConnection, ByVal voForTable As System.Data.DataTable, _
                                                        ByVal vbParent As Boolean, _
                                                        ByRef rcolNames As Collection, ByRef roQueryResult As DataTable)
      ' Reset first so callers always get a Collection, empty when the server is older than 5 or
      ' the query fails; roQueryResult is then left as the caller passed it.
      rcolNames = New Collection
      Dim loRes As Collection
      ' Val reads the leading number of the version text, for example "5.7.30" gives 5.7 and
      ' passes, while "4.1.22" gives 4.1 and returns no names.
      If Val(DatabaseInfo(voFromDB).ServerVersion) >= 5 Then

         Dim loAdapter As System.Data.Odbc.OdbcDataAdapter
         Dim loCommand As New System.Data.Odbc.OdbcCommand
         Dim loTable As New DBTable.DataTableHelper(voForTable)

         Dim lsSQL As String = "select * from information_schema.key_column_usage where "
         If vbParent Then
            lsSQL &= " table_name=?"
         Else
            lsSQL &= " referenced_table_name=?"
         End If
         ' ODBC binds ? placeholders by position, so the parameter names do not matter, but the
         ' table name has to be added before the schema to match the SQL.
         loCommand.Parameters.AddWithValue("table_name", loTable.TableName)

         If vbParent Then
            lsSQL &= " and TABLE_SCHEMA =?"
         Else
            lsSQL &= " and referenced_TABLE_SCHEMA=?"
         End If
         ' The schema is always the connection's current database, not the table's DBName.
         loCommand.Parameters.AddWithValue("table_schema", DatabaseInfo(voFromDB).Database)

         loCommand.CommandText = lsSQL
         loCommand.Connection = CType(voFromDB, System.Data.Odbc.OdbcConnection)

         loAdapter = New System.Data.Odbc.OdbcDataAdapter(loCommand)

         Dim loQuery As New DataTable
         Try
            loAdapter.Fill(loQuery)
         Catch ex As Exception
            ' Any query error is swallowed, leaving the names collection empty.
            Exit Sub
         End Try

         Dim loView As New DataView(loQuery)
         ' key_column_usage also lists primary and unique key columns with no referenced table;
         ' this filter keeps only foreign key rows.
         loView.RowFilter = "REFERENCED_TABLE_NAME is not null"
         loView.Sort = "ORDINAL_POSITION asc"

         loRes = New Collection
         For Each row As DataRowView In loView
            ' A multi-column key produces one row per column; the Collection keyed by name keeps a
            ' single entry for it.
            If Not loRes.Contains(CStr(row("CONSTRAINT_NAME"))) Then
               loRes.Add(row("CONSTRAINT_NAME"), CStr(row("CONSTRAINT_NAME")))
            End If
         Next
         rcolNames = loRes
         ' The unfiltered rows are returned, so callers must filter again by constraint name.
         roQueryResult = loQuery

      End If

   End Sub
   ''' <summary>
   ''' For each name from pGetFKNames, builds one ForeignKeyConstraint between tables resolved in
   ''' voForTable's DataSet and appends it to aryConst.
   ''' </summary>
   Private Sub pGetForeignKeys(ByVal voFromDB As System.Data.Common.DbConnection, ByVal voForTable As System.Data.DataTable, _
                               ByVal vbParent As Boolean, ByVal aryConst As ArrayList)
      Dim colKeyNames As New Collection
      Dim loQuery As New Data.DataTable
      pGetFKNames(voFromDB, voForTable, vbParent, colKeyNames, loQuery)
      If colKeyNames.Count > 0 Then
         Dim loSDS As New DBTables.DataSetHelper(voForTable.DataSet)
         Dim loView As New DataView(loQuery)
         loView.Sort = "ORDINAL_POSITION asc"
         For Each lsKey As String In colKeyNames
            Dim lary1 As New ArrayList
            Dim lary2 As New ArrayList

            ' Apostrophes are doubled so the filter stays valid, for example O'Key becomes
            ' 'O''Key'.
            loView.RowFilter = "CONSTRAINT_NAME='" & lsKey.Replace("'", "''") & "'"
            ' All rows of one constraint share the same table pair, so the first row supplies both
            ' names.
            Dim loDTRef As DataTable = loSDS.ResolveTable(CStr(loView(0)("TABLE_NAME")))
            Dim loDTPar As DataTable = loSDS.ResolveTable(CStr(loView(0)("REFERENCED_TABLE_NAME")))

            ' A key is skipped when either table is not in the DataSet, so the import only links
            ' tables that were imported together.
            If Not loDTRef Is Nothing AndAlso Not loDTPar Is Nothing _
               AndAlso Not (vbParent AndAlso loDTRef Is loDTPar) Then
               Dim loColRef As DataColumn
               Dim loColPar As DataColumn
               For Each loRow As DataRowView In loView
                  loColRef = loDTRef.Columns(loRow("COLUMN_NAME"))
                  loColPar = loDTPar.Columns(loRow("REFERENCED_COLUMN_NAME"))

                  lary1.Add(loColRef)
                  lary2.Add(loColPar)
               Next
               ' The constructor takes parent columns first, then child columns; sorting by
               ' ORDINAL_POSITION keeps each child column paired with its referenced column.
               Dim loObj As New ForeignKeyConstraint(CType(lary2.ToArray(GetType(DataColumn)), DataColumn()), _
                                                                                       CType(lary1.ToArray(GetType(DataColumn)), DataColumn()))
               ' The database's constraint name is kept instead of the name ADO.NET would
               ' generate.
               loObj.ConstraintName = lsKey
               aryConst.Add(loObj)
            End If
         Next

      End If
   End Sub

   Public Overrides Function ImportServerName() As String
      Return "MySQL ODBC Importer"
   End Function

   Protected Overrides Function ProcessIndexesForPrimaryKey(ByVal voDB As System.Data.Common.DbConnection, ByVal voIndexesView As System.Data.DataView, ByVal voForTable As System.Data.DataTable, Optional ByVal ConstraintNameColumn As String = "INDEX_NAME", Optional ByVal ColumnNameColumn As String = "COLUMN_NAME") As System.Data.UniqueConstraint
      ' Any filter set by the caller is replaced; MySQL names the primary key index PRIMARY, and
      ' FixPKName then renames it to PK_ plus the table name.
      voIndexesView.RowFilter = "INDEX_NAME = 'PRIMARY' AND NON_UNIQUE=0"
      Dim loConst As UniqueConstraint = MyBase.ProcessIndexesForPrimaryKey(voDB, voIndexesView, voForTable, ConstraintNameColumn, ColumnNameColumn)
      If Not loConst Is Nothing Then
         ServerOLEDBImportMySQL.FixPKName(loConst, voForTable)
      End If
      Return loConst
   End Function
   Protected Overrides Function ProcessIndexesForUniqueKeys(ByVal voDB As System.Data.Common.DbConnection, ByVal voIndexesView As System.Data.DataView, ByVal voForTable As System.Data.DataTable, Optional ByVal ConstraintNameColumn As String = "INDEX_NAME", Optional ByVal ColumnNameColumn As String = "COLUMN_NAME") As System.Data.UniqueConstraint()
      ' Unique indexes other than the primary key.
      voIndexesView.RowFilter = "INDEX_NAME <> 'PRIMARY'  AND NON_UNIQUE=0"
      Return MyBase.ProcessIndexesForUniqueKeys(voDB, voIndexesView, voForTable, ConstraintNameColumn, ColumnNameColumn)
   End Function
   Protected Overrides Function ProcessIndexesForIndexes(ByVal voDB As System.Data.Common.DbConnection, ByVal voIndexesView As System.Data.DataView, ByVal voForTable As System.Data.DataTable, Optional ByVal ConstraintNameColumn As String = "INDEX_NAME", Optional ByVal ColumnNameColumn As String = "COLUMN_NAME") As DBTable.DataTableHelper.DBTableIndex()
      ' Only non-unique indexes reach the base method here.
      voIndexesView.RowFilter = "NON_UNIQUE=1"
      Dim loCol As Collection = Nothing
      Dim loRes As DataTable = Nothing
      ' Names of foreign keys declared on this table; loCol is never Nothing, because pGetFKNames
      ' always assigns a Collection.
      Me.pGetFKNames(voDB, voForTable, True, loCol, loRes)

      Dim lary() As DBTable.DataTableHelper.DBTableIndex = MyBase.ProcessIndexesForIndexes(voDB, voIndexesView, voForTable, ConstraintNameColumn, ColumnNameColumn)
      Dim lary2 As New ArrayList
      For Each lidx As DBTable.DataTableHelper.DBTableIndex In lary
         ' An index whose name matches a foreign key constraint is left out, so it is not imported
         ' as a separate index; with no foreign keys, every index is kept.
         If Not loCol.Contains(lidx.IndexName) Then
            lary2.Add(lidx)
         End If
      Next
      Return CType(lary2.ToArray(GetType(DBTable.DataTableHelper.DBTableIndex)), _
               DBTable.DataTableHelper.DBTableIndex())
   End Function


   Public Overrides Function DBConnectionName(ByVal voDBConnection As System.Data.Common.DbConnection, ByVal vbForDisplay As Boolean) As String
      Dim lsName As String = MyBase.DBConnectionName(voDBConnection, vbForDisplay)
      If vbForDisplay Then
         ' For display, the data source is appended, for example "name on localhost".
         lsName &= " on " & DatabaseInfo(voDBConnection).DataSource
      End If
      Return lsName
   End Function

   Protected Overrides Function GetTableFromSchema(ByVal voDB As System.Data.Odbc.OdbcConnection, ByVal voTableName As DBTable.DataTableName, ByVal schemaTable As System.Data.DataTable) As System.Data.DataTable
      ' The base table has columns but no defaults; the desc rows (Field, Type, Null, Key,
      ' Default, Extra) add them. Errors from desc are not caught here.
      Dim loTable As DataTable = MyBase.GetTableFromSchema(voDB, voTableName, schemaTable)

      'talk 'desc' to sql to get column defaults (ODBC doesn't provide them).
      Dim lsSQL As String = "desc " & Me.RelatedGenHandler.GetSQLFormattedTableName(voTableName)
      Dim da As New System.Data.Odbc.OdbcDataAdapter
      Dim cmd As New System.Data.Odbc.OdbcCommand
      cmd.Connection = voDB
      cmd.CommandText = lsSQL
      da.SelectCommand = cmd
      Dim loTableExtras As New DataTable
      da.Fill(loTableExtras)

      For Each lrowExtra As DataRow In loTableExtras.Rows
         ' Columns named by desc but missing from the table are skipped by the Nothing checks
         ' below.
         Dim lCol As DataColumn = loTable.Columns(lrowExtra("Field"))
         If Not lCol Is Nothing _
            AndAlso lrowExtra("Extra") IsNot DBNull.Value _
            AndAlso lrowExtra("Extra") = "auto_increment" Then
            lCol.AutoIncrement = True
            ' Seed and step 1 give DataTable numbering that starts at 1.
            lCol.AutoIncrementSeed = 1
            lCol.AutoIncrementStep = 1
         End If
         Dim lsDefault As String
         If Not lCol Is Nothing AndAlso lrowExtra("Default") IsNot DBNull.Value AndAlso _
            String.Compare(CType(lrowExtra("Default"), String).Trim, "", True) <> 0 Then
            lsDefault = CType(lrowExtra("Default"), String).Trim
            If lCol.DataType.ToString = GetType(String).ToString Then
               ' Defaults of string columns are stored as SQL literals, for example it's becomes
               ' 'it''s', while a numeric default such as 0 is stored unchanged.
               lsDefault = "'" & lsDefault.Replace("'", "''") & "'"
            End If
            FieldDataType.DefaultValue(lCol) = lsDefault
         End If

      Next
      Return loTable
   End Function

   ' GetSchema is not implemented by every ODBC runtime (Mono throws), so the tables, views,
   ' columns, data types and indexes are read from information_schema; the database is the
   ' table's DBName, or the connected one when that is empty.
   Private Function pdtQuery(ByVal voDB As System.Data.Common.DbConnection, ByVal vsSQL As String, ByVal ParamArray vaValues() As Object) As DataTable
      ' Each value becomes a positional parameter named p0, p1 and so on, bound in order to the ?
      ' placeholders.
      Dim loCommand As New System.Data.Odbc.OdbcCommand(vsSQL, CType(voDB, System.Data.Odbc.OdbcConnection))
      For Each loValue As Object In vaValues
         loCommand.Parameters.AddWithValue("p" & loCommand.Parameters.Count, loValue)
      Next
      Dim loRes As New DataTable
      ' Fill opens a closed connection and closes it again afterwards.
      Call New System.Data.Odbc.OdbcDataAdapter(loCommand).Fill(loRes)
      Return loRes
   End Function

   Protected Overrides Function PopulateTablesViews(ByVal voFromDB As System.Data.Odbc.OdbcConnection, ByVal vbTables As Boolean) As DataTableName()
      Dim loRes As New ArrayList
      ' Aliases give the rows the ODBC tables schema layout that TableSchemaToTableName reads: the
      ' database as TABLE_CAT, an empty TABLE_SCHEM, and only the connected database's tables or
      ' views.
      For Each loRow As DataRow In pdtQuery(voFromDB, "select table_schema TABLE_CAT, '' TABLE_SCHEM, table_name TABLE_NAME from information_schema.tables where table_schema=database() and table_type=? order by table_name", _
                                            IIf(vbTables, "BASE TABLE", "VIEW")).Rows
         loRes.Add(TableSchemaToTableName(loRow))
      Next
      Return CType(loRes.ToArray(GetType(DataTableName)), DataTableName())
   End Function

   Protected Overrides Function GetDataTypesSchema(ByVal voDB As System.Data.Odbc.OdbcConnection) As DataTable
      Dim loTypes As New DataSet
      ' The resource name is this type's namespace plus ".MySQLDataTypes.xml"; only the first
      ' table of the XML is used.
      loTypes.ReadXml(Me.GetType.Assembly.GetManifestResourceStream(Me.GetType.Namespace & ".MySQLDataTypes.xml"))
      Return loTypes.Tables(0)
   End Function

   ' The columns in the layout of the ODBC Columns schema; DATA_TYPE is the SQL type of the type name.
   Protected Overrides Function GetTableSchema(ByVal voDB As System.Data.Odbc.OdbcConnection, ByVal voTableName As DataTableName) As DataTable
      ' DATA_TYPE starts at 0 and is filled below; COLUMN_SIZE takes the character length for text
      ' types and the numeric precision otherwise.
      Dim loColumns As DataTable = pdtQuery(voDB, "select column_name COLUMN_NAME, data_type TYPE_NAME, 0 DATA_TYPE, coalesce(character_maximum_length, numeric_precision) COLUMN_SIZE, " & _
                                            "numeric_scale DECIMAL_DIGITS, is_nullable IS_NULLABLE from information_schema.columns " & _
                                            "where table_schema=coalesce(nullif(?,''),database()) and table_name=? order by ordinal_position", voTableName.DBName, voTableName.TableName)
      Dim loTypes As DataTable = GetDataTypesSchema(voDB)
      For Each loRow As DataRow In loColumns.Rows
         ' Type names are matched against the resource's TypeName; with no match, DATA_TYPE stays
         ' 0, and with several matches the last one wins.
         For Each loType As DataRow In loTypes.Select("TypeName='" & CStr(loRow("TYPE_NAME")) & "'")
            loRow("DATA_TYPE") = loType("SQLType")
            ' The resource's size is used only when the column has neither length nor precision,
            ' such as a date column.
            If loRow("COLUMN_SIZE") Is DBNull.Value Then loRow("COLUMN_SIZE") = loType("ColumnSize")
         Next
      Next
      Return loColumns
   End Function

   Protected Overrides Sub GetIndexesTable(ByVal voFromDB As System.Data.Common.DbConnection, ByVal voForTable As DataTable)
      Dim loTable As New DBTable.DataTableHelper(voForTable)
      ' Aliases and ordering (by index, then position) give moIndexes the NON_UNIQUE, INDEX_NAME
      ' and COLUMN_NAME columns that the ProcessIndexesFor overrides filter on.
      moIndexes = pdtQuery(voFromDB, "select non_unique NON_UNIQUE, index_name INDEX_NAME, column_name COLUMN_NAME, seq_in_index ORDINAL_POSITION from information_schema.statistics " & _
                                     "where table_schema=coalesce(nullif(?,''),database()) and table_name=? order by index_name, seq_in_index", loTable.DBName, loTable.TableName)
   End Sub

   Protected Overrides Sub CorrectType(ByRef roType As System.Type, ByRef rnPrecision As Integer, ByRef rnScale As Integer, ByRef rnColSize As Integer, ByRef rsOrigType As String, ByVal voSchemaRow As System.Data.DataRow)
      MyBase.CorrectType(roType, rnPrecision, rnScale, rnColSize, rsOrigType, voSchemaRow)

      'MySQL ODBC driver maps both datetime and timestamp to datetime
      If roType Is GetType(DateTime) AndAlso voSchemaRow("TYPE_NAME") = "timestamp" Then
         ' Keeps the original type name so a timestamp column is not recorded as a plain datetime.
         rsOrigType = "timestamp"
      End If
   End Sub
End Class
