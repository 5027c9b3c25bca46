' Reads Oracle schema metadata over an OLE DB connection and applies it to ADO.NET DataTables:
' type corrections, primary and unique constraints, identity columns inferred from insert
' triggers, column defaults, non-unique indexes, and table and view lists. Overridden hooks of
' DBServerOLEDBImportHandler build Oracle data-dictionary queries, fill temporary DataTables
' through an OleDbDataAdapter, and pass the rows to shared helpers. Those helpers turn the rows
' into DataColumn settings, UniqueConstraint objects or index entries on DataTableHelper. Several
' helpers take an adapter whose command already has a connection and overwrite its CommandText, so
' the caller only has to supply a connected command. Names are embedded as quoted literals with
' single quotes doubled, and an empty owner drops the owner filter.
Option Compare Text
Option Explicit On

Imports FENVEVIK.VisualScribe.Extensions.Database

<System.ComponentModel.Description("Handles OLE DB Provider OraOLEDB.Oracle.1 and Generates for Oracle syntax")> _
Public Class ServerOLEDBImportOracle
    Inherits FENVEVIK.VisualScribe.Extensions.Database.DBServerOLEDBImportHandler

#Region "Export Data Methods Overridden"
    ''' <summary>
    ''' Fixes the types of data collected from the database based on the supplied parameters
    ''' </summary>
    ''' <param name="roType">The data type as read from the database</param>
    ''' <param name="rnPrecision">The numeric Precision value read from the database</param>
    ''' <param name="rnScale">The numeric Scale value read from the database</param>
    ''' <param name="rnColSize">The Column Size value read from the database</param>
    ''' <param name="rsOrigType">The Database type as read from the database</param>
    ''' <param name="voSchemaRow">The Row of values read from the database</param>
    ''' <remarks>This routine is used when importing to a DataTable</remarks>
    Protected Overrides Sub CorrectType(ByRef roType As System.Type, ByRef rnPrecision As Integer, ByRef rnScale As Integer, _
                ByRef rnColSize As Integer, ByRef rsOrigType As String, ByVal voSchemaRow As System.Data.DataRow)
        ' Select Case True runs only the first Case whose condition is true, so the Decimal and
        ' Int32 branches never both apply.
        Select Case True
            Case roType Is GetType(System.Decimal)
                ' The single-line If carries its own Else. Precision 38 with scale 0 turns the
                ' type into Integer. Any other decimal with scale 255 (&HFF) keeps Decimal but
                ' gets scale 4. For example, precision 38 with scale 255 stays Decimal with scale
                ' 4.
                If rnPrecision = 38 AndAlso rnScale = 0 Then roType = GetType(Integer) _
                Else If rnScale = &HFF Then rnScale = 4
            Case roType Is GetType(System.Int32)
                ' Only the exact combination of size 3, precision 255 and scale 255 is remapped to
                ' DateTime. Any other Int32 column is left unchanged.
                If rnColSize = 3 AndAlso rnPrecision = 255 AndAlso rnScale = 255 Then roType = GetType(System.DateTime)
        End Select
    End Sub

    ''' <summary>
    ''' Joins constraint columns to constraints on both table name and constraint name, so each row
    ''' pairs one column with its constraint. Quotes are doubled in every embedded value, so a table
    ''' named O'Brien becomes 'O''Brien'. When Owner is empty, IIf adds no owner filter.
    ''' </summary>
    Friend Shared Function fsGetConstraintQuery(ByVal voTableName As DBTable.DataTableName, ByVal vsConstType As String) As String
        Return "SELECT COLUMN_NAME, USER_CONSTRAINTS.CONSTRAINT_NAME, USER_CONSTRAINTS.TABLE_NAME" & _
                " FROM ALL_CONS_COLUMNS, USER_CONSTRAINTS" & _
                " WHERE ALL_CONS_COLUMNS.TABLE_NAME = USER_CONSTRAINTS.TABLE_NAME AND ALL_CONS_COLUMNS.CONSTRAINT_NAME = USER_CONSTRAINTS.CONSTRAINT_NAME" & _
                " AND CONSTRAINT_TYPE = '" & vsConstType.Replace("'", "''") & "' " & _
                "AND USER_CONSTRAINTS.TABLE_NAME = '" & voTableName.TableName.Replace("'", "''") & "'" & IIf(voTableName.Owner = "", "", " AND USER_CONSTRAINTS.OWNER = '" & voTableName.Owner.Replace("'", "''") & "'")
    End Function
    <System.ComponentModel.Description("Adds any Primary key constraints specified in the database to the specified table.")> _
    Protected Overrides Sub GetPrimaryKeys(ByVal voFromDB As System.Data.Common.DbConnection, ByVal voForTable As System.Data.DataTable)
        ' "P" selects primary-key constraints. After the key is built, the identity lookup runs on
        ' the same connection.
        Dim lsCheckQuery As String = fsGetConstraintQuery(New DBTable.DataTableHelper(voForTable), "P")

        Dim loCheckCmd As New System.Data.OleDb.OleDbCommand(lsCheckQuery, DirectCast(voFromDB, System.Data.OleDb.OleDbConnection))
        ' The timeout is CommandTimeoutSeconds from a new DalnoRexSettings instance, created on
        ' each call.
        loCheckCmd.CommandTimeout = (New DalnoRexSettings).CommandTimeoutSeconds
        Dim loTable As New System.Data.DataTable()
        Dim loAdapter As New System.Data.OleDb.OleDbDataAdapter(loCheckCmd)
        loAdapter.Fill(loTable)
        fProcessPrimaryKeys(loTable, voForTable)
        fGetIdentityCols(DirectCast(voFromDB, System.Data.OleDb.OleDbConnection), voForTable)
    End Sub

    ''' <summary>
    ''' The command gets a connection but no text. fGetDefaultValueInfo supplies the query through
    ''' the adapter's SelectCommand.
    ''' </summary>
    Friend Sub fGetDefaults(ByVal voDB As System.Data.OleDb.OleDbConnection, ByVal voTable As System.Data.DataTable)
        Dim loCheckCmd As New System.Data.OleDb.OleDbCommand()
        loCheckCmd.Connection = voDB
        Dim loQueryAdapter As New System.Data.OleDb.OleDbDataAdapter()
        loQueryAdapter.SelectCommand = loCheckCmd
        fGetDefaultValueInfo(voTable, loQueryAdapter)
    End Sub
    Friend Sub fGetIdentityCols(ByVal voDB As System.Data.OleDb.OleDbConnection, ByVal voTable As System.Data.DataTable)
        ' Every exception is swallowed, so a failed trigger lookup leaves the columns exactly as
        ' they were.
        Try
            Dim loCheckCmd As New System.Data.OleDb.OleDbCommand()
            loCheckCmd.Connection = voDB
            Dim loQueryAdapter As New System.Data.OleDb.OleDbDataAdapter()
            loQueryAdapter.SelectCommand = loCheckCmd
            Dim loTableName As New DBTable.DataTableHelper(voTable)
            Dim lsIdentity As String = fIdentityColumnForTable(loTableName.Owner, loTableName.TableName, loQueryAdapter)
            ' An empty name means no enabled insert trigger was found. A name that matches no
            ' column in the DataTable is ignored.
            If lsIdentity <> "" Then
                Dim loCol As System.Data.DataColumn = voTable.Columns(lsIdentity)
                If loCol IsNot Nothing Then
                    ' The column is marked as client-side auto-increment starting at 1 and
                    ' stepping by 1.
                    loCol.AutoIncrement = True
                    loCol.AutoIncrementSeed = 1
                    loCol.AutoIncrementStep = 1
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' All returned rows are treated as one primary key. The constraint takes its name from the
    ''' last row read.
    ''' </summary>
    Friend Shared Sub fProcessPrimaryKeys(ByVal oTable As System.Data.DataTable, ByVal voForTable As System.Data.DataTable)
        Dim loCols As New ArrayList
        Dim loCurrRow As System.Data.DataRow
        Dim lsCurrConstraint As String = ""
        If oTable.Rows.Count > 0 Then
            For Each loCurrRow In oTable.Rows
                lsCurrConstraint = CStr(loCurrRow("CONSTRAINT_NAME"))
                Dim loCol As System.Data.DataColumn = voForTable.Columns.Item(loCurrRow("COLUMN_NAME"))
                ' Columns that the DataTable does not contain are skipped, so the key covers only
                ' the columns that match.
                If loCol IsNot Nothing Then loCols.Add(loCol)
            Next
            ' The third argument marks the constraint as the table's primary key. When the query
            ' returns no rows, no constraint is added.
            Dim oPrimaryKey As New System.Data.UniqueConstraint(lsCurrConstraint, _
                       DirectCast(loCols.ToArray(GetType(System.Data.DataColumn)), System.Data.DataColumn()), True)
            voForTable.Constraints.Add(oPrimaryKey)
        End If
    End Sub

    Friend Shared Function fIdentityColumnForTable(ByVal vsSchemaName As String, ByVal vsTablename As String, _
                                    ByVal voAdapter As System.Data.Common.DbDataAdapter) As String
        Try
            ' Links trigger columns to their triggers on table owner, table name, trigger owner
            ' and trigger name.
            Dim lsQuery As String = "select tc.COLUMN_NAME" & _
                 " from ALL_TRIGGER_COLS tc, ALL_Triggers t" & _
                 " where tc.table_owner = t.table_owner and tc.table_name = t.table_name " & _
                 " and tc.trigger_owner = t.owner and tc.trigger_name = t.trigger_name " & _
                 " and tc.table_name = '" & vsTablename.Replace("'", "''") & "'"
            If vsSchemaName <> "" Then
                lsQuery &= " and tc.table_owner = '" & vsSchemaName.Replace("'", "''") & "'"
            End If
            ' Only enabled BEFORE EACH ROW triggers fired on INSERT count, which is how an
            ' identity column is inferred.
            lsQuery &= " and TRIGGER_TYPE='BEFORE EACH ROW' and TRIGGERING_EVENT='INSERT' and STATUS='ENABLED'"
            ' Overwrites whatever text the adapter's command held, so the adapter must already
            ' have a SelectCommand with a connection.
            voAdapter.SelectCommand.CommandText = lsQuery
            Dim loTable As New System.Data.DataTable()
            voAdapter.Fill(loTable)
            If loTable.Rows.Count > 0 Then
                ' If several trigger columns match, only the first returned row is used.
                Return CStr(loTable.Rows(0).Item("COLUMN_NAME") & "")
            Else
                Return ""
            End If
        Catch ex As Exception
        End Try
        ' Reached only when the query or fill throws. The error is treated the same as finding no
        ' identity column.
        Return ""
    End Function
    ''' <summary>
    ''' Reads the dictionary text of each column default whose value is not null. The adapter's
    ''' command text is replaced, just as in fIdentityColumnForTable.
    ''' </summary>
    Friend Shared Sub fGetDefaultValueInfo(ByVal voForTable As System.Data.DataTable, ByVal voAdapter As System.Data.Common.DbDataAdapter)
        Try
            Dim loTableName As New DBTable.DataTableHelper(voForTable)
            Dim lsDefs As String = "select COLUMN_NAME, DATA_DEFAULT" & _
                                    " from all_tab_columns atc " & _
                                    " where atc.table_name = '" & loTableName.TableName.Replace("'", "''") & "'"

            If loTableName.Owner <> "" Then lsDefs &= " and atc.owner = '" & loTableName.Owner.Replace("'", "''") & "'"

            lsDefs &= " and DATA_DEFAULT is not null"

            voAdapter.SelectCommand.CommandText = lsDefs
            Dim loTable As New System.Data.DataTable()
            voAdapter.Fill(loTable)
            For Each loRow As System.Data.DataRow In loTable.Rows
                Dim loCol As System.Data.DataColumn = voForTable.Columns.Item(CStr(loRow("COLUMN_NAME")))
                ' The default is stored as the raw DATA_DEFAULT string, without parsing. If an
                ' exception stops the loop, defaults applied before it stay in place.
                If loCol IsNot Nothing Then FieldDataType.DefaultValue(loCol) = CStr(loRow("DATA_DEFAULT"))
            Next
        Catch ex As Exception

        End Try
    End Sub
    <System.ComponentModel.Description("Adds any unique key constraints specified in the database to the specified table.")> _
    Protected Overrides Sub GetUniqueConstraints(ByVal voFromDB As System.Data.Common.DbConnection, ByVal voForTable As System.Data.DataTable)
        ' "U" selects unique-key constraints, using the same query shape as primary keys.
        Dim lsCheckQuery As String = fsGetConstraintQuery(New DBTable.DataTableHelper(voForTable), "U")
        Dim loCheckCmd As New System.Data.OleDb.OleDbCommand(lsCheckQuery, DirectCast(voFromDB, System.Data.OleDb.OleDbConnection))
        loCheckCmd.CommandTimeout = (New DalnoRexSettings).CommandTimeoutSeconds
        Dim loTable As New System.Data.DataTable()

        Dim loAdapter As New System.Data.OleDb.OleDbDataAdapter(loCheckCmd)
        loAdapter.Fill(loTable)
        fProcessUniqueKeys(loTable, voForTable)
    End Sub

    ''' <summary>
    ''' Builds one UniqueConstraint per run of consecutive rows that share a CONSTRAINT_NAME. For
    ''' rows (UK1,A), (UK1,B), (UK2,C), UK1 on A and B is added when the UK2 row arrives, and UK2 on
    ''' C is added after the loop.
    ''' </summary>
    Friend Shared Sub fProcessUniqueKeys(ByVal oTable As System.Data.DataTable, ByVal voForTable As System.Data.DataTable)
        Dim loCols As New ArrayList
        Dim loCurrRow As System.Data.DataRow
        Dim lsCurrConstraint As String = ""
        Dim ColumnConstraint As System.Data.UniqueConstraint

        If oTable.Rows.Count > 0 Then
            For Each loCurrRow In oTable.Rows
                ' The comparison is case-insensitive under Option Compare Text. On the first row
                ' the name differs from "", but the empty column list means nothing is built.
                If lsCurrConstraint <> loCurrRow("CONSTRAINT_NAME") Then
                    If loCols.Count > 0 Then
                        ColumnConstraint = New System.Data.UniqueConstraint(lsCurrConstraint, _
                            DirectCast(loCols.ToArray(GetType(System.Data.DataColumn)), System.Data.DataColumn()))
                        Try
                            ' A DataException from Add is ignored, so one rejected constraint does
                            ' not stop the rest.
                            voForTable.Constraints.Add(ColumnConstraint)
                        Catch ex As System.Data.DataException
                        End Try
                        ' The list is replaced rather than cleared, so the constraint just added
                        ' keeps its own column array.
                        loCols = New ArrayList
                    End If
                End If
                lsCurrConstraint = CStr(loCurrRow("CONSTRAINT_NAME"))
                Dim loCol As System.Data.DataColumn = voForTable.Columns.Item(loCurrRow("COLUMN_NAME"))
                If loCol IsNot Nothing Then loCols.Add(loCol)
            Next
            ' Adds the last group, which has no following row to trigger it inside the loop.
            ColumnConstraint = New System.Data.UniqueConstraint(lsCurrConstraint, _
                DirectCast(loCols.ToArray(GetType(System.Data.DataColumn)), System.Data.DataColumn()))
            Try
                voForTable.Constraints.Add(ColumnConstraint)
            Catch ex As System.Data.DataException
            End Try
        End If
    End Sub

    Friend Shared Sub fGetIndexes(ByVal voAdapter As System.Data.Common.DbDataAdapter, ByVal voForTable As System.Data.DataTable)
        Dim loTableName As New DBTable.DataTableHelper(voForTable)

        ' Only NONUNIQUE indexes are read, so unique indexes are not listed here. The join matches
        ' index columns to indexes on table, owner and index name.
        Dim lsKeys As String = "select ac.INDEX_NAME, ac.COLUMN_NAME, ac.COLUMN_POSITION " & _
                                " from ALL_IND_COLUMNS ac, ALL_INDEXES ai " & _
                                " where ai.table_name = ac.table_name and ai.table_owner = ac.table_owner " & _
                                " and ai.index_name = ac.index_name and ai.owner = ac.index_owner " & _
                                " and UNIQUENESS='NONUNIQUE' "
        lsKeys &= " and ac.table_name = '" & loTableName.TableName.Replace("'", "''") & "'"
        If loTableName.Owner <> "" Then
            lsKeys &= " and ac.table_owner = '" & loTableName.Owner.Replace("'", "''") & "'"
        End If
        ' Sorting by column position across all indexes puts each index's columns in key order as
        ' they are appended below.
        lsKeys &= " order by COLUMN_POSITION ASC"
        Dim loTable As New System.Data.DataTable()
        voAdapter.SelectCommand.CommandText = lsKeys
        voAdapter.Fill(loTable)
        ' loIndexes maps each index name to its column list. loKeys holds the names in first-seen
        ' order, because enumerating a Collection yields values, not keys.
        Dim loIndexes As New Collection
        Dim loKeys As New Collection
        For Each loRow As System.Data.DataRow In loTable.Rows
            ' Collection keys ignore case, so names differing only in case share one entry. For
            ' rows (IX1,A,1), (IX2,C,1), (IX1,B,2), the result is IX1 on [A,B] and IX2 on [C].
            If Not loIndexes.Contains(CStr(loRow("INDEX_NAME"))) Then
                loIndexes.Add(New ArrayList, CStr(loRow("INDEX_NAME")))
                loKeys.Add(loRow("INDEX_NAME"), CStr(loRow("INDEX_NAME")))
            End If
            Dim loIndex As ArrayList = DirectCast(loIndexes(loRow("INDEX_NAME")), ArrayList)
            Dim loCol As System.Data.DataColumn = voForTable.Columns.Item(loRow("COLUMN_NAME"))
            ' Columns missing from the DataTable are skipped, so an index can end up with fewer
            ' columns, or none.
            If loCol IsNot Nothing Then loIndex.Add(loCol)
        Next
        For Each lsIndexName As String In loKeys
            Dim loIndex As ArrayList = DirectCast(loIndexes(lsIndexName), ArrayList)
            loTableName.Indexes.Add(New DBTable.DataTableHelper.DBTableIndex(lsIndexName, DirectCast(loIndex.ToArray(GetType(System.Data.DataColumn)), System.Data.DataColumn())))
        Next
    End Sub
    Public Overrides Sub GetIndexes(ByVal voFromDB As System.Data.Common.DbConnection, ByVal voForTable As System.Data.DataTable)
        ' The command gets only a connection. fGetIndexes supplies the query text.
        Dim loCheckCmd As New System.Data.OleDb.OleDbCommand()
        loCheckCmd.Connection = DirectCast(voFromDB, System.Data.OleDb.OleDbConnection)
        Dim loQueryAdapter As New System.Data.OleDb.OleDbDataAdapter()
        loQueryAdapter.SelectCommand = loCheckCmd
        fGetIndexes(loQueryAdapter, voForTable)
    End Sub

    <System.ComponentModel.Description("Returns a list of existing tables in the specified database as a string array of table names.")> _
    Public Overrides Function ExistingTables(ByVal voFromDB As System.Data.Common.DbConnection) As DBTable.DataTableName()
        ' Starts from the base class's table list and drops entries owned by XDB.
        Dim loTables() As DBTable.DataTableName = MyBase.ExistingTables(voFromDB)
        Return fGetExistingTables(loTables)
    End Function
    Friend Shared Function fGetExistingTables(ByVal voTables() As DBTable.DataTableName) As DBTable.DataTableName()
        Dim loTables As New ArrayList
        For Each loTable As DBTable.DataTableName In voTables
            ' Under Option Compare Text this also matches owners such as "xdb".
            If loTable.Owner <> "XDB" Then
                loTables.Add(loTable)
            End If
        Next
        Return DirectCast(loTables.ToArray(GetType(DBTable.DataTableName)), DBTable.DataTableName())
    End Function
    <System.ComponentModel.Description("Returns a list of existing views in the specified database as a string array of view names.")> _
    Public Overrides Function ExistingViews(ByVal voFromDB As System.Data.Common.DbConnection) As DBTable.DataTableName()
        ' These blank OLE DB objects let the shared helper work through the provider-neutral
        ' DbCommand and DbDataAdapter types.
        Dim loAccessCmd As New System.Data.OleDb.OleDbCommand
        Dim loAdapter As New System.Data.OleDb.OleDbDataAdapter
        Return fGetExistingViews(loAccessCmd, loAdapter, voFromDB)
    End Function
    Friend Shared Function fGetExistingViews(ByVal voBlankCmd As System.Data.Common.DbCommand, ByVal voBlankAdapter As System.Data.Common.DbDataAdapter, ByVal voFromDB As System.Data.Common.DbConnection) As DBTable.DataTableName()
        voBlankCmd.CommandText = "select VIEW_NAME " & _
         " from USER_VIEWS" & _
         " order by 1"
        voBlankCmd.Connection = voFromDB
        voBlankCmd.CommandTimeout = (New DalnoRexSettings).CommandTimeoutSeconds
        voBlankAdapter.SelectCommand = voBlankCmd
        Dim loTable As New System.Data.DataTable()
        voBlankAdapter.Fill(loTable)
        Dim loTables As New ArrayList
        Dim oRow As System.Data.DataRow
        For Each oRow In loTable.Rows
            ' Views are returned with only a name. The other two name parts are empty strings.
            loTables.Add(New DBTable.DataTableName(CStr(oRow("VIEW_NAME")), "", ""))
        Next
        Return DirectCast(loTables.ToArray(GetType(DBTable.DataTableName)), DBTable.DataTableName())
    End Function

    <System.ComponentModel.Description("Returns the name of the Database from the OLE DB Connection provided")> _
    Public Overrides Function DBConnectionName(<System.ComponentModel.Description("The OLE DB Connection to provide the name for")> _
                            ByVal voDBConnection As System.Data.Common.DbConnection, _
                            <System.ComponentModel.Description("When true, provides a display name, otherwise an SQL name")> _
                            ByVal vbForDisplay As Boolean) As String
        ' Only the display name comes from the base class. The SQL name is always empty.
        If vbForDisplay Then Return MyBase.DBConnectionName(voDBConnection, vbForDisplay)
        'For the moment, there is no concept of a catalog, so return the empty string
        Return ""
    End Function

    Public Overrides Function GetForeignKeys(ByVal voFromDB As System.Data.Common.DbConnection, ByVal voForTable As System.Data.DataTable) As System.Data.ForeignKeyConstraint()
        Dim loTempTableName As New DBTable.DataTableName
        Dim loTableName As New DBTable.DataTableHelper(voForTable)
        ' The original names are copied first, because the next lines overwrite them in place with
        ' quote-doubled versions while the base class reads constraints.
        loTempTableName.SetTableName(loTableName) 'Store Table Name then escape its name before reading constraints
        Try
            loTableName.TableName = loTableName.TableName.Replace("'", "''")
            loTableName.Owner = loTableName.Owner.Replace("'", "''")
            loTableName.DBName = loTableName.DBName.Replace("'", "''")
            Return MyBase.GetForeignKeys(voFromDB, voForTable)
        Catch ex As Exception
            Throw ex
        Finally
            ' Runs whether the base call returns or throws, so the table never keeps the escaped
            ' names.
            loTableName.SetTableName(loTempTableName) 'Restore Table Name after reading constraints
        End Try
    End Function
#End Region

    Public Overrides Function RelatedGenHandler() As DBServerGenHandler
        ' Pairs this import handler with the Oracle generation handler. A new instance is returned
        ' on each call.
        Return New ServerGenOracle
    End Function

    ''' <summary>
    ''' Identifies the Database Server associated with this Import Server Extension
    ''' </summary>
    ''' <returns>Server Name</returns>
    ''' <remarks>This routine is used when importing to a DataTable.
    ''' This is a required routine.</remarks>
    Public Overrides Function ImportServerName() As String
        ' The fixed server name reported for this import handler.
        Return "Oracle"
    End Function

End Class
