' Holds the live database connection for a connection property and derives everything else from
' it. The connection is restored from the property cache on construction and replaced through the
' DatabaseConnection setter or SetConnection. Each of these test-opens the connection, caches it
' for properties and clears the lazily built import handler and provider name. ConnectionType
' classifies the connection as OLEDB or ODBC, and Factory, ProviderOrDriverName and ImportHandler
' all branch on that result. GetConnection turns a connection string into an unopened OLE DB or
' ODBC connection object, and the predefined connection list is shared by every instance and saved
' with the value.
Option Compare Text

Imports FENVEVIK.VisualScribe.Engine
Imports FENVEVIK.VisualScribe.Universal
Imports FENVEVIK.VisualScribe.Extensions.Database.TableList
Imports System.Data
Imports System.Data.Common
Imports System.Data.Odbc
Imports System.Data.OleDb
Imports System.ComponentModel
Imports ADODB
<Description("'OLEDB DataBase Connection' data type Value Object.")> _
Public Class DBConnectionInfo
    Inherits ParserValueObject

    Private moDB As System.Data.Common.DbConnection
    ''' <summary>
    ''' Shared by every instance, created on first use by ConnectionList and written by OnSave.
    ''' </summary>
    Private Shared moDBList As DBConnectionCollection
    ''' <summary>
    ''' moImportHandler and msProviderName are caches derived from moDB; both are reset whenever the
    ''' connection changes so they are rebuilt for the new connection.
    ''' </summary>
    Private moImportHandler As DBServerImportHandler
    Private msProviderName As String = ""

    <Description("Creates a new instance of the class")> _
    Public Sub New(<Description("The Element to which this Value belongs")> ByVal voBelongsToElement As Element, <Description("The Property VarDefinition to which this Value belongs (Property Nodes only)")> ByVal voPropertyVarDef As VarDefinition)
        MyBase.New(voBelongsToElement, voPropertyVarDef)

        ' Restores any connection stored under the cache key DB by the setter or SetConnection.
        moDB = CType(CacheObject("DB"), System.Data.Common.DbConnection)

    End Sub

    <Description("Gets/sets the OLE DB Connection.")> _
    Public Property DatabaseConnection() As System.Data.Common.DbConnection
        Get
            Return moDB
        End Get
        Set(ByVal oValue As System.Data.Common.DbConnection)
            ' Opening and closing shows the connection works before it replaces the old one; on
            ' failure the exception leaves moDB, the cache and both derived caches unchanged. A
            ' Nothing value fails at Open with NullReferenceException.
            oValue.Open()
            oValue.Close()
            moDB = oValue
            ' Only a property value writes the cache, which is where the constructor looks to
            ' restore the connection.
            If IsProperty() Then
                CacheObject("DB") = moDB
            End If
            moImportHandler = Nothing
            msProviderName = ""
        End Set
    End Property

    <Description("Returns an object that can be used to create DB objects compatible with this Database connection.")> _
    Public Function Factory() As DbProviderFactory

        ' ConnectionType throws for a connection that is neither OLE DB nor ODBC, so every
        ' connection that gets past it matches one of these two provider names.
        Select Case ConnectionType()
            Case "OLEDB"
                Return DbProviderFactories.GetFactory("System.Data.OleDb")
            Case "ODBC"
                Return DbProviderFactories.GetFactory("System.Data.Odbc")
        End Select

    End Function

    <Description("Returns the Provider or Driver name (whichever is appropriate for this type of Database connection.")> _
    Public Function ProviderOrDriverName() As String
        ' Computed on first call for each connection and kept until a setter clears it. The
        ' DatabaseInfo result is cast to the OLE DB or ODBC properties class by connection type,
        ' so a handler returning another class makes the CType throw.
        If msProviderName = "" Then
            Dim oProperties As DBServerImportHandler.DatabaseProperties = ImportHandler.DatabaseInfo(DatabaseConnection)
            Select Case ConnectionType
                Case "OLEDB"
                    Dim oOLEDBProp As DBServerOLEDBImportHandler.OLEDBDatabaseProperties = CType(oProperties, DBServerOLEDBImportHandler.OLEDBDatabaseProperties)
                    msProviderName = oOLEDBProp.Provider
                Case "ODBC"
                    Dim oODBCProp As DBServerODBCImportHandler.ODBCDatabaseProperties = CType(oProperties, DBServerODBCImportHandler.ODBCDatabaseProperties)
                    msProviderName = oODBCProp.Driver
            End Select
        End If
        Return msProviderName
    End Function

    Public Function ConnectionType() As String

        ' Select Case True takes the first TypeOf test that holds; with no connection set both
        ' tests fail, so this throws as well.
        Select Case True
            Case TypeOf DatabaseConnection Is OleDb.OleDbConnection
                Return "OLEDB"
            Case TypeOf DatabaseConnection Is Odbc.OdbcConnection
                Return "ODBC"
            Case Else
                Throw New ApplicationException("Database connection type is not supported.  Only OLEDB and ODBC are supported.")
        End Select

    End Function

    <Description("Sets the DB Connection using a connection string.")> _
    Public Sub SetConnection(ByVal vsConString As String)

        ' Same steps as the DatabaseConnection setter: test-open, store, cache for properties and
        ' clear the derived caches.
        Dim oDB As System.Data.Common.DbConnection = GetConnection(vsConString)
        oDB.Open()
        oDB.Close()
        moDB = oDB
        If IsProperty() Then
            CacheObject("DB") = moDB
        End If
        moImportHandler = Nothing
        msProviderName = ""

    End Sub

    <Description("Sets the database connection to a predefined connection.")> _
    Public Sub SelectConnection(ByVal voItem As DBConnectionItem)
        ' Only entries of the shared list are accepted, as judged by the list's Contains.
        If Not Me.ConnectionList.Contains(voItem) Then
            Throw New ArgumentException("The specified Database Connection does not belong to the Connection List")
        Else
            SetConnection(voItem.ConnectionStr)
        End If
    End Sub

    Friend Shared Function GetConnection(ByVal vsConStr As String) As System.Data.Common.DbConnection
        ' We assume the input parameter is an OLEDB connection string and
        ' if it is an ODBC DSN we need to convert it into an ODBC connection.

        ' A plain ODBC string (Driver= or Dsn=, no Provider=) is an ODBC connection as it stands.
        Dim oKeys As New DbConnectionStringBuilder(True)
        ' The ODBC-rule builder is used only to read the keys, and its key lookups ignore case.
        oKeys.ConnectionString = vsConStr
        If Not oKeys.ContainsKey("Provider") AndAlso (oKeys.ContainsKey("Driver") OrElse oKeys.ContainsKey("Dsn")) Then Return New OdbcConnection(vsConStr)

        Dim oOLEDBBuilder As OleDbConnectionStringBuilder = New OleDbConnectionStringBuilder(vsConStr)
        Dim oODBCBuilder As OdbcConnectionStringBuilder = New OdbcConnectionStringBuilder()

        ' Example: Provider=MSDASQL;Data Source=Sales;User ID=u;Password=p becomes the ODBC string
        ' Dsn=Sales;Uid=u;Pwd=p, while any other provider falls to Case Else and the original
        ' string is kept as an OLE DB connection. Option Compare Text lets msdasql match as well.
        Select Case oOLEDBBuilder.Provider
            Case "MSDASQL", "MSDASQL.1"
                ' Without a data source, the Extended Properties value is taken whole as the ODBC
                ' connection string.
                If oOLEDBBuilder.DataSource = "" Then
                    oODBCBuilder.ConnectionString = CStr(oOLEDBBuilder("Extended Properties"))
                Else
                    oODBCBuilder.Dsn = oOLEDBBuilder.DataSource
                End If
                ' User ID and Password are copied only when they can be read and added; any
                ' failure just leaves Uid or Pwd out.
                Try
                    oODBCBuilder.Add("Uid", oOLEDBBuilder("User ID"))
                Catch
                End Try
                Try
                    oODBCBuilder.Add("Pwd", oOLEDBBuilder("Password"))
                Catch
                End Try
                Return New OdbcConnection(oODBCBuilder.ConnectionString)
            Case Else
                Return New OleDbConnection(vsConStr)
        End Select

    End Function

    <Description("Returns a list of predefined OLE DB Connections.")> _
    Public ReadOnly Property ConnectionList() As DBConnectionCollection
        Get
            If moDBList Is Nothing Then
                moDBList = New DBConnectionCollection()
            End If
            Return moDBList
        End Get
    End Property

    <Description("Returns true if an OLE DB connection has been specified.")> _
    Public Function IsConnected() As Boolean

        ' True only means a connection object is set; it does not show that the server can be
        ' reached.
        Return Not moDB Is Nothing

    End Function

    <Description("Returns the display name of the current DB.")> _
    Public Function DBDisplayName() As String
        If moDB Is Nothing Then
            Throw New ApplicationException("Database is not connected")
        End If

        Return ImportHandler.DBConnectionName(moDB, True)

    End Function

    Protected Overrides Sub OnRestoreFromPropertyXML()

    End Sub

    <Description("Returns a database server-specific DBServerHandler object corresponding to the current OLE DB connection.")> _
    Public ReadOnly Property ImportHandler() As DBServerImportHandler
        Get
            ' Built once per connection and reset by the setters; a driver or provider with no
            ' registered handler falls back to the manager's null handler.
            If moImportHandler Is Nothing Then
                DBServerHandlerManager.ClearCachedXMLFile()
                Dim oServerHandlerManager As New DBServerHandlerManager
                Dim sConnectionType As String = ConnectionType()
                Select Case sConnectionType
                    Case "ODBC"
                        ' OdbcConnection.Driver needs an open connection, so it is opened just for
                        ' the lookup and closed in Finally.
                        moDB.Open()
                        Try
                            moImportHandler = CType(oServerHandlerManager.ODBCImportServerTypes.Item(CType(moDB, Odbc.OdbcConnection).Driver), DBServerImportHandler)
                            If moImportHandler Is Nothing Then
                                moImportHandler = oServerHandlerManager.NullODBCImportServerType
                            End If
                        Finally
                            moDB.Close()
                        End Try
                    Case "OLEDB"
                        ' OleDbConnection.Provider comes from the connection string, so no open is
                        ' needed for this lookup.
                        moImportHandler = CType(oServerHandlerManager.OLEDBImportServerTypes.Item(CType(moDB, OleDb.OleDbConnection).Provider), DBServerImportHandler)
                        If moImportHandler Is Nothing Then
                            moImportHandler = oServerHandlerManager.NullOLEDBImportServerType
                        End If
                End Select
            End If

            Return Me.moImportHandler
        End Get
    End Property

    <Description("Returns the result of importing the specified tables from the current database connection.")> _
    Public Function ImportTables(<Description("The name(s) of the table(s) to import.")> ByVal varyTableNames() As DBTable.DataTableName) As DataSet

        If Me.ImportHandler Is Nothing Then
            Throw New ApplicationException("A database connection has not yet been specified")
        End If
        ' Tables are imported into a fresh DataSet wrapped by TablesSelectionWithFKs, which
        ' collects the tables and foreign keys; CreateAsDataset builds the returned DataSet from
        ' that selection.
        Dim oDS As New DataSet
        Dim oTableList As New TablesSelectionWithFKs(oDS)
        clsImportTables.ImportTables(Me.DatabaseConnection, varyTableNames, Me.ImportHandler, oTableList)
        Return oTableList.CreateAsDataset
    End Function

    Protected Overrides Sub OnSave()
        ' Saving a value saves the shared connection list that every instance holds in common.
        Me.ConnectionList.Save()
    End Sub
End Class
