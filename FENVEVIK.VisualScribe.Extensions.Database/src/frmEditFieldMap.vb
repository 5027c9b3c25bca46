' A modal dialog lets the user link columns of a left-hand set of tables to columns of a
' right-hand set, and shows each link as a line between two table display controls. bEditMap loads
' both table sets and the existing map, prunes map entries whose columns are gone, and shows the
' dialog. The user adds links by dragging a column onto the other table, removes them with delete,
' clears them all, or matches them by column name. Each of these handlers changes the shared map
' or the selected column and then invalidates the panel, whose Paint handler redraws every line
' from the map.
Option Strict On
Option Explicit On 
Imports System.Drawing.Drawing2D
Partial Friend Class frmEditFieldMap
#Region " Locals "
    Private mcolColIndex(2) As Collection
    ''' <summary>
    ''' The map being edited, taken from moInfo.Map; the add, remove and clear handlers change it,
    ''' and Paint reads it.
    ''' </summary>
    Private moMap As FieldMapInfo.FieldMapList
    'keep a record of the last clicked column
    Private moSelectedCol As DataColumn
    'True when dragging is occurring
    Private mbDragging As Boolean = False
    'True if only one match
    Private mbSingleOnly As Boolean = False
    ''' <summary>
    ''' Holds the left and right table sets that map items are resolved against, both when painting
    ''' and when deleting.
    ''' </summary>
    Private moInfo As FieldMapInfo
#End Region

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Returns True only when the dialog closes with an OK result; the tables must be loaded into
    ''' the controls before the dialog is shown so that lines can be placed.
    ''' </summary>
    Public Function bEditMap(ByVal vfrmParent As Form, ByVal voInfo As FieldMapInfo, _
    ByVal vbSingleOnly As Boolean, _
    ByVal vsTitle As String) As Boolean

        moInfo = voInfo
        mbSingleOnly = vbSingleOnly
        'Initialise the table display objects
        pInitTableControl(ucTableL, moInfo.LTables)
        pInitTableControl(ucTableR, moInfo.RTables)
        ' The map is pruned before the dialog opens, so any entry whose column is missing from
        ' either table set is dropped.
        moMap = moInfo.Map
        'Remove any columns that are not in the tables
        moMap.RemoveInvalidColumns(moInfo.LTables, moInfo.RTables)
        Me.Text = vsTitle
        If Me.ShowDialog(vfrmParent) = Windows.Forms.DialogResult.OK Then
            bEditMap = True
        Else
            bEditMap = False
        End If
    End Function

    ''' <summary>
    ''' A single table goes into Table, and several go into Tables; cmdMatch relies on this,
    ''' treating a Nothing Table as meaning Tables was used. The width is set after the content so
    ''' pResize centres the control on its real size.
    ''' </summary>
    Private Sub pInitTableControl(ByVal ucTab As ucDisplayTable, ByVal voDataSet As DataSet)
        If voDataSet.Tables.Count = 1 Then
            ucTab.Table = voDataSet.Tables.Item(0)
        Else
            ucTab.Tables = voDataSet
        End If
        ucTab.Width = ucTab.PreferredWidth
    End Sub

    ' draws the match objects
    Private Sub pnlTables_Paint(ByVal sender As System.Object, _
            ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlTables.Paint
        Dim colLHSCol As DataColumn, colRHSCol As DataColumn, colpen As Drawing.Pen
        Dim ptLeftEnd As Point, ptRightEnd As Point

        'Draw lines betwen the selected columns.
        Dim penBlack As New Pen(SystemColors.ControlText)
        Dim penGrey As New Pen(SystemColors.ControlDark)
        Dim oMapItem As FieldMapInfo.FieldMapItem

        Const ENDSIZE As Integer = 5
        Try

            ' Only items whose two columns both resolve in the current tables get a line; an item
            ' with a missing side is skipped rather than drawn.
            If Not (moMap Is Nothing) Then
                For Each oMapItem In moMap
                    colLHSCol = oMapItem.GetColumn(True, moInfo.LTables)
                    colRHSCol = oMapItem.GetColumn(False, moInfo.RTables)

                    If Not colLHSCol Is Nothing And Not colRHSCol Is Nothing Then
                        'Find the point on each side of the column.
                        ptLeftEnd = New Point(ucTableL.Width, ucTableL.GetVerticalPosition(colLHSCol))
                        ' The left end sits on the right edge of the left control and the right
                        ' end on the left edge (x = 0) of the right control, both in each
                        ' control's own coordinates.
                        ptRightEnd = New Point(0, ucTableR.GetVerticalPosition(colRHSCol))
                        ' Adjust for the tables' positions
                        ptLeftEnd.Offset(ucTableL.Left, ucTableL.Top)
                        ' Offsetting by each control's Left and Top converts both points to panel
                        ' coordinates.
                        ptRightEnd.Offset(ucTableR.Left, ucTableR.Top)
                        'Decide whether it is a selected column.
                        colpen = CType(IIf(colLHSCol Is moSelectedCol Or colRHSCol Is moSelectedCol, _
                            penGrey, penBlack), Pen)
                        ' A link touching the last clicked or dropped column gets the grey pen,
                        ' and all other links are drawn black.
                        e.Graphics.SmoothingMode = SmoothingMode.AntiAlias
                        e.Graphics.DrawLine(colpen, ptLeftEnd, ptRightEnd)

                        'Draw the endpoints
                        Using brEnd As New SolidBrush(colpen.Color)
                            ' With ENDSIZE 5, (5 + 1) \ 2 is 3, so the dot covers X-3 to X+2 and
                            ' sits about centred on the line end.
                            e.Graphics.FillEllipse(brEnd, ptLeftEnd.X - ((ENDSIZE + 1) \ 2), ptLeftEnd.Y - ((ENDSIZE + 1) \ 2), ENDSIZE, ENDSIZE)
                            e.Graphics.FillEllipse(brEnd, ptRightEnd.X - ((ENDSIZE + 1) \ 2), ptRightEnd.Y - ((ENDSIZE + 1) \ 2), ENDSIZE, ENDSIZE)
                        End Using

                    End If
                Next
            End If
        Catch ex As Exception
            ShowError(ex, "")
        Finally
            ' The pens are created outside a Using block, so they are disposed here even when
            ' drawing fails.
            penBlack.Dispose()
            penGrey.Dispose()
        End Try
    End Sub

    Private Sub ucTable_evVerticalPositionsChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ucTableL.evVerticalPositionsChanged, ucTableR.evVerticalPositionsChanged
        Try
            ' Repainting is suppressed while a table is being resized; evEndResizing clears the
            ' flag and repaints once.
            If mbDragging = False Then pnlTables.Invalidate(False)
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    Private Sub ucTable_evBeginResizing(ByVal sender As Object, ByVal e As System.EventArgs) Handles ucTableR.evBeginResizing, ucTableL.evBeginResizing
        mbDragging = True
    End Sub

    Private Sub ucTable_evEndResizing(ByVal sender As Object, ByVal e As System.EventArgs) Handles ucTableR.evEndResizing, ucTableL.evEndResizing
        mbDragging = False
        Try
            pnlTables.Invalidate(False)
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' ToColumn belongs to the control that raised the event and Column to the opposite table, so
    ''' the two are swapped to keep the left-hand column first.
    ''' </summary>
    Private Sub ucTable_evDragDrop(ByVal sender As Object, ByVal e As ucDisplayTable.DualColumnEventArgs) Handles ucTableL.evDragDrop, ucTableR.evDragDrop
        Try
            Dim colLHSCol As DataColumn
            Dim colRHSCol As DataColumn
            If sender Is ucTableL Then
                colLHSCol = CType(e.ToColumn, WhereClauseInfo.ColumnInfoSingle).Column
                colRHSCol = CType(e.Column, WhereClauseInfo.ColumnInfoSingle).Column
            Else
                colLHSCol = CType(e.Column, WhereClauseInfo.ColumnInfoSingle).Column
                colRHSCol = CType(e.ToColumn, WhereClauseInfo.ColumnInfoSingle).Column
            End If
            ' In single-match mode any earlier link is discarded, so the map never holds more than
            ' the newly dropped one.
            If mbSingleOnly Then moMap.Clear()

            Dim oItem As New FieldMapInfo.FieldMapItem(New FieldMapInfo.FieldMapColumn(colLHSCol), _
                    New FieldMapInfo.FieldMapColumn(colRHSCol))
            moMap.Add(oItem)


            ' The drop target becomes the selected column, so the new link is drawn grey.
            moSelectedCol = CType(e.ToColumn, WhereClauseInfo.ColumnInfoSingle).Column
            pnlTables.Invalidate(False)
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' The map is synchronised before the dialog closes, so bEditMap's caller sees the updated
        ' state on an OK result.
        moMap.SynchroniseXML()
    End Sub

    Private Sub ucTable_evDelete(ByVal sender As Object, ByVal e As ucDisplayTable.ColumnEventArgs) Handles ucTableL.evDelete, ucTableR.evDelete
        ' Matches are gathered first and removed afterwards, because removing them inside the
        ' first loop would change the collection being enumerated.
        Dim colMatchesToDelete As New Collection
        Dim oMatch As FieldMapInfo.FieldMapItem
        Try

            'Find the relationships
            For Each oMatch In moMap
                Dim oCol As WhereClauseInfo.ColumnInfoSingle = CType(e.Column, WhereClauseInfo.ColumnInfoSingle)
                ' A link is removed only when its column on the sender's side is the deleted
                ' column; a same-named column on the other side is left alone.
                If (sender Is ucTableL And _
                    (oMatch.GetColumn(True, moInfo.LTables()) Is oCol.Column)) _
                    Or _
                    (sender Is ucTableR And _
                   (oMatch.GetColumn(False, moInfo.RTables()) Is oCol.Column)) Then
                    colMatchesToDelete.Add(oMatch)
                End If
            Next


            For Each oMatch In colMatchesToDelete
                moMap.Remove(oMatch)
                pnlTables.Invalidate(False)
            Next
        Catch ex As Exception
            ShowError(ex, "")
        End Try

    End Sub

    Private Sub ucTable_evClick(ByVal sender As Object, ByVal e As ucDisplayTable.ColumnEventArgs) Handles ucTableR.evClick, ucTableL.evClick
        moSelectedCol = CType(e.Column, WhereClauseInfo.ColumnInfoSingle).Column
        pnlTables.Invalidate(False)
    End Sub

    ''' <summary>
    ''' Sets the help source and places the tables before the form is first shown.
    ''' </summary>
    Private Sub frmEditFieldMap_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.HelpProvider1.HelpNamespace = DalnoRexHelpFile()
        Call pResize()
    End Sub

    Private Sub Controls_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlTables.Resize
        pResize()
    End Sub

    ''' <summary>
    ''' Centres the right control at three quarters of the panel width and the left one at a
    ''' quarter. For example, with a panel 800 wide and a control 200 wide, the right control's Left
    ''' is 600 - 100 = 500 and the left control's is 200 - 100 = 100.
    ''' </summary>
    Private Sub pResize()
        ' Errors in layout are ignored, so a resize never raises.
        On Error Resume Next
        ucTableR.Left = CInt(pnlTables.Width * (3 / 4) - (ucTableR.Width / 2))
        ucTableL.Left = CInt(pnlTables.Width * (1 / 4) - (ucTableL.Width / 2))
    End Sub

#Region " Button Handlers "
    Private Sub cmdClearAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdClearAll.Click
        Try
            moMap.Clear()
            pnlTables.Invalidate(False)
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    ' Match Up By Name - Clears all the current matches, then goes through the lhs columns and finds the rhs columns of the same name.
    Private Sub cmdMatch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdMatch.Click
        Try
            moMap.Clear()

            'Get relevant datasets
            Dim oP As DBTables.DataSetHelper

            Dim lhsDataSet As DataSet
            ' A Nothing Table means pInitTableControl loaded a whole dataset, so the dataset is
            ' read from Tables instead.
            If (ucTableL.Table Is Nothing) Then
                lhsDataSet = ucTableL.Tables
            Else
                lhsDataSet = ucTableL.Table.DataSet
            End If
            Dim rhsDataSet As DataSet
            If (ucTableR.Table Is Nothing) Then
                rhsDataSet = ucTableR.Tables
            Else
                rhsDataSet = ucTableR.Table.DataSet
            End If

            oP = New DBTables.DataSetHelper(rhsDataSet)

            For Each lhsTable As DataTable In lhsDataSet.Tables
                Dim rhsTable As DataTable
                ' With a single right-hand table, every left-hand table is matched against it;
                ' otherwise the helper picks a right-hand table for each left-hand one.
                If rhsDataSet.Tables.Count() = 1 Then
                    rhsTable = rhsDataSet.Tables(0)
                Else
                    rhsTable = oP.ResolveTable(New DBTable.DataTableHelper(lhsTable))
                End If

                ' A left-hand table with no resolved counterpart contributes no matches.
                If Not rhsTable Is Nothing Then
                    For Each lhsColumn As DataColumn In lhsTable.Columns
                        'Check if there is a matching column in the RHS
                        If rhsTable.Columns.Contains(lhsColumn.ColumnName) Then
                            Dim rhsColumn As DataColumn = rhsTable.Columns(lhsColumn.ColumnName)
                            ' A column already linked on either side is skipped, so no column gets
                            ' two links. For example, if two left-hand tables both contain ID,
                            ' only the first one enumerated is linked to the right-hand ID.
                            Dim alreadyMatched As Boolean = False
                            'Check if there is already a match
                            For Each oExistingitem As FieldMapInfo.FieldMapItem In moMap
                                If oExistingitem.LHSCol Is lhsColumn Or _
                                        oExistingitem.RHSCol Is rhsColumn Then
                                    alreadyMatched = True
                                    Exit For
                                End If
                            Next

                            If alreadyMatched = False Then
                                'Create the item
                                Dim oItem As New FieldMapInfo.FieldMapItem( _
                                    New FieldMapInfo.FieldMapColumn(lhsColumn), _
                                    New FieldMapInfo.FieldMapColumn(rhsColumn))
                                moMap.Add(oItem)
                                ' In single-match mode the search stops at the first new link; the
                                ' Finally block still repaints after this Return.
                                If mbSingleOnly Then Return
                            End If
                        End If
                    Next
                End If
            Next

        Catch ex As Exception
            ShowError(ex, "")
        Finally
            pnlTables.Invalidate(False)
        End Try

    End Sub


#End Region
End Class
