Imports FENVEVIK.VisualScribe.Extensions.Database.DBTable
Imports FENVEVIK.VisualScribe.DBTables
Imports FENVEVIK.VisualScribe.Generator.JIT

Imports System.Data.Common
Imports System.Data.OleDb

''' <summary>
''' Each schema method opens the connection itself and closes it in Finally, so callers must
''' pass a closed OleDbConnection. Opening one that is already open throws, and any other
''' DbConnection type fails the cast.
''' </summary>
<System.ComponentModel.Description("The base class for any Implemented Database Server Type handler")> _
Public MustInherit Class DBServerOLEDBImportHandler
    Inherits FENVEVIK.VisualScribe.Extensions.Database.DBServerImportHandler

    ''' <summary>
    ''' Handles connection information relevant to the current connection. Once this information is populated assume the structure and contents are static prior to disconnection. If this assumption 
    ''' is false kindly update the code such that this assumption is valid
    ''' </summary>
    Private dicConnectionInfo As New System.Collections.Hashtable

    ''' <summary>
    ''' Populates the specified table with data for the database specified.
    ''' </summary>
    ''' <param name="voFromDB">The database connection from which to import the table</param>
    ''' <param name="voTableName">The name of the table to import</param>
    ''' <param name="voToDataSet">The dataset to add the imported table to</param>
    <System.ComponentModel.Description("Imports the specified table from the database into the existing Dataset provided.")> _
    Public Overrides Function ImportTable(<System.ComponentModel.Description("The database connection from which to import the table")> ByVal voFromDB As System.Data.Common.DbConnection _
                                             , <System.ComponentModel.Description("The name of the table to import")> ByVal voTableName As DBTable.DataTableName _
                                             , <System.ComponentModel.Description("The dataset to add the imported table to")> ByVal voToDataSet As System.Data.DataSet) As System.Data.DataTable
        ' The table has to exist before the constraints are read, because every key reader
        ' below looks up its columns by name in this table.
        ImportTable = foGetTable(voFromDB, New OleDb.OleDbCommand, voTableName, voToDataSet, Nothing)
        GetConstraints(voFromDB, ImportTable)
    End Function

    ''' <summary>
    ''' Returns the current tables in the provided List of tables as evaluated by the implemented handler.
    ''' </summary>
    ''' <param name="voFromDB">The database connection from which to provide the list of tables</param><returns>The current tables in the provided List of tables</returns>
    <System.ComponentModel.Description("Returns a list of existing tables in the specified database as a string array of table names.")> _
    Public Overrides Function ExistingTables(<System.ComponentModel.Description("The database connection from which to provide the list of tables")> ByVal voFromDB As System.Data.Common.DbConnection) As DBTable.DataTableName()
        ' True asks psPopulateTables for base tables only.
        ExistingTables = psPopulateTables(voFromDB, True)
    End Function

    <System.ComponentModel.Description("Returns a list of existing views in the specified database as a string array of view names.")> _
    Public Overrides Function ExistingViews(<System.ComponentModel.Description("The database connection from which to provide the list of views")> ByVal voFromDB As System.Data.Common.DbConnection) As DBTable.DataTableName()
        ' False asks psPopulateTables for views.
        ExistingViews = psPopulateTables(voFromDB, False)
    End Function

    ''' <summary>
    ''' Opens the <paramref name="voFromDB">connection</paramref> and Returns a string array of all tables or views as specified by <paramref name="vbTables">boolean</paramref> argument.
    ''' </summary>
    ''' <param name="vbTables">Value indicating whether to return all tables or views from the info store i.e. True indicates that only tables will be reported</param>
    ''' <returns>Returns a string array of all the requested table or views</returns>
    Private Function psPopulateTables(ByVal voFromDB As OleDb.OleDbConnection, ByVal vbTables As System.Boolean) As DBTable.DataTableName()
        ' Open is outside the Try, so a failed Open is neither logged through LogAndThrow nor
        ' followed by Close.
        voFromDB.Open()
        Dim ieo_tables As DataTable = Nothing
        Try
            If vbTables Then
                ' The restriction order is catalog, schema, name, type. "TABLE" keeps the
                ' provider from returning views and system tables.
                ieo_tables = voFromDB.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"})
            Else
                ' The restriction order is catalog, schema, name. All three are left open.
                ieo_tables = voFromDB.GetOleDbSchemaTable(OleDbSchemaGuid.Views, New Object() {Nothing, Nothing, Nothing})
            End If
        Catch exc As System.Exception
            ' 04/16/2004 Added error handling. 
            LogAndThrow(exc)
        Finally
            ' The schema table is disconnected, so GetTableList can parse it after the
            ' connection is closed.
            voFromDB.Close()
        End Try

        ' 03/17/2004 Updated to handle named parameter arrays. 
        ' 02/10/2004 Added Query capabilities. Fixed field issues. 
        psPopulateTables = GetTableList(ieo_tables, vbTables)


    End Function

    ''' <summary>
    ''' Returns the tables parsed from the the OledbSchema table <paramref name="voOLEDBSchemaTable">views or tables</paramref> that are applicable after filtering criteria are applied.
    ''' </summary>
    ''' <param name="voOLEDBSchemaTable">Wrapper for the tables or views</param>
    ''' <param name="vbTables">Boolean indicator informing whether the caller is expecting views or tables</param>
    ''' <returns>returns the tables parsed from the the <paramref name="voOLEDBSchemaTable">OledbSchema</paramref> table</returns>
    Protected Function GetTableList(ByVal voOLEDBSchemaTable As DataTable, ByVal vbTables As Boolean) As DBTable.DataTableName()
        ' This is protected so derived handlers can run their own schema tables through the
        ' same filtering.
        Dim iaoAccum As New System.Collections.ArrayList
        ' 03/08/2004 Added filter to remove system tables. 
        ' 04/07/2004 Updated to make case insensitive. 
        Dim loTableName As DBTable.DataTableName, lsName As System.String = "", lsOwner As System.String
        Dim loRow As DataRow
        For liIndex As System.Int32 = 0 To voOLEDBSchemaTable.Rows.Count - 1
            loRow = voOLEDBSchemaTable.Rows(liIndex)
            lsName = voOLEDBSchemaTable.Rows(liIndex)("TABLE_NAME").ToString()

            lsName = psFixString(lsName)
            ' Concatenating with "" turns a DBNull schema into an empty owner for providers
            ' that report no schemas.
            lsOwner = voOLEDBSchemaTable.Rows(liIndex)("TABLE_SCHEMA") & ""

            loTableName = New DBTable.DataTableName(lsName, lsOwner, "")
            ' The raw schema row is passed along so an override can filter on columns other
            ' than name and owner.
            If Not ExcludeTableFromImport(vbTables, loTableName, loRow) Then
                ' 04/21/2004 Updated to add schema information. 
                iaoAccum.Add(loTableName)
            End If
        Next
        ' No matching rows gives an empty array, not Nothing.
        Return CType(iaoAccum.ToArray(GetType(DBTable.DataTableName)), DBTable.DataTableName())
    End Function

    ''' <summary>
    ''' attempts to get the unique key constraints and apply it to the table.
    ''' </summary>
    ''' <param name="voFromDB">The database object</param>
    ''' <param name="voForTable">The datatable for which we are applying the constraints</param>
    <System.ComponentModel.Description("Adds any unique key constraints specified in the database to the specified table.")> _
    Protected Overrides Sub GetUniqueConstraints(<System.ComponentModel.Description("The database from which to obtain unique key information")> ByVal voFromDB As _
                    System.Data.Common.DbConnection, <System.ComponentModel.Description("The table for which to obtain unique key information")> ByVal voForTable As _
                                    System.Data.DataTable)
        ' This implicit narrowing cast fails for any connection that is not OLE DB.
        Dim loConn As OleDb.OleDbConnection = voFromDB

        ' 04/16/2004 Added error handling. 
        voFromDB.Open()
        Try
            ' 03/03/2004 Added handling for null owner names. 
            Dim loOLEDBConst As DataTable, loRow As DataRow, lsConstraintName As System.String
            Dim loConstRow As DataRow, loTable As DataTableHelper

            loTable = New DataTableHelper(voForTable)
            ' The restriction slots are constraint catalog, schema and name, then table
            ' catalog, schema and name, then type. An empty owner is sent as Nothing so it
            ' matches any schema instead of an empty schema name.
            loOLEDBConst = _
                loConn.GetOleDbSchemaTable( _
                    OleDbSchemaGuid.Table_Constraints _
                    , New Object() {Nothing, Nothing, Nothing, Nothing, _
                        IIf(loTable.Owner = "", Nothing, loTable.Owner) _
                        , loTable.TableName, "UNIQUE"})

            Dim loUniqueConstraint As System.Data.UniqueConstraint, loColumnList As ArrayList
            Dim loSchema As System.Data.DataTable, loColumn As System.Data.DataColumn
            For Each loRow In loOLEDBConst.Rows
                lsConstraintName = _
                    loRow("CONSTRAINT_NAME")

                ' Only the constraint name is restricted here, so same-named constraints on
                ' other tables can come back. The table name check below drops those rows.
                loSchema = _
                    loConn.GetOleDbSchemaTable( _
                        OleDbSchemaGuid.Constraint_Column_Usage _
                        , New Object() {Nothing, Nothing, Nothing, Nothing, _
                            Nothing, Nothing, lsConstraintName})

                loColumnList = New ArrayList
                If loSchema.Rows.Count > 0 Then
                    For Each loConstRow In loSchema.Rows
                        If loConstRow("CONSTRAINT_NAME") = lsConstraintName _
                            AndAlso loConstRow("TABLE_NAME") = loTable.TableName Then
                            ' Columns in the database that are missing from the imported table
                            ' are left out of the key.
                            loColumn = voForTable.Columns(loConstRow("COLUMN_NAME"))
                            If Not loColumn Is Nothing Then
                                loColumnList.Add(loColumn)
                            End If
                        End If
                    Next

                    If loColumnList.Count = 0 Then Continue For
                    loUniqueConstraint = New System.Data.UniqueConstraint(lsConstraintName, CType(loColumnList.ToArray(GetType(System.Data.DataColumn)), System.Data.DataColumn()))
                    Try
                        ' A constraint the table rejects is skipped so the remaining keys
                        ' still load. This covers a duplicate name, the same columns as an
                        ' existing constraint, or data already violating uniqueness.
                        voForTable.Constraints.Add(loUniqueConstraint)
                    Catch exc As Data.DataException
                        Exit Try
                    End Try
                End If
            Next
        Catch exc As System.Exception
            ' 04/16/2004 Added error handling. 
            LogAndThrow(exc)
        Finally
            voFromDB.Close()
        End Try
    End Sub

    ''' <summary>
    ''' attempts to get the primary keys and apply it to the table.
    ''' </summary>
    ''' <param name="voFromDB">The database object</param>
    ''' <param name="voForTable">The datatable for which we are applying the constraints</param>
    <System.ComponentModel.Description("Adds any Primary key constraints specified in the database to the specified table.")> _
    Protected Overrides Sub GetPrimaryKeys(<System.ComponentModel.Description("The database from which to extract the Primary Key information.")> ByVal voFromDB As System.Data.Common.DbConnection, <System.ComponentModel.Description("The table for which the Primary Key information is extracted.")> ByVal voForTable As System.Data.DataTable)
        ' 04/07/2004 Updated to handle primary keys better.
        Dim loConn As OleDb.OleDbConnection = CType(voFromDB, OleDb.OleDbConnection)

        ' 04/16/2004 Added error handling. 
        voFromDB.Open()
        Try
            ' 03/03/2004 Added handling for null owner names. 
            Dim loOLEDBPK As DataTable

            Dim loTable As DataTableHelper

            loTable = New DataTableHelper(voForTable)
            ' The restriction order is catalog, schema, table.
            loOLEDBPK = _
                loConn.GetOleDbSchemaTable( _
                    OleDbSchemaGuid.Primary_Keys, _
                    New Object() {Nothing, _
                        IIf(loTable.Owner = "", Nothing, loTable.Owner), _
                        loTable.TableName})

            Dim loColumn As System.Data.DataColumn, loRow As DataRow
            Dim laoPrimaryKeys As ArrayList, lsPKName As System.String = ""

            laoPrimaryKeys = New ArrayList

            ' 04/16/2004 Fixed constraint issues. 
            If loOLEDBPK.Rows.Count > 0 Then

                For Each loRow In loOLEDBPK.Rows
                    ' Not every provider returns PK_NAME. Without it the name stays "" and the
                    ' table generates a default constraint name.
                    If Not loOLEDBPK.Columns("PK_NAME") Is Nothing Then
                        lsPKName = loRow("PK_NAME")
                    End If

                    ' Key column order follows the order of the schema rows.
                    loColumn = voForTable.Columns(loRow("COLUMN_NAME"))
                    If Not loColumn Is Nothing Then
                        laoPrimaryKeys.Add(loColumn)
                    End If
                Next

                If laoPrimaryKeys.Count > 0 Then
                    Dim loPK As System.Data.UniqueConstraint
                    If lsPKName = "" Then
                        loPK = New System.Data.UniqueConstraint( _
                            CType(laoPrimaryKeys.ToArray(GetType(System.Data.DataColumn)), System.Data.DataColumn()), True)

                    Else
                        loPK = New System.Data.UniqueConstraint(lsPKName, _
                            CType(laoPrimaryKeys.ToArray(GetType(System.Data.DataColumn)), System.Data.DataColumn()), True)

                    End If
                    ' The True flag passed to UniqueConstraint makes this add also set
                    ' voForTable.PrimaryKey.
                    voForTable.Constraints.Add(loPK)
                End If

            End If
        Catch exc As System.Exception
            ' 04/16/2004 Added error handling. 
            LogAndThrow(exc)
        Finally
            voFromDB.Close()
        End Try
    End Sub


    ' 02/10/2004 Added Get indexes.
    Public Overrides Sub GetIndexes( _
                                ByVal voFromDB As System.Data.Common.DbConnection _
                                , ByVal voForTable As System.Data.DataTable)

        Dim loConn As OleDb.OleDbConnection = CType(voFromDB, OleDb.OleDbConnection)

        ' 04/16/2004 Added error handling. 
        voFromDB.Open()
        Try
            ' 03/08/2004 Updated to handle indexes better. 
            Dim loOLEDBIn As DataTable


            Dim loTable As DataTableHelper

            loTable = New DataTableHelper(voForTable)
            ' The restriction order is catalog, schema, index name, type, table name.
            loOLEDBIn = _
                loConn.GetOleDbSchemaTable( _
                    OleDbSchemaGuid.Indexes, _
                    New Object() {Nothing, _
                        IIf(loTable.Owner = "", Nothing, loTable.Owner), _
                        Nothing, Nothing, loTable.TableName})

            Dim loColumn As System.Data.DataColumn, loRow As DataRowView
            ' This maps index name to its column list. Microsoft.VisualBasic.Collection keys
            ' are case-insensitive, so names differing only in case merge into one index.
            Dim laoIndexCollection As New Collection
            Dim laoIndex As ArrayList, lsIndexName As System.String
            ' This keeps index names in first-seen order, because a Collection enumerates
            ' values in insertion order.
            Dim laoIndices As New Collection
            Dim loView As DataView

            loView = New DataView(loOLEDBIn)
            ' Only plain indexes are gathered. Indexes backing a primary key or marked unique
            ' are excluded here.
            loView.RowFilter = "PRIMARY_KEY=false and UNIQUE=false"
            ' The schema returns one row per index column, so rows sharing an INDEX_NAME are
            ' accumulated into one list.
            For Each loRow In loView
                lsIndexName = loRow("INDEX_NAME")

                If Not laoIndexCollection.Contains(lsIndexName) Then
                    laoIndex = New ArrayList
                    laoIndexCollection.Add(laoIndex, lsIndexName)
                    laoIndices.Add(lsIndexName, lsIndexName)
                Else
                    laoIndex = CType(laoIndexCollection.Item(lsIndexName), ArrayList)
                End If

                loColumn = voForTable.Columns(loRow("COLUMN_NAME"))
                If Not loColumn Is Nothing Then
                    laoIndex.Add(loColumn)
                End If
            Next

            Dim loTableIndex As DataTableHelper.DBTableIndex
            Dim loArrayList As ArrayList, loArgs As AddIndexEventArgs, lsName As System.String
            For Each lsName In laoIndices
                loArrayList = CType(laoIndexCollection.Item(lsName), ArrayList)

                loTableIndex = New DataTableHelper.DBTableIndex(lsName, CType(loArrayList.ToArray(GetType(System.Data.DataColumn)), System.Data.DataColumn()))
                loArgs = New AddIndexEventArgs
                loArgs.Index = loTableIndex
                ' A derived handler may replace e.Index or set it to Nothing to stop the index
                ' being added.
                OnBeforeAddIndex(loArgs)

                If Not loArgs.Index Is Nothing Then loTable.Indexes.Add(loArgs.Index)
            Next
        Catch exc As System.Exception
            ' 04/16/2004 Added error handling. 
            LogAndThrow(exc)
        Finally
            voFromDB.Close()
        End Try
    End Sub

    ''' <summary>
    ''' This is passed to OnBeforeAddIndex. Index is the only field, and a handler may change
    ''' it.
    ''' </summary>
    Public Class AddIndexEventArgs
        Inherits EventArgs

        Public Index As DataTableHelper.DBTableIndex
    End Class

    ''' <summary>
    ''' The default does nothing, so every gathered index is added unchanged.
    ''' </summary>
    Protected Overridable Sub OnBeforeAddIndex(ByVal e As AddIndexEventArgs)

    End Sub


    ''' <summary>
    ''' attempts to get the foreign keys and apply it to the relationships if the related table is in the dataset.
    ''' </summary>
    ''' <param name="voFromDB">The database object</param>
    ''' <param name="voForTable">The datatable for which we are applying the constraints</param>
    <System.ComponentModel.Description("Adds any foreign key constraints specified in the database to the specified table, which may be a member of a multi-table Dataset.  Returns all Foreign keys added.")> _
    Public Overrides Function GetForeignKeys(<System.ComponentModel.Description("The database connection from which to provide the foreign keys")> ByVal voFromDB As _
                                    System.Data.Common.DbConnection _
                                 , <System.ComponentModel.Description("The database table for which we require the foreign keys")> ByVal voForTable As System.Data.DataTable) As System.Data.ForeignKeyConstraint()
        Dim laoFKCS As New ArrayList
        Dim loConn As OleDb.OleDbConnection = _
            CType(voFromDB, OleDb.OleDbConnection)

        voFromDB.Open()
        Try
            ' 03/03/2004 Removed dead code. 
            Dim loOLEDBFK As DataTable, loTable As DataTableHelper

            ' 03/03/2004 Added handling for null owner names. 
            ' 04/26/2004 Updated to handle the multiple owners mode. 
            loTable = New DataTableHelper(voForTable)
            ' The slots are PK catalog, schema, table, then FK catalog, schema, table. This
            ' first query finds keys where this table is the referenced parent.
            loOLEDBFK = loConn.GetOleDbSchemaTable( _
                            OleDbSchemaGuid.Foreign_Keys, _
                            New Object() {Nothing, _
                        IIf(loTable.Owner = "", Nothing, loTable.Owner), _
                        loTable.TableName, Nothing, _
                        Nothing, Nothing})

            ' Both queries append to one list. A self-referencing key comes back twice, and
            ' its second Add fails on the duplicate name, so it is returned once.
            pAddFKCs(loOLEDBFK, voForTable.DataSet, laoFKCS)

            ' This second query finds keys where this table is the referencing child.
            loOLEDBFK = loConn.GetOleDbSchemaTable( _
                            OleDbSchemaGuid.Foreign_Keys, _
                            New Object() {Nothing, Nothing, Nothing, Nothing, _
                        IIf(loTable.Owner = "", Nothing, loTable.Owner), _
                        loTable.TableName})

            pAddFKCs(loOLEDBFK, voForTable.DataSet, laoFKCS)

            ' Return runs inside Try, and the Finally still closes the connection.
            Return CType( _
                        laoFKCS.ToArray(GetType(System.Data.ForeignKeyConstraint)) _
                        , System.Data.ForeignKeyConstraint())
        Catch exc As System.Exception
            ' 04/16/2004 Added error handling. 
            LogAndThrow(exc)
        Finally
            voFromDB.Close()
        End Try

    End Function

    ''' <summary>
    ''' A key is built only when FK_NAME differs from the previous row. Consecutive rows of one
    ''' key are therefore handled once, while poGetFK collects all of that key's rows by filter.
    ''' If a key's rows are not adjacent, it is built again and the repeated Add is skipped.
    ''' </summary>
    Private Sub pAddFKCs(ByVal voTable As DataTable _
                       , ByVal voForDataSet As DataSet _
                       , ByVal voAddTo As ArrayList)
        ' 03/05/2004 Fixed constraint name issues. 
        ' 04/21/2004 Updated to handle long table names. 
        Dim loRow As DataRow, loFKC As System.Data.ForeignKeyConstraint, lsFKCName As System.String = ""
        Dim loDataSet As New DBTables.DataSetHelper(voForDataSet)
        For Each loRow In voTable.Rows
            ' 04/13/2004 Fixed Primary key table population issues. 
            If lsFKCName <> loRow("FK_NAME") Then
                lsFKCName = loRow("FK_NAME")
                loFKC = poGetFK(voForDataSet, voTable, lsFKCName)

                If Not loFKC Is Nothing Then
                    Try
                        ' The constraint goes on its child table, resolved within the data
                        ' set. Any failure drops the key silently and leaves it out of the
                        ' returned array.
                        loDataSet.ResolveTable(CType(New DBTable.DataTableHelper(loFKC.Table), DBTable.DataTableName)).Constraints.Add(loFKC)
                        voAddTo.Add(loFKC)
                    Catch exc As Exception
                        Exit Try
                    End Try
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns Nothing when either end's table is not in the data set, or when building the
    ''' constraint throws. Keys to tables that were not imported are ignored this way.
    ''' </summary>
    Private Function poGetFK(ByVal voForDataSet As System.Data.DataSet _
                               , ByVal voTable As System.Data.DataTable _
                               , ByVal vsFKCName As System.String) As System.Data.ForeignKeyConstraint
        ' 03/09/2004 Updated to conform to new parameter standards. 
        Dim loData As DataView
        Dim laoParents As ArrayList, laoChilds As ArrayList
        Dim loRow As DataRowView, loFKC As System.Data.ForeignKeyConstraint
        Dim loOwnerTable As System.Data.DataTable
        Dim loChildTable As System.Data.DataTable

        loData = New DataView(voTable)
        ' Quotes are doubled for the filter literal, so FK_O'X becomes 'FK_O''X'.
        loData.RowFilter = "FK_NAME = '" & Replace(vsFKCName, "'", "''") & "'"
        loFKC = Nothing
        Try
            If loData.Count > 0 Then
                ' 05/20/2004 Updated to use correct tables. 
                ' 04/14/2004 Updated to look for the correct primary key names. 
                ' 04/02/2004 Fixed irrelevant foreign key constraints. 

                ' 04/26/2004 Updated to handle multiple tables. 
                Dim loDataSet As New DBTables.DataSetHelper(voForDataSet)

                ' All rows of one key share the same table pair, so the first row is enough.
                loOwnerTable = loDataSet.ResolveTable(CStr(loData(0)("PK_TABLE_NAME")))
                loChildTable = loDataSet.ResolveTable(CStr(loData(0)("FK_TABLE_NAME")))
                If Not (loOwnerTable Is Nothing) AndAlso Not (loChildTable Is Nothing) Then
                    laoParents = New ArrayList
                    laoChilds = New ArrayList
                    ' 04/13/2004 Updated code to handle foreign key constraint errors for tables which were not part of the table list. 
                    For Each loRow In loData

                        ' Parent and child columns are paired by row position. A column
                        ' missing from either table ends up as Nothing in its list, the
                        ' constructor throws, and the key comes back as Nothing.
                        laoParents.Add(loOwnerTable.Columns(CStr(loRow("PK_COLUMN_NAME"))))
                        laoChilds.Add(loChildTable.Columns(CStr(loRow("FK_COLUMN_NAME"))))
                    Next

                    ' Parent columns come first, then child columns.
                    loFKC = New ForeignKeyConstraint( _
                                    CType(laoParents.ToArray(GetType(DataColumn)), DataColumn()) _
                                , CType(laoChilds.ToArray(GetType(DataColumn)), DataColumn()))

                    loFKC.ConstraintName = vsFKCName
                End If
            End If
        Catch exc As System.Exception
            ' 03/09/2004 This appears to be an unbalanced error, trapping to bypass this problem. 
            Exit Try
        End Try
        Return loFKC
    End Function

    ''' <summary>
    ''' Gets several properties that would come in handy for import servers
    ''' </summary>
    ''' <param name="voFromDB">The databse connection to pull the info from</param>
    ''' <returns>a class object that contains the info</returns>
    Public Overrides Function DatabaseInfo(ByVal voFromDB As System.Data.Common.DbConnection) As DBServerImportHandler.DatabaseProperties

        ' Hashtable keys on the connection object itself, and entries are never removed. Info
        ' is read once per connection instance, even if its connection string later changes.
        If Not (dicConnectionInfo.Contains(voFromDB)) Then
            voFromDB.Open()
            Try
                Dim loOLEDBProperties As New OLEDBDatabaseProperties
                ' If this throws, nothing is cached, so the next call tries again.
                PopulateDatabaseInfo(voFromDB, loOLEDBProperties)

                loOLEDBProperties.Provider = CType(voFromDB, OleDbConnection).Provider

                dicConnectionInfo.Add(voFromDB, loOLEDBProperties)
            Finally
                voFromDB.Close()
            End Try
        End If
        ' Every caller receives the same cached properties object.
        Return dicConnectionInfo.Item(voFromDB)
    End Function


    ''' <summary>
    ''' Returns the relevant OLEDB Info that is required for this class
    ''' </summary>
    Public Class OLEDBDatabaseProperties
        Inherits DBServerImportHandler.DatabaseProperties

        Private msProvider As String

        ''' <summary>
        ''' ReadOnly only affects how designers and property grids show it. The setter stays
        ''' public.
        ''' </summary>
        <System.ComponentModel.ReadOnly(True)> _
        Public Property Provider() As String
            Get
                Return msProvider
            End Get
            Set(ByVal Value As String)
                msProvider = Value
            End Set
        End Property
    End Class

End Class
