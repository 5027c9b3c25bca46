' Edits the field rows of a query design grid, where each row holds a column name, alias,
' aggregate ("Total"), sort, show flag, a criteria value and any number of OR criteria columns.
' GetWhereTable builds the backing DataTable from a WhereClauseInfo, fills it through
' pPopulateGrid and binds a DataView to the grid. UpdateSourceTable later copies the edited rows
' back into that WhereClauseInfo's GridRows. mcolRowLookup ties each DataRow to its column info
' object and has to stay in step with every row that is added, moved or removed. The
' column-changing, current-cell, mouse and drag handlers enforce the editing rules, add OR columns
' as they are needed and let rows be reordered by dragging their row headers, while
' pAddCustomDataTableStyle rebuilds the visible columns whenever a visibility flag or the table's
' column count changes.
Imports System.Drawing
Imports System.Windows.Forms
Imports FENVEVIK.VisualScribe.Utility

Friend Class WhereGrid
    Inherits BoundDataGridView

    ''' <summary>
    ''' Text stored in the Total column for plain grouping with no aggregate; it is also that
    ''' column's default value and the first entry of poGroupByList.
    ''' </summary>
    Private Const GROUP_BY As String = "Group By"
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.AutoGenerateColumns = False

    End Sub

    ''' <summary>
    ''' Backing table returned by GetWhereTable; its ColumnChanging and RowDeleted events are
    ''' handled further down.
    ''' </summary>
    Private WithEvents moGridTable As DataTable
    ''' <summary>
    ''' Second reference to the backing table, used only to receive RowChanging; it is set to
    ''' Nothing around programmatic row adds and reorders so that handler does not run, and is then
    ''' pointed back at moGridTable.
    ''' </summary>
    Private WithEvents moGridTableRowAdd As DataTable
    ''' <summary>
    ''' View bound as the grid's DataSource; its row order is the order in which UpdateSourceTable
    ''' writes the fields back.
    ''' </summary>
    Private WithEvents moGridTableView As DataView
    Private moInfo As WhereClauseInfo
    Private mbORAllowed As Boolean = True
    Private moTables As MultiTableFields
    Private mbSingleTable As Boolean
    Private mbAllowGroupBy As Boolean = False
    Private mbAllowShow As Boolean = False
    Private mbAllowSort As Boolean = False
    Private mbAllowAlias As Boolean = False
    ''' <summary>
    ''' Number of grid columns before the first OR column (Name, the optional Alias, Total, Sort and
    ''' Show columns, and Criteria); used to turn a grid column index into a table column count.
    ''' </summary>
    Private mnNormalColsVisible As Integer = 0
    ''' <summary>
    ''' Hit-test result of the last mouse press; it is set on MouseDown and cleared on MouseUp or on
    ''' the first MouseMove, so one press can start at most one drag.
    ''' </summary>
    Private moMDInfo As DataGridView.HitTestInfo
    ''' <summary>
    ''' False only while DragDrop is rebuilding the row order.
    ''' </summary>
    Private mbOKToUpdate As Boolean = True
    ''' <summary>
    ''' Maps each DataRow of the backing table, as key, to its WhereClauseInfo.ColumnInfoBase.
    ''' </summary>
    Private mcolRowLookup As New LookupDictionary
    ''' <summary>
    ''' The Name grid column; each pAddCustomDataTableStyle call replaces it, and
    ''' WhereGrid_CurrentCellChanged switches its ReadOnly flag per row.
    ''' </summary>
    Private moColColumn As DataGridViewTextBoxColumn

#Region " Public Interfaces "

    ''' <summary>
    ''' Lets callers skip work that reacts to row changes while a drag reorder is in progress.
    ''' </summary>
    Public ReadOnly Property IsOKToUpdate() As Boolean
        Get
            Return mbOKToUpdate
        End Get
    End Property

    Public Property FromTables() As MultiTableFields
        Get
            Return moTables
        End Get
        Set(ByVal Value As MultiTableFields)

            ' Assigning a new From list drops each grid row whose table-based column has no table
            ' or names a table that is no longer in the list; rows whose column info is not
            ' table-based are kept. The index only advances when a row survives, because a removal
            ' shifts the following rows of the view down by one.
            Try
                moTables = Value
                ' Unhooks RowChanging while rows are removed; the Finally block hooks it again
                ' even when the setter throws.
                moGridTableRowAdd = Nothing

                If Not moTables Is Nothing Then
                    mbSingleTable = (moTables.Tables.Count = 1)

                    'Examine each row to make sure that the table name to which this
                    'criteria refers is still in the From List
                    Dim cTable As Collection = pcolGetTableCollection()
                    Dim nRow As Integer
                    Dim oRow As DataRowView
                    Dim oTable As DataTable
                    Dim oColInfo As WhereClauseInfo.ColumnInfoBase
                    Dim bIsAll As Boolean
                    ' Nothing to check until GetWhereTable has built the view.
                    If Not moGridTableView Is Nothing Then
                        nRow = 0
                        Do While nRow <= moGridTableView.Count - 1
                            oRow = moGridTableView(nRow)
                            oTable = Nothing
                            If oRow Is Nothing Then
                                Throw New ApplicationException("oRow is nothing")
                            End If
                            oColInfo = DirectCast(mcolRowLookup.Item(oRow.Row), WhereClauseInfo.ColumnInfoBase)
                            bIsAll = False
                            Select Case True
                                Case TypeOf oColInfo Is WhereClauseInfo.ColumnInfoTableBase
                                    oTable = DirectCast(oColInfo, WhereClauseInfo.ColumnInfoTableBase).Table
                                    ' Tables are matched by TableName only.
                                    If Not oTable Is Nothing AndAlso Not cTable.Contains(oTable.TableName) Then oTable = Nothing
                                Case Else
                                    oTable = Nothing
                                    bIsAll = True
                            End Select
                            If (oTable Is Nothing) And Not bIsAll Then
                                mcolRowLookup.Remove(oRow.Row)
                                moGridTable.Rows.Remove(oRow.Row)
                            Else
                                nRow += 1
                            End If
                        Loop
                    End If

                End If
            Catch ex As Exception
                ' Any failure here, including Collection.Add rejecting a second table of the same
                ' name in pcolGetTableCollection, clears the From list and is reported with the
                ' duplicate-name message.
                moTables = Nothing
                LogError(ex)
                Throw New ApplicationException("Duplicate table names found in Tables")
            Finally
                moGridTableRowAdd = moGridTable
            End Try

        End Set
    End Property

    <System.ComponentModel.DefaultValue(False)> _
    Public Property GroupByVisible() As Boolean
        Get
            Return mbAllowGroupBy
        End Get
        Set(ByVal Value As Boolean)

            mbAllowGroupBy = Value
            ' Turning grouping on puts "Group By" into shown rows that have no Total and clears
            ' Total on rows that are hidden; turning it off leaves the stored values as they are.
            ' The column rebuild afterwards does nothing while moGridTable is still Nothing.
            If Not moGridTable Is Nothing Then
                For Each oRowView As DataRowView In moGridTableView
                    If mbAllowGroupBy AndAlso oRowView(CInt(GridColumns.GroupBy)) Is DBNull.Value Then
                        'changed from false to true
                        If CBool(oRowView(CInt(GridColumns.Show))) Then oRowView(CInt(GridColumns.GroupBy)) = GROUP_BY
                    ElseIf mbAllowGroupBy AndAlso Not oRowView(CInt(GridColumns.GroupBy)) Is DBNull.Value Then
                        If Not oRowView(CInt(GridColumns.Show)) Then oRowView(CInt(GridColumns.GroupBy)) = DBNull.Value
                    End If
                Next
            End If


            pAddCustomDataTableStyle(moGridTable)
        End Set
    End Property

    <System.ComponentModel.DefaultValue(False)> _
    Public Property AliasVisible() As Boolean
        Get
            Return mbAllowAlias
        End Get
        Set(ByVal Value As Boolean)
            ' Each visibility flag takes effect by rebuilding the grid columns from the current
            ' table.
            mbAllowAlias = Value
            pAddCustomDataTableStyle(moGridTable)
        End Set
    End Property

    <System.ComponentModel.DefaultValue(False)> _
    Public Property SortVisible() As Boolean
        Get
            Return mbAllowSort
        End Get
        Set(ByVal Value As Boolean)
            mbAllowSort = Value
            pAddCustomDataTableStyle(moGridTable)
        End Set
    End Property

    <System.ComponentModel.DefaultValue(False)> _
    Public Property ShowVisible() As Boolean
        Get
            Return mbAllowShow
        End Get
        Set(ByVal Value As Boolean)
            mbAllowShow = Value
            pAddCustomDataTableStyle(moGridTable)
        End Set
    End Property

    ''' <summary>
    ''' Adds a row for a column chosen elsewhere and returns it. Only the Name is filled, so Total
    ''' starts as "Group By" and Show as True from the column defaults. RowChanging is unhooked
    ''' first because the lookup entry is added only after Rows.Add, and the handler would otherwise
    ''' register a free-text column for the row. Failures are logged and rethrown, and the hook is
    ''' restored either way.
    ''' </summary>
    Public Function AddNewRow(ByVal voNewColumn As WhereClauseInfo.ColumnInfoBase) As DataRow
        Dim oRow As DataRow = Nothing

        moGridTableRowAdd = Nothing
        Try
            oRow = moGridTable.NewRow()
            oRow(0) = voNewColumn.QualifiedDisplayString()
            ' Mono keeps the new-row line as a pending row of the view, which hides the added row.
            AllowUserToAddRows = False
            moGridTable.Rows.Add(oRow)
            AllowUserToAddRows = True
            mcolRowLookup.Add(voNewColumn, oRow)
        Catch ex As Exception
            LogAndThrow(ex)
        Finally
            moGridTableRowAdd = moGridTable
        End Try
        Return oRow

    End Function

    ''' <summary>
    ''' When False, pAddORColumns adds nothing, so neither loading nor moving the current cell adds
    ''' OR columns to the table.
    ''' </summary>
    Public Property OrAllowed() As Boolean
        Get
            Return mbORAllowed
        End Get
        Set(ByVal Value As Boolean)
            mbORAllowed = Value
        End Set
    End Property
    ''' <summary>
    ''' Builds the six fixed columns Column, Alias, Total, Sort, Show and Criteria in the order
    ''' given by GridColumns, fills them from voWhereClauseInfo and binds the grid. vbAllowFreeForm
    ''' controls whether the view lets the user append rows, and the RowChanging handler turns those
    ''' rows into free-text columns.
    ''' </summary>
    Public Function GetWhereTable(ByVal voWhereClauseInfo As WhereClauseInfo, ByVal vbAllowGroupBy As Boolean, ByVal vbAllowFreeForm As Boolean) As DataTable
        Dim oSchema As New DataSet("Where")
        Dim oNewColumn As DataColumn

        Dim oSchemaTable As New DataTable("Where")
        moInfo = voWhereClauseInfo
        Me.AllowDrop = True

        With oSchemaTable
            oNewColumn = New DataColumn("Column", GetType(String))
            oNewColumn.AllowDBNull = False
            oNewColumn.MaxLength = 250
            oNewColumn.ReadOnly = False
            .Columns.Add(oNewColumn)

            oNewColumn = New DataColumn("Alias", GetType(String))
            oNewColumn.AllowDBNull = True
            oNewColumn.MaxLength = 50
            oNewColumn.ReadOnly = False
            .Columns.Add(oNewColumn)

            oNewColumn = New DataColumn("Total", GetType(String))
            oNewColumn.AllowDBNull = True
            oNewColumn.MaxLength = 50
            oNewColumn.DefaultValue = (GROUP_BY)
            .Columns.Add(oNewColumn)

            oNewColumn = New DataColumn("Sort", GetType(String))
            oNewColumn.AllowDBNull = True
            oNewColumn.MaxLength = 50
            .Columns.Add(oNewColumn)

            oNewColumn = New DataColumn("Show", GetType(Boolean))
            oNewColumn.AllowDBNull = False
            oNewColumn.DefaultValue = True
            .Columns.Add(oNewColumn)

            oNewColumn = New DataColumn("Criteria", GetType(String))
            oNewColumn.AllowDBNull = True
            .Columns.Add(oNewColumn)
            'Criteria columns
        End With

        ' The column rebuild this triggers acts on the table previously held in moGridTable, or
        ' does nothing on the first call; the rebuild at the end of this function covers the new
        ' table.
        GroupByVisible = vbAllowGroupBy

        pPopulateGrid(oSchemaTable)

        oSchema.Tables.Add(oSchemaTable)

        ' Marks the loaded rows Unchanged, so later edits are the only pending changes.
        oSchemaTable.AcceptChanges()
        Me.DataSource = moGridTableView

        ' Decides whether the grid offers a new-row line for free-form entries.
        moGridTableView.AllowNew = vbAllowFreeForm

        pAddCustomDataTableStyle(oSchemaTable)
        Return oSchemaTable
    End Function

    ''' <summary>
    ''' Replaces the lookup and the view, then adds one row for each WhereClauseInfo.Field in
    ''' moInfo.GridRows. Criteria keys map to table columns as key + 4, so key 1 goes to Criteria
    ''' (index 5), key 2 to OR1 (index 6) and so on; keys of zero or less are skipped.
    ''' </summary>
    Private Sub pPopulateGrid(ByVal voSchemaTable As DataTable)
        Dim nIndex As Integer = 0
        mcolRowLookup = New LookupDictionary


        moGridTable = voSchemaTable
        moGridTableRowAdd = Nothing
        moGridTableView = New DataView(moGridTable)

        voSchemaTable.Rows.Clear()


        For Each oField As WhereClauseInfo.Field In moInfo.GridRows
            nIndex += 1
            Dim oNewRow As DataRow = voSchemaTable.NewRow
            oNewRow(0) = oField.Col.QualifiedDisplayString()
            oNewRow(1) = oField.FieldAlias
            Dim sGroupBy As String = WhereClauseInfo.Field.GroupByToString(oField.GroupBy)
            oNewRow(2) = sGroupBy
            oNewRow(4) = oField.Show
            ' Stored as the same "asc", "desc" or empty strings that the Sort combo uses as
            ' values.
            oNewRow(3) = IIf(oField.Sort = WhereClauseInfo.Field.SortType.Ascending, "asc", IIf(oField.Sort = WhereClauseInfo.Field.SortType.Descending, "desc", ""))
            Dim oEntry As DictionaryEntry
            For Each oObj As Object In oField.Criteria
                oEntry = CType(oObj, DictionaryEntry)
                Dim nCol As Integer = CInt(oEntry.Key)
                If nCol > 0 Then
                    ' Asks for key + 6 columns, one more than the key needs, so a blank OR column
                    ' stays to the right of the last filled one; for example key 2 is written to
                    ' index 6 and the table grows to 8 columns.
                    pAddORColumns(nCol + CInt(GridColumns.OrCol) + 1)
                    ' Skips keys whose column does not exist, which can happen when OR columns are
                    ' not allowed.
                    If nCol < voSchemaTable.Columns.Count Then
                        Dim oValue As FreeTextCollection = DirectCast(oEntry.Value, FreeTextCollection)
                        Dim sText As String = oValue.DisplayText

                        If sText <> "" Then
                            oNewRow(CInt(GridColumns.OrCol) + nCol - CInt(GridColumns.FieldAlias)) = sText
                        End If
                    End If
                End If
            Next
            voSchemaTable.Rows.Add(oNewRow)
            ' Keyed by the new DataRow, so UpdateSourceTable and the handlers can find the field's
            ' column info from a grid row.
            mcolRowLookup.Add(oField.Col, oNewRow)
        Next
        ' Hooks RowChanging again now that the programmatic adds are done.
        moGridTableRowAdd = moGridTable
    End Sub

    ''' <summary>
    ''' Adds columns to the table until it has vnToCol of them, naming each new one "OR" plus its
    ''' position after Criteria (index 6 is OR1, index 7 is OR2). The rebuild that follows clears
    ''' and recreates the grid columns, so the current cell is saved first and restored afterwards;
    ''' -10 means there was none, and a failed restore is ignored.
    ''' </summary>
    Private Sub pAddORColumns(ByVal vnToCol As Integer)
        Dim bChanged As Boolean
        Dim nActiveCol As Integer = -10
        Dim nActiveRow As Integer
        If mbORAllowed Then
            If Not Me.CurrentCell Is Nothing Then
                nActiveCol = Me.CurrentCell.ColumnIndex
                nActiveRow = Me.CurrentCell.RowIndex
            End If
            With moGridTable
                Do While vnToCol > .Columns.Count
                    ' & binds looser than -, so the name uses Count - 5.
                    Dim oOrColumn As DataColumn = New DataColumn("OR" & .Columns.Count - CInt(GridColumns.OrCol), GetType(String))
                    oOrColumn.AllowDBNull = True
                    .Columns.Add(oOrColumn)
                    bChanged = True
                Loop
            End With

            If bChanged Then pAddCustomDataTableStyle(moGridTable)
            Try
                If nActiveCol <> -10 Then Me.CurrentCell = Me(nActiveCol, nActiveRow)
            Catch ex As Exception
            End Try
        End If


    End Sub

    ''' <summary>
    ''' Copies the DataTable values of moTables.Tables into a Collection keyed by TableName; a
    ''' second table of the same name makes Collection.Add throw.
    ''' </summary>
    Private Function pcolGetTableCollection() As Collection
        Dim colTable As New Collection
        Dim oEntry As DictionaryEntry
        Dim oTable As DataTable
        For Each oObj As Object In moTables.Tables
            oEntry = CType(oObj, DictionaryEntry)
            oTable = DirectCast(oEntry.Value, DataTable)
            colTable.Add(oTable, oTable.TableName, Nothing, Nothing)
        Next
        Return colTable
    End Function

    ''' <summary>
    ''' Rebuilds moInfo.GridRows from the grid rows in the view's current order, which reflects any
    ''' drag reordering. Each row becomes a new WhereClauseInfo.Field built from the row's looked-up
    ''' column info. Sort is copied only while the Sort column is visible, and a row whose
    ''' conversion throws is left out without an error.
    ''' </summary>
    Public Sub UpdateSourceTable()
        Dim cTable As Collection = pcolGetTableCollection()

        moInfo.HasGroupBy = GroupByVisible
        moInfo.GridRows.Clear()
        Dim oRowView As DataRowView, oColInfo As WhereClauseInfo.ColumnInfoBase
        Dim bShow As Boolean
        Dim sAlias As String
        Dim sGroupBy As String
        Dim sSort As String
        ' Reads back through a fresh view over the same table, with no filter or sort.
        moGridTableView = New DataView(moGridTableView.Table)
        If moGridTableView.Table.Columns.Count = 0 Then
            Throw New ApplicationException("No columns in table")
        End If
        For Each oRowView In moGridTableView
            If oRowView.Row Is Nothing Then Throw New ApplicationException("Row is nothing")
            oColInfo = DirectCast(mcolRowLookup.Item(oRowView.Row), WhereClauseInfo.ColumnInfoBase)
            bShow = CBool(oRowView(4))

            ' DBNull in Sort, Total or Alias is read as an empty string.
            If oRowView(3) Is DBNull.Value Then
                sSort = ""
            Else
                sSort = CStr(oRowView(3))
            End If
            If oRowView(2) Is DBNull.Value Then
                sGroupBy = ""
            Else
                sGroupBy = CStr(oRowView(2))
            End If
            If oRowView(1) Is DBNull.Value Then
                sAlias = ""
            Else
                sAlias = CStr(oRowView(1))
            End If

            ' A shown row with an aggregate and no alias gets a generated alias: the aggregate
            ' without spaces (CountDistinct shortened to CntD), "_", the table name without
            ' spaces, "_", then the field's EditFieldString, or "All" for an all-columns row. For
            ' example Sum on table "Order Lines" gives "Sum_OrderLines_" followed by the field
            ' string. Columns that are not table-based get only the field string or "All".
            If GroupByVisible AndAlso sAlias = "" AndAlso sGroupBy <> GROUP_BY Then
                If bShow Then
                    Dim sNewGB As String = sGroupBy.Replace(" ", "")

                    If sNewGB = "CountDistinct" Then sNewGB = "CntD"

                    If TypeOf oColInfo Is WhereClauseInfo.ColumnInfoTableBase Then
                        Dim o As New DBTable.DataTableHelper(DirectCast(oColInfo, WhereClauseInfo.ColumnInfoTableBase).Table)
                        sAlias = sNewGB & "_" & o.TableName.Replace(" ", "") & "_"
                    End If
                    If TypeOf oColInfo Is WhereClauseInfo.ColumnInfoAll Then
                        sAlias &= "All"
                    Else
                        sAlias &= oColInfo.EditFieldString
                    End If
                End If
            End If


            ' Free-text rows keep their expression in the Name cell, so the edited text is copied
            ' back into the column info.
            If TypeOf oColInfo Is WhereClauseInfo.ColumnInfoFreeText Then
                DirectCast(oColInfo, WhereClauseInfo.ColumnInfoFreeText).FreeText = New FreeTextCollection(CStr(oRowView(0)))
            End If
            Try

                Dim oField As WhereClauseInfo.Field = New WhereClauseInfo.Field(oColInfo)
                If SortVisible Then oField.Sort = CInt(IIf(sSort = "asc", WhereClauseInfo.Field.SortType.Ascending, IIf(sSort = "desc", WhereClauseInfo.Field.SortType.Descending, WhereClauseInfo.Field.SortType.None)))
                oField.FieldAlias = sAlias
                oField.Show = bShow
                oField.GroupBy = WhereClauseInfo.Field.GroupByToType(sGroupBy)
                Dim nCriteriaCol As Integer = 0
                ' Column 5 (Criteria) becomes criteria key 1, column 6 (OR1) key 2, and so on,
                ' which reverses pPopulateGrid; blank cells, including DBNull that & "" turns into
                ' an empty string, add no criteria.
                For nCol As Integer = 5 To moGridTable.Columns.Count - 1
                    nCriteriaCol = nCriteriaCol + 1
                    Dim sValue As String = CStr(oRowView(nCol) & "")
                    If sValue <> "" Then
                        Dim oFcol As New FreeTextCollection(sValue)
                        oField.Criteria.Add(oFcol, nCriteriaCol)
                    End If
                Next

                moInfo.GridRows.Add(oField)
            Catch ex As Exception

            End Try
        Next
    End Sub

    ''' <summary>
    ''' Clears and recreates every grid column in a fixed order: Name, then Alias, Total, Sort and
    ''' Show when their flags are on, then Criteria, then one column for each OR table column from
    ''' index 6 on. With all flags on, mnNormalColsVisible becomes 6; with all off it is 2. Does
    ''' nothing when voTable is Nothing.
    ''' </summary>
    Private Sub pAddCustomDataTableStyle(ByVal voTable As DataTable)
        If Not voTable Is Nothing Then
            Dim nCol As Integer
            Dim nNextCol As Integer = 0
            Me.Columns.Clear()

            moColColumn = New DataGridViewTextBoxColumn
            moColColumn.HeaderText = "Name"
            moColColumn.Name = "Column"
            moColColumn.DataPropertyName = "Column"
            moColColumn.Width = 250
            moColColumn.ReadOnly = False
            Me.Columns.Add(moColColumn)
            nNextCol += 1

            If AliasVisible Then
                Dim colAlias As New DataGridViewTextBoxColumn
                With colAlias
                    .Width = 120
                    .HeaderText = "Alias"
                    .Name = "Alias"
                    .DataPropertyName = "Alias"
                End With
                Me.Columns.Add(colAlias)
                nNextCol += 1
            End If


            If GroupByVisible Then
                Dim colGroupBy As New DataGridViewComboBoxColumn
                colGroupBy.DataSource = poGroupByList()
                colGroupBy.ValueMember = "Value"
                colGroupBy.DisplayMember = "Display"
                colGroupBy.HeaderText = "Total"
                colGroupBy.Name = "Total"
                colGroupBy.DataPropertyName = "Total"
                colGroupBy.Width = 80
                Me.Columns.Insert(nNextCol, colGroupBy)
                nNextCol += 1
            End If

            If SortVisible Then
                Dim colSort As New DataGridViewComboBoxColumn
                colSort.DataSource = (poSortByList())
                colSort.ValueMember = "Value"
                colSort.DisplayMember = "Display"
                colSort.HeaderText = "Sort"
                colSort.Name = "Sort"
                colSort.DataPropertyName = "Sort"
                colSort.Width = 60
                Me.Columns.Insert(nNextCol, colSort)
                nNextCol += 1
            End If

            If ShowVisible Then
                Dim colCheckBox As New DataGridViewCheckBoxColumn
                colCheckBox.HeaderText = "Show"
                colCheckBox.Name = "Show"
                colCheckBox.DataPropertyName = "Show"
                colCheckBox.Width = 40
                Me.Columns.Insert(nNextCol, colCheckBox)
                nNextCol += 1
            End If
            Dim colCriteria As New DataGridWhereText
            colCriteria.HeaderText = "Criteria"
            colCriteria.Name = "Criteria"
            colCriteria.DataPropertyName = "Criteria"
            colCriteria.Width = 80
            Me.Columns.Insert(nNextCol, colCriteria)
            nNextCol += 1

            For nCol = 6 To voTable.Columns.Count - 1
                colCriteria = New DataGridWhereText
                ' DataPropertyName must match the name pAddORColumns gave the table column, so
                ' index 7 binds to OR2.
                colCriteria.DataPropertyName = "OR" & nCol - CInt(GridColumns.OrCol)
                colCriteria.Name = colCriteria.DataPropertyName
                colCriteria.HeaderText = "OR"
                colCriteria.Width = 80
                Me.Columns.Add(colCriteria)
            Next
            mnNormalColsVisible = nNextCol
        End If
    End Sub

#End Region

#Region " Enums "

    ''' <summary>
    ''' Table column indexes of the fixed columns; OrCol (5) is the Criteria column, the first of
    ''' the criteria columns.
    ''' </summary>
    Private Enum GridColumns
        FieldName
        FieldAlias
        GroupBy
        Sort
        Show
        OrCol
    End Enum

#End Region

    ''' <summary>
    ''' Display and value are the same text, so the Total column stores these words;
    ''' UpdateSourceTable compares them with GROUP_BY and "CountDistinct" and passes them to
    ''' GroupByToType.
    ''' </summary>
    Private Function poGroupByList() As ArrayList
        Dim oList As New ArrayList

        oList.Add(New DataGridComboBoxItem(GROUP_BY, GROUP_BY))
        oList.Add(New DataGridComboBoxItem("Sum", "Sum"))
        oList.Add(New DataGridComboBoxItem("Avg", "Avg"))
        oList.Add(New DataGridComboBoxItem("Min", "Min"))
        oList.Add(New DataGridComboBoxItem("Max", "Max"))
        oList.Add(New DataGridComboBoxItem("Count", "Count"))
        oList.Add(New DataGridComboBoxItem("CountDistinct", "CountDistinct"))
        oList.Add(New DataGridComboBoxItem("StdDev", "StdDev"))
        oList.Add(New DataGridComboBoxItem("Var", "Var"))
        oList.Add(New DataGridComboBoxItem("First", "First"))
        oList.Add(New DataGridComboBoxItem("Last", "Last"))
        oList.Add(New DataGridComboBoxItem("Expression", "Expression"))
        Return oList

    End Function

    ''' <summary>
    ''' The (none) entry stores an empty string, which UpdateSourceTable reads as no sort.
    ''' </summary>
    Private Function poSortByList() As ArrayList
        Dim oCombo As New ArrayList

        oCombo.Add(New DataGridComboBoxItem("(none)", ""))
        oCombo.Add(New DataGridComboBoxItem("asc", "asc"))
        oCombo.Add(New DataGridComboBoxItem("desc", "desc"))
        Return oCombo
    End Function

#Region "Overridable methods overrides"

    ''' <summary>
    ''' Keeps one blank OR column to the right of the current one by converting the grid column
    ''' index into a table column count. With all optional columns visible (mnNormalColsVisible 6),
    ''' standing on Criteria at index 5 asks for 5 + 5 - 6 + 3 = 7 columns, so OR1 exists; standing
    ''' on OR1 at index 6 asks for 8. Columns left of Criteria ask for a count the table already
    ''' has. The OR columns are added before the base call raises CurrentCellChanged, so the handler
    ''' below sets ReadOnly on the rebuilt Name column.
    ''' </summary>
    Protected Overrides Sub OnCurrentCellChanged(ByVal e As System.EventArgs)

        Try
            Dim nCurrentCol As Integer = 0
            If Not Me.CurrentCell Is Nothing Then
                nCurrentCol = CurrentCell.ColumnIndex
            End If

            pAddORColumns(nCurrentCol + CInt(GridColumns.OrCol) - mnNormalColsVisible + 3)

        Catch Ex As Exception
            ShowError(Ex, "")
        End Try

        MyBase.OnCurrentCellChanged(e)
    End Sub

#End Region

    ''' <summary>
    ''' Applies the editing rules to each proposed cell value before it is stored; Name edits pass
    ''' unchanged.
    ''' </summary>
    Private Sub moTable_ColumnChanging(ByVal sender As Object, ByVal e As DataColumnChangeEventArgs) Handles moGridTable.ColumnChanging
        Select Case True
            Case e.Column Is moGridTable.Columns(CInt(GridColumns.FieldName))
            Case e.Column Is moGridTable.Columns(CInt(GridColumns.Show))
                If GroupByVisible Then
                    ' The handler is detached while this row's Total and Alias change, so those
                    ' nested assignments skip the Total rule, which would still see the old Show
                    ' value; the Finally block attaches it again.
                    RemoveHandler moGridTable.ColumnChanging, AddressOf moTable_ColumnChanging
                    Try
                        ' Showing a row with no Total gives it "Group By"; hiding a row clears its
                        ' Total and Alias.
                        If CBool(e.ProposedValue) Then
                            If e.Row(CInt(GridColumns.GroupBy)) Is DBNull.Value Then
                                e.Row(CInt(GridColumns.GroupBy)) = (GROUP_BY)
                            End If
                        Else
                            e.Row(CInt(GridColumns.GroupBy)) = DBNull.Value
                            e.Row(CInt(GridColumns.FieldAlias)) = DBNull.Value
                        End If

                    Catch ex As Exception
                        LogAndThrow(ex)
                    Finally
                        AddHandler moGridTable.ColumnChanging, AddressOf moTable_ColumnChanging
                    End Try
                End If
            Case e.Column Is moGridTable.Columns(CInt(GridColumns.GroupBy))
                If GroupByVisible Then
                    ' A hidden row cannot hold a Total while grouping is on.
                    If Not e.Row(CInt(GridColumns.Show)) Then
                        e.ProposedValue = DBNull.Value
                    End If
                    ' Choosing "Group By" for an all-columns row (Name ending in ".*") blanks
                    ' Alias, Sort and every criteria cell and sets Show to False; each of these
                    ' assignments re-enters this handler.
                    If e.ProposedValue IsNot DBNull.Value AndAlso e.ProposedValue = GROUP_BY AndAlso e.Row(0) IsNot DBNull.Value AndAlso CStr(e.Row(0)).EndsWith(".*") Then
                        For nCol As Integer = 0 To moGridTable.Columns.Count - 1
                            Select Case nCol
                                Case 0, GridColumns.GroupBy
                                Case CType(GridColumns.Show, Integer)
                                    e.Row.Item(nCol) = False
                                Case Else
                                    e.Row.Item(nCol) = DBNull.Value
                            End Select
                        Next
                    End If
                End If
            Case Else
                ' Covers Alias, Sort, Criteria and the OR columns. An all-columns row keeps such a
                ' value only while grouping is on and its Total is an aggregate other than "Group
                ' By"; "Orders.*" with Total "Count" accepts a criteria, while with "Group By" the
                ' value becomes DBNull. An Alias typed on a hidden row is also dropped.
                Dim bISAllCol As Boolean = False
                If e.Row(0) IsNot DBNull.Value Then
                    bISAllCol = Strings.Right(CStr(e.Row(0)), 2) = ".*"
                End If
                Dim bGBHasValue As Boolean = (GroupByVisible AndAlso e.Row(CInt(GridColumns.GroupBy)) IsNot DBNull.Value AndAlso Not e.Row(CInt(GridColumns.GroupBy)) = (GROUP_BY))
                Dim bRemoveValue As Boolean = False
                If bISAllCol AndAlso GroupByVisible AndAlso Not bGBHasValue Then bRemoveValue = True

                If bISAllCol AndAlso Not GroupByVisible Then bRemoveValue = True

                If e.Column Is moGridTable.Columns(1) AndAlso Not e.Row(4) Then bRemoveValue = True

                If bRemoveValue Then e.ProposedValue = DBNull.Value
        End Select


    End Sub
    ''' <summary>
    ''' Stops the grid from throwing its own error for a bad cell value. An empty Name
    ''' (NoNullAllowedException) cancels the edit and is reported with a message through the thrown
    ''' and caught ApplicationException; any other error is shown as it is.
    ''' </summary>
    Private Sub WhereGrid_DataError(ByVal sender As Object, ByVal e As DataGridViewDataErrorEventArgs) Handles Me.DataError

        e.ThrowException = False
        Try
            Select Case True
                Case TypeOf e.Exception Is System.Data.NoNullAllowedException
                    e.Cancel = True
                    Throw New ApplicationException("You must specify a Name / Calculated Value for this criteria.")
                Case Else
                    ShowError(e.Exception, "")
            End Select
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    'Drag and drop handling

#Region " Overrided Methods "

    Private Sub WhereGrid_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        Try

            moMDInfo = Me.HitTest(e.X, e.Y)
            ' Only a press whose hit type is RowHeader arms a drag.
            If moMDInfo.Type = DataGridViewHitTestType.RowHeader Then
                Try
                    ' Moves the current cell to the pressed row; leaving the previous row can
                    ' raise NoNullAllowedException when its Name is empty, which is ignored here.
                    Me.CurrentCell = Me(0, moMDInfo.RowIndex)
                Catch exNull As NoNullAllowedException
                End Try
            End If

        Catch ex As Exception
            ShowError(ex, "")
        End Try

    End Sub

    Private Sub WhereGrid_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        ' Releasing the button disarms any pending drag.
        moMDInfo = Nothing
    End Sub

    Private Sub WhereGrid_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        ' Starts a Move drag of the pressed row's DataRowView once the mouse moves after a
        ' row-header press. Rows at or past the view count, such as the blank new-row line, cannot
        ' be dragged, and the press is forgotten after the first move either way.
        Try
            If Not moMDInfo Is Nothing Then
                If Not Me.DataSource Is Nothing Then
                    If moMDInfo.Type = DataGridViewHitTestType.RowHeader Then
                        Dim oView As DataView = DirectCast(Me.DataSource, DataView)
                        If moMDInfo.RowIndex < oView.Count Then
                            Dim oDragRow As DataRowView = oView(moMDInfo.RowIndex)
                            Me.DoDragDrop(oDragRow, DragDropEffects.Move)
                        End If
                    End If
                End If
            End If
            moMDInfo = Nothing
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    Private Sub WhereGrid_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragOver
        Try
            'If the constrained list contains this object
            Dim oDragRow As DataRowView = poGetDragRow(e)

            ' Only rows of this grid's own table are accepted. Over a row header the current cell
            ' follows the pointer, so CurrentRow marks the drop target that DragDrop reads;
            ' anywhere else the drop is refused.
            If Not oDragRow Is Nothing Then
                Dim pt As Point = Me.PointToClient(New Point(e.X, e.Y))
                Dim hti As DataGridView.HitTestInfo = Me.HitTest(pt.X, pt.Y)
                If Not hti.Equals(DataGridView.HitTestInfo.Nowhere) AndAlso hti.Type = DataGridViewHitTestType.RowHeader Then
                    Me.CurrentCell = Me(0, hti.RowIndex)
                    e.Effect = DragDropEffects.Move
                Else
                    e.Effect = DragDropEffects.None
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Returns the dragged DataRowView only when it belongs to the table behind the grid's
    ''' DataView, and Nothing otherwise.
    ''' </summary>
    Private Function poGetDragRow(ByVal e As System.Windows.Forms.DragEventArgs) As DataRowView
        'See if the data should be dropped at this point

        If e.Data.GetDataPresent(GetType(DataRowView)) Then
            Dim oDragRow As DataRowView = DirectCast(e.Data.GetData(GetType(DataRowView)), DataRowView)
            If oDragRow.Row.Table Is DirectCast(Me.DataSource, DataView).Table Then
                Dim pt As Point = Me.PointToClient(New Point(e.X, e.Y))
                Dim hti As DataGridView.HitTestInfo = Me.HitTest(pt.X, pt.Y)
                Return oDragRow
            End If
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Moves the dragged row to the index of the current row by clearing the table and adding the
    ''' same DataRow objects back in a new order, so mcolRowLookup, keyed by those rows, still finds
    ''' each row's column info. mbOKToUpdate is False and RowChanging is unhooked for the whole
    ''' rebuild; any failure is logged, rethrown and shown.
    ''' </summary>
    Private Sub WhereGrid_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragDrop
        Try
            Dim oDragRow As DataRowView = poGetDragRow(e)

            If Not oDragRow Is Nothing Then
                mbOKToUpdate = False
                Try
                    moGridTableRowAdd = Nothing
                    Dim pt As Point = Me.PointToClient(New Point(e.X, e.Y))
                    Dim hti As DataGridView.HitTestInfo = Me.HitTest(pt.X, pt.Y)
                    If Not hti.Equals(DataGridView.HitTestInfo.Nowhere) Then
                        Dim oRow As DataRow = oDragRow.Row
                        Dim oTable As DataTable = oRow.Table
                        Dim nNewRowIndex As Integer = CurrentRow.Index
                        If nNewRowIndex > -1 Then
                            Dim oView As DataView = DirectCast(Me.DataSource, DataView)

                            If Not oView(nNewRowIndex).Row Is oRow Then
                                Dim colRows As New Microsoft.VisualBasic.Collection
                                Dim loRowLookup As New LookupDictionary

                                Dim oTableView As New DataView(oTable)
                                Dim oOldRowView As DataRowView
                                ' Each row's values are saved by ItemArray before Rows.Clear and
                                ' written back just before that row is added again.
                                For Each oOldRowView In oTableView
                                    colRows.Add(oOldRowView.Row, Nothing, Nothing, Nothing)
                                    loRowLookup.Add(oOldRowView.Row.ItemArray(), oOldRowView.Row)
                                Next
                                oTable.Rows.Clear()

                                ' Walks the saved rows in order, inserting the dragged row when
                                ' the table reaches the target index and skipping it at its old
                                ' place. With rows A, B, C, D, dropping D on index 1 gives A, D,
                                ' B, C, and dropping A on index 2 gives B, C, A, D. If the target
                                ' is never reached, the dragged row goes last.
                                Do While colRows.Count > 0 Or nNewRowIndex > -1
                                    Dim oOldRow As DataRow
                                    If colRows.Count > 0 Then
                                        oOldRow = DirectCast(colRows(1), DataRow)
                                    Else
                                        oOldRow = Nothing
                                    End If
                                    If nNewRowIndex = oTable.Rows.Count Or colRows.Count = 0 Then
                                        oRow.ItemArray = DirectCast(loRowLookup.Item(oRow), Object())
                                        oTable.Rows.Add(oRow)
                                        nNewRowIndex = -1
                                    ElseIf Not oOldRow Is oRow Then
                                        oOldRow.ItemArray = DirectCast(loRowLookup.Item(oOldRow), Object())
                                        oTable.Rows.Add(oOldRow)
                                        colRows.Remove(1)
                                    Else
                                        colRows.Remove(1)
                                    End If
                                Loop
                                oRow.BeginEdit()
                                oRow.EndEdit()
                                ' Leaves the current cell on the row under the pointer.
                                Me.CurrentCell = Me(0, hti.RowIndex)
                            End If
                        End If
                    End If
                Catch ex As Exception
                    LogAndThrow(ex)
                Finally
                    mbOKToUpdate = True
                    moGridTableRowAdd = moGridTable
                End Try
            End If
        Catch Ex As Exception
            ShowError(Ex, "")
        End Try
    End Sub
#End Region

    Protected Overrides Sub OnPaint(ByVal pe As System.Windows.Forms.PaintEventArgs)

        ' Exceptions from painting are discarded so a failed repaint does not stop the grid.
        Try
            MyBase.OnPaint(pe)
        Catch Ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Lets the Name cell be edited only on free-text rows and on the new-row line past the last
    ''' data row; other rows show a fixed column name. A fresh view with the same filter and only
    ''' current rows maps CurrentRow.Index to its DataRow.
    ''' </summary>
    Private Sub WhereGrid_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.CurrentCellChanged
        Try
            Dim oView As New DataView(moGridTableView.Table)
            Dim oColInfo As WhereClauseInfo.ColumnInfoBase
            oView.RowFilter = moGridTableView.RowFilter
            oView.RowStateFilter = DataViewRowState.CurrentRows
            If Not CurrentCell Is Nothing AndAlso CurrentRow.Index > oView.Count - 1 Then
                moColColumn.ReadOnly = False
                Return
            ElseIf CurrentCell Is Nothing Then
                Return
            End If

            Dim oRowView As DataRowView = oView(CurrentRow.Index)
            If Not oRowView Is Nothing Then
                oColInfo = DirectCast(mcolRowLookup.Item(oRowView.Row), WhereClauseInfo.ColumnInfoBase)
                If Not oColInfo Is Nothing Then
                    If Not moColColumn Is Nothing Then
                        If TypeOf oColInfo Is WhereClauseInfo.ColumnInfoFreeText Then
                            moColColumn.ReadOnly = False
                        Else
                            moColColumn.ReadOnly = True
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Gives a row that the user typed into the new-row line a free-text column info built from its
    ''' Name text. Rows added by pPopulateGrid, AddNewRow or DragDrop do not reach here because
    ''' moGridTableRowAdd is Nothing while they are added, and the Contains check skips rows that
    ''' are already registered.
    ''' </summary>
    Private Sub moGridTableRowAdd_RowChanging(ByVal sender As Object, ByVal e As System.Data.DataRowChangeEventArgs) Handles moGridTableRowAdd.RowChanging
        Try
            If e.Action = DataRowAction.Add AndAlso Not mcolRowLookup.Contains(e.Row) Then
                Dim oCol As New WhereClauseInfo.ColumnInfoFreeText(CStr(e.Row("Column")))
                mcolRowLookup.Add(oCol, e.Row)
            End If
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

    Private Sub moGridTable_RowDeleted(ByVal sender As Object, ByVal e As System.Data.DataRowChangeEventArgs) Handles moGridTable.RowDeleted
        ' Any error from resetting the current cell after a delete is ignored.
        On Error Resume Next
        Me.CurrentCell = Me(0, -1)
    End Sub
End Class
