' Shows one ucDisplayTable control for each DataTable of a TablesSelectionWithFKs and draws the
' foreign-key constraints between them as connector arrows over a gradient background. Init binds
' the table and foreign-key collections, and their add and remove events keep the child controls
' and mcolCntrols, keyed by DataTable, in step. Events from the child controls are relayed:
' selections update moSelectedTable and moLastObjectSelected, column drags between tables create
' or extend constraints, and clicks, double-clicks and Delete presses on tables or arrows come out
' as this control's own events. Positions can be saved to and restored from a
' TablesPositionDictionary, and pRepositionTables shifts all tables together to a fixed margin.
' IgnoreEvents and AnswerEvents bracket batches of moves.
#Region "Imports"

Imports System.Data.Common
Imports FENVEVIK.VisualScribe.Extensions.Database.TableList
Imports FENVEVIK.VisualScribe.Utility

#End Region

Friend Class ucTablesLayout
    Inherits System.Windows.Forms.UserControl

#Region " Data Members "

    ''' <summary>
    ''' Source of the tables and foreign keys; only Init assigns it.
    ''' </summary>
    Private moTableList As TablesSelectionWithFKs
    Private moDb As System.Data.Common.DbConnection

    ''' <summary>
    ''' Declared WithEvents so the TableAdded and TableRemoved handlers below fire once Init assigns
    ''' it; it is Nothing until then.
    ''' </summary>
    Private WithEvents moTables As TablesCollection
    ''' <summary>
    ''' Maps each DataTable (the key) to the ucDisplayTable showing it. Every enumeration here reads
    ''' the control from DictionaryEntry.Value, and a table with no entry counts as not shown in the
    ''' layout.
    ''' </summary>
    Private mcolCntrols As New Utility.LookupDictionary
    ''' <summary>
    ''' Declared WithEvents for the ForeignKeyAdded and ForeignKeyRemoved handlers; OnPaint and
    ''' OnMouseDown walk it to draw the arrows and hit-test them.
    ''' </summary>
    Private WithEvents moFKeys As FKContraintsCollection

    Private moSelectedTable As DataTable
    Private moSelectedFK As ForeignKeyConstraint
    ''' <summary>
    ''' Holds whichever of moSelectedTable or moSelectedFK was chosen most recently, or Nothing. The
    ''' Delete handling compares against it to choose between a table delete and an FK delete.
    ''' </summary>
    Private moLastObjectSelected As Object

    ''' <summary>
    ''' These three flags are copied into a ucDisplayTable only when pAddTable creates it, so
    ''' changing them later leaves existing tables as they are. AllowColumnDrop is the exception,
    ''' because ucTable_evAfterTableDrag applies it again.
    ''' </summary>
    Private mbAllowColumnDrop As Boolean = False
    Private mbShowAllColsStar As Boolean = False
    Private mbAllowSelectMulti As Boolean = False

    ''' <summary>
    ''' While True, selection events from child tables are ignored and the two-argument MoveTable
    ''' skips repositioning; see IgnoreEvents and AnswerEvents.
    ''' </summary>
    Private mbRefreshing As Boolean = False

#End Region

#Region " Events "

    ' Indicates when the selected table has been changed
    Public Event evSelectedTableChanged(ByVal sender As Object, ByVal e As EventArgs)
    ' Indicates when the selected FK has been changed
    Public Event evSelectedFKChanged(ByVal sender As Object, ByVal e As EventArgs)

    ' Occurs when the user double-clicks on an FK arrow
    Public Event evFKDoubleClick(ByVal sender As Object, ByVal e As FKEventArgs)

    ' Occurs when the FK arrow is right-clicked
    Public Event evFKPopupMenu(ByVal sender As Object, ByVal e As MouseEventArgs)

    ' Occurs when the user right-clicks on a table title bar
    Public Event evTablePopupMenu(ByVal sender As Object, ByVal e As MouseEventArgs)

    ' Occurs when the user presses the Delete key when the title bar is selected
    Public Event evTableDeletePress(ByVal sender As Object, ByVal e As EventArgs)

    ' Occurs when the user double-clicks on a column
    Public Event evColumnDoubleClick(ByVal sender As Object, ByVal e As ucDisplayTable.ColumnEventArgs)

    ' Occurs when the user presses the Delete key when the FK is selected
    Public Event evFKDeletePress(ByVal sender As Object, ByVal e As EventArgs)

#End Region

#Region " Constructor "

    Public Sub New()

        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#End Region

#Region " Raise Events "

    ''' <summary>
    ''' Each On... method below only raises its matching event with this control as sender, so a
    ''' derived control can override one to intercept or extend that notification.
    ''' </summary>
    Protected Overridable Sub OnFKPopupMenu(ByVal e As MouseEventArgs)
        RaiseEvent evFKPopupMenu(Me, e)
    End Sub

    Protected Overridable Sub OnFKDeletePress(ByVal e As FKEventArgs)
        RaiseEvent evFKDeletePress(Me, e)
    End Sub

    Protected Overridable Sub OnColumnDoubleClick(ByVal e As ucDisplayTable.ColumnEventArgs)
        RaiseEvent evColumnDoubleClick(Me, e)
    End Sub

    Protected Overridable Sub OnTablePopupMenu(ByVal e As MouseEventArgs)
        RaiseEvent evTablePopupMenu(Me, e)
    End Sub

    Protected Overridable Sub OnSelectedTableChanged()
        RaiseEvent evSelectedTableChanged(Me, EventArgs.Empty)
    End Sub

    Protected Overridable Sub OnFKDoubleClick(ByVal e As FKEventArgs)
        RaiseEvent evFKDoubleClick(Me, e)
    End Sub

    Protected Overridable Sub OnSelectedFKChanged()
        RaiseEvent evSelectedFKChanged(Me, EventArgs.Empty)
    End Sub

    Protected Overridable Sub OnTableDeletePress()
        RaiseEvent evTableDeletePress(Me, EventArgs.Empty)
    End Sub

#End Region

#Region " Properties "

    Public Property ShowAllFieldsStar() As Boolean
        Get
            Return mbShowAllColsStar
        End Get
        Set(ByVal Value As Boolean)
            mbShowAllColsStar = Value
        End Set
    End Property

    Public Property AllowColumnDrop() As Boolean
        Get
            Return mbAllowColumnDrop
        End Get
        Set(ByVal Value As Boolean)
            mbAllowColumnDrop = Value
        End Set
    End Property

    ''' <summary>
    ''' pAddTable forces AllowSelectMulti to True while it adds the control and then applies this
    ''' value, so this is the setting each new table ends with.
    ''' </summary>
    Public Property AllowColumnSelectMulti() As Boolean
        Get
            Return mbAllowSelectMulti
        End Get
        Set(ByVal Value As Boolean)
            mbAllowSelectMulti = Value
        End Set
    End Property

#End Region

#Region " Public Methods "

    ''' <summary>
    ''' Selects the control for voTable through pSelectTable, which raises evSelectedTableChanged.
    ''' If voTable has no control in mcolCntrols, the lookup or cast fails and the Catch silently
    ''' skips the selection.
    ''' </summary>
    Public Sub SelectTable(ByVal voTable As DataTable)

        Dim ucTable As ucDisplayTable

        Try

            ucTable = CType(mcolCntrols.Item(voTable), ucDisplayTable)
            pSelectTable(ucTable)

        Catch ex As Exception
            'it's not showing in the layout (IBuf Editing case), so don't select it
        End Try

    End Sub

    ''' <summary>
    ''' Unlike SelectTable and MoveTable, the lookup here is not wrapped in Try; a Nothing result is
    ''' skipped.
    ''' </summary>
    Public Sub RefreshTable(ByVal voTable As DataTable)

        Dim ucTable As ucDisplayTable
        ucTable = CType(mcolCntrols.Item(voTable), ucDisplayTable)
        If Not ucTable Is Nothing Then
            ucTable.Table = voTable
        End If
    End Sub

    ''' <summary>
    ''' Starts a batch: with mbRefreshing set, selection events from child tables are dropped and
    ''' MoveTable(table, point) does not reposition after each move. Pair every call with
    ''' AnswerEvents.
    ''' </summary>
    Public Sub IgnoreEvents()
        mbRefreshing = True
    End Sub

    ''' <summary>
    ''' Ends the batch and runs pRepositionTables once, so all moves made during the batch are
    ''' shifted together.
    ''' </summary>
    Public Sub AnswerEvents()
        mbRefreshing = False
        pRepositionTables()
    End Sub

    Public Function SelectedTable() As DataTable
        Return moSelectedTable
    End Function

    Public Function SelectedForeignKey() As ForeignKeyConstraint
        Return moSelectedFK
    End Function

    Public Function LastSelectedItem() As Object
        Return moLastObjectSelected
    End Function

    ''' <summary>
    ''' Only stored and returned; nothing in this control reads it.
    ''' </summary>
    Public Property Database() As Common.DbConnection
        Get
            Return moDb
        End Get
        Set(ByVal Value As Common.DbConnection)
            moDb = Value
        End Set
    End Property

    ''' <summary>
    ''' Must run before relationships can show. Assigning moTables and moFKeys attaches the
    ''' WithEvents handlers, so later additions and removals are mirrored, and the loop creates a
    ''' control for every table already present. Until then moFKeys is Nothing and painting draws no
    ''' arrows.
    ''' </summary>
    Public Sub Init(ByVal voTables As TablesSelectionWithFKs)

        Dim moTable As DataTable

        moTableList = voTables
        moTables = moTableList.Tables
        moFKeys = moTableList.ForeignKeys

        For Each moTable In moTableList.Tables()
            pAddTable(moTable)
        Next

    End Sub

    ''' <summary>
    ''' Places a table with explicit bounds. AdjustedHeight gets the same height because
    ''' SavePositionData records that value. Repositioning runs whatever mbRefreshing is, and
    ''' Refresh then repaints at once so the arrows follow the table. A table without a control is
    ''' ignored.
    ''' </summary>
    Public Sub MoveTable(ByVal voTable As DataTable, ByVal voLocation As Point, ByVal voSize As Size)

        Dim ucTable As ucDisplayTable

        Try

            ucTable = CType(mcolCntrols.Item(voTable), ucDisplayTable)

        Catch
        End Try

        If Not ucTable Is Nothing Then

            ucTable.Location = voLocation
            ucTable.Size = voSize
            ucTable.AdjustedHeight = voSize.Height

            pRepositionTables()

            Refresh()

        End If

    End Sub

    ''' <summary>
    ''' Moves a table and keeps its size. During an IgnoreEvents batch the repositioning waits for
    ''' AnswerEvents, but the control is still repainted on each call.
    ''' </summary>
    Public Sub MoveTable(ByVal voTable As DataTable, ByVal voLocation As Point)

        Dim ucTable As ucDisplayTable

        Try

            ucTable = CType(mcolCntrols.Item(voTable), ucDisplayTable)

        Catch
        End Try

        If Not ucTable Is Nothing Then

            ucTable.Location = voLocation
            If Not mbRefreshing Then
                pRepositionTables()
            End If
            Refresh()

        End If

    End Sub

    ''' <summary>
    ''' Finds the rightmost edge among all table controls and returns a point 40 pixels beyond it at
    ''' the top margin. Example: tables spanning 10–210 and 250–400 give (440, 8); with no tables
    ''' the result is (40, 8).
    ''' </summary>
    Public Function GetNextFreeTablePos() As Point

        Dim lnRight As Integer = 0
        Dim lvEntry As DictionaryEntry
        Dim ucTable As ucDisplayTable

        For Each lvEntry In mcolCntrols
            ucTable = CType(lvEntry.Value, ucDisplayTable)
            If lnRight < ucTable.Left + ucTable.Width Then lnRight = ucTable.Left + ucTable.Width
        Next

        GetNextFreeTablePos = New Point(lnRight + 40, 8)

    End Function

    ''' <summary>
    ''' Returns (0, 0) when voTable has no control.
    ''' </summary>
    Public Function GetTableLocation(ByVal voTable As DataTable) As Point

        Dim ucTable As ucDisplayTable = Nothing

        Try

            ucTable = CType(mcolCntrols.Item(voTable), ucDisplayTable)

        Catch
        End Try

        If Not ucTable Is Nothing Then
            Return ucTable.Location
        Else
            Return New Point(0, 0)
        End If

    End Function

    ''' <summary>
    ''' Replaces the dictionary's contents with one rectangle for each shown table, stored under its
    ''' TableName. The saved height is AdjustedHeight rather than the control's current Height,
    ''' which is the value MoveTable and RestorePosition set from a stored size.
    ''' </summary>
    Public Sub SavePositionData(ByVal voPosition As DBTablesInfo.TablesPositionDictionary)

        Dim lvEntry As DictionaryEntry
        Dim ucTable As ucDisplayTable
        Dim lcRect As Rectangle

        voPosition.Clear()

        For Each lvEntry In mcolCntrols
            ucTable = CType(lvEntry.Value, ucDisplayTable)
            lcRect = New Rectangle(ucTable.Left, ucTable.Top, ucTable.Width, ucTable.AdjustedHeight)
            voPosition.Add(lcRect, ucTable.Table.TableName)
        Next

    End Sub

    ''' <summary>
    ''' Looks up a saved rectangle by table name and returns its location, or (-1, -1) when there is
    ''' none. RestorePosition treats an X of -1 as having no saved position, so a stored X of -1
    ''' reads the same as a missing entry.
    ''' </summary>
    Public Shared Function TablePosition(ByVal vsTableName As String, ByVal vcolPosition As DBTablesInfo.TablesPositionDictionary) As Point

        Dim lvItem As Object

        lvItem = vcolPosition.Item(vsTableName)

        If lvItem Is Nothing Then
            Return New Point(-1, -1)
        Else
            Return CType(lvItem, Rectangle).Location
        End If

    End Function

    ''' <summary>
    ''' Returns the saved size, or (-1, -1) when the entry is missing or its width is below 1. A
    ''' zero-width record therefore falls back to the preferred size in RestorePosition. Example: a
    ''' stored rectangle 0 wide and 120 high yields (-1, -1).
    ''' </summary>
    Public Shared Function TableSize(ByVal vsTableName As String, ByVal vcolPosition As DBTablesInfo.TablesPositionDictionary) As Size

        Dim lvItem As Object
        Dim lrRect As Rectangle

        lvItem = vcolPosition.Item(vsTableName)

        If lvItem Is Nothing OrElse CType(lvItem, Rectangle).Size.Width < 1 Then
            Return New Size(-1, -1)
        Else
            Return CType(lvItem, Rectangle).Size
        End If

    End Function

    ''' <summary>
    ''' Applies saved positions to tables found by name; tables without an entry keep their current
    ''' place. A table with a location but no usable size gets its preferred size; otherwise both
    ''' Size and AdjustedHeight take the stored values. All tables are repositioned once at the end.
    ''' </summary>
    Public Sub RestorePosition(ByVal voPositions As DBTablesInfo.TablesPositionDictionary)

        Dim lvEntry As DictionaryEntry
        Dim ucTable As ucDisplayTable
        Dim lcLoc As Point
        Dim lcSize As Size

        For Each lvEntry In mcolCntrols

            ucTable = CType(lvEntry.Value, ucDisplayTable)

            lcLoc = TablePosition(ucTable.Table.TableName, voPositions)

            If lcLoc.X <> -1 Then
                ucTable.Location = lcLoc

                lcSize = TableSize(ucTable.Table.TableName, voPositions)

                If lcSize.Width = -1 Then
                    ucTable.Size = New Size(ucTable.PreferredWidth, ucTable.PreferredHeight)
                Else
                    ucTable.Size = lcSize
                    ucTable.AdjustedHeight = lcSize.Height

                End If

            End If

        Next

        pRepositionTables()

    End Sub

#End Region

#Region " Private Methods + Functions "

    ''' <summary>
    ''' Creates and wires the control for one table. The control joins Controls before its size is
    ''' set from PreferredWidth and PreferredHeight. It is registered in mcolCntrols under the
    ''' DataTable so later lookups by table find it. The handlers attached here must match the ones
    ''' detached in moTables_TableRemoved.
    ''' </summary>
    Private Sub pAddTable(ByVal voTable As DataTable)

        Dim ucTable As New ucDisplayTable

        ucTable.ShowAllFieldsStar = ShowAllFieldsStar
        ucTable.Table = voTable
        ucTable.AllowSelectMulti = True
        ucTable.AllowColumnDrop = AllowColumnDrop
        Controls.Add(ucTable)
        ucTable.Size = New Size(ucTable.PreferredWidth, ucTable.PreferredHeight)
        ucTable.AllowSelectMulti = mbAllowSelectMulti
        ucTable.BringToFront()

        mcolCntrols.Add(ucTable, voTable)

        AddHandler ucTable.evVerticalPositionsChanged, New ucDisplayTable.evVerticalPositionsChangedEventHandler(AddressOf ucTable_evVerticalPositionsChanged)
        AddHandler ucTable.evSelected, New ucDisplayTable.evSelectedEventHandler(AddressOf ucTable_evSelected)
        AddHandler ucTable.evDragDrop, New ucDisplayTable.evDragDropEventHandler(AddressOf ucTable_evDragDrop)
        AddHandler ucTable.MouseDown, New System.Windows.Forms.MouseEventHandler(AddressOf ucTable_MouseDown)
        AddHandler ucTable.evDelete, New ucDisplayTable.evDeleteEventHandler(AddressOf ucTable_evDelete)
        AddHandler ucTable.evDblClick, New ucDisplayTable.evDblClickEventHandler(AddressOf ucTable_evDblClick)
        AddHandler ucTable.evBeforeTableDrag, New ucDisplayTable.evBeforeTableDragEventHandler(AddressOf ucTable_evBeforeTableDrag)
        AddHandler ucTable.evAfterTableDrag, New ucDisplayTable.evAfterTableDragEventHandler(AddressOf ucTable_evAfterTableDrag)

        ' Refresh repaints at once so any arrows to the new table appear.
        Refresh()

    End Sub

    ''' <summary>
    ''' Shifts every table by the same amount so the smallest X lands at the display origin plus 17
    ''' and the smallest Y at the origin plus 8, which keeps the tables' relative layout. Example:
    ''' with DisplayRectangle.Location at (0, 0) and tables at (100, 50) and (250, 30), the minima
    ''' are 100 and 30, and the tables move to (17, 28) and (167, 8).
    ''' </summary>
    Private Sub pRepositionTables()

        Dim lnMinX As Integer = Integer.MaxValue
        Dim lnMinY As Integer = Integer.MaxValue
        Dim lvEntry As DictionaryEntry
        Dim ucTable As ucDisplayTable
        Dim lcOfsetPoint As Point

        For Each lvEntry In mcolCntrols
            ucTable = CType(lvEntry.Value, ucDisplayTable)
            lnMinX = CInt(IIf(ucTable.Location.X < lnMinX, ucTable.Location.X, lnMinX))
            lnMinY = CInt(IIf(ucTable.Location.Y < lnMinY, ucTable.Location.Y, lnMinY))
        Next

        ' Both minima stay at Integer.MaxValue only when mcolCntrols is empty, and then nothing
        ' moves.
        If lnMinX < Integer.MaxValue Or lnMinY < Integer.MaxValue Then
            ' DisplayRectangle.Location follows the auto-scroll offset, so the shift is measured
            ' against the scrolled content rather than the visible corner.
            lcOfsetPoint = DisplayRectangle.Location
            For Each lvEntry In mcolCntrols
                ucTable = CType(lvEntry.Value, ucDisplayTable)
                With ucTable
                    .Location = New Point( _
                        .Location.X - lnMinX + lcOfsetPoint.X + 17, _
                        .Location.Y - lnMinY + lcOfsetPoint.Y + 8)
                End With
            Next
        End If


    End Sub

    ''' <summary>
    ''' Undoes pAddTable for a table that left the collection. It detaches the same handlers;
    ''' delegates compare by target and method, so the new delegate instances match. It then removes
    ''' the control and its map entry and clears any selection that points at the table, raising
    ''' evSelectedTableChanged if the selected table was removed.
    ''' </summary>
    Private Sub moTables_TableRemoved(ByVal sender As Object, ByVal e As TableEventArgs) Handles moTables.TableRemoved

        Dim ucTable As ucDisplayTable

        Try

            ucTable = CType(mcolCntrols.Item(e.Table), ucDisplayTable)

        Catch
        End Try

        If Not ucTable Is Nothing Then

            RemoveHandler ucTable.evVerticalPositionsChanged, New ucDisplayTable.evVerticalPositionsChangedEventHandler(AddressOf ucTable_evVerticalPositionsChanged)
            RemoveHandler ucTable.evSelected, New ucDisplayTable.evSelectedEventHandler(AddressOf ucTable_evSelected)
            RemoveHandler ucTable.evDragDrop, New ucDisplayTable.evDragDropEventHandler(AddressOf ucTable_evDragDrop)
            RemoveHandler ucTable.MouseDown, New System.Windows.Forms.MouseEventHandler(AddressOf ucTable_MouseDown)
            RemoveHandler ucTable.evDelete, New ucDisplayTable.evDeleteEventHandler(AddressOf ucTable_evDelete)
            RemoveHandler ucTable.evDblClick, New ucDisplayTable.evDblClickEventHandler(AddressOf ucTable_evDblClick)
            RemoveHandler ucTable.evBeforeTableDrag, New ucDisplayTable.evBeforeTableDragEventHandler(AddressOf ucTable_evBeforeTableDrag)
            RemoveHandler ucTable.evAfterTableDrag, New ucDisplayTable.evAfterTableDragEventHandler(AddressOf ucTable_evAfterTableDrag)

            Controls.Remove(ucTable)
            mcolCntrols.Remove(e.Table)

        End If

        If e.Table Is moLastObjectSelected Then
            moLastObjectSelected = Nothing
        End If

        If e.Table Is moSelectedTable Then
            moSelectedTable = Nothing
            OnSelectedTableChanged()
        End If

        Refresh()

    End Sub

    ''' <summary>
    ''' Mirrors additions made to the collection after Init.
    ''' </summary>
    Private Sub moTables_TableAdded(ByVal sender As Object, ByVal e As TableEventArgs) Handles moTables.TableAdded
        pAddTable(e.Table)
    End Sub

    ''' <summary>
    ''' Completes a table move by drag. The dragged control receives the drop point, which
    ''' DragEventArgs gives in screen coordinates; the layout is then repositioned and repainted.
    ''' Failures are reported through ShowError.
    ''' </summary>
    Private Sub ucTablesLayout_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles MyBase.DragDrop

        Dim ucTable As ucDisplayTable
        Dim lcPoint As Point

        Try

            If e.Data.GetDataPresent(GetType(ucDisplayTable)) Then
                ucTable = CType(e.Data.GetData(GetType(ucDisplayTable)), ucDisplayTable)
                lcPoint = New Point(e.X, e.Y)
                ucTable.DroppedAt(lcPoint)
                pRepositionTables()
                Refresh()
            End If

        Catch ex As Exception
            ShowError(ex, "")
        End Try

    End Sub

    ''' <summary>
    ''' Accepts the drag as a Move only when the dragged control is the same instance this layout
    ''' holds for its table. A ucDisplayTable from another layout leaves the effect at its default
    ''' and cannot be dropped here.
    ''' </summary>
    Private Sub ucTablesLayout_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles MyBase.DragEnter

        Dim ucTableDrag As ucDisplayTable
        Dim ucTableDrop As ucDisplayTable

        If e.Data.GetDataPresent(GetType(ucDisplayTable)) Then
            ucTableDrag = CType(e.Data.GetData(GetType(ucDisplayTable)), ucDisplayTable)
            With ucTableDrag
                Try
                    ucTableDrop = CType(mcolCntrols.Item(.Table), ucDisplayTable)
                Catch
                End Try

                If ucTableDrop Is ucTableDrag Then
                    e.Effect = DragDropEffects.Move
                End If

            End With

        End If

    End Sub

    Private Sub ucTable_evVerticalPositionsChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        'a column may have been moved up or down so vertical FK positions must change
        Invalidate()
    End Sub

    ''' <summary>
    ''' Turns a column dragged onto a column of another table into a foreign key; both ends must be
    ''' ColumnInfoSingle on different tables. With no constraint yet between the two tables, a new
    ''' one is made with the dragged column as parent and the target column as child. An existing
    ''' single-column constraint between them is replaced by that new key only when it already uses
    ''' one of the two columns. An existing multi-column constraint is extended with the new pair
    ''' when neither column is already in its lists.
    ''' </summary>
    Private Sub ucTable_evDragDrop(ByVal sender As Object, ByVal e As ucDisplayTable.DualColumnEventArgs)

        Dim cRevFKey As ForeignKeyConstraint = Nothing
        Dim moFKeyRemove As ForeignKeyConstraint = Nothing
        Dim lbValidComparison As Boolean

        Try
            lbValidComparison = True

            If TypeOf e.Column Is WhereClauseInfo.ColumnInfoSingle AndAlso TypeOf e.ToColumn Is WhereClauseInfo.ColumnInfoSingle Then

                Dim lctFirstCol As WhereClauseInfo.ColumnInfoSingle = CType(e.Column, WhereClauseInfo.ColumnInfoSingle)
                Dim lctSecondCol As WhereClauseInfo.ColumnInfoSingle = CType(e.ToColumn, WhereClauseInfo.ColumnInfoSingle)
                Dim loTable As DataTable
                Dim loSecondTable As DataTable

                loTable = lctFirstCol.Column.Table
                loSecondTable = lctSecondCol.Column.Table

                If loTable IsNot loSecondTable Then

                    'check only one fk per table pair

                    For Each moFKey As ForeignKeyConstraint In moFKeys
                        ' Either direction counts, so a constraint from the second table to the
                        ' first also rules out a plain new key.
                        If moFKey.Table Is loTable AndAlso moFKey.RelatedTable Is loSecondTable _
                        OrElse moFKey.Table Is loSecondTable AndAlso moFKey.RelatedTable Is loTable Then
                            'there's a relationship, but is it worth trying to take advantage?
                            lbValidComparison = False

                            ' GetUpperBound(0) = 0 means the constraint has exactly one column
                            ' pair.
                            If moFKey.Columns.GetUpperBound(0) = 0 Then
                                If moFKey.Columns(0) Is lctFirstCol.Column _
                                OrElse moFKey.Columns(0) Is lctSecondCol.Column _
                                OrElse moFKey.RelatedColumns(0) Is lctFirstCol.Column _
                                OrElse moFKey.RelatedColumns(0) Is lctSecondCol.Column Then
                                    lbValidComparison = True
                                    moFKeyRemove = moFKey
                                    Exit For
                                End If
                            Else

                                Dim lcLeftInnerJoinCols(-1), lcRightInnerJoinCols(-1) As DataColumn
                                Dim lbColPairAlreadyJoined As Boolean

                                lcLeftInnerJoinCols = moFKey.Columns
                                lcRightInnerJoinCols = moFKey.RelatedColumns

                                ' Columns holds the constraint's child columns and RelatedColumns
                                ' its parent columns. This test matches the dropped pair to those
                                ' sides, and lbColPairAlreadyJoined is True when neither dropped
                                ' column is already in its list.
                                If moFKey.Table Is loTable Then
                                    lbColPairAlreadyJoined = (Not pbColInList(lctFirstCol.Column, lcLeftInnerJoinCols) AndAlso Not pbColInList(lctSecondCol.Column, lcRightInnerJoinCols))
                                Else
                                    lbColPairAlreadyJoined = (Not pbColInList(lctSecondCol.Column, lcLeftInnerJoinCols) AndAlso Not pbColInList(lctFirstCol.Column, lcRightInnerJoinCols))
                                End If

                                ' Example: a key with child columns A.x and A.z and parent columns
                                ' B.y and B.w, with A.q dropped onto B.r where A is the
                                ' constraint's table, becomes a key of the same name with children
                                ' A.x, A.z and A.q and parents B.y, B.w and B.r.
                                If lbColPairAlreadyJoined Then
                                    Dim colLeftColumns As ArrayList
                                    Dim colRightColumns As ArrayList

                                    colLeftColumns = New ArrayList(lcLeftInnerJoinCols)
                                    colRightColumns = New ArrayList(lcRightInnerJoinCols)

                                    If moFKey.Table Is loTable Then
                                        colLeftColumns.Add(lctFirstCol.Column)
                                        colRightColumns.Add(lctSecondCol.Column)
                                    Else
                                        colLeftColumns.Add(lctSecondCol.Column)
                                        colRightColumns.Add(lctFirstCol.Column)
                                    End If
                                    ' The replacement keeps the old constraint's name and
                                    ' parent/child orientation. The two lines below copy its
                                    ' inner-join flags, because the old constraint is removed
                                    ' afterwards.
                                    cRevFKey = New ForeignKeyConstraint(moFKey.ConstraintName, CType(colRightColumns.ToArray(GetType(DataColumn)), DataColumn()), CType(colLeftColumns.ToArray(GetType(DataColumn)), DataColumn()))
                                    ForeignKeyJoinExtensions.ChildIsInner(cRevFKey) = ForeignKeyJoinExtensions.ChildIsInner(moFKey)
                                    ForeignKeyJoinExtensions.ParentIsInner(cRevFKey) = ForeignKeyJoinExtensions.ParentIsInner(moFKey)
                                    moFKeyRemove = moFKey
                                    Exit For
                                End If

                            End If

                        End If
                    Next
                    ' Still True when no constraint links the tables or when a single-column one
                    ' was picked for replacement. The new key then runs from the dragged column
                    ' (parent) to the target column (child) and does not carry over the old
                    ' constraint's join flags.
                    If lbValidComparison Then
                        cRevFKey = New ForeignKeyConstraint(lctFirstCol.Column, lctSecondCol.Column)
                    End If

                    ' The new constraint is added before the old one is removed, so both exist
                    ' briefly rather than neither.
                    If Not cRevFKey Is Nothing Then
                        moFKeys.Add(cRevFKey)
                        If Not moFKeyRemove Is Nothing Then
                            moFKeys.RemoveConstraint(moFKeyRemove)
                        End If
                    End If

                End If

            End If

        Catch ex As Exception
            ShowError(ex, "")
        End Try

    End Sub

    ''' <summary>
    ''' Compares by reference: a column counts as present only if the same DataColumn object is in
    ''' the array. An empty array gives False.
    ''' </summary>
    Private Function pbColInList(ByVal voCol As DataColumn, ByVal voCols() As DataColumn) As Boolean

        Dim lcCol As DataColumn
        For Each lcCol In voCols
            If lcCol Is voCol Then Return True
        Next

        Return False

    End Function

    ''' <summary>
    ''' During an IgnoreEvents batch, selection notifications from tables change nothing.
    ''' </summary>
    Private Sub ucTable_evSelected(ByVal sender As Object, ByVal e As System.EventArgs)

        If Not mbRefreshing Then
            pSelectTable(CType(sender, ucDisplayTable))
        End If

    End Sub

    ''' <summary>
    ''' Makes ucTable the only selected control. It is brought to the front and scrolled into view,
    ''' each control's Selected flag is set True only for it, and it becomes the last selected
    ''' object before evSelectedTableChanged is raised. moSelectedFK is left as it is, so an arrow
    ''' can stay highlighted.
    ''' </summary>
    Private Sub pSelectTable(ByVal ucTable As ucDisplayTable)

        Dim lvEntry As DictionaryEntry
        Dim loTable As ucDisplayTable

        moSelectedTable = ucTable.Table
        ucTable.BringToFront()
        ScrollControlIntoView(ucTable)


        For Each lvEntry In mcolCntrols
            loTable = CType(lvEntry.Value, ucDisplayTable)
            loTable.Selected = (loTable Is ucTable)
        Next

        moLastObjectSelected = moSelectedTable
        OnSelectedTableChanged()

    End Sub

    ''' <summary>
    ''' Returns the table of a column whose info derives from ColumnInfoTableBase; any other column
    ''' info falls through and returns Nothing. Select Case True tests each Case expression in turn
    ''' against True.
    ''' </summary>
    Private Function poColumnTable(ByVal voCol As WhereClauseInfo.ColumnInfoBase) As Object

        Dim llTableColumn As Boolean = True
        Select Case llTableColumn
            Case TypeOf voCol Is WhereClauseInfo.ColumnInfoTableBase
                Return CType(voCol, WhereClauseInfo.ColumnInfoTableBase).Table
        End Select

    End Function

    ''' <summary>
    ''' Selects the sending table first when the double-clicked column belongs to a table other than
    ''' the current selection, so handlers of evColumnDoubleClick see that table as SelectedTable.
    ''' </summary>
    Private Sub ucTable_evDblClick(ByVal sender As Object, ByVal e As ucDisplayTable.ColumnEventArgs)

        Try

            If moSelectedTable IsNot poColumnTable(e.Column) Then
                pSelectTable(CType(sender, ucDisplayTable))
            End If
            OnColumnDoubleClick(e)

        Catch ex As Exception
            ShowError(ex, "")
        End Try

    End Sub

    ''' <summary>
    ''' While a table is being dragged, no table accepts column drops. ucTable_evAfterTableDrag then
    ''' gives each table the layout's AllowColumnDrop again, so a value set during the drag takes
    ''' effect there.
    ''' </summary>
    Private Sub ucTable_evBeforeTableDrag(ByVal sender As Object, ByVal e As System.EventArgs)

        'remove column drop ability from all tables
        Dim ucTable As ucDisplayTable

        Try

            For Each lvEntry As DictionaryEntry In mcolCntrols
                ucTable = CType(lvEntry.Value, ucDisplayTable)
                ucTable.AllowColumnDrop = False
            Next
        Catch ex As Exception
            ShowError(ex, "")
        End Try

    End Sub

    Private Sub ucTable_evAfterTableDrag(ByVal sender As Object, ByVal e As System.EventArgs)

        'restore column drop to all tables
        Dim ucTable As ucDisplayTable

        Try
            For Each lvEntry As DictionaryEntry In mcolCntrols
                ucTable = CType(lvEntry.Value, ucDisplayTable)
                ucTable.AllowColumnDrop = AllowColumnDrop
            Next
        Catch ex As Exception
            ShowError(ex, "")
        End Try

    End Sub

    ''' <summary>
    ''' Handles a Delete press reported by a table control, after the same reselection rule as a
    ''' double-click. A table delete is raised if the table is the last selected object; otherwise
    ''' an FK delete is raised if the selected arrow is. After a reselection the last selected
    ''' object is always the table.
    ''' </summary>
    Private Sub ucTable_evDelete(ByVal sender As Object, ByVal e As ucDisplayTable.ColumnEventArgs)

        Try

            If moSelectedTable IsNot poColumnTable(e.Column) Then
                pSelectTable(CType(sender, ucDisplayTable))
            End If

            If moLastObjectSelected Is moSelectedTable Then
                OnTableDeletePress()

            ElseIf moLastObjectSelected Is SelectedForeignKey AndAlso Not SelectedForeignKey() Is Nothing Then
                OnFKDeletePress(New FKEventArgs(SelectedForeignKey()))
            End If

        Catch ex As Exception
            ShowError(ex, "")
        End Try

    End Sub

    ''' <summary>
    ''' Delete pressed on the layout itself deletes the selected arrow only when that arrow was the
    ''' last thing selected, and marking the key handled stops it going further. Every other key
    ''' goes to the base handler.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)

        If e.KeyCode = Keys.Delete AndAlso moLastObjectSelected Is SelectedForeignKey AndAlso Not SelectedForeignKey() Is Nothing Then
            OnFKDeletePress(New FKEventArgs(SelectedForeignKey))
            e.Handled = True
        Else
            MyBase.OnKeyDown(e)
        End If

    End Sub

    ''' <summary>
    ''' A right-click on a table control raises evTablePopupMenu, converting the click from the
    ''' table's coordinates to screen coordinates. It does so only while some table is selected.
    ''' </summary>
    Private Sub ucTable_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        Dim ucTable As ucDisplayTable = CType(sender, ucDisplayTable)

        If Not SelectedTable() Is Nothing AndAlso e.Button = MouseButtons.Right Then
            OnTablePopupMenu(New MouseEventArgs(e.Button, e.Clicks, ucTable.PointToScreen(New Point(e.X, e.Y)).X, ucTable.PointToScreen(New Point(e.X, e.Y)).Y, e.Delta))
        End If

    End Sub

    ''' <summary>
    ''' Draws one arrow for each foreign key. FKDraw receives first the control of the constraint's
    ''' Table (child) and then that of its RelatedTable (parent). If a key's tables have no
    ''' controls, or anything else fails, only that key is skipped, and the Finally always lets the
    ''' base paint run.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)

        Dim lcFK As ForeignKeyConstraint
        Dim lcUCFK As FKDraw
        Dim ucChildTable As ucDisplayTable
        Dim ucParentTable As ucDisplayTable

        Try
            For Each lcFK In moFKeys
                Try
                    ucChildTable = CType(mcolCntrols.Item(lcFK.Table), ucDisplayTable)
                    ucParentTable = CType(mcolCntrols.Item(lcFK.RelatedTable), ucDisplayTable)
                    lcUCFK = New FKDraw(lcFK, ucChildTable, ucParentTable)
                    If lcFK Is moSelectedFK Then lcUCFK.Selected = True
                    lcUCFK.Draw(e.Graphics)
                Catch ex As Exception
                End Try
            Next

        Catch ex As Exception

        Finally
            MyBase.OnPaint(e)
        End Try

    End Sub

    ''' <summary>
    ''' The gradient spans the full DisplayRectangle but only the clip area is filled, so partial
    ''' repaints line up with the rest. OnResize invalidates everything because the gradient depends
    ''' on that rectangle.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal pevent As System.Windows.Forms.PaintEventArgs)
        With pevent.Graphics
            Dim linGrBrush As System.Drawing.Drawing2D.LinearGradientBrush = New System.Drawing.Drawing2D.LinearGradientBrush(Me.DisplayRectangle, System.Drawing.Color.WhiteSmoke, System.Drawing.Color.Gray, 45)
            .FillRectangle(linGrBrush, pevent.ClipRectangle)
            linGrBrush.Dispose()
        End With

    End Sub

    ''' <summary>
    ''' Refresh repaints at once, so a key made by a column drop appears immediately.
    ''' </summary>
    Private Sub moFKeys_ForeignKeyAdded(ByVal sender As Object, ByVal e As TableList.FKEventArgs) Handles moFKeys.ForeignKeyAdded
        Refresh()
    End Sub

    ''' <summary>
    ''' Clears the last-selected marker when it was the removed key, so a later Delete press raises
    ''' no FK delete for it. moSelectedFK is not changed here.
    ''' </summary>
    Private Sub moFKeys_ForeignKeyRemoved(ByVal sender As Object, ByVal e As TableList.FKEventArgs) Handles moFKeys.ForeignKeyRemoved

        If e.ForeignKeyConstraint Is moLastObjectSelected Then
            moLastObjectSelected = Nothing
        End If
        Invalidate()

    End Sub

    ''' <summary>
    ''' Raises evSelectedFKChanged only on a real change. Passing Nothing also resets the last
    ''' selected object, so clicking empty background after picking an arrow leaves neither a table
    ''' nor a key as the delete target.
    ''' </summary>
    Private Sub pChangeSelectedFK(ByVal voNewSelected As ForeignKeyConstraint)
        If voNewSelected IsNot moSelectedFK Then
            moSelectedFK = voNewSelected
            moLastObjectSelected = moSelectedFK
            OnSelectedFKChanged()
        End If
    End Sub

    ''' <summary>
    ''' Hit-tests each arrow in collection order, and the first hit becomes the selected key. On a
    ''' right click, evFKPopupMenu receives e unchanged, so its coordinates are relative to this
    ''' control rather than to the screen as in the table popup. Only a miss clears the FK selection
    ''' and lets the base MouseDown run.
    ''' </summary>
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)

        Dim llHit As Boolean
        Dim lcFK As ForeignKeyConstraint
        Dim lcUCFK As FKDraw
        Dim ucChildTable As ucDisplayTable
        Dim ucParentTable As ucDisplayTable

        Try
            llHit = False
            For Each lcFK In moFKeys
                Try
                    ucChildTable = CType(mcolCntrols.Item(lcFK.Table), ucDisplayTable)
                    ucParentTable = CType(mcolCntrols.Item(lcFK.RelatedTable), ucDisplayTable)
                    lcUCFK = New FKDraw(lcFK, ucChildTable, ucParentTable)

                    If lcUCFK.TestHit(New Point(e.X, e.Y)) Then
                        llHit = True
                        pChangeSelectedFK(lcFK)

                        If e.Button = Windows.Forms.MouseButtons.Right Then OnFKPopupMenu(e)
                        Exit For
                    End If


                Catch ex As Exception

                End Try

            Next
            If Not llHit Then
                pChangeSelectedFK(Nothing)
                MyBase.OnMouseDown(e)
            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' A double-click follows the MouseDown that set moSelectedFK, so on an arrow it becomes
    ''' evFKDoubleClick. On empty space that MouseDown cleared the key and the base handler runs.
    ''' </summary>
    Protected Overrides Sub OnDoubleClick(ByVal e As System.EventArgs)

        If moSelectedFK Is Nothing Then
            MyBase.OnDoubleClick(e)
        Else
            OnFKDoubleClick(New FKEventArgs(moSelectedFK))
        End If

    End Sub

    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
        Me.Invalidate()
        MyBase.OnResize(e)
    End Sub

#Region " FKDraw Classes "

    ''' <summary>
    ''' Computes, draws and hit-tests the connector for one foreign key, using one FKDrawPoints for
    ''' each column pair. Each instance lives for a single paint or mouse-down, so the point list
    ''' built lazily in mcolPts is shared only by calls on that same instance.
    ''' </summary>
    Private Class FKDraw

        Private moFK As ForeignKeyConstraint
        Private mucParent As ucDisplayTable
        Private mucChild As ucDisplayTable
        Private mcolPts As Collection
        Public Selected As Boolean = False

        ''' <summary>
        ''' OnPaint and OnMouseDown pass the child table's control as the second argument and the
        ''' parent's as the third, so mucParent holds the child control and mucChild the parent
        ''' control.
        ''' </summary>
        Public Sub New(ByVal voUK As ForeignKeyConstraint, ByVal ucParentControl As ucDisplayTable, ByVal ucChildControl As ucDisplayTable)
            moFK = voUK
            mucParent = ucParentControl
            mucChild = ucChildControl
        End Sub

        ''' <summary>
        ''' Builds the points once. The side flags depend on how the two controls overlap
        ''' horizontally. If mucParent ends left of mucChild, llExtrudeAtLeft is True and
        ''' llStartAtRight False; if mucChild ends left of mucParent, the reverse; if they overlap,
        ''' both are True. Example: mucParent at Left 10 with Width 100 and mucChild at Left 200
        ''' gives 110 &lt; 200, the first case.
        ''' </summary>
        Private Sub pGetPoints()

            Dim llStartAtRight As Boolean
            Dim llExtrudeAtLeft As Boolean
            Dim i As Integer
            Dim lcPts As FKDrawPoints
            Dim llFrom As Boolean

            If mcolPts Is Nothing Then

                Select Case True
                    Case mucParent.Left + mucParent.Width < mucChild.Left
                        llExtrudeAtLeft = True
                        llStartAtRight = False
                    Case mucChild.Left + mucChild.Width < mucParent.Left
                        llExtrudeAtLeft = False
                        llStartAtRight = True
                    Case Else
                        llExtrudeAtLeft = True
                        llStartAtRight = True
                End Select

                mcolPts = New Collection

                ' Creates one FKDrawPoints per column pair, matching Columns(i) with
                ' RelatedColumns(i). The Collection is 1-based, so the first pair is mcolPts(1).
                For i = 0 To moFK.Columns.GetUpperBound(0)
                    lcPts = New FKDrawPoints(mucParent, mucChild, moFK.Columns(i), moFK.RelatedColumns(i), llStartAtRight, llExtrudeAtLeft, ForeignKeyJoinExtensions.ParentIsInner(moFK), ForeignKeyJoinExtensions.ChildIsInner(moFK))
                    mcolPts.Add(lcPts)
                Next

            End If

        End Sub


        ''' <summary>
        ''' Draws the first pair's connector in full. Each later pair draws its own ends and links
        ''' its middle points to those of the first pair, because lcFromPts is set to mcolPts(1)
        ''' after every iteration.
        ''' </summary>
        Public Sub Draw(ByVal g As System.Drawing.Graphics)

            Dim lcPts As FKDrawPoints
            Dim lcFromPts As FKDrawPoints

            pGetPoints()

            g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

            For Each lcPts In mcolPts
                lcPts.Draw(g, Selected, lcFromPts)
                lcFromPts = CType(mcolPts(1), FKDrawPoints)
            Next

        End Sub

        ''' <summary>
        ''' Tests only the first column pair. The click must fall in the box spanned by that pair's
        ''' two middle points, grown by one pixel on each side. It must then lie within 3 pixels of
        ''' the straight segment between those points, measured across the box's longer axis.
        ''' </summary>
        Public Function TestHit(ByVal voPoint As Point)

            Dim lbHit As Boolean = False
            Dim lcPts As FKDrawPoints

            pGetPoints()

            lcPts = CType(mcolPts(1), FKDrawPoints)
            With lcPts

                Dim lnMinY As Integer
                Dim lnMaxY As Integer
                Dim lnMinX As Integer
                Dim lnMaxX As Integer
                Dim ltRect As Rectangle
                Dim ltParentExtrude As Point
                Dim ltChildExtrude As Point

                ltParentExtrude = .PParentExtrude
                ltChildExtrude = .PChildExtrude

                lnMinX = CInt(IIf(ltChildExtrude.X < ltParentExtrude.X, ltChildExtrude.X, ltParentExtrude.X))
                lnMaxX = CInt(IIf(ltChildExtrude.X > ltParentExtrude.X, ltChildExtrude.X, ltParentExtrude.X))
                lnMinY = CInt(IIf(ltChildExtrude.Y < ltParentExtrude.Y, ltChildExtrude.Y, ltParentExtrude.Y))
                lnMaxY = CInt(IIf(ltChildExtrude.Y > ltParentExtrude.Y, ltChildExtrude.Y, ltParentExtrude.Y))

                ltRect = New Rectangle(lnMinX - 1, lnMinY - 1, lnMaxX - lnMinX + 2, lnMaxY - lnMinY + 2)
                If ltRect.Contains(voPoint) Then
                    'within range - now calculate if on relationship arrow

                    Dim lnParalell As Integer
                    Dim lnOrthogonal As Integer
                    Dim lnOrthogonalFrom As Integer
                    Dim lnParalellFrom As Integer
                    Dim lnTotal As Integer
                    Dim lnParalellIntercept As Integer
                    Dim lnOrthogonalIntercept As Integer

                    ' The box's longer side picks the axis to interpolate along. Example: parent
                    ' point (100, 50), child point (200, 70) and a click at (150, 61) give a box
                    ' wider than tall. Both distances are -50 and the total is -100, so lnParalell
                    ' = 0.5 × 70 + 0.5 × 50 = 60, and |61 − 60| = 1 counts as a hit.
                    If ltRect.Width > ltRect.Height Then
                        lnOrthogonal = ltParentExtrude.X - voPoint.X
                        lnOrthogonalFrom = voPoint.X - ltChildExtrude.X
                        lnParalellFrom = ltParentExtrude.Y
                        lnParalellIntercept = ltChildExtrude.Y
                        lnOrthogonalIntercept = voPoint.Y
                    Else
                        lnOrthogonal = ltParentExtrude.Y - voPoint.Y
                        lnOrthogonalFrom = voPoint.Y - ltChildExtrude.Y
                        lnParalellFrom = ltParentExtrude.X
                        lnParalellIntercept = ltChildExtrude.X
                        lnOrthogonalIntercept = voPoint.X
                    End If
                    ' When lnTotal is zero the division gives a non-number that CInt cannot
                    ' convert, and the Catch leaves lnParalell at 0.
                    Try
                        lnTotal = lnOrthogonal + lnOrthogonalFrom
                        lnParalell = CInt((lnOrthogonal / lnTotal * lnParalellIntercept) + (lnOrthogonalFrom / lnTotal * lnParalellFrom))
                    Catch
                    End Try
                    If Math.Abs(lnOrthogonalIntercept - lnParalell) < 4 Then
                        lbHit = True
                    End If

                End If

            End With


            Return lbHit
        End Function

#Region " FKDrawPoints Class "

        Partial Private Class FKDrawPoints

            ''' <summary>
            ''' Holds the four points of one column pair's connector, read through PChildStart,
            ''' PChildExtrude, PParentExtrude and PParentStart in that order. P1 and P4 are the ends
            ''' that get markers, and P2 and P3 the inner bends. Each accessor calls pGetPoints
            ''' first so the points exist before use.
            ''' </summary>
            Private mucParent As ucDisplayTable
            Private mucChild As ucDisplayTable
            Private moP1 As Point
            Private moP2 As Point
            Private moP3 As Point
            Private moP4 As Point
            Private mbCalced As Boolean = False
            Private mbParentLeft As Boolean
            Private mbChildLeft As Boolean
            Private moCol As DataColumn
            Private moRelCol As DataColumn
            Private mbParentInner As Boolean
            Private mbChildInner As Boolean
            Private Const BAR_WIDTH As Integer = 15


            ''' <summary>
            ''' Parameter order matters: vbParentLeft receives FKDraw's llStartAtRight and
            ''' vbChildLeft its llExtrudeAtLeft, and the join flags come ParentIsInner first, then
            ''' ChildIsInner.
            ''' </summary>
            Public Sub New(ByVal vucParent As ucDisplayTable, ByVal ucChild As ucDisplayTable, ByVal voCol As DataColumn, ByVal voRelCol As DataColumn, ByVal vbParentLeft As Boolean, ByVal vbChildLeft As Boolean, ByVal vbParentIsInner As Boolean, ByVal vbChildIsInner As Boolean)
                mucParent = vucParent
                mucChild = ucChild
                mbParentLeft = vbParentLeft
                mbChildLeft = vbChildLeft
                moCol = voCol
                moRelCol = voRelCol
                mbParentInner = vbParentIsInner
                mbChildInner = vbChildIsInner
            End Sub

            Public Function PChildStart() As Point
                pGetPoints()
                Return moP1
            End Function

            Public Function PChildExtrude() As Point
                pGetPoints()
                Return moP2
            End Function

            Public Function PParentExtrude() As Point
                pGetPoints()
                Return moP3
            End Function

            Public Function PParentStart() As Point
                pGetPoints()
                Return moP4
            End Function

            ''' <summary>
            ''' Draws the path P1–P2–P3–P4, using a 2-pixel pen when selected. With voDrawTo, the
            ''' middle segment is replaced by links from P2 and P3 to the matching points of
            ''' voDrawTo. Markers go at P1 (from mbParentInner) and at P4 (from mbChildInner),
            ''' followed by the two labels.
            ''' </summary>
            Public Sub Draw(ByVal g As System.Drawing.Graphics, ByVal vbSelected As Boolean, Optional ByVal voDrawTo As FKDrawPoints = Nothing)

                Dim loPenNormal As New Pen(SystemColors.ControlText)
                Dim loPenSelected As New Pen(SystemColors.ControlText, 2)
                Dim loPen As Pen = CType(IIf(vbSelected, loPenSelected, loPenNormal), Pen)
                pGetPoints()

                'draw relationship arrow

                g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                g.DrawLine(loPen, moP1, moP2)
                If voDrawTo Is Nothing Then
                    g.DrawLine(loPen, moP2, moP3)
                Else
                    g.DrawLine(loPen, moP2, voDrawTo.moP2)
                    g.DrawLine(loPen, moP3, voDrawTo.moP3)
                End If
                g.DrawLine(loPen, moP3, moP4)

                'draw endpoints
                pDrawEndPoint(loPen, g, moP1, moP2, mbParentInner)
                pDrawEndPoint(loPen, g, moP4, moP3, mbChildInner)

                'draw 1 -> 8
                Dim lofont As New Drawing.Font("Arial", 6, FontStyle.Regular, GraphicsUnit.Point)
                Dim loSize As SizeF = g.MeasureString("1", lofont)
                Dim loBrush As Brush = SystemBrushes.ControlText
                ' The "1" is centred over the P1–P2 segment and sits just above P1. Example: P1.X
                ' 10, P2.X 40 and a label 4 wide give X = (10 + 40 − 4) / 2 = 23.
                g.DrawString("1", lofont, loBrush, (moP1.X + moP2.X - loSize.Width) / 2, moP1.Y - loSize.Height)
                ' DirectionVertical rotates the "8" label, which is centred over P3–P4 and placed
                ' above P4.
                Dim loStrFormat As New StringFormat(StringFormatFlags.DirectionVertical)
                loSize = g.MeasureString("8", lofont, 100, loStrFormat)
                g.DrawString("8", lofont, loBrush, (moP3.X + moP4.X - loSize.Width) / 2, moP4.Y - loSize.Height, loStrFormat)
                loStrFormat.Dispose()
                ' The font, the format and both pens are created on each call and disposed here.
                ' SystemBrushes.ControlText is a shared system brush and is not disposed.
                lofont.Dispose()
                loPenNormal.Dispose()
                loPenSelected.Dispose()


            End Sub

            ''' <summary>
            ''' A join flagged inner gets a 5-pixel dot at voPt1; otherwise it gets a filled
            ''' triangle with its tip at voPt1. The triangle's depth is 6/15 of the horizontal
            ''' distance to voPt2, and its height equals that depth. Example: voPt1 (100, 50) and
            ''' voPt2 (115, 50) give depth 6 and base corners (106, 53) and (106, 47). A voPt2 to
            ''' the left turns the triangle around, and equal X values give a flat, invisible one.
            ''' </summary>
            Private Sub pDrawEndPoint(ByVal voPen As Pen, ByVal g As Graphics, ByVal voPt1 As Point, ByVal voPt2 As Point, ByVal vbInner As Boolean)

                Dim ltBrush As Brush = New SolidBrush(voPen.Color)
                If vbInner Then

                    g.FillEllipse(ltBrush, voPt1.X - 3, voPt1.Y - 3, 5, 5)

                Else

                    Dim lnDepth As Single
                    Dim ltBottom As Point
                    Dim ltTop As Point

                    lnDepth = CSng((((voPt2.X - voPt1.X) * 6) / 15))
                    ltBottom = New Point(CInt((voPt1.X + lnDepth)), CInt((voPt1.Y + lnDepth / 2)))
                    ltTop = New Point(CInt((voPt1.X + lnDepth)), CInt((voPt1.Y - lnDepth / 2)))
                    g.FillPolygon(ltBrush, New Point() {ltBottom, voPt1, ltTop})

                End If
                ltBrush.Dispose()

            End Sub


        End Class

#End Region

    End Class

#End Region

#Region " FKEventArgs Class "

    ''' <summary>
    ''' Carries the foreign key for evFKDoubleClick and the FK delete notification. It is a
    ''' different type from the TableList.FKEventArgs received from the foreign-key collection
    ''' events.
    ''' </summary>
    Public Class FKEventArgs
        Inherits System.EventArgs

        Private moFK As ForeignKeyConstraint

        Public Sub New(ByVal voFK As ForeignKeyConstraint)
            moFK = voFK
        End Sub

        Public ReadOnly Property ForeignKey() As ForeignKeyConstraint
            Get
                Return moFK
            End Get
        End Property

    End Class

#End Region

#End Region

End Class
