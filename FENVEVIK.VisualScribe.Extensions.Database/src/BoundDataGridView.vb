Imports System.Windows.Forms

''' <summary>
''' The grid that WhereGrid and DataGridSchema build on. Under Mono a bound DataGridView adds the
''' pending row as soon as the new-row line is entered, enters itself again while doing so, and
''' commits the empty row when it is left, which fails on a column that refuses nulls. Under Mono
''' these grids keep the values typed on the new-row line in a row of their own, shown on that
''' line, and add it to the table once it holds every value the table needs, or when the line is
''' left, as the grid adds it under .NET; an error goes to DataError.
''' </summary>
Friend Class BoundDataGridView
    Inherits DataGridView

    Private Shared ReadOnly mbMono As Boolean = Type.GetType("Mono.Runtime") IsNot Nothing
    Private moPending As DataRow
    Private mbEnteringNewRow As Boolean

    Protected Overrides Sub OnUserAddedRow(ByVal e As DataGridViewRowEventArgs)
        If Not mbMono Then MyBase.OnUserAddedRow(e)
    End Sub

    Protected Overrides Sub OnCellFormatting(ByVal e As DataGridViewCellFormattingEventArgs)
        If moPending IsNot Nothing AndAlso e.RowIndex = NewRowIndex AndAlso Columns(e.ColumnIndex).DataPropertyName <> "" Then
            e.Value = moPending(Columns(e.ColumnIndex).DataPropertyName)
        End If
        MyBase.OnCellFormatting(e)
    End Sub

    Protected Overrides Sub OnCellValidating(ByVal e As DataGridViewCellValidatingEventArgs)
        Dim oCell As DataGridViewCell = Nothing
        If mbMono AndAlso e.RowIndex = NewRowIndex Then oCell = Rows(e.RowIndex).Cells(e.ColumnIndex)
        If oCell Is Nothing OrElse Equals(e.FormattedValue, oCell.FormattedValue) Then
            MyBase.OnCellValidating(e)
            Return
        End If
        Try
            If moPending Is Nothing Then moPending = CType(DataSource, DataView).Table.NewRow()
            moPending(Columns(e.ColumnIndex).DataPropertyName) = oCell.ParseFormattedValue(e.FormattedValue, oCell.InheritedStyle, Nothing, Nothing)
            CancelEdit()
            moPending.Table.Rows.Add(moPending)
            moPending = Nothing
        Catch ex As NoNullAllowedException
            ' Waits for the other values.
        Catch ex As Exception
            OnDataError(True, New DataGridViewDataErrorEventArgs(ex, e.ColumnIndex, e.RowIndex, DataGridViewDataErrorContexts.Commit))
        End Try
    End Sub

    Protected Overrides Sub OnDataError(ByVal displayErrorDialogIfNoHandler As Boolean, ByVal e As DataGridViewDataErrorEventArgs)
        ' Mono writing the new-row line into a row that is not there.
        If mbMono AndAlso e.RowIndex = NewRowIndex AndAlso TypeOf e.Exception Is NullReferenceException Then Return
        MyBase.OnDataError(displayErrorDialogIfNoHandler, e)
    End Sub

    Protected Overrides Function SetCurrentCellAddressCore(ByVal columnIndex As Integer, ByVal rowIndex As Integer, ByVal setAnchorCellAddress As Boolean, ByVal validateCurrentCell As Boolean, ByVal throughMouseClick As Boolean) As Boolean
        ' Under Mono entering the new-row line sets the binding position, which the list clamps to
        ' its last row; the move back there that follows is refused.
        If mbEnteringNewRow Then Return False
        If moPending IsNot Nothing AndAlso rowIndex <> NewRowIndex Then
            Dim oRow As DataRow = moPending
            moPending = Nothing
            Try
                oRow.Table.Rows.Add(oRow)
            Catch ex As Exception
                OnDataError(True, New DataGridViewDataErrorEventArgs(ex, CurrentCellAddress.X, NewRowIndex, DataGridViewDataErrorContexts.Commit))
                InvalidateRow(NewRowIndex)
            End Try
        End If
        mbEnteringNewRow = mbMono AndAlso rowIndex = NewRowIndex
        Try
            Return MyBase.SetCurrentCellAddressCore(columnIndex, rowIndex, setAnchorCellAddress, validateCurrentCell, throughMouseClick)
        Finally
            mbEnteringNewRow = False
        End Try
    End Function
End Class
