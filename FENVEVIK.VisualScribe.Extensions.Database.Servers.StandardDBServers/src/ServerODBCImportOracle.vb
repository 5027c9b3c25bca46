' Imports Oracle table, view, column, key, index and default-value metadata over an ODBC
' connection into ADO.NET DataTables. Most Oracle-specific work is handed to shared helpers on
' ServerOLEDBImportOracle, and this class supplies the ODBC commands and adapters they run on.
' Foreign keys are found here in two passes of pGetFKeys. Each pass first lists constraint columns
' from the USER_ data dictionary views, then fetches the referenced key columns in a second query,
' and only builds constraints whose two tables both resolve in the target DataSet. Option Compare
' Text makes the string comparisons in this file, such as tests against "", case-insensitive.
Option Compare Text

Imports System.Data.Common
Imports System
Imports System.Data
Imports System.Data.Odbc
Imports System.ComponentModel
Imports System.IO

Imports FENVEVIK.VisualScribe.Extensions.Database.DBServers
Imports FENVEVIK.VisualScribe.Extensions.Database
Imports FENVEVIK.VisualScribe.Extensions.Database.DBTable

Public Class ServerODBCImportOracle

    Inherits DBServerODBCImportHandler

    ''' <summary>
    ''' Cached paired generator handler, created lazily by RelatedGenHandler and kept for the life
    ''' of this instance.
    ''' </summary>
    Private moRelatedGenHandler As DBServerGenHandler

    ''' <summary>
    ''' Returns the same ServerGenOracle instance on every call after the first.
    ''' </summary>
    Public Overrides Function RelatedGenHandler() As DBServerGenHandler

        If moRelatedGenHandler Is Nothing Then
            moRelatedGenHandler = New ServerGenOracle()
        End If

        Return moRelatedGenHandler

    End Function

    <Description("Returns a list of existing views in the specified database as a string array of view names.")> _
    Public Overrides Function ExistingViews(ByVal voFromDB As Common.DbConnection) As DataTableName()
        ' The command and adapter are created with no connection or text; they go to the shared
        ' helper together with the connection.
        Dim ocmCommand As New OdbcCommand
        Dim odaDataAdapter As New OdbcDataAdapter

        Return ServerOLEDBImportOracle.fGetExistingViews(ocmCommand, odaDataAdapter, voFromDB)

    End Function

    <Description("Returns a list of existing tables in the specified database as a string array of table names.")> _
    Public Overrides Function ExistingTables(ByVal voFromDB As System.Data.Common.DbConnection) As DBTable.DataTableName()

        ' The base class lists the tables over ODBC, and the Oracle helper then works on that
        ' array before it is returned.
        Dim aryRetval() As DataTableName = MyBase.ExistingTables(voFromDB)

        Return ServerOLEDBImportOracle.fGetExistingTables(aryRetval)

    End Function

    Public Overrides Function ImportTable(ByVal voFromDB As Common.DbConnection, ByVal voTableName As DBTable.DataTableName, ByVal voToDataSet As DataSet) As DataTable

        ' The owner is saved because it is blanked for the base call, and the Finally block
        ' restores it even if the base import throws.
        Dim lsSavedOwner As String = voTableName.DBName
        Dim loTable As DataTable = Nothing

        Try

            'Don't try to use Owner Info when calling the base class
            '  If you do, it will return a list of tables and views from 1(one) specific owner.
            '  This is only useful if there are SYNONYM's or updated or subset views to get the data
            '  from the specific DBName's.  This should not be your standard method for Oracle connections.
            voTableName.DBName = "" 'lsSavedOwner should not be used as a parameter for base class functions

            'Import the table as usual
            loTable = MyBase.ImportTable(voFromDB, voTableName, voToDataSet)

        Finally

            ' Restoring the owner leaves the caller's DataTableName as it was. The full name,
            ' owner included, is then stamped onto the imported table. If the base call threw,
            ' loTable is still Nothing and the exception propagates after this block.
            voTableName.DBName = lsSavedOwner

            If loTable IsNot Nothing Then
                Dim loTempDataHelper As New DataTableHelper(loTable)
                loTempDataHelper.SetTableName(voTableName)
            End If

        End Try

        Return loTable

    End Function

    Protected Overrides Function GetDataTypesSchema(ByVal voDB As OdbcConnection) As DataTable


        ' Manifest resource names are namespace-qualified. Me.GetType is the runtime type, so a
        ' derived class would look them up under its own namespace and assembly.
        Dim lsNamespace As String = Me.GetType().Namespace

        Dim loSchemaTextReader As New StreamReader(Me.GetType.Assembly.GetManifestResourceStream(lsNamespace & ".OracleDataTypesSchema.xml"))
        Dim loDataTextReader As StreamReader = Nothing

        Dim loTypeschemaDS As New DataSet

        Try
            ' Reading the schema first gives the DataSet typed columns before the data file is
            ' loaded into them. The connection argument is not used because the type list comes
            ' wholly from embedded resources.
            loTypeschemaDS.ReadXmlSchema(loSchemaTextReader)


            'This should just return an empty table.
            loDataTextReader = New StreamReader(Me.GetType.Assembly.GetManifestResourceStream(lsNamespace & ".OracleDataTypesData.xml"))
            loTypeschemaDS.ReadXml(loDataTextReader)

            ' Only the first table of the loaded DataSet is returned.
            Return loTypeschemaDS.Tables(0)
        Finally
            ' Both readers are disposed here. The data reader stays Nothing if reading the schema
            ' threw, which is why it is checked.
            loSchemaTextReader.Dispose()
            If loDataTextReader IsNot Nothing Then loDataTextReader.Dispose()
        End Try

    End Function

    Protected Overrides Function GetTableSchema(ByVal voDB As System.Data.Odbc.OdbcConnection, ByVal voTableName As DBTable.DataTableName) As System.Data.DataTable

        Dim loTable As DataTable

        ' The ODBC "Columns" restrictions are catalog, schema (owner), table and column, and
        ' Nothing leaves a slot unrestricted.
        loTable = voDB.GetSchema("Columns", New String() {Nothing, StringOrNothing(voTableName.Owner), voTableName.TableName, Nothing})

        Return loTable

    End Function

    ''' <summary>
    ''' Both passes append to the same list. The True pass finds foreign keys declared on this
    ''' table. The False pass finds keys in other tables that reference this table's constraints.
    ''' </summary>
    Public Overrides Function GetForeignKeys(ByVal voFromDB As Common.DbConnection, ByVal voForTable As DataTable) As ForeignKeyConstraint()

        Dim loCollection As New System.Collections.ArrayList

        pGetFKeys(voFromDB, voForTable, True, loCollection)

        pGetFKeys(voFromDB, voForTable, False, loCollection)

        ' ToArray with a type argument produces an array typed as ForeignKeyConstraint rather than
        ' Object.
        Return loCollection.ToArray(GetType(ForeignKeyConstraint))

    End Function

    ''' <summary>
    ''' Each relation row holds one column of a foreign key: its constraint name, the referenced
    ''' constraint (R_CONSTRAINT_NAME), the column, and the table that owns the foreign key. Child
    ''' columns come from that owning table and parent columns from the referenced constraint.
    ''' </summary>
    Private Sub pGetFKeys(ByVal voFromDB As Common.DbConnection, ByVal voForTable As DataTable, ByVal bAsParent As Boolean, ByVal aryConstraints As System.Collections.ArrayList)

        Dim loCNameCol As Collection
        Dim loCCollectionCol As Collection
        Dim loAltTableToCheck As Collection
        Dim loDAdapter As OdbcDataAdapter
        Dim loCommand As OdbcCommand

        Dim loTableHelper As New DataTableHelper(voForTable)
        Dim loDSHelper As New DBTables.DataSetHelper(voForTable.DataSet)

        Dim lsCommand As String
        Dim lsCCollect As String
        Dim lsConstraintRelationSearch As String

        'Use the related constraint name to locate the foreign table

        If bAsParent Then
            lsConstraintRelationSearch = "select User_cons_columns.CONSTRAINT_NAME, " & _
                                "user_constraints.R_CONSTRAINT_NAME, User_cons_columns.COLUMN_NAME, user_constraints.TABLE_NAME " & _
                                " from User_cons_columns, User_Constraints " & _
                                " where User_cons_columns.constraint_name = User_constraints.Constraint_name " & _
                                " and User_Constraints.CONSTRAINT_TYPE='R' and User_cons_Columns.TABLE_NAME='" & loTableHelper.TableName.Replace("'", "''") & "'"
        Else
            ' The alias pc is the referenced constraint, so this pass matches keys pointing at
            ' this table. The final condition drops self-references, which the True pass already
            ' returns.
            lsConstraintRelationSearch = "select User_cons_columns.CONSTRAINT_NAME, " & _
                                "user_constraints.R_CONSTRAINT_NAME, User_cons_columns.COLUMN_NAME, user_constraints.TABLE_NAME " & _
                                " from User_cons_columns, User_Constraints, " & _
                                " User_Constraints pc where User_cons_columns.constraint_name = User_constraints.Constraint_name " & _
                                " and user_constraints.r_constraint_name = pc.constraint_name  " & _
                                " and user_constraints.CONSTRAINT_TYPE='R' and pc.TABLE_NAME='" & loTableHelper.TableName.Replace("'", "''") & "'" & _
                                " and user_constraints.TABLE_NAME <> pc.TABLE_NAME"
        End If


        ' The owner filter is added only when an owner is set, and quotes are doubled so the name
        ' cannot end the literal.
        If loTableHelper.Owner <> "" Then
            'Allow filtering by owner.
            lsConstraintRelationSearch &= " and User_cons_Columns.OWNER = '" & loTableHelper.Owner.Replace("'", "''") & "'"
        End If

        ' Ordering by POSITION keeps the columns of a multi-column key in declaration order, so
        ' child and parent columns pair up by index later.
        lsConstraintRelationSearch &= " order by User_cons_columns.POSITION"

        loCommand = New OdbcCommand(lsConstraintRelationSearch, CType(voFromDB, OdbcConnection))
        loDAdapter = New OdbcDataAdapter(loCommand)

        Dim loRelationTable As New DataTable

        loDAdapter.Fill(loRelationTable)

        Dim loNameCollection As New Collection

        'Create a collection of the constraint names so that there is no duplication
        For Each roRelationRow As DataRow In loRelationTable.Rows
            ' The query returns one row per key column, so a two-column key gives two rows. Keying
            ' the Collection by constraint name keeps each name once, and For Each then yields
            ' those names.
            If Not loNameCollection.Contains(roRelationRow("CONSTRAINT_NAME")) Then
                'Add a value for key.
                loNameCollection.Add(roRelationRow("CONSTRAINT_NAME") & "", _
                                     CStr(roRelationRow("CONSTRAINT_NAME") & ""))
            End If
        Next

        'pk, fk and default relationship data will be in the same import
        lsCCollect = "select CONSTRAINT_NAME,COLUMN_NAME, TABLE_NAME" & _
                                " from User_cons_columns where  " & _
                                "User_cons_Columns.CONSTRAINT_NAME in "
        lsCommand = ""

        loCCollectionCol = New Collection
        loCNameCol = New Collection
        loAltTableToCheck = New Collection

        For Each lsConstraintName As String In loNameCollection
            Dim loOtherColView As New DataView(loRelationTable)


            ' Quotes are doubled here because RowFilter uses the same literal syntax.
            loOtherColView.RowFilter = "CONSTRAINT_NAME='" & lsConstraintName.Replace("'", "''") & "'"

            'Should return only 1 row (or ZERO)
            If loOtherColView.Count > 0 Then

                ' Holds the referenced constraint's name. It goes into the IN list and later
                ' filters that query's rows.
                Dim lsAltTableKeyColName As String = CStr(loOtherColView.Item(0)("R_CONSTRAINT_NAME"))
                Dim lsAltTableName As String = CStr(loOtherColView.Item(0)("R_CONSTRAINT_NAME"))

                ' ResolveTable looks up the foreign key's owning table in this table's DataSet.
                ' When it returns Nothing, the constraint is skipped.
                Dim loAltTable As DataTable = loDSHelper.ResolveTable(loOtherColView.Item(0).Item("TABLE_NAME"))

                If Not loAltTable Is Nothing Then


                    ' Builds a quoted, comma-separated list, for example 'PK_CUST','PK_ITEM', for
                    ' the second query's IN clause.
                    lsCommand += IIf(lsCommand = "", "", ",") & "'" & lsAltTableKeyColName.Replace("'", "''") & "'"

                    'This object represents all of the columns which are in the restraint.
                    Dim loCNCColNameCollection As New ArrayList

                    For Each loSubView As DataRowView In loOtherColView

                        Dim loDCol As DataColumn

                        ' Columns.Item returns Nothing for a name the DataTable lacks, so such
                        ' columns are left out and the list can be shorter than the key.
                        loDCol = loAltTable.Columns.Item(loSubView.Item("COLUMN_NAME"))

                        If Not loDCol Is Nothing Then
                            'Add the columns that participate in the constraint name
                            loCNCColNameCollection.Add(loDCol)
                        End If
                    Next

                    ' The three collections share the constraint name as key, so the second loop
                    ' can find the child columns, the referenced constraint and the child table
                    ' for each name.
                    loCCollectionCol.Add(loCNCColNameCollection, lsConstraintName)
                    loCNameCol.Add(lsAltTableKeyColName, lsConstraintName)
                    loAltTableToCheck.Add(loAltTable, lsConstraintName)
                End If
            End If

        Next

        ' The second query runs only when at least one constraint resolved. It reuses the same
        ' command and adapter with new text.
        If lsCommand <> "" Then
            loCommand.CommandText = lsCCollect & "(" & lsCommand & ") order by POSITION"
            loDAdapter.SelectCommand = loCommand

            Dim loKeyColumns As New DataTable

            loDAdapter.Fill(loKeyColumns)


            For Each lsConstraintName As String In loNameCollection
                Dim loOtherColView As New DataView(loKeyColumns)

                If loCNameCol.Contains(lsConstraintName) Then

                    Dim lsTabKeyColName As String = CStr(loCNameCol(lsConstraintName))

                    loOtherColView.RowFilter = "CONSTRAINT_NAME='" & lsTabKeyColName.Replace("'", "''") & "'"

                    ' Child columns gathered earlier. The key is built only when the referenced
                    ' constraint has exactly as many columns, since ForeignKeyConstraint needs
                    ' equal-length arrays.
                    Dim oColNameCollection As ArrayList = CType(loCCollectionCol.Item(lsConstraintName), ArrayList)

                    'Make sure that all the columns are there
                    If loOtherColView.Count = oColNameCollection.Count Then

                        ' The parent table is taken from the first row of the referenced
                        ' constraint and must also be in the DataSet.
                        Dim loAltToTable As DataTable = loDSHelper.ResolveTable(loOtherColView(0)("TABLE_NAME"))

                        If Not loAltToTable Is Nothing Then

                            Dim loWorkingColumnCollection As New ArrayList
                            Dim loDCol As DataColumn

                            For Each loRowView As DataRowView In loOtherColView
                                loDCol = loAltToTable.Columns.Item(loRowView("COLUMN_NAME"))
                                If Not loDCol Is Nothing Then
                                    loWorkingColumnCollection.Add(loDCol)
                                End If
                            Next

                            'Make sure that all the columns are there
                            If loWorkingColumnCollection.Count = oColNameCollection.Count Then

                                ' Parent columns come first, then child columns. For example,
                                ' FK_ORD_CUST on ORDERS(CUST_ID), referencing PK_CUST on
                                ' CUSTOMERS(ID), gives parent CUSTOMERS.ID and child
                                ' ORDERS.CUST_ID under the name FK_ORD_CUST.
                                Dim loConstr As New ForeignKeyConstraint(lsConstraintName, _
                                                                CType(loWorkingColumnCollection.ToArray(GetType(DataColumn)), DataColumn()), _
                                                                CType(oColNameCollection.ToArray(GetType(DataColumn)), DataColumn()))

                                aryConstraints.Add(loConstr)
                            End If
                        End If
                    End If
                End If
            Next
        End If


    End Sub

    <Description("Adds any Primary key constraints specified in the database to the specified table.")> _
    Protected Overrides Sub GetPrimaryKeys(ByVal voFromDB As Common.DbConnection, ByVal voForTable As DataTable)

        ' "P" asks the shared query builder for primary-key constraints of this table.
        Dim lsCommand As String = ServerOLEDBImportOracle.fsGetConstraintQuery(New DataTableHelper(voForTable), "P")
        Dim loCommand As New OdbcCommand(lsCommand, CType(voFromDB, OdbcConnection))
        Dim loDb As New DalnoRexSettings

        ' The timeout comes from DalnoRexSettings rather than the ODBC default.
        loCommand.CommandTimeout = loDb.CommandTimeoutSeconds

        Dim loPKTable As New DataTable
        Dim loDAdapter As New OdbcDataAdapter(loCommand)

        loDAdapter.Fill(loPKTable)

        'Process the PrimaryKeys
        ServerOLEDBImportOracle.fProcessPrimaryKeys(loPKTable, voForTable)

    End Sub

    ''' <summary>
    ''' Called from GetTableFromSchema. The command carries only the connection, and the shared
    ''' helper reads the default values through the adapter.
    ''' </summary>
    Friend Sub fGetDefaults(ByVal voDB As OdbcConnection, ByVal voTable As DataTable)

        Dim loCommand As New OdbcCommand
        loCommand.Connection = voDB
        Dim loDataAdapt As New OdbcDataAdapter
        loDataAdapt.SelectCommand = loCommand

        ServerOLEDBImportOracle.fGetDefaultValueInfo(voTable, loDataAdapt)
    End Sub

    <Description("Adds any unique key constraints specified in the database to the specified table.")> _
    Protected Overrides Sub GetUniqueConstraints(ByVal voFromDB As Common.DbConnection, ByVal voForTable As DataTable)

        ' "U" asks for unique constraints, and the rows are then applied to the table by the
        ' shared helper.
        Dim lsCommand As String = ServerOLEDBImportOracle.fsGetConstraintQuery(New DataTableHelper(voForTable), "U")
        Dim loCommand As New OdbcCommand(lsCommand, CType(voFromDB, OdbcConnection))
        Dim loDb As New DalnoRexSettings

        loCommand.CommandTimeout = loDb.CommandTimeoutSeconds

        Dim loPKTable As New DataTable
        Dim loDAdapter As New OdbcDataAdapter(loCommand)

        loDAdapter.Fill(loPKTable)

        'Process the Unique Constraints
        ServerOLEDBImportOracle.fProcessUniqueKeys(loPKTable, voForTable)

    End Sub

    Public Overrides Sub GetIndexes(ByVal voFromDB As Common.DbConnection, ByVal voForTable As DataTable)

        Dim ocmCommand As New OdbcCommand
        ' The command is bound to the connection but has no text, and the shared index helper runs
        ' its queries through this adapter.
        ocmCommand.Connection = CType(voFromDB, Odbc.OdbcConnection)
        Dim odaDataAdapt As New OdbcDataAdapter
        odaDataAdapt.SelectCommand = ocmCommand

        ServerOLEDBImportOracle.fGetIndexes(odaDataAdapt, voForTable)

    End Sub

    Public Overrides Function ImportServerName() As String

        ' Fixed display name for this importer.
        Return "Oracle ODBC Importer"

    End Function

    Protected Overrides Function GetTableFromSchema(ByVal voDB As System.Data.Odbc.OdbcConnection, ByVal voTableName As DBTable.DataTableName, ByVal schemaTable As System.Data.DataTable) As System.Data.DataTable

        ' The base class builds the column layout. Identity detection and defaults are then
        ' layered on top of that table.
        Dim loRetval As DataTable = MyBase.GetTableFromSchema(voDB, voTableName, schemaTable)

        Try

            Dim ocmDerivedCmd As New OdbcCommand
            ocmDerivedCmd.Connection = voDB
            Dim odaDerivedAdapt As New OdbcDataAdapter
            odaDerivedAdapt.SelectCommand = ocmDerivedCmd
            ' The helper returns the identity column's name, or an empty string when the table has
            ' none.
            Dim lsIdentCol As String = ServerOLEDBImportOracle.fIdentityColumnForTable(voTableName.Owner, voTableName.TableName, odaDerivedAdapt)

            If lsIdentCol <> "" Then
                Dim loDataCol As DataColumn = loRetval.Columns.Item(lsIdentCol)
                If Not loDataCol Is Nothing Then
                    ' Seed 1 and step 1 make rows added locally to the DataTable number 1, 2, 3
                    ' and so on.
                    loDataCol.AutoIncrement = True
                    loDataCol.AutoIncrementSeed = 1
                    loDataCol.AutoIncrementStep = 1
                End If
            End If

            ' Default values are read only after the identity column is set, and in the same
            ' guarded block.
            fGetDefaults(voDB, loRetval)

        Catch ex As Exception

        End Try

        ' Any error in the identity or default steps is swallowed, so the base table is still
        ' returned, possibly without those settings.
        Return loRetval

    End Function

End Class
