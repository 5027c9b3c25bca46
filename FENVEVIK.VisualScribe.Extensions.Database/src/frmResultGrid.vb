' Shows the first 500 rows of a chosen table, keeping each loaded table in a cache keyed by the
' table's text form. Setting TableName or DB calls RefreshData without a requery, and setting DB
' also empties the cache. RefreshData reuses a cached table unless a requery is asked for.
' Otherwise pShowResults runs a SELECT * through the connection's provider factory, shows the rows
' and stores them in the cache. Errors appear in lblError instead of the grid.
Option Compare Text
Imports ADODB
Imports FENVEVIK.VisualScribe.Extensions.RETVSUtility.SQLHelper
Imports FENVEVIK.VisualScribe.Utility
Imports FENVEVIK.VisualScribe.Extensions.ElmeLia.Dictionary
Imports System.Windows.Forms

#If config <> "Lite" Then
Partial Friend Class frmResultGrid
  Inherits PositionSavableForm

  Private moTable As DBTable.DataTableName
  Private moDBInfo As DBConnectionInfo

  Public Sub New()
    MyBase.New()
    InitializeComponent()
  End Sub

  Public Property TableName() As DBTable.DataTableName
    Get
      Return moTable
    End Get
    Set(ByVal Value As DBTable.DataTableName)
      moTable = Value
      RefreshData(False)
    End Set
  End Property

  Public Property DB() As DBConnectionInfo
    Get
      Return moDBInfo
    End Get
    Set(ByVal Value As DBConnectionInfo)
      moDBInfo = Value
      ' Clears tables cached from the previous connection so they are not shown against the new
      ' database.
      mcolResults = New LookupDictionary
      RefreshData(False)
    End Set
  End Property

  Private mcolResults As New LookupDictionary

  Public Sub RefreshData(ByVal vbRequery As Boolean)
    If moTable Is Nothing Then
      Text = "(No table selected)"
      lblError.Text = ""
      lblError.Visible = True
      dgResults.Visible = False
    Else
      Text = moTable.ToString
      Dim loResults As DataTable = mcolResults.Item(moTable.ToString)
      ' Queries the database again when nothing is cached for this table or a requery is asked
      ' for. Otherwise the cached table is bound again without a query.
      If loResults Is Nothing OrElse vbRequery Then
        If moDBInfo Is Nothing Then
          lblError.Text = "(No Database selected)"
          lblError.Visible = True
          dgResults.Visible = False
          Exit Sub
        End If

        If Not mtQuery Is Nothing Then
          If mtQuery.IsAlive Then mtQuery.Abort()
          mtQuery = Nothing
        End If
        pShowResults()
      Else
        dgResults.DataSource = loResults
        lblError.Visible = False
        dgResults.Visible = True
      End If
    End If
  End Sub

  Private mtQuery As Threading.Thread

  Private Sub pShowResults()
    Try
      Dim lsQuery As String
      ' The table name goes through the related generator's SQL formatting instead of being joined
      ' into the query as plain text.
      lsQuery = "SELECT * FROM " & DB.ImportHandler.RelatedGenHandler.GetSQLFormattedTableName(TableName)

      Dim lsTableName As String = TableName.ToString


      Dim loConn As System.Data.Common.DbCommand = DB.Factory.CreateCommand
      loConn.CommandText = lsQuery
      loConn.Connection = DB.DatabaseConnection

      Dim loTable As New DataTable("Result")
      Dim loTableSet As New DataSet
      loTableSet.Tables.Add(loTable)

      Dim loOdbcAdapter As System.Data.Common.DbDataAdapter = DB.Factory.CreateDataAdapter
      loOdbcAdapter.SelectCommand = loConn
      ' Starts at record 0 with a maximum of 500, so large tables load only their first 500 rows
      ' into the "Result" table.
      loOdbcAdapter.Fill(loTableSet, 0, 500, loTable.TableName)

      'Set the datasource
      dgResults.DataSource = loTable
      'And store it in the list
      mcolResults.Remove(lsTableName)
      ' Removing the key first lets a requery replace the cached table under the same name instead
      ' of adding a duplicate.
      mcolResults.Add(loTable, lsTableName)

      lblError.Visible = False
      dgResults.Visible = True

    Catch ex As Exception
      ' Nothing is cached on failure, so the next RefreshData for this table tries the query
      ' again.
      lblError.Text = ex.Message
      lblError.Visible = True
      dgResults.Visible = False
    End Try
  End Sub

  Private Sub cmdRefresh_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdRefresh.Click
    Try
      'Call the requery
      RefreshData(True)
    Catch ex As Exception
      ' Passing True skips the cache and reloads the current table from the database.
      ShowError(ex, "")
    End Try
  End Sub

  Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdClose.Click
    Me.Close()
  End Sub

End Class
#End If
