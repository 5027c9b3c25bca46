' Defines the abstract base that every database server import handler derives from: derived
' classes supply the table, view, key, index and server-info lookups, while the base class builds
' a DataTable's column structure from a live connection. foGetTable drives the import. It formats
' a SELECT through the related generation handler and reads the reader's key-info schema, plus the
' provider's column catalogue on OLE DB connections for default values. It then turns each schema
' row into a typed DataColumn after passing its values through the CorrectType hook. If an OLE DB
' schema read fails, it retries through the column catalogue with a narrower field list. Column
' names pass through CorrectImportedTableName via psFixString, and the connection is opened and
' closed inside the import.
Option Explicit On 

Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Data.Common
Imports FENVEVIK.VisualScribe.Extensions.Database.DBTable
Imports FENVEVIK.VisualScribe.Utility.Utility

''' <summary>
''' Derived classes implement the MustOverride members for one server type; the shared logic below
''' calls GetPrimaryKeys, GetUniqueConstraints, GetIndexes, RelatedGenHandler and DatabaseInfo, so
''' each must work for any connection handed to the handler.
''' </summary>
<System.ComponentModel.Description("The base class for any Implemented Database Server Type handler")> Public MustInherit Class DBServerImportHandler

#Region "Constructorsa and Members"

    ''' <summary>
    ''' Immutable carrier for the Warning event: the message is fixed at construction and can only
    ''' be read back.
    ''' </summary>
    Public Class WarningEventArgs
        Inherits EventArgs
        'This class supplies the parameters for the warning event

        'Private member variables
        Private msWarning As String

        Public Sub New(ByVal vsWarningMessage As String)
            'Only constructor - NEVER changes parameters
            'SO - no properties!

            msWarning = vsWarningMessage

        End Sub

        Public ReadOnly Property WarningMessage() As String
            Get
                Return msWarning
            End Get
        End Property

    End Class

    'Database Info has a similar structure in different systems
    Public Class DatabaseProperties

        Private msDataSource As String
        Private msServerVersion As String
        Private msDatabase As String

        ''' <summary>
        ''' The parameter order (data source, server version, database) differs from the order of
        ''' the assignments, so callers must pass values in the parameter order.
        ''' </summary>
        Public Sub New(ByVal vsDataSource As String, _
                       ByVal vsServerVersion As String, _
                       ByVal vsDatabase As String)

            msDatabase = vsDatabase
            msServerVersion = vsServerVersion
            msDataSource = vsDataSource

        End Sub

        ''' <summary>
        ''' Leaves all three fields Nothing, so an instance built this way is meant to be filled
        ''' afterwards, for example by PopulateDatabaseInfo.
        ''' </summary>
        Public Sub New()

            'Just used as std constructor

        End Sub

        ''' <summary>
        ''' ReadOnly(True) only affects how designers and property grids present the value; code can
        ''' still assign it through the Set accessor, as PopulateDatabaseInfo does.
        ''' </summary>
        <System.ComponentModel.ReadOnly(True)> Public Property Database() As String
            Get
                Return Me.msDatabase
            End Get
            Set(ByVal vsDatabaseValue As String)
                Me.msDatabase = vsDatabaseValue
            End Set
        End Property

        <System.ComponentModel.ReadOnly(True)> Public Property DataSource() As String
            Get
                Return Me.msDataSource
            End Get
            Set(ByVal vsDataSourceValue As String)
                Me.msDataSource = vsDataSourceValue
            End Set
        End Property

        <System.ComponentModel.ReadOnly(True)> Public Property ServerVersion() As String
            Get
                Return Me.msServerVersion
            End Get
            Set(ByVal vsServerVersionValue As String)
                Me.msServerVersion = vsServerVersionValue
            End Set
        End Property

    End Class

    Private maoTableNames As DataTableName()

    ''' <summary>
    ''' Raised only through OnWarning with this handler as sender, so a derived class can intercept
    ''' or extend every warning by overriding OnWarning.
    ''' </summary>
    <System.ComponentModel.Description("Provides notification that a Warning condition has occurred during a particular operation")> _
    Public Event Warning(ByVal sender As Object, ByVal e As WarningEventArgs)

    <System.ComponentModel.Description("Raises the Warning event")> _
        Protected Overridable Sub OnWarning(<System.ComponentModel.Description("Warning event Parameters")> ByVal e As WarningEventArgs)
        'Raises the Warning Event
        RaiseEvent Warning(Me, e)

    End Sub

#End Region

#Region "Interface"

    MustOverride Function ImportServerName() As String

    <System.ComponentModel.Description("Imports the specified table from the database into the existing Dataset provided.")> _
    MustOverride Function ImportTable(<System.ComponentModel.Description("The database connection from which to import the table")> ByVal voFromDB As System.Data.Common.DbConnection, _
                                    <System.ComponentModel.Description("The name of the table to import")> ByVal voTableName As DBTable.DataTableName, _
                                    <System.ComponentModel.Description("The dataset to add the imported table to")> ByVal voToDataSet As DataSet) As DataTable

    <System.ComponentModel.Description("Returns a list of existing tables in the specified database as a string array of table names.")> _
    MustOverride Function ExistingTables(<System.ComponentModel.Description("The database connection from which to provide the list of tables")> ByVal voFromDB As System.Data.Common.DbConnection) As DBTable.DataTableName()

    <System.ComponentModel.Description("Returns a list of existing views in the specified database as a string array of view names.")> _
    MustOverride Function ExistingViews(<System.ComponentModel.Description("The database connection from which to provide the list of views")> ByVal voFromDB As System.Data.Common.DbConnection) As DBTable.DataTableName()

    <System.ComponentModel.Description("Adds any unique key constraints specified in the database to the specified table.")> _
    Protected MustOverride Sub GetUniqueConstraints(<System.ComponentModel.Description("The database from which to obtain unique key information")> ByVal voFromDB As System.Data.Common.DbConnection, _
                                                    <System.ComponentModel.Description("The table for which to obtain unique key information")> ByVal voForTable As DataTable)

    <System.ComponentModel.Description("Adds any Primary key constraints specified in the database to the specified table.")> _
    Protected MustOverride Sub GetPrimaryKeys(<System.ComponentModel.Description("The database from which to extract the Primary Key information.")> ByVal voFromDB As System.Data.Common.DbConnection, _
                                              <System.ComponentModel.Description("The table for which the Primary Key information is extracted.")> ByVal voForTable As DataTable)

    ''' <summary>
    ''' GetConstraints does not call this, so foreign keys must be requested by a separate call and
    ''' are returned as well as being added to the table.
    ''' </summary>
    <System.ComponentModel.Description("Adds any foreign key constraints specified in the database to the specified table, which may be a member of a multi-table Dataset.  Returns all Foreign keys added.")> _
    MustOverride Function GetForeignKeys(<System.ComponentModel.Description("The database connection from which to provide the foreign keys")> ByVal voFromDB As System.Data.Common.DbConnection, _
                            <System.ComponentModel.Description("The database table for which we require the foreign keys")> ByVal voForTable As DataTable) As ForeignKeyConstraint()

    <System.ComponentModel.Description("Adds any Indexes specified in the database to the specified table.")> _
    MustOverride Sub GetIndexes(<System.ComponentModel.Description("The database connection from which to provide the foreign keys")> ByVal voFromDB As System.Data.Common.DbConnection, _
                                <System.ComponentModel.Description("The database table for which we require the foreign keys")> ByVal voForTable As DataTable)

    ''' <summary>
    ''' foGetTable uses the returned handler both to format the table name for its SELECT and when
    ''' recording a column's original type.
    ''' </summary>
    <System.ComponentModel.Description("The Generation Handler associated with this Import Handler")> _
    MustOverride Function RelatedGenHandler() As DBServerGenHandler

    ''' <summary>
    ''' DBConnectionName may call this twice for one lookup, so each call should return consistent
    ''' values for the same connection; PopulateDatabaseInfo is the shared way to fill the returned
    ''' object.
    ''' </summary>
    MustOverride Function DatabaseInfo(ByVal voFromDB As System.Data.Common.DbConnection) As DatabaseProperties

#End Region

    ''' <summary>
    ''' Hook called once for each newly created column in foGetTable, after the schema values are
    ''' read and before they are applied to the column. An override can change the .NET type,
    ''' precision, scale and size. Setting rsOrigType to a non-empty string makes foGetTable store
    ''' it as the column's original type. The base version changes nothing, and on the catalogue
    ''' fallback path the incoming type is always String.
    ''' </summary>
    <System.ComponentModel.Description("Corrects the Field Type, precision, scale and column size Imported from the database if required.")> _
    Protected Overridable Sub CorrectType(<System.ComponentModel.Description("The type to be adjusted")> ByRef roType As System.Type, _
                                          <System.ComponentModel.Description("The precision to be adjusted")> ByRef rnPrecision As Integer, _
                                          <System.ComponentModel.Description("The scale to be adjusted")> ByRef rnScale As Integer, _
                                          <System.ComponentModel.Description("The column size to be adjusted")> ByRef rnColSize As Integer, _
                                          <System.ComponentModel.Description("The original database-specific type")> ByRef rsOrigType As String, _
                                          <System.ComponentModel.Description("The datarow containing schema information for the current row")> ByVal voSchemaRow As DataRow)
        'Change a type to a more appropriate type name as desired
        'Called as each field type is imported

    End Sub

    ''' <summary>
    ''' psFixString also sends every imported column name through this hook, so an override affects
    ''' column names as well as table names.
    ''' </summary>
    <System.ComponentModel.Description("Allows the correction of a Table name imported from a Database")> _
        Public Overridable Sub CorrectImportedTableName(<System.ComponentModel.Description("The Imported table name to be corrected")> ByRef rsTableName As String)

        'DO NOTHING

    End Sub

    ''' <summary>
    ''' The base version never excludes anything; an override can only turn an import off, never
    ''' force one on.
    ''' </summary>
    Protected Overridable Function ExcludeTableFromImport(ByVal vbIsTable As Boolean, _
                                    ByVal voTableName As DataTableName, _
                                    ByVal voFromDataRow As DataRow) As Boolean
        'This function allows you to specify objects which SHOULD be imported, 
        '  but are often excluded by standard methods.  We give each table a chance here
        '  to signal one should not be imported.  It is only possible to say 'no' here, not 'yes'.

        Return False

    End Function

    ''' <summary>
    ''' Applies primary keys, then unique constraints, then indexes to the same table, in that
    ''' order; foreign keys are left to GetForeignKeys.
    ''' </summary>
    <System.ComponentModel.Description("Adds any unique key and Primary key constraints specified in the database to the specified table.")> _
    Protected Sub GetConstraints(ByVal voFromDB As System.Data.Common.DbConnection, ByVal voForTable As DataTable)
        'Imports all constraints from the database

        GetPrimaryKeys(voFromDB, voForTable)
        GetUniqueConstraints(voFromDB, voForTable)
        GetIndexes(voFromDB, voForTable)

        'NOTE Foreign Keys are done on a different call

    End Sub

    <System.ComponentModel.Description("Returns the name of the Database from the OLE DB Connection provided")> _
    Public Overridable Function DBConnectionName(<System.ComponentModel.Description("The OLE DB Connection to provide the name for")> ByVal voDBConnection As System.Data.Common.DbConnection, _
                                                 <System.ComponentModel.Description("When true, provides a display name, otherwise an SQL name")> ByVal vbForDisplay As Boolean) As String
        'Blank field will be used to determine the name

        If voDBConnection Is Nothing Then
            ' Thrown before DatabaseInfo is called, so implementations of DatabaseInfo never see a
            ' Nothing connection from here.
            Throw (New ApplicationException("Database is not connected"))
        End If

        ' The database name wins whenever it is non-empty. For example, Database " Sales " returns
        ' "Sales", while Database "" with DataSource "srv1 " returns "srv1".
        If DatabaseInfo(voDBConnection).Database = "" Then
            Return DatabaseInfo(voDBConnection).DataSource.Trim
        Else
            Return DatabaseInfo(voDBConnection).Database.Trim
        End If
    End Function

    ''' <summary>
    ''' Builds a new DataTable whose columns mirror the selected table, adds it to voToDataSet if it
    ''' is not already there, and returns it. vcolOnlyFields narrows the select list and also marks
    ''' a retry call. voDB is opened and closed here, so it must arrive closed.
    ''' </summary>
    Friend Function foGetTable(ByVal voDB As System.Data.Common.DbConnection, _
                                ByVal voBlankCmd As DbCommand, _
                                ByVal voTableName As DBTable.DataTableName, _
                                ByVal voToDataSet As DataSet, _
                                Optional ByVal vcolOnlyFields As Collection = Nothing) As DataTable
        'This function imports the structure of a table from the database
        'into the dataset provided

        Dim nCol As Integer
        Dim voDR As DbDataReader
        Dim vsSQLQuery As String
        Dim voTable As DataTable
        Dim voHelper As DataTableHelper
        Dim vdtSchemaTable As DataTable
        Dim vnPrecision As Integer
        Dim vnScale As Integer
        Dim vnColSize As Integer
        Dim voColumnDefn As DataColumn
        Dim vbAllowDBNull As Boolean
        Dim voDataType As Type
        Dim voColumnType As Type
        Dim vnProviderType As Integer
        Dim vbNoAutoIncrementColumns As Boolean = False
        Dim vsTable As String = ""
        Dim vdt As DataTable = Nothing
        Dim vDBConn As DalnoRexSettings
        Dim voFormattedTableName As DataTableName
        Dim vsTableName As String

        'check which fields to select
        If vcolOnlyFields Is Nothing Then
            ' With no field list every column is selected; the schema rows then drive which
            ' columns are built.
            vsTable = "*"
        Else
            ' VB Collection items are 1-based. For fields {"Id","Name"} this builds "Id,Name"; an
            ' empty collection leaves vsTable as "", which skips the schema read and returns a
            ' table with no columns.
            For nCol = 1 To vcolOnlyFields.Count
                vsTable += IIf(nCol = 1, "", ",") & vcolOnlyFields.Item(nCol)
            Next nCol
        End If

        'tableName will be without the .dbo or whatever
        voFormattedTableName = New DBTable.DataTableName
        ' The name is copied and its DBName cleared, so the SQL name keeps owner and table but no
        ' database prefix.
        voFormattedTableName.SetTableName(voTableName)
        voFormattedTableName.DBName = ""
        'this will now be the format of everything we refer to
        vsTableName = RelatedGenHandler.GetSQLFormattedTableName(voFormattedTableName)

        'Get the selection string
        vsSQLQuery = "SELECT " & vsTable & " FROM " & vsTableName

        vDBConn = New DalnoRexSettings

        'Create a command object to extract data
        voBlankCmd.CommandText = vsSQLQuery
        voBlankCmd.Connection = voDB
        ' A new DalnoRexSettings is created on each call, so the timeout reflects the current
        ' setting.
        voBlankCmd.CommandTimeout = vDBConn.CommandTimeoutSeconds

        'Create a data table helper to work with the Datatable
        voTable = New DataTable("New")
        ' The helper puts voTableName on the new table; its TableName and Owner are what the OLE
        ' DB retry uses to rebuild the name.
        voHelper = New DataTableHelper(voTable)
        voHelper.SetTableName(voTableName)

        'Start retrieving entire schema directly now
        If vsTable <> "" Then
            ' Open fails on a connection that is already open; every path below closes it again.
            voDB.Open()
            Try
                ' KeyInfo makes the schema carry key and base-column details, and the reader is
                ' closed straight away because only the schema is needed, not the rows.
                voDR = voBlankCmd.ExecuteReader(CommandBehavior.KeyInfo)

                'Store the schema for vsSQLQuery
                vdtSchemaTable = voDR.GetSchemaTable()
                voDR.Close()

                'So now we can get the extended column schema
                If TypeOf voDB Is OleDb.OleDbConnection Then
                    ' On OLE DB connections only, the column catalogue restricted to owner and
                    ' table is kept in vdt for default values; other providers leave vdt Nothing
                    ' and get no defaults.
                    vdt = CType(voDB, OleDb.OleDbConnection).GetOleDbSchemaTable( _
                                    OleDb.OleDbSchemaGuid.Columns, _
                                    New Object() {Nothing, _
                                                  StringOrNothing(voFormattedTableName.Owner), _
                                                  StringOrNothing(voFormattedTableName.TableName), _
                                                  Nothing})
                End If

            Catch voError As OleDbException
                'We error handle so that if we get an exception accessing information
                '  we can see if this error is due to case preserving rather than sensitive naming
                Try
                    ' A failure during a call that already has a field list is not retried, which
                    ' stops the recursion after one retry.
                    If Not vcolOnlyFields Is Nothing Then
                        LogAndThrow(voError)
                    End If
                    ' The retry name comes from the helper's table name and owner, with an empty
                    ' database part.
                    Dim voRetryTableName As New DBTable.DataTableName(voHelper.TableName, voHelper.Owner, "")
                    ' This flag switches the column loop from reading the reader schema by name to
                    ' reading catalogue rows by position.
                    vbNoAutoIncrementColumns = True
                    If TypeOf voDB Is OleDb.OleDbConnection Then
                        ' This time the catalogue is restricted by table name only, without owner,
                        ' and it replaces the reader schema as the rows the loop walks.
                        vdtSchemaTable = CType(voDB, OleDb.OleDbConnection).GetOleDbSchemaTable( _
                            OleDb.OleDbSchemaGuid.Columns, New Object() {Nothing, Nothing, StringOrNothing(voRetryTableName.TableName), Nothing})
                        ' Closed before the recursive call, because that call opens the connection
                        ' itself.
                        voDB.Close()
                        'Create new collection in which to refer to nonNULL columns
                        Dim vcolNotNull As New Collection
                        For Each voHackRow As DataRow In vdtSchemaTable.Rows
                            ' Collects the names, at ordinal 3 and passed through psFixString, of
                            ' columns whose ordinal 13 value, which the loop later reads as column
                            ' size, is DBNull, not numeric or -1.
                            If pnGetNumericValue(voHackRow.Item(13), -1) = -1 Then
                                vcolNotNull.Add(psFixString(voHackRow.Item(3).ToString))
                            End If
                        Next voHackRow
                        'go again
                        voTable = foGetTable(voDB, voBlankCmd, voTableName, voToDataSet, vcolNotNull)

                    Else
                        ' On non-OLE DB connections there is no catalogue fallback; the exception
                        ' is caught just below, the connection is closed and the error goes to
                        ' LogAndThrow.
                        Throw voError
                    End If
                Catch ex As Exception
                    ' Any error from Close is swallowed, so the exception handed to LogAndThrow is
                    ' the one that caused the failure.
                    Try
                        voDB.Close()
                    Catch

                    End Try
                    LogAndThrow(ex)
                End Try
            Catch ex As Exception
                Try
                    voDB.Close()
                Catch
                End Try
                LogAndThrow(ex)
            End Try
            ' Runs after success or after the retry path, which has already closed the connection;
            ' closing an already closed DbConnection does not throw.
            voDB.Close()

            'GO through all the columns and build the column definitions
            Dim vbAutoIncrement As Boolean = False
            Dim vsOrigType As String = ""
            For Each vdr As DataRow In vdtSchemaTable.Rows
                voColumnDefn = Nothing
                With vdr
                    ' In this branch the catalogue row is read by position, each ordinal taking
                    ' the meaning given by the variable it is assigned to; pnGetNumericValue turns
                    ' missing values into -1.
                    If vbNoAutoIncrementColumns Then
                        'NOTE RELIES ON RELATED SELECT
                        vnColSize = pnGetNumericValue(.Item(13), -1)
                        ' The DataColumnCollection name indexer returns Nothing for an unknown
                        ' name, which is how columns already created by the recursive select get
                        ' skipped.
                        voColumnDefn = voTable.Columns(psFixString(.Item(3).ToString))
                        'if already exists don't try and add again
                        If voColumnDefn Is Nothing Then
                            voColumnDefn = New DataColumn(psFixString(.Item(3).ToString))
                            'Get Precision & Scale
                            vnPrecision = pnGetNumericValue(.Item(15), -1)
                            vnScale = pnGetNumericValue(.Item(16), -1)
                            'Get the Type
                            vsOrigType = ""
                            vnProviderType = pnGetNumericValue(.Item(11), -1)
                            'Is this column allowed to be null?
                            vbAllowDBNull = CType(.Item(10), Boolean)
                            ' Catalogue columns have no .NET type to read here, so each starts as
                            ' String and only CorrectType can change that.
                            voDataType = GetType(String)
                            voColumnType = voDataType

                            CorrectType(voColumnType, vnPrecision, vnScale, vnColSize, vsOrigType, vdr)
                        Else
                            voColumnDefn = Nothing
                        End If
                    Else
                        ' The normal path reads the reader schema by column name; a name already
                        ' present in the table is skipped rather than added twice.
                        Dim vsColumnName As String = psFixString(CStr(.Item("ColumnName")))
                        If Not voTable.Columns.Contains(vsColumnName) Then
                            voColumnDefn = New DataColumn(vsColumnName)
                            'Get Precision & Scale
                            vnPrecision = CInt(.Item("NumericPrecision"))
                            vnScale = CInt(.Item("NumericScale"))
                            'Get the Type
                            vnColSize = CInt(.Item("ColumnSize"))
                            vnProviderType = CInt(.Item("ProviderType"))
                            voDataType = CType(.Item("DataType"), Type)
                            'Is this column allowed to be null?
                            vbAllowDBNull = CType(.Item("AllowDBNull"), Boolean)
                            vsOrigType = ""
                            voColumnType = voDataType
                            'Find out if the column is auto increment
                            If .Item("IsAutoIncrement") IsNot DBNull.Value Then
                                vbAutoIncrement = CType(.Item("IsAutoIncrement"), Boolean)
                            End If
                            If Not vdt Is Nothing Then
                                'Find the default value of the column
                                Dim vdv As DataView = New DataView(vdt)
                                ' Single quotes are doubled for the filter expression, so a column
                                ' named O'Neil gives the filter COLUMN_NAME='O''Neil'.
                                vdv.RowFilter = "COLUMN_NAME='" & voColumnDefn.ColumnName.Replace("'", "''") & "'"
                                ' A default is taken only from exactly one matching catalogue row;
                                ' no match or several matches leave the column without a default.
                                If vdv.Count = 1 Then
                                    With vdv(0)
                                        If .Item("COLUMN_DEFAULT") IsNot DBNull.Value Then
                                            FieldDataType.DefaultValue(voColumnDefn) = CStr(.Item("COLUMN_DEFAULT"))
                                        End If
                                    End With
                                End If

                            End If

                            CorrectType(voColumnType, vnPrecision, vnScale, vnColSize, vsOrigType, vdr)

                        End If
                    End If

                    ' voColumnDefn is Nothing for skipped duplicates, so only newly created
                    ' columns are configured and added.
                    If Not (voColumnDefn Is Nothing) Then
                        'Verify Type is correct
                        voColumnDefn.DataType = voColumnType
                        'Verify Allow DB null
                        voColumnDefn.AllowDBNull = vbAllowDBNull
                        voColumnDefn.AutoIncrement = vbAutoIncrement
                        ' Seed and step are set on every column but only take effect where
                        ' AutoIncrement is True.
                        voColumnDefn.AutoIncrementSeed = 1
                        voColumnDefn.AutoIncrementStep = 1
                        'Vital Column Sizes and precision
                        Try
                            ' Any exception from storing the size is discarded, and the column is
                            ' still added with its precision and scale.
                            FieldDataType.ColumnSize(voColumnDefn) = vnColSize

                        Catch
                        End Try

                        FieldDataType.Precision(voColumnDefn) = vnPrecision

                        FieldDataType.Scale(voColumnDefn) = vnScale

                        'keep the original database type if one was given
                        If Not vsOrigType = "" Then
                            ' Recorded only when CorrectType supplied a non-empty type, and stored
                            ' against the related generation handler.
                            FieldDataType.OriginalType(voColumnDefn, RelatedGenHandler) = vsOrigType
                        End If

                        'Add to table
                        voTable.Columns.Add(voColumnDefn)
                    End If
                End With
            Next vdr

        End If

        ' On the retry path the table returned by the recursive call already belongs to the
        ' dataset, and adding it again would throw, so the check is needed.
        If voTable.DataSet Is Nothing Then
            'Finally add datatable to dataset
            voToDataSet.Tables.Add(voTable)
        End If
        'Return the new populated table
        Return voTable

    End Function

    ''' <summary>
    ''' The ByRef hook may replace the local copy of the string, and that possibly changed copy is
    ''' what gets returned; the caller's argument is untouched.
    ''' </summary>
    Protected Function psFixString(ByVal vsDodgyString As String) As String
        'This allows you to perform any specialisations on a test
        CorrectImportedTableName(vsDodgyString)
        Return vsDodgyString
    End Function

    ''' <summary>
    ''' CInt throws on DBNull or non-numeric text, and the catch turns that into the default. For
    ''' example, DBNull with default -1 gives -1, "12" gives 12 and 3.7 rounds to 4.
    ''' </summary>
    Protected Function pnGetNumericValue(ByVal voValue As Object, ByVal vnDefault As Integer) As Integer
        'converts a value to int, returning the default when it cannot be converted

        Try
            Return CInt(voValue)
        Catch
            Return vnDefault
        End Try

    End Function

    ''' <summary>
    ''' Rejects a Nothing connection as DBConnectionName does, then overwrites all three values on
    ''' voInfo, which must not be Nothing. DataSource and Database are trimmed, but ServerVersion is
    ''' stored as reported.
    ''' </summary>
    Protected Overridable Sub PopulateDatabaseInfo(ByVal voFromDB As System.Data.Common.DbConnection, ByVal voInfo As DatabaseProperties)

        If voFromDB Is Nothing Then
            Throw New ApplicationException("Database is not connected")
        End If

        'Fill the database property
        voInfo.DataSource = voFromDB.DataSource.Trim
        voInfo.Database = voFromDB.Database.Trim
        voInfo.ServerVersion = voFromDB.ServerVersion

    End Sub

End Class
