' Shows a read-only schema view of a DataTable in dgTable, with columns for name, data type,
' length, scale, null permission and primary key. Three entry points take a DataTable, a
' DBTableInfo or a Node, and the Node path goes through the overridable GetTableData. All three
' end in pShowTable, which hides the grid for a missing table. Otherwise it builds the schema
' table, captions the grid with the table name and sizes the columns. Every grid resize reapplies
' the widths.
Option Strict On
Option Explicit On
Imports FENVEVIK.VisualScribe.Utility
Imports System.Data
Imports FENVEVIK.VisualScribe.Engine


Public Class ucTableDisplay
    Inherits System.Windows.Forms.UserControl
    Implements FENVEVIK.VisualScribe.Utility.IDataDisplay


    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub


#Region " Table Area "

    ''' <summary>
    ''' The base version reads the node's value object as DBTableInfo and hands its Table back
    ''' through roTable. Subclasses can override this to get the table another way.
    ''' </summary>
    Protected Overridable Sub GetTableData(ByVal voNode As Node, ByRef roTable As DataTable)
        Dim oTblInfo As DBTableInfo
        oTblInfo = CType(voNode.ValueObject(""), DBTableInfo)
        roTable = oTblInfo.Table
    End Sub

    Public Sub DisplayTable(ByVal voTable As DataTable)
        pShowTable(voTable)
    End Sub
    Public Sub DisplayData(ByVal voTableInfo As DBTableInfo)
        Dim oTbl As DataTable = voTableInfo.Table()
        pShowTable(oTbl)
    End Sub
    <System.ComponentModel.Description("Initialises the User control by providing it with the data to be displayed.")> _
    Public Sub DisplayData(<System.ComponentModel.Description("The Node that contains the data to be displayed.")> ByVal voNode As Engine.Node) Implements FENVEVIK.VisualScribe.Utility.IDataDisplay.DisplayData
        Dim oTable As DataTable
        GetTableData(voNode, oTable)
        pShowTable(oTable)
    End Sub
    Private Sub pShowTable(ByVal voTable As DataTable)
        ' A Nothing table only hides the grid, so the previously shown schema stays in it.
        If voTable Is Nothing Then
            dgTable.Visible = False
        Else
            'Set up a complete Definition Table:
            Dim oTable As DataTable = dgTable.GetSchemaTable(voTable, DataGridSchema.GetPrimaryKey(voTable.Constraints))
            dgTable.Table() = oTable
            dgTable.Text = voTable.TableName
            dgTable.Visible = True
            pSizeCols()
            'None of the data can be changed here.
        End If

    End Sub
    Private Sub pSizeCols()
        ' Until a schema has been shown the grid has no columns, and the named lookups below need
        ' those columns.
        If dgTable.Columns.Count > 0 Then
            With dgTable.Columns
                .Item(DataGridSchema.ColumnIDs.DataType.ToString).Width = 40
                .Item(DataGridSchema.ColumnIDs.Length.ToString).Width = 25
                .Item(DataGridSchema.ColumnIDs.Scale.ToString).Width = 30
                .Item(DataGridSchema.ColumnIDs.AllowNulls.ToString).Width = 30
                .Item(DataGridSchema.ColumnIDs.PrimaryKey.ToString).Width = 45
                ' The five fixed columns use 170 pixels, and the name column gets the grid width
                ' less 175, with a minimum of 80. For example, a 400-wide grid gives 225, while a
                ' 200-wide grid gives 25, which is raised to 80.
                .Item(DataGridSchema.ColumnIDs.ColumnName.ToString).Width = Math.Max(dgTable.Width() - 175, 80)
                If .Item(DataGridSchema.ColumnIDs.ColumnName.ToString).Width < 80 Then
                    .Item(DataGridSchema.ColumnIDs.ColumnName.ToString).Width = 80
                End If
            End With
        End If
    End Sub

    Private Sub dgTable_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgTable.Resize
        Try
            ' Any exception while resizing is swallowed, so column sizing cannot break the
            ' control's layout.
            pSizeCols()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub dgTable_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles dgTable.DataError
        ' Grid data errors are logged instead of being thrown to the user.
        e.ThrowException = False
        LogError(e.Exception)
    End Sub

#End Region


End Class
