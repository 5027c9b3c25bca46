' Shows one DataTable, or every column of a DataSet, as a movable and resizable box that lists its
' columns, with primary-key columns in bold. In single-table mode an optional "*" row stands for
' all columns of the table. pShowTable or pShowTables fills the list and records a preferred
' width. GetVerticalPosition turns a column into a Y offset within the box, and
' evVerticalPositionsChanged fires on resize, move or scroll so listeners can recompute those
' offsets. Column drags carry a clsDisplayTableDragData payload between boxes and end in
' evDragDrop. Header drags move the whole box, and the drop handler must then call DroppedAt with
' the drop point.
Option Explicit On 
Imports DalnoRex
Imports FENVEVIKVisualScribe
Imports System.Data.SqlClient
Imports System.Drawing
Public Class ucDisplayTable

    ''' <summary>
    ''' Event data for one listed row, built by poColumnInfo from the row's Tag.
    ''' </summary>
    Public Class ColumnEventArgs
        Inherits EventArgs
        Private moCol As WhereClauseInfo.ColumnInfoBase
        Public Sub New(ByVal voColumn As WhereClauseInfo.ColumnInfoBase)
            moCol = voColumn
        End Sub
        Public ReadOnly Property Column() As WhereClauseInfo.ColumnInfoBase
            Get
                Return moCol
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Event data for a drop: Column is the dragged column and ToColumn is the row it was dropped
    ''' on.
    ''' </summary>
    Public Class DualColumnEventArgs
        Inherits ColumnEventArgs
        Private moOtherCol As WhereClauseInfo.ColumnInfoBase
        Public Sub New(ByVal voColumn As WhereClauseInfo.ColumnInfoBase, ByVal voToColumn As WhereClauseInfo.ColumnInfoBase)
            MyBase.New(voColumn)
            moOtherCol = voToColumn
        End Sub
        Public ReadOnly Property ToColumn() As WhereClauseInfo.ColumnInfoBase
            Get
                Return moOtherCol
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Grab point of an edge splitter, local to that splitter; (-1, -1) while no splitter button is
    ''' pressed.
    ''' </summary>
    Private moMouseDownPos As Point = New Point(-1, -1)
    Private moDragPos As Point

    Private moTable As DataTable
    ''' <summary>
    ''' Index of the list's top item when the timer last looked, used to detect scrolling.
    ''' </summary>
    Private mnCurTop As Integer
    Private mbHeaderMouseDown As Boolean
    Private mbSelected As Boolean
    Private mbShowStar As Boolean
    Private moTables As DataSet
    Private mnPreferedWidth As Integer
    ''' <summary>
    ''' Primary-key columns of the current table, keyed by column name; pShowTable rebuilds it on
    ''' every refresh.
    ''' </summary>
    Private mcolPrimary As Collection

    Public Event evVerticalPositionsChanged(ByVal sender As Object, ByVal e As EventArgs)
    Public Event evBeginResizing(ByVal sender As Object, ByVal e As EventArgs)
    Public Event evEndResizing(ByVal sender As Object, ByVal e As EventArgs)
    Public Event evDragDrop(ByVal sender As Object, ByVal e As DualColumnEventArgs)
    Public Event evDblClick(ByVal sender As Object, ByVal e As ColumnEventArgs)
    Public Event evClick(ByVal sender As Object, ByVal e As ColumnEventArgs)
    Public Event evDelete(ByVal sender As Object, ByVal e As ColumnEventArgs)
    Public Event evSelected(ByVal sender As Object, ByVal e As EventArgs)
    Public Event evBeforeTableDrag(ByVal sender As Object, ByVal e As EventArgs)
    Public Event evAfterTableDrag(ByVal sender As Object, ByVal e As EventArgs)

    Private mbStartDrag As Boolean

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' All four splitters share one press/release pair, so a single grab point serves every
        ' edge.
        AddHandler SplitterR.MouseUp, AddressOf SplitterR_MouseUp
        AddHandler SplitterR.MouseDown, AddressOf SplitterR_MouseDown
        AddHandler SplitterL.MouseUp, AddressOf SplitterR_MouseUp
        AddHandler SplitterL.MouseDown, AddressOf SplitterR_MouseDown
        AddHandler SplitterT.MouseUp, AddressOf SplitterR_MouseUp
        AddHandler SplitterT.MouseDown, AddressOf SplitterR_MouseDown
        AddHandler SplitterB.MouseUp, AddressOf SplitterR_MouseUp
        AddHandler SplitterB.MouseDown, AddressOf SplitterR_MouseDown
        AddHandler lblName.MouseMove, AddressOf lblName_MouseMove
    End Sub

    Public Property AllowSelectMulti() As Boolean
        Get
            Return lvFields.MultiSelect
        End Get
        Set(ByVal value As Boolean)
            lvFields.MultiSelect = value
        End Set
    End Property

    ''' <summary>
    ''' The header turns light blue with dark text while selected and desktop-coloured with light
    ''' text otherwise.
    ''' </summary>
    Public Property Selected() As Boolean
        Get
            Return mbSelected
        End Get
        Set(ByVal value As Boolean)
            mbSelected = value
            lblName.BackColor = CType(IIf(mbSelected, Color.LightSkyBlue, SystemColors.Desktop), Color)
            lblName.ForeColor = CType(IIf(mbSelected, SystemColors.WindowText, SystemColors.ControlLightLight), Color)
        End Set
    End Property
    Public Property ShowAllFieldsStar() As Boolean
        Get
            Return mbShowStar
        End Get
        Set(ByVal value As Boolean)
            mbShowStar = value
            pShowTable()
        End Set
    End Property
    ''' <summary>
    ''' When on, other boxes can drop a single column onto a row of this list.
    ''' </summary>
    Public Property AllowColumnDrop() As Boolean
        Get
            Return lvFields.AllowDrop
        End Get
        Set(ByVal value As Boolean)
            lvFields.AllowDrop = value
        End Set
    End Property
    Public Property Caption() As String
        Get
            Return Me.lblName.Text
        End Get
        Set(ByVal value As String)
            Me.lblName.Text = value
        End Set
    End Property


    ''' <summary>
    ''' Height of the extra "*" row, which AdjustedHeight adds or removes.
    ''' </summary>
    Private Const NODE_HEIGHT As Integer = 16
    <System.ComponentModel.Description("Sets or gets the current table being displayed (for single-table node).")> _
    Public Property Table() As DataTable
        Get
            Return moTable
        End Get
        Set(ByVal value As DataTable)
            ' Clearing moTables puts GetVerticalPosition on its single-table path.
            moTable = value
            moTables = Nothing
            pShowTable()
        End Set
    End Property

    <System.ComponentModel.Description("Sets or gets the current dataset being displayed (for multi-table mode).")> _
    Public Property Tables() As DataSet
        Get
            Return moTables
        End Get
        Set(ByVal value As DataSet)
            moTables = value
            ' Setting the star flag redraws from the table that is still set. pShowTables then
            ' clears and rebuilds the list, so that intermediate content does not remain.
            ShowAllFieldsStar = False
            moTable = Nothing
            pShowTables(moTables)
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    Public Property AdjustedHeight() As Integer
        Get
            ' With the star row shown, 16 pixels are hidden from the reported height; a Height of
            ' 200 reads back as 184.
            Return Height - IIf(ShowAllFieldsStar, NODE_HEIGHT, 0)
        End Get
        Set(ByVal value As Integer)
            Height = value + IIf(ShowAllFieldsStar, NODE_HEIGHT, 0)
        End Set
    End Property

    <System.ComponentModel.Description("Returns the height of the control which will make all fields visible")> _
    Public Function PreferredHeight() As Integer
        Dim lnTarget As Integer
        ' Assumes about 15 pixels per row plus half a row of slack, plus the space the box uses
        ' outside the list. For example, 10 items, Height 200 and a list 170 high give 157.5 + 30
        ' = 187.5, which CInt rounds to 188.
        lnTarget = CInt(CSng(15 * (lvFields.Items.Count + 0.5)) + Height - lvFields.Height)

        Return lnTarget
    End Function

    <System.ComponentModel.Description("Returns the width of the control which will make all fields visible")> _
    Public Function PreferredWidth() As Integer
        Return mnPreferedWidth
    End Function


    '======================================================
    ' pShowTable:
    ' ===========
    ' Add the set of columns to the listview (if showing for a single
    ' table node).
    '======================================================
    Private Sub pShowTable()
        Dim loPK As UniqueConstraint
        Try
            lvFields.BeginUpdate()

            Dim loFont As System.Drawing.Font = Font
            Dim loSavedFieldFont As Font = Me.lvFields.Font
            Dim loG As Graphics = lvFields.CreateGraphics
            ' The list, the preferred width and the primary-key set are rebuilt from scratch, so
            ' repeated calls do not accumulate rows.
            lvFields.Items.Clear()
            Me.mnPreferedWidth = 20
            Me.mnCurTop = 0
            mcolPrimary = New Collection
            If Not moTable Is Nothing Then

                ' Only the first unique constraint marked as primary key is used.
                For Each loConstraint As Constraint In moTable.Constraints
                    If TypeOf loConstraint Is UniqueConstraint Then
                        If CType(loConstraint, UniqueConstraint).IsPrimaryKey Then
                            loPK = CType(loConstraint, UniqueConstraint)
                            Exit For
                        End If
                    End If
                Next
                If Not loPK Is Nothing Then
                    For Each loCol As DataColumn In loPK.Columns
                        mcolPrimary.Add(loCol, loCol.ColumnName)
                    Next
                End If
                If Me.ShowAllFieldsStar Then
                    Dim loLVI As New ListViewItem("*")
                    ' Tagging the star row with the DataTable makes poColumnInfo turn it into an
                    ' all-columns entry.
                    loLVI.Tag = moTable
                    lvFields.Items.Add(loLVI)
                End If
                Caption = moTable.TableName
                Dim sz As SizeF
                sz = loG.MeasureString(Caption, lblName.Font)
                ' The preferred width starts at the caption's width, then grows to the widest
                ' column name.
                Me.mnPreferedWidth = CInt(sz.Width)

                For Each loCol As DataColumn In moTable.Columns
                    Dim loLVI As New ListViewItem(loCol.ColumnName)
                    loLVI.Tag = loCol
                    Dim loFont2 As Object
                    Try
                        ' Collection.Item throws for a missing key, so the Catch branch decides
                        ' the plain font for non-key columns.
                        loFont2 = mcolPrimary.Item(loCol.ColumnName)
                        loLVI.Font = New Font(Me.Font, FontStyle.Bold)
                    Catch ex As Exception
                        loLVI.Font = loFont
                    End Try
                    lvFields.Items.Add(loLVI)

                    sz = loG.MeasureString(loLVI.Text, loLVI.Font)
                    If Me.mnPreferedWidth < sz.Width Then
                        Me.mnPreferedWidth = CInt(sz.Width)
                    End If
                Next
            Else
                Caption = ""
            End If

            ' Adds room for a vertical scrollbar, the box's own margins outside the list, and 3
            ' pixels. For example, a widest text of 120, a scrollbar of 17, a Width of 150 and a
            ' list width of 140 give 150.
            Me.mnPreferedWidth += SystemInformation.VerticalScrollBarWidth + Me.Width - lvFields.Width + 3
            loG.Dispose()
        Catch ex As Exception
            LogAndThrow(ex)
        Finally
            lvFields.EndUpdate()
        End Try

    End Sub

    '======================================================
    ' pShowTables:
    ' ============
    ' Add the entire set of column names from the supplied dataset
    ' to the listview.
    '======================================================
    Private Sub pShowTables(ByVal voDataSet As DataSet)
        Try
            lvFields.BeginUpdate()

            Dim loFont As System.Drawing.Font = Font
            Dim loSavedFieldFont As Font = Me.lvFields.Font
            mnPreferedWidth = 20
            Dim loG As Graphics = lvFields.CreateGraphics
            lvFields.Items.Clear()
            Caption = "(All columns)"
            Dim sz As SizeF = loG.MeasureString(Caption, lblName.Font)

            If Not voDataSet Is Nothing Then
                For Each loTable As DataTable In voDataSet.Tables
                    For Each loCol As DataColumn In loTable.Columns
                        ' Rows are labelled table.column because names from different tables can
                        ' repeat.
                        Dim loLVI As New ListViewItem(loCol.Table.TableName & "." & loCol.ColumnName)
                        loLVI.Tag = loCol
                        loLVI.Font = Font
                        lvFields.Items.Add(loLVI)
                        sz = loG.MeasureString(loLVI.Text, loLVI.Font)
                        If Me.mnPreferedWidth < sz.Width Then
                            Me.mnPreferedWidth = CInt(sz.Width)
                        End If
                    Next
                Next
            End If

            Me.mnPreferedWidth += SystemInformation.VerticalScrollBarWidth + Me.Width - lvFields.Width + 3
            loG.Dispose()
        Catch ex As Exception
            LogAndThrow(ex)
        Finally
            lvFields.EndUpdate()
        End Try
    End Sub

    Private Function poColumnInfo(ByVal voTag As Object) As WhereClauseInfo.ColumnInfoBase
        ' A DataTable tag comes only from the star row; every other tag is a DataColumn.
        If TypeOf voTag Is DataTable Then
            Return New WhereClauseInfo.ColumnInfoAll(DirectCast(voTag, DataTable))
        Else
            Return New WhereClauseInfo.ColumnInfoSingle(DirectCast(voTag, DataColumn))
        End If
    End Function

    Public Function GetVerticalPosition(ByVal voCol As DataColumn) As Integer
        ' In single-table mode the star row, when shown, pushes every column down by one row.
        Dim lnIndex As Integer = CInt(IIf(ShowAllFieldsStar, 1, 0))

        If Not Table Is Nothing Then
            If voCol.Table Is Table Then
                lnIndex += voCol.Ordinal
            Else
                Throw New ApplicationException( _
                      "Column '" & voCol.ColumnName & " is not part of table '" & Table.TableName & "'")

            End If
        Else
            ' In multi-table mode the row index is the number of columns in all preceding tables
            ' plus the ordinal. For example, a first table of 3 columns and ordinal 2 in the
            ' second table give index 5.
            For Each loTable As DataTable In moTables.Tables
                If voCol.Table Is loTable Then
                    Exit For
                End If
                lnIndex += loTable.Columns.Count
            Next
            lnIndex += voCol.Ordinal
        End If

        Return GetVerticalPosition(lnIndex)
    End Function

    Public Function GetVerticalPosition(ByVal vnIndex As Integer) As Integer
        Dim lnLocalTop As Integer
        Dim lnScreenTopTemp As Integer
        Dim lnScreenTop As Integer
        Dim lnScreenBottom As Integer
        Dim loTempPoint As New Point(0, 0)
        Dim pt, pt2 As Point

        ' Both points are the screen origin seen from the list and from the box, so their Y
        ' difference is the list's top edge within the box.
        pt2 = lvFields.PointToClient(loTempPoint)
        pt = PointToClient(loTempPoint)
        lnScreenTopTemp = pt.Y - pt2.Y
        lnScreenTop = lnScreenTopTemp
        lnScreenBottom = lnScreenTopTemp + lvFields.Height

        ' Gives the middle of the row, counted from the visible top item, clamped to the list's
        ' visible span. For example, with the top at 20, rows 15 high, index 5 and top item 2, 20
        ' + 45 + 7.5 = 72.5 becomes 72. A row scrolled out of view sticks to the top or bottom
        ' edge.
        lnLocalTop = CInt(lnScreenTop + (vnIndex - lvFields.TopItem.Index) * pnItemHeight() + pnItemHeight() / 2)
        If lnLocalTop < lnScreenTop Then
            lnLocalTop = lnScreenTop
        End If
        If lnLocalTop > lnScreenBottom Then
            lnLocalTop = lnScreenBottom
        End If
        Return lnLocalTop
    End Function


    Private Function pnItemHeight() As Integer
        ' Reads TopItem, so the list must hold at least one item.
        Return lvFields.GetItemRect(lvFields.TopItem.Index).Height
    End Function


    Private Sub SplitterR_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles SplitterR.MouseMove
        If Me.moMouseDownPos.X <> -1 Then
            ' The right edge follows the mouse: the width grows by the pointer's offset from the
            ' grab point.
            Size = New Size(Me.Size.Width + e.X - Me.moMouseDownPos.X, Me.Size.Height)
        End If
    End Sub


    Private Sub SplitterL_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles SplitterL.MouseMove
        If moMouseDownPos.X <> -1 Then
            ' The left edge moves by the same offset that the width shrinks by, so the right edge
            ' stays put. For example, pressing at X=3 and moving to X=8 moves the box 5 right and
            ' narrows it by 5.
            Size = New Size(Size.Width - (e.X - moMouseDownPos.X), Size.Height)
            Location = New Point(Location.X + (e.X - moMouseDownPos.X), Location.Y)
        End If

    End Sub

    Private Sub SplitterT_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles SplitterT.MouseMove
        If moMouseDownPos.X <> -1 Then
            ' As with the left edge, the top moves while the bottom stays fixed.
            Size = New Size(Size.Width, Size.Height - (e.Y - moMouseDownPos.Y))
            Location = New Point(Location.X, Location.Y + (e.Y - moMouseDownPos.Y))
        End If
    End Sub

    Private Sub SplitterB_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles SplitterB.MouseMove
        If moMouseDownPos.X <> -1 Then
            Size = New Size(Size.Width, Size.Height + e.Y - moMouseDownPos.Y)
        End If
    End Sub

    Protected Overrides Sub OnResize(ByVal e As EventArgs)
        MyBase.OnResize(e)
        ' Row positions within the parent shift whenever the box changes size or place, so
        ' listeners are told to recompute them.
        RaiseEvent evVerticalPositionsChanged(Me, e)
    End Sub

    Protected Overrides Sub OnLocationChanged(ByVal e As EventArgs)
        MyBase.OnLocationChanged(e)
        RaiseEvent evVerticalPositionsChanged(Me, e)
    End Sub

    Private Sub lvFields_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvFields.MouseDown
        ' Converts the list's mouse position into this control's client coordinates and raises it
        ' as the control's own MouseDown.
        Dim pt As Point = PointToClient(lvFields.PointToScreen(New Point(e.X, e.Y)))

        OnMouseDown(New MouseEventArgs(e.Button, e.Clicks, pt.X, pt.Y, e.Delta))
    End Sub

    Private Sub lvFields_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles lvFields.ItemDrag

        Try
            If e.Button = MouseButtons.Left Then
                pStartDrag()
            End If
        Catch ex As Exception
            ShowError(ex, "")
        End Try

    End Sub


    Private Sub pStartDrag()
        ' The flag is cleared before starting so the timer tick does not start the same drag
        ' again.
        mbStartDrag = False
        Application.DoEvents()
        If lvFields.SelectedItems.Count > 0 Then
            ' The payload records this control as sender so pbDragOK can reject drops back onto
            ' the same box.
            Dim loInfo As New clsDisplayTableDragData(Me)

            For Each loItem As ListViewItem In lvFields.SelectedItems
                Dim loColInfo As WhereClauseInfo.ColumnInfoBase = poColumnInfo(loItem.Tag)
                loInfo.DragColumns.Add(loColInfo)
                pLog(loColInfo.EditFieldString)
            Next
            pLog("Dragged: " & loInfo.DragColumns.Count)
            lvFields.DoDragDrop(loInfo, DragDropEffects.Copy Or DragDropEffects.Link)

        End If
    End Sub

    Private Sub pLog(ByVal vsMessage As String)
    End Sub
    Private Sub lvFields_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lvFields.DragEnter
        Try
            If pbDragOK(e) Then
                ' Link is the effect offered when a single column from another box enters.
                e.Effect = DragDropEffects.Link
                pSelectRow(e.X, e.Y)
            End If
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub


    ''' <summary>
    ''' Drag coordinates are in screen space. The row under the pointer is selected so the drop
    ''' handler can read its target from the selection, and the refresh shows that row during the
    ''' drag.
    ''' </summary>
    Private Sub pSelectRow(ByVal x As Integer, ByVal y As Integer)
        Dim loItem As ListViewItem
        With lvFields.PointToClient(New Point(x, y))
            loItem = lvFields.GetItemAt(.X, .Y)
        End With
        If Not loItem Is Nothing Then
            lvFields.SelectedItems.Clear()
            loItem.Selected = True
            lvFields.Refresh()
            Application.DoEvents()
        End If
    End Sub

    Private Function pbDragOK(ByVal e As DragEventArgs) As Boolean
        If e.Data.GetDataPresent(GetType(clsDisplayTableDragData)) Then
            Dim loInfo As clsDisplayTableDragData
            loInfo = CType(e.Data.GetData(GetType(clsDisplayTableDragData)), clsDisplayTableDragData)

            ' A drop is accepted only from a different sender and only when it carries exactly one
            ' column.
            If Not loInfo.Sender Is Me Then

                Return (loInfo.DragColumns.Count = 1)
            End If
        End If

        Return False
    End Function




    Private Sub lvFields_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lvFields.DragOver
        Try
            If pbDragOK(e) Then
                pSelectRow(e.X, e.Y)
            End If
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    Private Sub lvFields_DragDrop(ByVal sender As Object, ByVal e As DragEventArgs) Handles lvFields.DragDrop
        Try
            If pbDragOK(e) Then
                ' The target is the row that pSelectRow selected while the pointer moved over the
                ' list.
                If lvFields.SelectedItems.Count = 1 Then
                    Dim loInfo As clsDisplayTableDragData = _
                         CType(e.Data.GetData(GetType(clsDisplayTableDragData)), clsDisplayTableDragData)
                    If loInfo.DragColumns.Count <> 1 Then
                        Throw New ApplicationException("Only one column can be dragged here")
                    End If
                    Dim loToInfo As WhereClauseInfo.ColumnInfoBase = _
                          poColumnInfo(lvFields.SelectedItems(0).Tag)
                    For Each loInfoCol As WhereClauseInfo.ColumnInfoBase In loInfo.DragColumns
                        RaiseEvent evDragDrop(Me, New DualColumnEventArgs(loInfoCol, loToInfo))
                    Next
                End If

            End If
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    Private Sub lvFields_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvFields.SelectedIndexChanged
        Try
            If lvFields.SelectedItems.Count <> 0 Then
                ' Only the first selected item is reported, even when several are selected.
                RaiseEvent evClick(Me, New ColumnEventArgs(poColumnInfo(lvFields.SelectedItems(0).Tag)))
            End If
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    Private Sub lvFields_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvFields.DoubleClick
        Try
            If lvFields.SelectedItems.Count <> 0 Then
                RaiseEvent evDblClick(Me, New ColumnEventArgs(poColumnInfo(lvFields.SelectedItems(0).Tag)))
            End If
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    Private Sub lvFields_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles lvFields.KeyDown
        Try
            ' Delete raises evDelete for the first selected item and leaves removing the row to
            ' the listener.
            If e.KeyCode = Keys.Delete Then
                If lvFields.SelectedItems.Count <> 0 Then
                    RaiseEvent evDelete(Me, New ColumnEventArgs(poColumnInfo(lvFields.SelectedItems(0).Tag)))
                End If
            End If
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    Private Sub tmrTop_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrTop.Tick
        Try
            ' Scrolling the list raises no event here, so the timer polls the top item and reports
            ' a change of index as a change in row positions.
            If Not lvFields.TopItem Is Nothing Then
                If mnCurTop <> lvFields.TopItem.Index Then
                    mnCurTop = lvFields.TopItem.Index
                    RaiseEvent evVerticalPositionsChanged(Me, e)
                End If
            End If
            If mbStartDrag Then
                pStartDrag()
            End If
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' The four edge splitters share these: the press point is kept while the button is down, and
    ''' an X of -1 marks no edge drag.
    ''' </summary>
    Private Sub SplitterR_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
        moMouseDownPos = New Point(e.X, e.Y)
    End Sub

    Private Sub SplitterR_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)
        moMouseDownPos = New Point(-1, -1)
    End Sub

    ''' <summary>
    ''' Moving the mouse with the header pressed drags the whole box. The grab point is kept in
    ''' screen coordinates, as DroppedAt receives the drop point.
    ''' </summary>
    Private Sub lblName_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs)
        If mbHeaderMouseDown AndAlso e.Button = MouseButtons.Left Then
            ' Disarming before DoDragDrop, which blocks until the drop ends, makes each press
            ' start at most one drag.
            mbHeaderMouseDown = False
            moDragPos = lblName.PointToScreen(New Point(e.X, e.Y))
            RaiseEvent evBeforeTableDrag(Me, EventArgs.Empty)
            Try
                DoDragDrop(Me, DragDropEffects.Move)
            Finally
                ' The after-drag event is raised even when the drag throws, keeping it paired with
                ' evBeforeTableDrag.
                RaiseEvent evAfterTableDrag(Me, EventArgs.Empty)
            End Try
        End If
    End Sub

    Private Sub lblName_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles lblName.MouseDown
        ' Errors raised by evSelected handlers or while forwarding the click are ignored, so the
        ' header drag is still armed.
        On Error Resume Next
        RaiseEvent evSelected(Me, EventArgs.Empty)
        Dim pt As Point = PointToClient(lblName.PointToScreen(New Point(e.X, e.Y)))
        MyBase.OnMouseDown(New MouseEventArgs(e.Button, e.Clicks, pt.X, pt.Y, e.Delta))
        ' Arms a header drag, which lblName_MouseMove starts and lblName_MouseUp cancels.
        mbHeaderMouseDown = True

    End Sub

    Public Function DroppedAt(ByVal voAtPoint As Point)
        ' Nothing for a Point is (0,0), so after a move the cleared grab point makes further calls
        ' do nothing.
        If Not Me.moDragPos.Equals(Nothing) Then
            ' The box moves by the offset between the grab point and the drop point. For example,
            ' Location (100,50), grab (300,200) and drop (340,260) give (140,110).
            Me.Location = New Point(Me.Location.X - moDragPos.X + voAtPoint.X, Me.Location.Y - moDragPos.Y + voAtPoint.Y)
            moDragPos = Nothing
        End If
    End Function

    Private Sub lblName_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles lblName.MouseUp
        mbHeaderMouseDown = False
    End Sub

    Private Sub ucDisplayTable_Enter(ByVal sender As Object, ByVal e As System.EventArgs)
        On Error Resume Next
        RaiseEvent evSelected(Me, EventArgs.Empty)
    End Sub

    Private Sub lvFields_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvFields.Resize
        ' Keeps the single column as wide as the list's client area.
        Me.ColumnHeader1.Width = Me.lvFields.ClientRectangle.Width
    End Sub

    Private Sub ucDisplayTable_Resize(ByVal sender As Object, ByVal e As System.EventArgs)
        On Error Resume Next
        Dim lbTemp As Boolean = lvFields.Scrollable

        ' Turning Scrolling off and back to its earlier value makes the list view apply its
        ' scrolling setting again at the new size.
        lvFields.Scrollable = False
        lvFields.Scrollable = lbTemp
    End Sub

End Class
