' Holds a SQL SELECT query as a value object, runs it on first read of Table and caches the
' resulting DataTable. The query text comes from an inline SimpleTextInfo made by the explicit-SQL
' constructor or, when there is none, from the Simple Text node referenced under the key
' SQLSOURCE. Table checks the statement, builds a command and adapter from the connection's
' provider factory and fills a table named Record. Restoring properties from XML drops the cache
' so the query runs again.
Option Compare Text

Imports System.Data.Common
Imports FENVEVIK.VisualScribe.Extensions.Database
Imports FENVEVIK.VisualScribe.Extensions.ElmeLia
Imports FENVEVIK.VisualScribe.Engine
Imports FENVEVIK.VisualScribe.Utility
Imports System.ComponentModel

<Description("'SQL Select Statement' data type Value Object.")> _
Public Class SQLSelectDataInfo : Inherits DBTableInfo

    Private moDB As System.Data.Common.DbConnection
    Private msSQL As String
    ''' <summary>
    ''' Cached query result; Nothing means the next Table read will execute the query.
    ''' </summary>
    Private moTable As DataTable
    ''' <summary>
    ''' Set only by the explicit-SQL constructor; while it is Nothing, SourceSQL resolves the
    ''' SQLSOURCE reference instead.
    ''' </summary>
    Private moSourceText As SimpleTextInfo


#Region " Constructors "

    <Description("Creates a new instance of the class")> _
    Public Sub New( _
      <Description("The Element to which this Value belongs")> _
      ByVal voBelongsToElement As Element, _
      <Description("The Property VarDefinition to which this Value belongs (Property Nodes only)")> _
      ByVal voPropertyVarDef As VarDefinition)
        MyBase.New(voBelongsToElement, voPropertyVarDef)
    End Sub


    <Description("Creates a new instance using an explicit SQL value.")> _
    Public Sub New( _
      <Description("The Element to which this Value belongs")> _
      ByVal voBelongsTo As Element, _
      <Description("A node reference that refers to the item that specifies which database to generate for.")> _
      ByVal voGenForRef As NodeReference, _
      <Description("A node reference to a database connection.")> _
      ByVal voDB As NodeReference, _
      <Description("The SQL to be executed.")> _
      ByVal vsSQL As String)

        MyBase.New(voBelongsTo, voGenForRef)

        Me.NodeReferences.Add(voDB.Clone, "DB")
        moSourceText = New SimpleTextInfo(voBelongsTo)
        moSourceText.TextValue = vsSQL
    End Sub


    <Description("Creates a new instance.")> _
    Public Sub New( _
      <Description("The Element to which this Value belongs")> _
      ByVal voBelongsTo As Element, _
      <Description("A node reference that refers to the item that specifies which database to generate for.")> _
      ByVal voGenForRef As NodeReference, _
      <Description("A node reference to a database connection.")> _
      ByVal voDB As NodeReference, _
      <Description("A node reference to a Simple Text item that provides the Query to be executed.")> _
      ByVal voSourceSQL As NodeReference)

        MyBase.New(voBelongsTo, voGenForRef)

        Me.NodeReferences.Add(voDB.Clone, "DB")
        Me.NodeReferences.Add(voSourceSQL.Clone, "SQLSOURCE")
    End Sub


#End Region '  Constructors  

    <Description("Returns an item that provides the Query to be executed.")> _
    Public Overridable Function SourceSQL() As SimpleTextInfo
        If moSourceText Is Nothing Then
            ' Resolves the referenced node and returns its SimpleText value object.
            Return SourceSQLNodeRef.FindNodeRef.ValueObject("SimpleText")
        Else
            Return moSourceText
        End If
    End Function

    <Description("Returns a node reference to a Simple Text item that provides the Query to be executed.")> _
    Public Overridable Function SourceSQLNodeRef() As NodeReference
        Return Me.NodeReferences.Item("SQLSOURCE")
    End Function

    <Description("Returns the result of executing the Query.")> _
    Public Overrides Property Table() As System.Data.DataTable
        Get
            If moTable Is Nothing Then
                Dim sSQL As String
                ' Leading whitespace is trimmed so a query such as "  select * from T" still
                ' passes the prefix check below.
                sSQL = SourceSQL.TextValue.TrimStart

                ' Under Option Compare Text this test ignores case: for "select * from T", Left
                ' gives "select", which matches; a statement starting with UPDATE or WITH is
                ' rejected before any command is built.
                If Left(sSQL, 6) <> "SELECT" Then
                    Throw New ApplicationException("Unable to execute SQL query - statement is not a SELECT statement")
                End If

                If DBConnection.DatabaseConnection Is Nothing Then
                    Throw New ApplicationException("A Database Connection has not yet been made")
                Else
                    Dim oDataAdapter As DbDataAdapter
                    Dim oCmd As DbCommand
                    oCmd = DBConnection.Factory.CreateCommand
                    oCmd.CommandText = sSQL
                    oCmd.Connection = DBConnection.DatabaseConnection
                    With New DalnoRexSettings
                        oCmd.CommandTimeout = .CommandTimeoutSeconds
                    End With
                    oDataAdapter = DBConnection.Factory.CreateDataAdapter
                    oDataAdapter.SelectCommand = oCmd
                    Dim oData As New DataSet("DataSet")
                    Try
                        ' The full result is loaded only while the document is generating;
                        ' otherwise Fill with start record 0 and maximum 500 caps the table, so a
                        ' 2,000-row result keeps its first 500 rows.
                        If Me.BelongsToElement.Document.IsGenerating Then
                            oDataAdapter.Fill(oData, "Record")
                        Else
                            oDataAdapter.Fill(oData, 0, 500, "Record")
                        End If
                    Catch ex As Exception
                        ' Rethrown as QueryException with the original as inner exception and its
                        ' message.
                        Throw New SQLSelectDataInfo.QueryException(ex)
                    Finally
                        ' Runs after success or failure; only the adapter and command are disposed
                        ' here, not the connection.
                        oDataAdapter.Dispose()
                        oCmd.Dispose()
                    End Try
                    ' Reached only after a successful fill, so after an error moTable stays
                    ' Nothing and the next read tries again.
                    moTable = oData.Tables("Record")
                End If
            End If


            Return moTable
        End Get
        Set(ByVal vValue As DataTable)
            moTable = vValue
        End Set
    End Property


#Region " Persistence "


    Protected Overrides Sub OnRestoreFromPropertyXML()
        ' Clearing the cache makes the next Table read run the query again.
        moTable = Nothing
    End Sub

    Protected Overrides Sub OnSave()

    End Sub

#End Region '  Persistence  

    <Description("An exception that may accur while processing / executing a Query.")> _
    Public Class QueryException : Inherits ApplicationException

        Public Sub New(ByVal innerException As Exception)
            MyBase.New(innerException.Message, innerException)
        End Sub
    End Class
End Class
