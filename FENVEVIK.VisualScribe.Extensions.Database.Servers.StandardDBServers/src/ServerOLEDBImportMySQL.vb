' Imports a MySQL schema through an OLE DB provider, correcting the table names and column types
' the provider reports and reading primary and unique keys from OLE DB schema rowsets.
' GetPrimaryKeys and GetUniqueConstraints each open the connection themselves and close it in
' Finally, so they need a connection that is closed on entry. The shared helpers fStripOwner and
' FixPKName are also called by the ODBC importer. Option Compare Text makes every = string test
' below case-insensitive.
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

<System.ComponentModel.Description("Handles OLE DB Provider MySqlProv.3.0 and Generates for MySQL 3.0 syntax")> _
Public Class ServerOLEDBImportMySQL : Inherits DBServerOLEDBImportHandler

   Public Overrides Sub CorrectImportedTableName(ByRef rsTableName As String)
      ' One trailing character with code 0 is removed, for example "orders" followed by a null
      ' becomes "orders"; other names are unchanged.
      If Asc(rsTableName.Chars(rsTableName.Length - 1)) = 0 Then
         'some mySQL connectors return table names with a trailing null character because the table name
         'is returned as char instead of varchar
         rsTableName = Left(rsTableName, Len(rsTableName) - 1)
      End If
   End Sub

   Protected Overrides Sub CorrectType(ByRef roType As System.Type, ByRef rnPrecision As Integer, ByRef rnScale As Integer, ByRef rnColSize As Integer, ByRef rsOrigType As String, ByVal voSchemaRow As System.Data.DataRow)
      ' Select Case True runs the first branch whose type matches; the size, precision and scale
      ' patterns then identify MySQL types the provider reports as wider .NET types.
      Select Case True
      Case roType Is GetType(Int16)
         If rnColSize = 1 AndAlso rnPrecision = 1 AndAlso rnScale = 0 Then
            'Bool datatype
            roType = GetType(Byte)
         End If
      Case roType Is GetType(Decimal)
         If rnColSize = 20 AndAlso rnPrecision = 20 AndAlso rnScale = 0 Then
            'Ulong
            roType = GetType(ULong)
         ElseIf rnScale = 255 Then '-- 255 => scale not defined
            ' Scale 255 is replaced by a scale of 4.
            rnScale = 4
         End If
      Case roType Is GetType(Long)
         If rnColSize = 4 AndAlso rnPrecision = 4 AndAlso rnScale = 0 Then
            'Uint
            roType = GetType(UInteger)
         End If
      Case roType Is GetType(DateTime)
         If rnColSize = 6 AndAlso rnPrecision = 6 AndAlso rnScale = 0 Then
            'timespan
            roType = GetType(TimeSpan)
         End If
      End Select
   End Sub

   <Description("Adds any unique key constraints specified in the database to the specified table.")> _
   Protected Overrides Sub GetUniqueConstraints(ByVal voFromDB As System.Data.Common.DbConnection, ByVal voForTable As System.Data.DataTable)
      ' Opening fails if the connection is already open.
      voFromDB.Open()
      Try
         Dim loTable As New DBTable.DataTableHelper(voForTable)
         ' The seventh restriction is the table name and the eighth the constraint type, so only
         ' this table's UNIQUE constraints are returned.
         Dim loKeysSchema As DataTable = DirectCast(voFromDB, System.Data.OleDb.OleDbConnection). _
                             GetOleDbSchemaTable(Data.OleDb.OleDbSchemaGuid.Table_Constraints, New Object() {Nothing, Nothing, Nothing, Nothing, Nothing, loTable.TableName, "UNIQUE"})
         Dim lsFoundName As String
         Dim lsKeyName As String
         Dim loDT As DataTable
         For Each lRow As DataRow In loKeysSchema.Rows 'combines table & constraint type 'UNIQUE
            lsFoundName = lRow("CONSTRAINT_NAME")
            ' Only the text before the first space is used as the key name, for example "name
            ' extra" gives "name".
            lsKeyName = lsFoundName.Split(" ")(0)
            If lRow("CONSTRAINT_TYPE") <> "PRIMARY KEY" Then
               ' The seventh restriction is the constraint name, so the rows hold that
               ' constraint's columns.
               loDT = DirectCast(voFromDB, System.Data.OleDb.OleDbConnection). _
                             GetOleDbSchemaTable(System.Data.OleDb.OleDbSchemaGuid.Constraint_Column_Usage, _
                                                        New Object() {Nothing, Nothing, loTable.TableName, Nothing, Nothing, Nothing, lsKeyName})
               Dim loColumns As New ArrayList 'column names that make up unique constraint
               Dim lsColName As String
               Dim loCol As DataColumn
               If loDT.Rows.Count > 0 Then
                  For Each lRow2 As DataRow In loDT.Rows
                     lsColName = lRow2("COLUMN_NAME")
                     ' Column names may carry the same trailing null character as table names, so
                     ' the same correction is applied.
                     Me.CorrectImportedTableName(lsColName)
                     loCol = voForTable.Columns(lsColName)
                     ' Columns missing from voForTable are skipped; if none remain, no constraint
                     ' is added.
                     If Not loCol Is Nothing Then loColumns.Add(loCol)
                  Next
                  If loColumns.Count > 0 Then
                     Dim loFK As New UniqueConstraint(lsKeyName, CType(loColumns.ToArray(GetType(DataColumn)), DataColumn()))
                     'Note: NewFK is added last so it can take advantage of columns that are already complete.
                     Try
                        voForTable.Constraints.Add(loFK)
                     Catch ex As DataException
                        'I have found one instance where a schema table had the constraint listed twice.
                        'In this case, the constraint was detected correctly, but ADO.NET complained that
                        'it was listed twice (and very rightfully so).
                        'Just need to let it take place the first time and not worry if it's encountered again.
                     End Try
                  End If
               End If
            End If
         Next
      Catch ex As System.Exception
         Throw ex
      Finally
         ' The connection is closed whether the import succeeded or threw.
         voFromDB.Close()
      End Try
   End Sub

   <Description("Adds any Primary key constraints specified in the database to the specified table.")> _
   Protected Overrides Sub GetPrimaryKeys(ByVal voFromDB As System.Data.Common.DbConnection, ByVal voForTable As System.Data.DataTable)
      voFromDB.Open()
      Dim loColumns As New ArrayList 'column names that make up primary key
      Try
         Dim loKeysSchema As DataTable
         Dim loTable As New DBTable.DataTableHelper(voForTable)
         'schema = MYSQL3.0 (primary keys are determined a different way in MySQL5)
         loKeysSchema = DirectCast(voFromDB, System.Data.OleDb.OleDbConnection) _
                                 .GetOleDbSchemaTable(System.Data.OleDb.OleDbSchemaGuid.Primary_Keys, _
                                                     New Object() {Nothing, Nothing, loTable.TableName})
         Dim loRow As DataRow
         Dim lsFoundName As String
         Dim lsPKName As String
         lsFoundName = ""
         lsPKName = ""
         Dim loCol As DataColumn
         If loKeysSchema.Rows.Count > 0 Then
            For Each loRow In loKeysSchema.Rows
               lsFoundName = loRow("PK_NAME")
               ' Each row repeats the key name, so the value from the last row is used; PRIMARY
               ' becomes PK_ plus the table name, for example PK_orders.
               lsPKName = lsFoundName.Split(" ")(0)
               If lsPKName = "PRIMARY" Then
                  lsPKName = "PK_" & loTable.TableName
               End If
               loCol = voForTable.Columns(loRow("COLUMN_NAME"))
               ' Only columns found in voForTable become part of the key.
               If Not loCol Is Nothing Then loColumns.Add(loCol)
            Next
            If loColumns.Count > 0 Then
               ' True marks the constraint as the table's primary key.
               Dim loFK As New UniqueConstraint(lsPKName, CType(loColumns.ToArray(GetType(DataColumn)), DataColumn()), True)
               FixPKName(loFK, voForTable)
               voForTable.Constraints.Add(loFK)
            End If
         End If
      Catch ex As Exception
         Throw ex
      Finally
         voFromDB.Close()
      End Try
   End Sub
   ''' <summary>
   ''' Renames a primary key whose first word is PRIMARY, or whose name is empty, to PK_ plus the
   ''' table name; any other name is kept unchanged.
   ''' </summary>
   Friend Shared Sub FixPKName(ByVal oPK As UniqueConstraint, ByVal voForTable As DataTable)
      Dim loForTable As New DBTable.DataTableHelper(voForTable)
      Dim lsFullName As String = ""
      Dim lsPKName As String = ""
      lsFullName = oPK.ConstraintName
      lsPKName = lsFullName.Split(" ")(0)
      If lsPKName = "PRIMARY" OrElse lsFullName = "" Then
         lsPKName = "PK_" & loForTable.TableName
         oPK.ConstraintName = lsPKName
      End If
   End Sub

   <Description("Returns a list of existing views in the specified database as a string array of view names.")> _
   Public Overrides Function ExistingViews(ByVal voFromDB As System.Data.Common.DbConnection) As DataTableName()
      Try
         Dim loTableNames As DataTableName() = MyBase.ExistingViews(voFromDB)
         fStripOwner(loTableNames)
         Return loTableNames
      Catch ex As ArgumentException
         ' As in the ODBC importer, an ArgumentException while listing views yields an empty list,
         ' and the connection is closed if it is still open.
         If voFromDB.State = ConnectionState.Open Then
            voFromDB.Close()
         End If
         Return New DataTableName() {}
      End Try
   End Function
   <Description("Returns a list of existing tables in the specified database as a string array of table names.")> _
   Public Overrides Function ExistingTables(<Description("The database connection from which to provide the list of tables")> _
                                            ByVal voFromDB As System.Data.Common.DbConnection) As DataTableName()
      Dim loTableNames As DataTableName() = MyBase.ExistingTables(voFromDB)
      fStripOwner(loTableNames)
      Return loTableNames
   End Function
   ''' <summary>
   ''' Blanks the Owner of each name in the array; both MySQL importers call it after the base
   ''' listing.
   ''' </summary>
   Friend Shared Sub fStripOwner(ByVal varyNames() As DataTableName)
      For Each tName As DataTableName In varyNames
         tName.Owner = ""
      Next
   End Sub

   Public Overrides Function RelatedGenHandler() As DBServerGenHandler
      ' Returns a new generator on every call, whereas the ODBC importer caches one.
      Return New ServerGenMySQL
   End Function

   Public Overrides Function ImportServerName() As String
      Return "MySQL 4.0 and above"
   End Function

   Public Overrides Function DBConnectionName(ByVal voDBConnection As System.Data.Common.DbConnection, ByVal vbForDisplay As Boolean) As String
      Dim lsName As String = MyBase.DBConnectionName(voDBConnection, vbForDisplay)
      If vbForDisplay Then
         ' For display, " on " and the data source are appended to the base name.
         lsName &= " on " & DatabaseInfo(voDBConnection).DataSource
      End If
      Return lsName
   End Function
End Class
