Option Explicit On 
Option Strict On

Imports System.Xml
Imports System.ComponentModel
Imports System.Data

Imports FENVEVIK.VisualScribe.Engine
Imports FENVEVIK.VisualScribe.Utility
Imports System.IO

Module modDalnoRex

    ''' <summary>
    ''' Type names used as keys; foGetTable, for one, reads a node's DBTABLE_TYPE value as a
    ''' DBTableInfo.
    ''' </summary>
    Public Const DBTABLE_TYPE As String = "DBTable"
    Public Const DBTABLES_TYPE As String = "DBTables"
    Public Const OLEDB_CONNECTION As String = "OLEDBConnection"
    Public Const GENFOR_TYPE As String = "DBSelection"
    Public Const TEXT_TYPE As String = "SimpleText"
    Public Const WHERECLAUSE_TYPE As String = "DBWhereClause"
    Public Const SEL_MULTI_LIST_PARSER As String = "SelectableListMulti"
    Public Const SEL_LIST_PARSER As String = "SelectableList"

    Public Const CHILD_IS_INNER As String = "CHILDISINNER"
    Public Const PARENT_IS_INNER As String = "PARENTISINNER"

    ''' <summary>
    ''' Starts at 0.5; the property setter stores any value without a range check.
    ''' </summary>
    Private mfDBTablesHeight As Single = 0.5F

    Public Property DBTablesTableWindowHeightPercent() As Single
        Get
            Return mfDBTablesHeight
        End Get
        Set(ByVal Value As Single)
            mfDBTablesHeight = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns a detached column with voOrigCol's name and settings. The table schema is cloned and
    ''' the cloned column removed from it, so the result can join another table while the original
    ''' table stays untouched.
    ''' </summary>
    Function CopyColumn(ByVal voOrigCol As DataColumn) As DataColumn
        ' open source table in a seperate DataSet so that its relationships are not an issue
        Dim loNewTable As DataTable = voOrigCol.Table.Clone
        CopyColumn = loNewTable.Columns(voOrigCol.ColumnName)
        loNewTable.Columns.Remove(CopyColumn)
    End Function

    ''' <summary>
    ''' Reads back what SaveTableToXML wrote. A missing DATASET child is created, so the node gains
    ''' an empty element and Nothing is returned; otherwise the first table of the loaded DataSet is
    ''' returned.
    ''' </summary>
    Function GetTableFromXML(ByVal voFromXML As XmlNode) As DataTable
        Dim lsDataSet As String = ""
        lsDataSet = modXML.AddSingleNode(voFromXML, "DATASET").InnerXml
        If lsDataSet <> "" Then
            Dim lodataset As New DataSet
            lodataset.ReadXml(New StringReader(lsDataSet))
            GetTableFromXML = lodataset.Tables(0)
        End If
    End Function

    ''' <summary>
    ''' Replaces the DATASET child with voTable's XML, schema included so column types survive
    ''' ReadXml. Passing Nothing leaves an empty DATASET, which GetTableFromXML reads back as
    ''' Nothing.
    ''' </summary>
    Sub SaveTableToXML(ByVal voToXML As XmlNode, ByVal voTable As DataTable)

        ' Get the data and convert to a Dataset
        Dim loXMLDoc As New XmlDataDocument
        Dim loDataSetNode As XmlNode = modXML.AddSingleNode(voToXML, "DATASET")
        ' Dropping the old element and adding a fresh one discards any earlier save.
        loDataSetNode.ParentNode.RemoveChild(loDataSetNode)
        loDataSetNode = modXML.AddSingleNode(voToXML, "DATASET")
        If Not voTable Is Nothing Then
            Dim tw As New StringWriter
            Dim loDataSet As DataSet = voTable.DataSet
            ' Only the first table is read back, so a later table is saved on its own.
            If loDataSet.Tables.IndexOf(voTable) <> 0 Then
                loDataSet = New DataSet(loDataSet.DataSetName)
                loDataSet.Tables.Add(voTable.Copy())
            End If
            loDataSet.WriteXml(tw, XmlWriteMode.WriteSchema)
            loXMLDoc.LoadXml(tw.ToString())
            Dim loChildDataSet As XmlNode = loXMLDoc.DocumentElement
            ' A node parsed in another document must be imported before it can be appended here.
            Dim lonode As XmlNode = loDataSetNode.OwnerDocument.ImportNode(loChildDataSet, True)
            loDataSetNode.AppendChild(lonode)
        End If
    End Sub

    ''' <summary>
    ''' Resolves vsSourceKey from voSourceElem to the DBTableInfo on the node it names. An error is
    ''' raised at each failed stage: empty key, element not found, unconnected node, or no table
    ''' yet.
    ''' </summary>
    Function foGetTable(ByVal vsSourceKey As String, ByVal voSourceElem As Element) As DBTableInfo
        Dim loUtil As New Utility.Utility
        Dim loNodeElem As Element
        Dim loVar As VarDefinition
        If vsSourceKey = "" Then
            Err.Raise(vbObjectError, , "Table source not yet specified")
        End If
        loUtil.GetNodeFromKey(voSourceElem, vsSourceKey, loNodeElem, loVar)
        If loNodeElem Is Nothing Then
            Err.Raise(vbObjectError, , "Unable to locate specified table source")
        End If
        Dim loNode As Node = loNodeElem.Node(loVar.Name, loVar.DefType)
        If loNode Is Nothing Then
            Err.Raise(vbObjectError, , "Source table is an unconnected Node")
        End If
        foGetTable = DirectCast(loNode.ValueObject(DBTABLE_TYPE), DBTableInfo)
        If foGetTable Is Nothing OrElse foGetTable.Table Is Nothing Then
            Err.Raise(vbObjectError, , "Source Table not yet defined")
        End If
    End Function

    ''' <summary>
    ''' Removes each ForeignKeyConstraint linking voFromTable with another table of its DataSet,
    ''' both those on other tables that refer to it and those it holds, and returns them. Tables are
    ''' matched by TableName, not by reference.
    ''' </summary>
    Public Function RemoveFKCs(ByVal voFromTable As DataTable) As Collection
        RemoveFKCs = New Collection

        Dim lo As Constraint
        Dim loDS As DataSet = voFromTable.DataSet

        'Note FROM Constraints
        Dim loFKC As ForeignKeyConstraint
        Dim loTable As DataTable
        For Each loTable In loDS.Tables
            If loTable.TableName <> voFromTable.TableName Then
                For Each lo In loTable.Constraints
                    If TypeOf lo Is ForeignKeyConstraint Then
                        loFKC = CType(lo, ForeignKeyConstraint)
                        If loFKC.RelatedTable.TableName = voFromTable.TableName Then
                            RemoveFKCs.Add(lo)
                        End If
                        loFKC = Nothing
                    End If
                Next
            End If
        Next

        'Note original constraints
        For Each lo In voFromTable.Constraints
            If TypeOf lo Is ForeignKeyConstraint Then
                RemoveFKCs.Add(lo)
            End If
        Next

        'remove them
        For Each loFKC In RemoveFKCs
            loFKC.Table.Constraints.Remove(loFKC)
        Next

    End Function

    ''' <summary>
    ''' The help file is expected beside this assembly, as Bin\DalnoRex.chm for an assembly in
    ''' folder Bin.
    ''' </summary>
    Function DalnoRexHelpFile() As String
        Return Path.GetDirectoryName(GetType(modDalnoRex).Assembly.Location) + "\DalnoRex.chm"
    End Function
End Module

<Description("Provides module-wide settings for the Database Extensions module")> _
Public Class DalnoRexSettings
    ''' <summary>
    ''' Loaded once in the constructor; moRoot is its SETTINGS element, against which psGetSetting
    ''' evaluates paths.
    ''' </summary>
    Private moXML As New XmlDocument
    Private moRoot As XmlNode

    <Description("Creates a new instance")> _
    Public Sub New()
        ' The file sits beside the assembly. A failed load, or a file lacking the SETTINGS root,
        ' raises ApplicationException.
        Dim lsPathToDLL As String = Path.GetDirectoryName(Me.GetType().Assembly.Location)
        Dim lsFile As String = lsPathToDLL + "\DalnoRexSettings.xml"
        Try
            moXML.Load(lsFile)
        Catch ex As Exception
            Throw New ApplicationException("Unable to successfully load " + lsFile)
        End Try
        moRoot = moXML.SelectSingleNode("SETTINGS")
        If moRoot Is Nothing Then
            Throw New ApplicationException("Settings file " + lsFile + " is an unexpected format")
        End If
    End Sub

    <Description("Gets the number of seconds to wait for a query before timing out")> _
    Public ReadOnly Property CommandTimeoutSeconds() As Integer
        Get
            ' A missing or empty setting gives 30. Val reads only a leading number, so "45 secs"
            ' gives 45 and text without leading digits gives 0.
            Return CInt(Val(psGetSetting("OLEDBCONNECTION/COMMANDTIMEOUTSECS", CStr(30))))
        End Get
    End Property

    ''' <summary>
    ''' Returns the text of the node at XPath vsName under SETTINGS, or vsDefault when that node is
    ''' absent or empty.
    ''' </summary>
    Private Function psGetSetting(ByVal vsName As String, ByVal vsDefault As String) As String
        Dim lo As XmlNode
        lo = moRoot.SelectSingleNode(vsName)
        If lo Is Nothing OrElse lo.InnerText = "" Then
            Return vsDefault
        Else
            Return lo.InnerText
        End If
    End Function
End Class
