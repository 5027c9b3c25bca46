' Reads table definitions from an ODBC source into a DataSet. Columns and their .NET types come
' from the driver's Columns and DataTypes schema collections, and the primary key, unique
' constraints and indexes come from its Indexes collection. ImportTable tries poGetTable first;
' after any exception it removes a partly added table of the same name and retries through
' foGetTable. The index methods share the moIndexes field, which only GetIndexesTable fills:
' GetIndexes and GetUniqueConstraints fetch it only when it is Nothing, while GetPrimaryKeys
' always fetches again. Each method that opens the connection closes it in a Finally, so callers
' must pass a closed connection.
Imports System.ComponentModel

Imports FENVEVIK.VisualScribe

Imports System.Data.Common
Imports System.Data.Odbc

<Description("The base class for any Implemented Database Server Type handler")> _
Partial Public MustInherit Class DBServerODBCImportHandler
    Inherits DBServerImportHandler

#Region " Constructors & Initialisers "


#End Region

#Region " Exposed Methods "
    <Description("Imports the specified table from the database into the existing Dataset provided.")> _
    Public Overrides Function ImportTable( _
           <Description("The database connection from which to import the table")> _
           ByVal voFromDB As System.Data.Common.DbConnection, _
           <Description("The name of the table to import")> _
           ByVal voTableName As DBTable.DataTableName, _
           <Description("The dataset to add the imported table to")> _
           ByVal voToDataSet As DataSet) As DataTable

        ' we will generate additional imports in here, just I'll keep it here rather than 
        ' adding to basimport handler class. 
        Try
            ' poGetTable takes an OdbcConnection, so voFromDB is converted on the call and must be
            ' an ODBC connection.
            ImportTable = poGetTable(voFromDB, voTableName, voToDataSet)

            ' Constraints are read only after the table is in the dataset, because the key and
            ' index lookups match index column names against this table's columns.
            GetConstraints(voFromDB, ImportTable)

            ' Leaving here on success is what keeps the fallback below from running after a good
            ' import.
            Exit Function
        Catch ex As Exception
#If Debug Then
            ' Only debug builds halt here; other builds drop the exception and go on to the
            ' fallback.
            Stop
#End If
        End Try

        ' 20040729 - Some installations reference a table by schema.table instead of
        '   Catalog.Schema.Table. We will accept the chance that the first time I attempted
        '   to create the table it referenced by schema.table. To overcome this situation
        '   we will remove the table if its already added to the dataset and try again.
        Dim oExisting As DataTable
        Dim oDSHelper As DBTables.DataSetHelper
        ' The table is looked up through the dataset helper rather than Tables(name), so that it
        ' can be found under the name the first attempt gave it.
        oDSHelper = New DBTables.DataSetHelper(voToDataSet)
        oExisting = oDSHelper.ResolveTable(voTableName)
        If oExisting Is Nothing = False Then
            ' Without this removal the second attempt could add a table whose name is already in
            ' the dataset.
            voToDataSet.Tables.Remove(oExisting)
        End If

        ' The fallback gets a fresh OdbcCommand and Nothing as its last argument.
        ImportTable = foGetTable(voFromDB, New OdbcCommand, voTableName, voToDataSet, Nothing)

        GetConstraints(voFromDB, ImportTable)
    End Function


    ''' <summary>
    ''' Turns each index found for the table into a named UniqueConstraint on voForTable, using
    ''' moIndexes as cached by an earlier call when it is already set.
    ''' </summary>
    Protected Overrides Sub GetUniqueConstraints(ByVal voFromDB As System.Data.Common.DbConnection, _
                              ByVal voForTable As System.Data.DataTable)
        If moIndexes Is Nothing Then
            GetIndexesTable(voFromDB, voForTable)
        End If
        ' The fetch can leave moIndexes as Nothing when the driver rejects the Indexes collection,
        ' and then no constraints are added.
        If moIndexes Is Nothing Then
            Exit Sub
        End If

        Dim lvwIndexesForTable As DataView
        Dim lastrnUniqueConstraints() As UniqueConstraint
        ' The view has no row filter, so every index name in moIndexes, whatever its NON_UNIQUE
        ' value, is handed on to become a unique constraint.
        lvwIndexesForTable = New DataView(moIndexes)
        lastrnUniqueConstraints = ProcessIndexesForUniqueKeys(voFromDB, lvwIndexesForTable, voForTable, _
                               ConstraintNameColumn:="INDEX_NAME", ColumnNameColumn:="COLUMN_NAME")

        If lastrnUniqueConstraints Is Nothing = False Then
            Dim lructConstraint As UniqueConstraint
            Dim lroEx As DataException
            For Each lructConstraint In lastrnUniqueConstraints
                Try
                    ' Only DataException and its subclasses are caught, so a duplicate name or
                    ' data that breaks one constraint skips just that constraint and the loop
                    ' carries on with the rest.
                    voForTable.Constraints.Add(lructConstraint)
                Catch lroEx
                    '   Documentum requires exclusions to unique constraints errors. 
                    '   eg. if a unique constraint has already been added 
                End Try
            Next
        End If

    End Sub

    ''' <summary>
    ''' Same flow as GetUniqueConstraints, but the results are stored as DBTableIndex entries in the
    ''' helper's Indexes list rather than as constraints on the table.
    ''' </summary>
    Public Overrides Sub GetIndexes(ByVal voFromDB As System.Data.Common.DbConnection, _
                              ByVal voForTable As System.Data.DataTable)
        If moIndexes Is Nothing Then
            GetIndexesTable(voFromDB, voForTable)
        End If
        If moIndexes Is Nothing Then
            Exit Sub
        End If

        Dim lvwIndexesForTable As DataView
        Dim lastrnIndexes() As DBTable.DataTableHelper.DBTableIndex
        lvwIndexesForTable = New DataView(moIndexes)
        lastrnIndexes = ProcessIndexesForIndexes(voFromDB, lvwIndexesForTable, voForTable, _
                               ConstraintNameColumn:="INDEX_NAME", ColumnNameColumn:="COLUMN_NAME")
        Dim lo_th As DBTable.DataTableHelper
        ' Indexes are added through a DataTableHelper wrapped around voForTable.
        lo_th = New DBTable.DataTableHelper(voForTable)
        If lastrnIndexes Is Nothing = False Then
            Dim lrstrConstraint As DBTable.DataTableHelper.DBTableIndex
            Dim lroEx As DataException
            For Each lrstrConstraint In lastrnIndexes
                Try
                    ' A DataException from Add skips that index only.
                    lo_th.Indexes.Add(lrstrConstraint)
                Catch lroEx
                End Try
            Next
        End If
    End Sub


    ''' <summary>
    ''' Fetches the driver's Indexes schema rows for one table into moIndexes. The restrictions are
    ''' the helper's DBName, Owner and TableName, followed by a Nothing entry that leaves the fourth
    ''' restriction open.
    ''' </summary>
    Protected Overridable Sub GetIndexesTable(ByVal voFromDB As System.Data.Common.DbConnection, _
                                        ByVal voForTable As DataTable)
        Dim loSchema As DataTable
        Dim thelper As DBTable.DataTableHelper
        thelper = New DBTable.DataTableHelper(voForTable)
        ' Opening a connection that is already open throws, so the connection must be closed on
        ' entry.
        voFromDB.Open()
        Try
            loSchema = DirectCast(voFromDB.GetSchema("Indexes", _
                                  New String() {StringOrNothing(thelper.DBName), StringOrNothing(thelper.Owner), thelper.TableName, Nothing}), _
                                  DataTable)
        Catch leEX As Exception
            'SQLExpress, as far as I can tell from dip testing, doesn't support 
            'the indexes schema collection.
            moIndexes = Nothing
            Exit Sub
        Finally
            ' The close also runs on the early Exit Sub in the Catch block.
            voFromDB.Close()
        End Try
        ' This is reached only on success. After a failed fetch, moIndexes is Nothing.
        moIndexes = loSchema
    End Sub


    ''' <summary>
    ''' Builds the primary key from one unique index. moIndexes is fetched again on every call, so
    ''' index rows left over from another table are replaced first.
    ''' </summary>
    Protected Overrides Sub GetPrimaryKeys(ByVal voFromDB As System.Data.Common.DbConnection, _
                                           ByVal voForTable As System.Data.DataTable)
        Dim thelper As DBTable.DataTableHelper
        thelper = New DBTable.DataTableHelper(voForTable)

        ' This refresh also updates the moIndexes value that GetIndexes and GetUniqueConstraints
        ' reuse later.
        GetIndexesTable(voFromDB, voForTable)

        If moIndexes Is Nothing Then Exit Sub

        Dim larrConstraintList As ArrayList
        larrConstraintList = New ArrayList

        Dim lvwIndexesForTable As DataView
        Dim lrnUniqueConstraint As UniqueConstraint
        ' The view is restricted to the rows of the first unique index, so the key is built
        ' from the columns of a single index.
        lvwIndexesForTable = New DataView(moIndexes)
        ' Example: given unique rows PK_X(A), PK_X(B) and UQ_Y(C), in that order, the first row
        ' names PK_X and the filter below keeps A and B. With no unique rows the view stays empty
        ' and no key is made.
        lvwIndexesForTable.RowFilter = "NON_UNIQUE=0"
        If lvwIndexesForTable.Count > 0 Then
            ' Single quotes in the index name are doubled so the name stays valid inside the
            ' RowFilter string literal.
            lvwIndexesForTable.RowFilter = "NON_UNIQUE=0 and INDEX_NAME='" & _
                CStr(lvwIndexesForTable.Item(0).Item("INDEX_NAME")).Replace("'", "''") & "'"
        End If
        lrnUniqueConstraint = ProcessIndexesForPrimaryKey(voFromDB, lvwIndexesForTable, voForTable, _
                                                          ConstraintNameColumn:="INDEX_NAME", _
                                                          ColumnNameColumn:="COLUMN_NAME")

        If lrnUniqueConstraint Is Nothing = False Then
            ' The constraint is built with isPrimaryKey True, so adding it also sets
            ' voForTable.PrimaryKey. A failure here is not caught.
            voForTable.Constraints.Add(lrnUniqueConstraint)
        End If
    End Sub

    ''' <summary>
    ''' Groups the view's rows by index name and returns one DBTableIndex per name with at least one
    ''' matching column. Names keep the order in which they first appear. When nothing matches, the
    ''' result is an empty array, not Nothing.
    ''' </summary>
    Protected Overridable Function ProcessIndexesForIndexes(ByVal voDB As System.Data.Common.DbConnection, ByVal voIndexesView As DataView, _
                  ByVal voForTable As DataTable, Optional ByVal ConstraintNameColumn As String = "INDEX_NAME", _
              Optional ByVal ColumnNameColumn As String = "COLUMN_NAME") As DBTable.DataTableHelper.DBTableIndex()
        Dim lvcolIndexNames As Collection
        Dim larrConstraintList As ArrayList
        lvcolIndexNames = New Collection
        larrConstraintList = New ArrayList

        Dim lroRow As DataRowView
        For Each lroRow In voIndexesView
            ' VB Collection keys compare without regard to case, so index names that differ only
            ' in case merge into one entry.
            If lvcolIndexNames.Contains(CStr(lroRow.Item(ConstraintNameColumn))) = False Then
                ' The name is stored both as the item and as the key, so the For Each below goes
                ' through the names.
                lvcolIndexNames.Add(lroRow.Item(ConstraintNameColumn), CStr(lroRow.Item(ConstraintNameColumn)))
            End If
        Next


        Dim strIndexName As String
        For Each strIndexName In lvcolIndexNames

            Dim lvwAllIndexColumns As DataView
            lvwAllIndexColumns = New DataView(voIndexesView.Table)
            ' The caller's filter is kept and wrapped in parentheses; for example "NON_UNIQUE=0"
            ' with index IX1 becomes "(NON_UNIQUE=0) and INDEX_NAME='IX1'". An empty filter gives
            ' only the name test.
            lvwAllIndexColumns.RowFilter = _
            IIf(voIndexesView.RowFilter = "", "", "(" & voIndexesView.RowFilter & ") and ") & _
            ConstraintNameColumn & "='" & strIndexName & "'"

            Dim larrColumnList As ArrayList
            larrColumnList = New ArrayList

            Dim roPKFieldRow As DataRowView
            For Each roPKFieldRow In lvwAllIndexColumns

                Dim lsColumn As String
                lsColumn = CStr(roPKFieldRow.Item(ColumnNameColumn))

                ' The column name is changed in place, the same way psFixString changes the column
                ' names in GetTableFromSchema, so that the lookup below finds the column under its
                ' imported name.
                CorrectImportedTableName(lsColumn)
                Dim lroColumn As DataColumn
                ' Looking up a name that is not in the collection returns Nothing, so index
                ' columns absent from the imported table are skipped quietly.
                lroColumn = voForTable.Columns(lsColumn)

                If Not lroColumn Is Nothing Then
                    larrColumnList.Add(lroColumn)
                End If
            Next

            ' An index with none of its columns in the table produces no entry.
            If larrColumnList.Count > 0 Then
                Dim lrstrConstraint As DBTable.DataTableHelper.DBTableIndex
                lrstrConstraint = New DBTable.DataTableHelper.DBTableIndex(strIndexName, DirectCast(larrColumnList.ToArray(GetType(DataColumn)), DataColumn()))
                larrConstraintList.Add(lrstrConstraint)
            End If
        Next

        Return DirectCast(larrConstraintList.ToArray(GetType(DBTable.DataTableHelper.DBTableIndex)), DBTable.DataTableHelper.DBTableIndex())
    End Function


    ''' <summary>
    ''' Treats every row of the view as one key column and returns a single primary
    ''' UniqueConstraint, or Nothing when the view is empty or no column matches.
    ''' </summary>
    Protected Overridable Function ProcessIndexesForPrimaryKey(ByVal voDB As System.Data.Common.DbConnection, ByVal voIndexesView As DataView, _
                                           ByVal voForTable As DataTable, Optional ByVal ConstraintNameColumn As String = "INDEX_NAME", _
                                       Optional ByVal ColumnNameColumn As String = "COLUMN_NAME") As UniqueConstraint
        Dim lrnUniqueConstraint As UniqueConstraint

        lrnUniqueConstraint = Nothing

        If voIndexesView.Count > 0 Then

            Dim larrConstraintColumnList As ArrayList
            Dim lsConstraintName As String
            lsConstraintName = ""
            larrConstraintColumnList = New ArrayList

            Dim roPKFieldRow As DataRowView
            For Each roPKFieldRow In voIndexesView
                'SQL Express didn't seem to support the index collections fully
                If voIndexesView.Table.Columns.Contains(ConstraintNameColumn) Then
                    ' The name is overwritten on each row, so the name from the last row wins;
                    ' appending "" turns a DBNull name into an empty string.
                    lsConstraintName = CStr(roPKFieldRow.Item(ConstraintNameColumn) & "")
                End If

                Dim lsColumn As String
                lsColumn = CStr(roPKFieldRow.Item(ColumnNameColumn))

                CorrectImportedTableName(lsColumn)
                Dim lroColumn As DataColumn
                lroColumn = voForTable.Columns(lsColumn)
                If Not lroColumn Is Nothing Then
                    larrConstraintColumnList.Add(lroColumn)
                End If
            Next

            If larrConstraintColumnList.Count > 0 Then
                ' With no name, the unnamed constructor is used and the DataTable assigns a name
                ' when the constraint is added.
                If lsConstraintName = "" Then
                    lrnUniqueConstraint = New UniqueConstraint(DirectCast(larrConstraintColumnList.ToArray(GetType(DataColumn)), DataColumn()), True)
                Else
                    lrnUniqueConstraint = New UniqueConstraint(lsConstraintName, DirectCast(larrConstraintColumnList.ToArray(GetType(DataColumn)), DataColumn()), True)
                End If
            End If
        End If

        Return lrnUniqueConstraint

    End Function


    ''' <summary>
    ''' Works like ProcessIndexesForIndexes, grouping rows by index name, but yields non-primary
    ''' UniqueConstraint objects named after each index.
    ''' </summary>
    Protected Overridable Function ProcessIndexesForUniqueKeys(ByVal voDB As System.Data.Common.DbConnection, ByVal voIndexesView As DataView, _
                                            ByVal voForTable As DataTable, Optional ByVal ConstraintNameColumn As String = "INDEX_NAME", _
                                        Optional ByVal ColumnNameColumn As String = "COLUMN_NAME") As UniqueConstraint()
        Dim lvcolIndexNames As Collection
        Dim larrConstraintList As ArrayList
        lvcolIndexNames = New Collection
        larrConstraintList = New ArrayList

        Dim lroRow As DataRowView
        For Each lroRow In voIndexesView
            If lvcolIndexNames.Contains(CStr(lroRow.Item(ConstraintNameColumn))) = False Then
                lvcolIndexNames.Add(lroRow.Item(ConstraintNameColumn), CStr(lroRow.Item(ConstraintNameColumn)))
            End If
        Next


        Dim strIndexName As String
        For Each strIndexName In lvcolIndexNames

            Dim lvwAllIndexColumns As DataView
            lvwAllIndexColumns = New DataView(voIndexesView.Table)
            lvwAllIndexColumns.RowFilter = _
            IIf(voIndexesView.RowFilter = "", "", "(" & voIndexesView.RowFilter & ") and ") & _
            ConstraintNameColumn & "='" & strIndexName & "'"

            Dim larrColumnList As ArrayList
            larrColumnList = New ArrayList

            Dim roColumnRow As DataRowView
            For Each roColumnRow In lvwAllIndexColumns

                Dim lsColumn As String
                lsColumn = CStr(roColumnRow.Item(ColumnNameColumn))

                CorrectImportedTableName(lsColumn)
                Dim lroColumn As DataColumn
                lroColumn = voForTable.Columns(lsColumn)

                If Not lroColumn Is Nothing Then
                    larrColumnList.Add(lroColumn)
                End If
            Next

            ' Indexes with no matching table columns are dropped, so the returned array can be
            ' shorter than the number of index names.
            If larrColumnList.Count > 0 Then
                Dim lrnConstraint As UniqueConstraint
                lrnConstraint = New UniqueConstraint(strIndexName, DirectCast(larrColumnList.ToArray(GetType(DataColumn)), DataColumn()))
                larrConstraintList.Add(lrnConstraint)
            End If
        Next

        Return DirectCast(larrConstraintList.ToArray(GetType(UniqueConstraint)), UniqueConstraint())
    End Function

    <Description("Returns a list of existing tables in the specified database as " & _
            "a string array of table names.")> _
    Public Overrides Function ExistingTables( _
    <Description("The database connection from which to provide the list of tables")> _
    ByVal voFromDB As System.Data.Common.DbConnection) _
    As DBTable.DataTableName()
#If Debug Then
        ' Debug builds halt on every call.
        Stop
#End If
        ' True selects the Tables schema collection; the connection is converted to OdbcConnection
        ' on this call.
        ExistingTables = PopulateTablesViews(voFromDB, True)

    End Function

    <Description("Returns a list of existing views in the specified database as " & _
            "a string array of view names.")> _
    Public Overrides Function ExistingViews( _
    <Description("The database connection from which to provide the list of views")> _
    ByVal voFromDB As System.Data.Common.DbConnection) _
    As DBTable.DataTableName()
#If Debug Then
        Stop
#End If
        ExistingViews = PopulateTablesViews(voFromDB, False)

    End Function

    ''' <summary>
    ''' Returns the tables, or with vbTables False the views, listed by the driver. Each name goes
    ''' through TableSchemaToTableName and ExcludeTableFromImport before it is kept.
    ''' </summary>
    Protected Overridable Function PopulateTablesViews(ByVal voFromDB As OdbcConnection, _
    ByVal vbTables As Boolean) As DBTable.DataTableName()
        voFromDB.Open()
        Dim SC As DataTable = Nothing
        Try
            If vbTables = True Then
                SC = DirectCast(voFromDB.GetSchema("Tables"), DataTable)
            Else
                SC = DirectCast(voFromDB.GetSchema("Views"), DataTable)
            End If

        Catch ex As Exception
            ' The exception goes to LogAndThrow, and the connection is still closed by the Finally
            ' below.
            LogAndThrow(ex)
        Finally
            voFromDB.Close()
        End Try

        Dim lrTableRow As DataRow
        Dim larrTables As ArrayList
        larrTables = New ArrayList
        For Each lrTableRow In SC.Rows
            Dim oFound As DBTable.DataTableName
            oFound = TableSchemaToTableName(lrTableRow)
            ' Rows that give no name, or for which ExcludeTableFromImport returns True, are left
            ' out.
            If oFound Is Nothing = False _
                    AndAlso ExcludeTableFromImport(vbTables, oFound, lrTableRow) = False Then
                larrTables.Add(oFound)
            End If
        Next
        Return DirectCast(larrTables.ToArray(GetType(DBTable.DataTableName)), DBTable.DataTableName())
    End Function

    ''' <summary>
    ''' Builds a DataTableName from the TABLE_CAT, TABLE_SCHEM and TABLE_NAME fields; appending ""
    ''' turns DBNull into an empty string.
    ''' </summary>
    Protected Overridable Function TableSchemaToTableName(ByVal voTableRow As DataRow) As DBTable.DataTableName
        Dim strCatalog As String
        Dim strSchema As String
        Dim strTable As String
        strCatalog = voTableRow("TABLE_CAT") & ""
        'owner
        strSchema = voTableRow("TABLE_SCHEM") & ""
        strTable = voTableRow("TABLE_NAME") & ""
        ' Only the table name is corrected; the catalog and schema are kept as the driver reported
        ' them.
        strTable = psFixString(strTable)

        TableSchemaToTableName = New DBTable.DataTableName(strTable, strSchema, strCatalog)

    End Function

    ''' <summary>
    ''' Opens the connection, reads the column schema, builds the table and adds it to voToDataSet.
    ''' The connection is closed whether this succeeds or fails.
    ''' </summary>
    Private Function poGetTable(ByVal voDB As OdbcConnection, _
    ByVal voTableName As DBTable.DataTableName, _
    ByVal voToDataSet As DataSet, _
    Optional ByVal vcolOnlyFields As Collection = Nothing) As DataTable

        voDB.Open()

        Try

            Dim lrDataTable As DataTable
            Dim lrSchemaTable As DataTable
            lrSchemaTable = GetTableSchema(voDB, voTableName)
            lrDataTable = GetTableFromSchema(voDB, voTableName, lrSchemaTable)
            ' GetTableFromSchema here always returns a new table that is in no dataset; the check
            ' lets an override return a table that already belongs to one without adding it twice.
            If lrDataTable.DataSet Is Nothing Then
                voToDataSet.Tables.Add(lrDataTable)
            End If
            Return lrDataTable
        Finally
            voDB.Close()
        End Try

    End Function

    Protected Overridable Function GetTableSchema(ByVal voDB As OdbcConnection, _
        ByVal voTableName As DBTable.DataTableName) As DataTable
        ' The restrictions are catalog, owner, table name and an open fourth entry, giving one
        ' schema row per column.
        Return voDB.GetSchema("Columns", _
            New String() {StringOrNothing(voTableName.DBName), _
                   StringOrNothing(voTableName.Owner), voTableName.TableName, Nothing})
    End Function


    ''' <summary>
    ''' Fills the ByRef values from one Columns schema row. The default, identity and original type
    ''' arguments are not set here, so they keep the caller's values unless an override sets them.
    ''' </summary>
    Protected Overridable Sub GetColumnInfoFromSchemaRow(ByVal voRow As DataRow, _
    ByRef rnPrecision As Integer, ByRef rnScale As Integer, _
    ByRef rnSize As Integer, ByRef rbAllowNull As Boolean, _
    ByRef rsDefault As String, ByRef rbIsIdentityCol As Boolean, _
    ByRef rsOrigType As String)

        Dim lrRow As DataRow
        lrRow = voRow

        ' A null COLUMN_SIZE leaves precision at the caller's value. For
        ' DECIMAL(10,2) this gives precision 10, size 10 and scale 2. For VARCHAR(50) it gives
        ' precision and size 50, with scale left at the caller's value.
        If lrRow("COLUMN_SIZE") Is DBNull.Value = False Then
            ' Precision and size both come from COLUMN_SIZE.
            rnPrecision = lrRow("COLUMN_SIZE")
        End If

        If lrRow("DECIMAL_DIGITS") Is DBNull.Value = False Then
            rnScale = lrRow("DECIMAL_DIGITS")
        End If

        If lrRow("COLUMN_SIZE") Is DBNull.Value = False Then
            rnSize = lrRow("COLUMN_SIZE")
        End If

        ' Any value other than "YES", such as "NO", makes the column non-nullable.
        rbAllowNull = (lrRow("IS_NULLABLE") = "YES")

        lrRow = Nothing

    End Sub



    Protected Function StringOrNothing(ByVal vsStr As String) As Object
        Return FENVEVIK.VisualScribe.Utility.Utility.StringOrNothing(vsStr)
    End Function

    ''' <summary>
    ''' Returns the driver's DataTypes collection, which GetTableFromSchema uses to map each
    ''' column's DATA_TYPE code to a .NET type.
    ''' </summary>
    Protected Overridable Function GetDataTypesSchema(ByVal voDB As OdbcConnection) As DataTable
        Return voDB.GetSchema("DataTypes")
    End Function

    ''' <summary>
    ''' Builds a new DataTable with one DataColumn per schema row, in row order. Each row sets the
    ''' column's name, .NET type, nullability, size, precision, scale and, where present, default
    ''' value, original type and auto-increment. The table holds no data rows.
    ''' </summary>
    Protected Overridable Function GetTableFromSchema(ByVal voDB As OdbcConnection, _
    ByVal voTableName As DBTable.DataTableName, _
    ByVal schemaTable As DataTable) As DataTable

        ' 20060201 if the table already existed as a sub-dataset of another table
        '   we can't use it again. 
        Dim ldtTypes As DataTable
        Dim ldtTable As DataTable

        ldtTypes = GetDataTypesSchema(voDB)

        ldtTable = New DataTable()

        Dim oHelper As New DBTable.DataTableHelper(ldtTable)
        oHelper.SetTableName(voTableName)

        Dim rnField As DataColumn
        Dim strFieldName As String

        Dim lbNullField As Boolean
        Dim lbAutoIncrement As Boolean
        Dim lnPrecision As Integer
        Dim lnScale As Integer
        Dim lnSize As Integer
        Dim lnFieldDataType As System.Type
        Dim lsDefaultValue As String
        Dim lsOriginalType As String

        Dim lrSchemaRow As DataRow
        Dim lrTypeRows As DataView

        For Each lrSchemaRow In schemaTable.Rows

            ' These per-column values are reset on every row because GetColumnInfoFromSchemaRow
            ' only writes the ones it finds.
            lbNullField = True
            lbAutoIncrement = False
            lsDefaultValue = ""
            lsOriginalType = ""

            With lrSchemaRow
                strFieldName = psFixString(.Item("COLUMN_NAME"))
                rnField = New DataColumn(strFieldName)

                lnPrecision = 0
                lnScale = 0
                lnSize = 0


                lbNullField = True

                GetColumnInfoFromSchemaRow(lrSchemaRow, lnPrecision, lnScale, _
                lnSize, lbNullField, lsDefaultValue, lbAutoIncrement, lsOriginalType)

                ' eg. SQLType=12 and IsAutoIncrementable=false


                lrTypeRows = New DataView(ldtTypes)
                ' Auto-increment type rows are excluded, so when a code has both an identity and a
                ' plain entry, the plain entry decides the type.
                lrTypeRows.RowFilter = "SQLType=" & lrSchemaRow("DATA_TYPE") & _
                " and IsAutoIncrementable=false"

                If lrTypeRows.Count > 0 Then
                    ' Type.GetType returns Nothing for a type name it cannot resolve; CorrectType
                    ' comes next and can adjust the type.
                    lnFieldDataType = System.Type.GetType(CStr(lrTypeRows.Item(0)("DataType")))
                Else
                    ' A DATA_TYPE code with no plain entry in the DataTypes collection becomes a
                    ' String column.
                    lnFieldDataType = GetType(String)
                End If

                ' Overridable hook that receives the mapped type, precision, scale, size, original
                ' type and the schema row.
                CorrectType(lnFieldDataType, lnPrecision, lnScale, lnSize, lsOriginalType, _
                lrSchemaRow)

                rnField.DataType = lnFieldDataType

                rnField.AllowDBNull = lbNullField

                Try
                    ' A failure to record the size is ignored, so the column is still added.
                    FieldDataType.ColumnSize(rnField) = lnSize
                Catch ex As Exception
                End Try

                FieldDataType.Precision(rnField) = lnPrecision
                FieldDataType.Scale(rnField) = lnScale

                If lsDefaultValue <> "" Then FieldDataType.DefaultValue(rnField) = _
                                             lsDefaultValue

                If lsOriginalType <> "" Then FieldDataType.OriginalType( _
                rnField, RelatedGenHandler) = _
                lsOriginalType

                ' Identity columns count from 1 in steps of 1 in the DataTable, whatever seed and
                ' step the server uses.
                If lbAutoIncrement = True Then
                    rnField.AutoIncrement = True
                    rnField.AutoIncrementSeed = 1
                    rnField.AutoIncrementStep = 1
                End If


                ldtTable.Columns.Add(rnField)

            End With

        Next

        GetTableFromSchema = ldtTable

    End Function

    ''' <summary>
    ''' Returns the name after CorrectImportedTableName has changed it.
    ''' </summary>
    Private Function psFixString(ByVal vsDodgyString As String) As String
        ' 20040123 Replace any chars that may muck with database objs.
        CorrectImportedTableName(vsDodgyString)
        psFixString = vsDodgyString
    End Function

    ''' <summary>
    ''' Builds one ForeignKeyConstraint for each run of rows sharing an FK_NAME, adds it to its
    ''' child table and records it in voAddTo. Rows must be grouped by FK_NAME; for example, FK1,
    ''' FK1, FK2 gives two calls to poGetFK, while FK1, FK2, FK1 gives three.
    ''' </summary>
    Private Sub pAddFKCs(ByVal voTable As DataTable, ByVal voForDataSet As DataSet, _
    ByVal voAddTo As ArrayList)
        Dim lrRow As DataRow
        Dim lsFKCName As String
        lsFKCName = ""

        Dim lrnFK As ForeignKeyConstraint
        Dim loFact As DBTables.DataSetHelper
        loFact = New DBTables.DataSetHelper(voForDataSet)

        For Each lrRow In voTable.Rows
            If lsFKCName <> lrRow("FK_NAME") Then
                lsFKCName = lrRow("FK_NAME")

                lrnFK = poGetFK(voForDataSet, voTable, lsFKCName)
                If Not lrnFK Is Nothing Then
                    Try
                        ' The constraint's child table is found again through the dataset helper
                        ' by its name; if the add fails, the constraint is skipped and is not
                        ' recorded in voAddTo.
                        loFact.ResolveTable(CType(New DBTable.DataTableHelper(lrnFK.Table), DBTable.DataTableName)) _
                        .Constraints.Add(lrnFK)
                        voAddTo.Add(lrnFK)
                    Catch Ex As Exception
                        ' otherwise there's nothing to do
                    End Try
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Pairs PK_COLUMN_NAME with FK_COLUMN_NAME row by row for one key name. Both tables are
    ''' resolved by name in the dataset, and Nothing is returned when either is missing or when any
    ''' step throws.
    ''' </summary>
    Private Function poGetFK(ByVal voForDataSet As DataSet, ByVal voTable As DataTable, _
    ByVal vsFKCName As String) As ForeignKeyConstraint
        Dim lroTable As DataView
        lroTable = New DataView(voTable)
        lroTable.RowFilter = "FK_NAME = '" & vsFKCName & "'"
        Dim RnRelation As ForeignKeyConstraint
        RnRelation = Nothing
        Try

            If lroTable.Count > 0 Then

                Dim cnstTable As DataTable
                Dim cnstrefTable As DataTable
                Dim oFactory As DBTables.DataSetHelper
                oFactory = New DBTables.DataSetHelper(voForDataSet)
                cnstrefTable = oFactory.ResolveTable(CStr(lroTable.Item(0).Item("PK_TABLE_NAME")))

                cnstTable = oFactory.ResolveTable(CStr(lroTable.Item(0).Item("FK_TABLE_NAME")))

                If cnstrefTable Is Nothing = False _
                    AndAlso cnstTable Is Nothing = False Then
                    Dim lrRow As DataRowView

                    Dim larrParentColumns As ArrayList
                    Dim larrChildColumns As ArrayList

                    larrParentColumns = New ArrayList
                    larrChildColumns = New ArrayList

                    ' First we need the columns!
                    For Each lrRow In lroTable
                        ' A column name missing from its table adds Nothing to the list, and the
                        ' constructor then throws, so the result stays Nothing.
                        larrParentColumns.Add _
                              (cnstrefTable.Columns _
                                (CStr(lrRow.Item("PK_COLUMN_NAME"))))
                        larrChildColumns.Add _
                          (cnstTable.Columns _
                                (CStr(lrRow.Item("FK_COLUMN_NAME"))))
                    Next

                    RnRelation _
                      = New ForeignKeyConstraint( _
                        DirectCast _
                            (larrParentColumns.ToArray _
                                (GetType(DataColumn)), DataColumn()), _
                        DirectCast _
                            (larrChildColumns.ToArray _
                                (GetType(DataColumn)), DataColumn()))


                    ' The constraint takes the key name from the source instead of a generated
                    ' one.
                    RnRelation.ConstraintName = vsFKCName
                End If


            End If
        Catch ex As Exception
#If Debug Then
            Stop
#End If
        End Try

        Return RnRelation

    End Function

    ''' <summary>
    ''' Converts with CInt and falls back to vnDefault on any failure; for example "12" gives 12,
    ''' while "abc" or DBNull gives vnDefault. CInt rounds halves to even, so 2.5 gives 2.
    ''' </summary>
    Private Function pnGetNumericValue(ByVal voValue As Object, ByVal vnDefault As Integer) As Integer
        Dim lnScale As Integer
        Try
            lnScale = CInt(voValue)
        Catch ex As Exception
            lnScale = vnDefault
        End Try
        pnGetNumericValue = lnScale
    End Function

#End Region
#Region " Exposed Properties "


    ''' <summary>
    ''' Returns the properties cached for this connection object, building them on the first call by
    ''' opening the connection, populating the properties and closing it again. If populating
    ''' throws, nothing is cached and the next call tries again.
    ''' </summary>
    Public Overrides Function DatabaseInfo(ByVal voFromDB As System.Data.Common.DbConnection) As DBServerImportHandler.DatabaseProperties
        If dicConnectionInfo.Contains(voFromDB) = False Then
            voFromDB.Open()
            Try
                Dim loInfo As New ODBCDatabaseProperties()
                PopulateDatabaseInfo(voFromDB, loInfo)
                dicConnectionInfo.Add(voFromDB, loInfo)
            Finally
                voFromDB.Close()
            End Try
        End If
        Return DirectCast(dicConnectionInfo(voFromDB), DBServerImportHandler.DatabaseProperties)
    End Function

    Protected Overrides Sub PopulateDatabaseInfo(ByVal voFromDB As System.Data.Common.DbConnection, ByVal voInfo As DBServerImportHandler.DatabaseProperties)
        MyBase.PopulateDatabaseInfo(voFromDB, voInfo)
        ' Runs after the base properties are set and needs an ODBCDatabaseProperties and an
        ' OdbcConnection, which DatabaseInfo supplies.
        DirectCast(voInfo, ODBCDatabaseProperties).Driver = DirectCast(voFromDB, OdbcConnection).Driver
    End Sub

    ''' <summary>
    ''' Adds the ODBC driver name to the base database properties.
    ''' </summary>
    Public Class ODBCDatabaseProperties
        Inherits DBServerImportHandler.DatabaseProperties

        ''' <summary>
        ''' ReadOnlyAttribute keeps property grids from editing Driver; code can still set it.
        ''' </summary>
        <ReadOnlyAttribute(True)> _
        Public Property Driver() As String
            Get
                Return msDriver
            End Get
            Set(ByVal Value As String)
                msDriver = Value
            End Set
        End Property
        Private msDriver As String
    End Class

#End Region

#Region " Member Variables "
    ''' <summary>
    ''' Maps each connection to its ODBCDatabaseProperties, keyed by the connection object itself.
    ''' </summary>
    Private dicConnectionInfo As New Hashtable
    ''' <summary>
    ''' Index schema rows for the table most recently passed to GetIndexesTable; Nothing before the
    ''' first fetch or after a failed one.
    ''' </summary>
    Protected moIndexes As DataTable = Nothing
    Private mdtIndexesRetrieved As DateTime = DateTime.MinValue
#End Region

End Class
