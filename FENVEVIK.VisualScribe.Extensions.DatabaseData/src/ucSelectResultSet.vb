' Shows the table held by a node's value in a grid that cannot change it.
Imports FENVEVIK.VisualScribe.Utility
Imports FENVEVIK.VisualScribe.Extensions.Database
Imports FENVEVIK.VisualScribe.Engine
Imports System
Imports System.ComponentModel

Public Class ucSelectResultSet : Implements IDataDisplay

    Public Sub New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    <Description("Initialises the User control by providing it with the data to be displayed.")> _
    Public Sub DisplayData(<Description("The Node that contains the data to be displayed.")> ByVal voNode As Node) Implements IDataDisplay.DisplayData
        Dim oTable As DBTableInfo
        ' The value must be a DBTableInfo; for SQLSelectDataInfo, reading Table may run the query,
        ' capped at 500 rows outside generation.
        oTable = voNode.ValueObject

        Dim oTbl As DataTable
        oTbl = oTable.Table

        Dim oView As New DataView(oTbl)
        ' A read-only DataView stops the grid from deleting, editing or adding rows in the cached
        ' table.
        oView.AllowDelete = False
        oView.AllowEdit = False
        oView.AllowNew = False
        dgResult.DataSource = oView
    End Sub


End Class
