' Imports table metadata from SQL Server over ODBC by overriding the generic ODBC import handler
' where SQL Server differs. Foreign keys are read in two INFORMATION_SCHEMA passes: one finds keys
' declared on the table, the other finds keys in other tables that point at it. Each key becomes a
' ForeignKeyConstraint only when both ends resolve to tables and columns already in the target
' DataSet. Column and table reading call the base first and then adjust its results for
' sql_variant, identity, defaults and identity seed and step. Option Compare Text makes the = and
' <> string tests in this class case-insensitive.
Option Compare Text
Option Strict Off


Imports System.Data.Odbc
Imports FENVEVIK.VisualScribe.Extensions.Database.DBTable
Imports FENVEVIK.VisualScribe.Util.DBUtil
Imports FENVEVIK.VisualScribe.Util.MiscUtil

Public Class ServerODBCImportSQLServer
    Inherits DBServerODBCImportHandler

    ''' <summary>
    ''' Created on the first RelatedGenHandler call and kept for the life of this instance, so every
    ''' call returns the same ServerGenSQLServer.
    ''' </summary>
    Private moRelatedGenHandler As DBServerGenHandler

    Public Overrides Function RelatedGenHandler() As DBServerGenHandler
        If moRelatedGenHandler Is Nothing Then

            moRelatedGenHandler = New ServerGenSQLServer

        End If

        Return moRelatedGenHandler
    End Function

    ''' <summary>
    ''' Adds no SQL Server behaviour; listing views is left to the base ODBC handler.
    ''' </summary>
    Public Overrides Function ExistingViews(ByVal voFromDB As System.Data.Common.DbConnection) As DataTableName()
        Return MyBase.ExistingViews(voFromDB)

    End Function


    ''' <summary>
    ''' Collects constraints into one shared list in two passes. The first pass finds foreign keys
    ''' declared on voForTable, and the second finds keys in other tables that reference it. A key
    ''' whose tables or columns cannot be resolved in the DataSet is left out, so the result can be
    ''' shorter than the server's list, or empty.
    ''' </summary>
    Public Overrides Function GetForeignKeys(ByVal voFromDB As System.Data.Common.DbConnection, ByVal voForTable As System.Data.DataTable) As System.Data.ForeignKeyConstraint()


        Dim aryConst As New ArrayList

        pGetForeignKeys(voFromDB, voForTable, False, aryConst)
        pGetForeignKeys(voFromDB, voForTable, True, aryConst)


        Return aryConst.ToArray(GetType(ForeignKeyConstraint))
    End Function

    Protected Overrides Sub CorrectType(ByRef roType As System.Type, ByRef rnPrecision As Integer, ByRef rnScale As Integer, ByRef rnColSize As Integer, ByRef rsOrigType As String, ByVal voSchemaRow As System.Data.DataRow)
        MyBase.CorrectType(roType, rnPrecision, rnScale, rnColSize, rsOrigType, voSchemaRow)

        ' The base leaves sql_variant columns as Object, and they are imported as String with a
        ' column size of 2147483645. The TYPE_NAME test is case-insensitive because of Option
        ' Compare Text.
        If roType Is GetType(Object) AndAlso voSchemaRow("TYPE_NAME") = "sql_variant" Then
            roType = GetType(String)
            rnColSize = 2147483645

        End If
    End Sub

    ''' <summary>
    ''' Runs one pass and appends to aryConst. When vbParent is False it selects foreign key rows
    ''' whose own table is voForTable. When True it joins to the referenced constraint's table and
    ''' selects rows where that table is voForTable. Each result has the referenced key columns as
    ''' parent and the foreign key columns as child.
    ''' </summary>
    Private Sub pGetForeignKeys(ByVal voFromDB As System.Data.Common.DbConnection, ByVal voForTable As System.Data.DataTable, ByVal vbParent As Boolean, ByVal aryConst As ArrayList)

        Dim voCommand As OdbcCommand
        Dim vdaDataAdapter As OdbcDataAdapter
        Dim vtblDependencies As DataTable
        Dim vColDependencies As Collection

        Dim vsCmdString As String


        Dim vReferencedRows As DBTables.DataSetHelper
        Dim vHelper As New DBTable.DataTableHelper(voForTable)
        vReferencedRows = New DBTables.DataSetHelper(voForTable.DataSet)
        Dim vsCmdString2, vsJoinCondition As String

        ' The where clause filters on the foreign key side (kc) in the first pass and on the
        ' referenced side (ctu) in the second; the rest of the query is shared.
        Dim vsKeyAlias As String = IIf(vbParent, "ctu", "kc")

        ' Coalescing to '(null)' lets rows match when catalog or schema is NULL on both sides,
        ' which a plain = would reject.
        vsCmdString = "select UNIQUE_CONSTRAINT_CATALOG, UNIQUE_CONSTRAINT_SCHEMA, " & _
        " UNIQUE_CONSTRAINT_NAME, kc.CONSTRAINT_NAME, COLUMN_NAME, kc.TABLE_NAME " & _
        "  from INFORMATION_SCHEMA.REFERENTIAL_CONSTRAINTS rc " & _
        " inner join INFORMATION_SCHEMA.KEY_COLUMN_USAGE kc " & _
        " on coalesce(rc.CONSTRAINT_CATALOG, '(null)') = coalesce(KC.CONSTRAINT_CATALOG, '(null)') " & _
        " AND coalesce(rc.CONSTRAINT_SCHEMA, '(null)') = coalesce(KC.CONSTRAINT_SCHEMA, '(null)') " & _
        " AND rc.CONSTRAINT_NAME = KC.CONSTRAINT_NAME "

        If vbParent Then
            ' Keys that reference their own table are already read by the first pass.
            vsCmdString &= " inner join INFORMATION_SCHEMA.CONSTRAINT_TABLE_USAGE ctu" & _
              " on coalesce(rc.UNIQUE_CONSTRAINT_CATALOG, '(null)') = coalesce(ctu.CONSTRAINT_CATALOG, '(null)')" & _
              " AND coalesce(rc.UNIQUE_CONSTRAINT_SCHEMA, '(null)') = coalesce(ctu.CONSTRAINT_SCHEMA, '(null)')" & _
              " AND rc.UNIQUE_CONSTRAINT_NAME = ctu.CONSTRAINT_NAME" & _
              " AND NOT (kc.TABLE_NAME = ctu.TABLE_NAME" & _
              " AND coalesce(kc.TABLE_SCHEMA, '(null)') = coalesce(ctu.TABLE_SCHEMA, '(null)')" & _
              " AND coalesce(kc.TABLE_CATALOG, '(null)') = coalesce(ctu.TABLE_CATALOG, '(null)'))"
        End If

        'compare keys only critere
        'sorted on ordpos

        vsCmdString &= " where " & vsKeyAlias & ".table_name = '" & vHelper.TableName.Replace("'", "''") & "'"
        ' Schema and catalog narrow the match only when the helper has them; an empty Owner or
        ' DBName matches the table name in any schema or catalog.
        If vHelper.Owner <> "" Then
            vsCmdString &= " and " & vsKeyAlias & ".Table_schema = '" & vHelper.Owner.Replace("'", "''") & "'"
        End If

        If vHelper.DBName <> "" Then
            vsCmdString &= " and " & vsKeyAlias & ".Table_catalog = '" & vHelper.DBName.Replace("'", "''") & "'"
        End If

        ' Ordering by ORDINAL_POSITION puts each constraint's rows in key order, so the child
        ' columns line up position by position with the parent columns read later.
        vsCmdString &= " order by ORDINAL_POSITION"


        voCommand = New OdbcCommand(vsCmdString, voFromDB)
        vdaDataAdapter = New OdbcDataAdapter(voCommand)
        vtblDependencies = New DataTable
        vdaDataAdapter.Fill(vtblDependencies)


        ' The Collection is keyed by constraint name, so a name that appears on several rows (one
        ' per column) is kept once, in order of first appearance.
        vColDependencies = New Collection
        For Each vRowDependencies As DataRow In vtblDependencies.Rows
            If Not vColDependencies.Contains(vRowDependencies("CONSTRAINT_NAME")) Then
                vColDependencies.Add(vRowDependencies("CONSTRAINT_NAME") & "", vRowDependencies("CONSTRAINT_NAME") & "")
            End If

        Next
        'now try to find the corresponding primary key & columns.

        vsCmdString2 = "select CONSTRAINT_NAME,COLUMN_NAME, TABLE_NAME from User_cons_columns where " & _
        " User_cons_Columns.CONSTRAINT_NAME in "
        vsJoinCondition = ""

        For Each vsConstraintName As String In vColDependencies

            Dim vDepRows As New DataView(vtblDependencies)
            ' Selects all rows of this constraint, one per column. Quotes are doubled so a name
            ' containing an apostrophe still filters correctly.
            vDepRows.RowFilter = "CONSTRAINT_NAME='" & vsConstraintName.Replace("'", "''") & "'"

            If vDepRows.Count > 0 Then
                'we have the tablename
                Dim vtblRelated As DataTable = vReferencedRows.ResolveTable(vDepRows(0)("TABLE_NAME"))
                ' If the foreign key's table is not part of the DataSet being built, the whole
                ' constraint is skipped.
                If Not vtblRelated Is Nothing Then
                    'the table exists. 
                    'first, build columns for relations in the related table

                    Dim vColumnsRelated As New ArrayList
                    For Each vsaved As DataRowView In vDepRows
                        Dim voColumn As DataColumn = vtblRelated.Columns.Item(vsaved("COLUMN_NAME"))
                        ' Columns absent from the DataTable are skipped here; the count check
                        ' further down then drops the whole constraint rather than creating a
                        ' partial one.
                        If Not voColumn Is Nothing Then
                            vColumnsRelated.Add(voColumn)

                        End If

                    Next

                    'Primary key

                    Dim vRowSaved As DataRowView = vDepRows(0)

                    ' Reads the columns of the referenced unique or primary key by its name, in
                    ' key order, narrowed by catalog and schema when the server gave them.
                    vsCmdString2 = "select TABLE_CATALOG, TABLE_SCHEMA," & _
          " TABLE_NAME, COLUMN_NAME " & _
          " from  INFORMATION_SCHEMA.KEY_COLUMN_USAGE kc " & _
          " WHERE kc.CONSTRAINT_NAME = '" & vRowSaved("UNIQUE_CONSTRAINT_NAME").Replace("'", "''") & "'"

                    ' A NULL catalog or schema adds no condition at all, rather than an IS NULL
                    ' test.
                    If vRowSaved("UNIQUE_CONSTRAINT_CATALOG") IsNot DBNull.Value Then
                        vsCmdString2 += " and  kc.CONSTRAINT_CATALOG = '" & vRowSaved("UNIQUE_CONSTRAINT_CATALOG").Replace("'", "''") & "'"
                    End If


                    If vRowSaved("UNIQUE_CONSTRAINT_SCHEMA") IsNot DBNull.Value Then
                        vsCmdString2 += " and  kc.CONSTRAINT_SCHEMA = '" & vRowSaved("UNIQUE_CONSTRAINT_SCHEMA").Replace("'", "''") & "'"

                    End If

                    vsCmdString2 &= " order by ordinal_position"

                    vRowSaved = Nothing

                    ' The command and adapter from the first query are reused with new text; the
                    ' connection stays voFromDB.
                    voCommand.CommandText = vsCmdString2

                    vdaDataAdapter.SelectCommand = voCommand

                    Dim vtblPrimKeyData As New DataTable
                    vdaDataAdapter.Fill(vtblPrimKeyData)


                    ' Continues only when the referenced key has as many columns as the foreign
                    ' key; for example, a two-column foreign key needs exactly two key rows.
                    If vtblPrimKeyData.Rows.Count = vDepRows.Count Then
                        Dim vColumnsPrimary As New ArrayList
                        'we have at least one primary column

                        'gets the tblname from old loaded data rows (have a look at tables & columns defined upper)
                        Dim vForeignKeyName As New DBTable.DataTableName
                        Dim vDRWork As DataRow
                        ' All key rows come from one table, so the first row supplies its name. A
                        ' NULL schema or catalog becomes an empty string through & "".
                        vDRWork = vtblPrimKeyData.Rows(0)

                        ' reads the correct "catalog", "owner" and "tablename" for the rows which contained the correct 
                        ' primarykey of the table that has a foreign dependency
                        vForeignKeyName.TableName = vDRWork("TABLE_NAME")
                        vForeignKeyName.Owner = vDRWork("TABLE_SCHEMA") & ""
                        vForeignKeyName.DBName = vDRWork("TABLE_CATALOG") & ""
                        vDRWork = Nothing

                        ' we (a) set the variable vtblPrimKeyCheck to the returned DataTable of the ResolveTable function
                        ' and (b) check if a table exists
                        Dim vtblPrimKeyCheck As DataTable
                        ' If the referenced table is not in the DataSet, the constraint is
                        ' skipped.
                        vtblPrimKeyCheck = vReferencedRows.ResolveTable(vForeignKeyName)

                        If Not vtblPrimKeyCheck Is Nothing Then
                            For Each vRow As DataRow In vtblPrimKeyData.Rows

                                Dim voColumn As DataColumn = vtblPrimKeyCheck.Columns.Item(vRow("COLUMN_NAME"))
                                If Not voColumn Is Nothing Then

                                    vColumnsPrimary.Add(voColumn)
                                End If

                            Next ' vRow

                            ' For example, a two-column key whose parent table lacks one column
                            ' gives 1 primary column against 2 related ones, so no constraint is
                            ' made.
                            If vColumnsPrimary.Count = vColumnsRelated.Count Then

                                ' now we have correctly resolved all tables, deltas. puh. Let's create that FK!

                                Dim vFKN As New ForeignKeyConstraint(vsConstraintName, vColumnsPrimary.ToArray(GetType(DataColumn)), vColumnsRelated.ToArray(GetType(DataColumn)))

                                ' The constraint is only collected here, not added to any table's
                                ' Constraints; the caller receives it through aryConst.
                                aryConst.Add(vFKN)

                            End If
                        End If


                    End If

                End If

            End If


        Next

    End Sub

    Public Overrides Function ImportServerName() As String
        Return "SQL Server ODBC Importer"
    End Function


    ''' <summary>
    ''' Each of the three index overrides sets RowFilter on the view before delegating, replacing
    ''' any earlier filter, so they can be called in any order. Rows with a CARDINALITY value and
    ''' NON_UNIQUE=0 are treated as the primary key.
    ''' </summary>
    Protected Overrides Function ProcessIndexesForPrimaryKey(ByVal voDB As System.Data.Common.DbConnection, ByVal voIndexesView As System.Data.DataView, ByVal voForTable As System.Data.DataTable, Optional ByVal ConstraintNameColumn As String = "INDEX_NAME", Optional ByVal ColumnNameColumn As String = "COLUMN_NAME") As System.Data.UniqueConstraint
        voIndexesView.RowFilter = "CARDINALITY is not null and NON_UNIQUE=0"
        Return MyBase.ProcessIndexesForPrimaryKey(voDB, voIndexesView, voForTable, ConstraintNameColumn, ColumnNameColumn)
    End Function

    Protected Overrides Function ProcessIndexesForUniqueKeys(ByVal voDB As System.Data.Common.DbConnection, ByVal voIndexesView As System.Data.DataView, ByVal voForTable As System.Data.DataTable, Optional ByVal ConstraintNameColumn As String = "INDEX_NAME", Optional ByVal ColumnNameColumn As String = "COLUMN_NAME") As System.Data.UniqueConstraint()
        ' Unique rows without CARDINALITY become unique keys, so they never overlap the rows taken
        ' for the primary key.
        voIndexesView.RowFilter = "CARDINALITY is null and NON_UNIQUE=0"
        Return MyBase.ProcessIndexesForUniqueKeys(voDB, voIndexesView, voForTable, ConstraintNameColumn, ColumnNameColumn)
    End Function

    Protected Overrides Function ProcessIndexesForIndexes(ByVal voDB As System.Data.Common.DbConnection, ByVal voIndexesView As System.Data.DataView, ByVal voForTable As System.Data.DataTable, Optional ByVal ConstraintNameColumn As String = "INDEX_NAME", Optional ByVal ColumnNameColumn As String = "COLUMN_NAME") As DBTable.DataTableHelper.DBTableIndex()
        ' Every non-unique row becomes an ordinary index, whatever its CARDINALITY.
        voIndexesView.RowFilter = "NON_UNIQUE=1"
        Return MyBase.ProcessIndexesForIndexes(voDB, voIndexesView, voForTable, ConstraintNameColumn, ColumnNameColumn)
    End Function

    ''' <summary>
    ''' For display only, the base name gets the server's DataSource and a backslash in front. For
    ''' example, DataSource SRV1 and base name Sales give SRV1\Sales; the non-display name is
    ''' returned unchanged.
    ''' </summary>
    Public Overrides Function DBConnectionName(ByVal voDBConnection As System.Data.Common.DbConnection, ByVal vbForDisplay As Boolean) As String
        Dim vs = MyBase.DBConnectionName(voDBConnection, vbForDisplay)
        If vbForDisplay Then
            Dim vsServer = DatabaseInfo(voDBConnection).DataSource
            vs = vsServer & "\" & vs
        End If

        Return vs


    End Function
    Protected Overrides Sub GetColumnInfoFromSchemaRow(ByVal voRow As System.Data.DataRow, ByRef rnPrecision As Integer, ByRef rnScale As Integer, ByRef rnSize As Integer, ByRef rbAllowNull As Boolean, ByRef rsDefault As String, ByRef rbIsIdentityCol As Boolean, ByRef rsOrigType As String)
        MyBase.GetColumnInfoFromSchemaRow(voRow, rnPrecision, rnScale, rnSize, rbAllowNull, rsDefault, rbIsIdentityCol, rsOrigType)
        With voRow

            ' Identity is decided by TYPE_NAME ending in "identity", as in "int identity", and
            ' this replaces the base's value. String.EndsWith is case-sensitive, unlike the =
            ' tests.
            rbIsIdentityCol = CStr(.Item("TYPE_NAME")).Trim.EndsWith("identity")
            If .Item("COLUMN_DEF") IsNot DBNull.Value Then
                rsDefault = CStr(.Item("COLUMN_DEF")).Trim
                'yank definitions braces
                If rsDefault.StartsWith("(") AndAlso rsDefault.EndsWith(")") Then
                    ' Removes one outer pair only. For "((0))", this Mid drops the first character
                    ' to give "(0))", and the next Mid drops the last to give "(0)". A NULL
                    ' COLUMN_DEF keeps the base's default.
                    rsDefault = Mid(rsDefault, 2)

                    rsDefault = Mid(rsDefault, 1, rsDefault.Length - 1).Trim

                End If
            End If
        End With
    End Sub
    ''' <summary>
    ''' Starts from the base table and then marks its identity column with AutoIncrement, seed and
    ''' step. Any exception in the extra queries is swallowed, so the table is returned with
    ''' whatever changes were made before the failure.
    ''' </summary>
    Protected Overrides Function GetTableFromSchema(ByVal voDB As System.Data.Odbc.OdbcConnection, ByVal voTableName As DBTable.DataTableName, ByVal schemaTable As System.Data.DataTable) As System.Data.DataTable

        Dim vtblResult As System.Data.DataTable = MyBase.GetTableFromSchema(voDB, voTableName, schemaTable)
        Try

            Dim voCommand As New OdbcCommand
            ' IDENT_SEED and IDENT_INCR give seed and increment, and OBJECTPROPERTY keeps only
            ' tables that have an identity column. No row means no identity, and the table is left
            ' as the base built it.
            Dim vsSql As String = "SELECT IDENT_SEED(QUOTENAME(TABLE_SCHEMA) + '.' + QUOTENAME(TABLE_NAME)) AS Seed," & _
            "IDENT_INCR(QUOTENAME(TABLE_SCHEMA) + '.' + QUOTENAME(TABLE_NAME)) AS Increment " & _
           "FROM INFORMATION_SCHEMA.TABLES " & _
           "WHERE OBJECTPROPERTY(OBJECT_ID(QUOTENAME(TABLE_SCHEMA) + '.' + QUOTENAME(TABLE_NAME)), 'TableHasIdentity') = 1 " & _
            "and TABLE_NAME='" & voTableName.TableName.Replace("'", "''") & "'"


            If (voTableName.Owner <> "") Then
                vsSql += " and TABLE_SCHEMA='" & voTableName.Owner.Replace("'", "''") & "'"
            End If

            If (voTableName.DBName <> "") Then
                vsSql += " and TABLE_CATALOG='" & voTableName.DBName.Replace("'", "''") & "'"
            End If

            voCommand.CommandText = vsSql

            voCommand.Connection = voDB

            Dim vdaDataAdapter As New OdbcDataAdapter

            Dim vtblMetaData As New DataTable

            vdaDataAdapter.SelectCommand = voCommand

            vdaDataAdapter.Fill(vtblMetaData)
            If vtblMetaData.Rows.Count > 0 Then
                'v reshly enough, we have an identity col
                ' so we get a zero row query to know which column it is
                voCommand.CommandText = "select IDENTITYCOL from " & RelatedGenHandler.GetSQLFormattedTableName(voTableName) & _
                    " where 1=0"

                vdaDataAdapter.SelectCommand = voCommand

                Dim vtblIDENTITYCOL As New DataTable

                vdaDataAdapter.Fill(vtblIDENTITYCOL)
                ' The zero-row select returns only a schema; IDENTITYCOL resolves to the table's
                ' identity column, whose name is then looked up in the imported table.
                If vtblIDENTITYCOL.Columns.Count = 1 Then
                    'now we have the colname, we look in the result table
                    Dim vColIdentity As DataColumn = vtblResult.Columns.Item(vtblIDENTITYCOL.Columns(0).ColumnName)
                    If Not vColIdentity Is Nothing Then
                        vColIdentity.AutoIncrement = True
                        With vtblMetaData.Rows(0)
                            ' The values are assigned late-bound from the query result; for
                            ' example, IDENTITY(1000,5) gives seed 1000 and step 5.
                            vColIdentity.AutoIncrementSeed = .Item("Seed")
                            vColIdentity.AutoIncrementStep = .Item("Increment")

                        End With

                    End If
                End If
            End If


        Catch ex As Exception

        End Try

        Return vtblResult
    End Function
End Class
