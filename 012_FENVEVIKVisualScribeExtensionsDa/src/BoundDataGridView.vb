Imports System.Windows.Forms

''' <summary>
''' The grid that WhereGrid and DataGridSchema build on. Under Mono a bound DataGridView adds the
''' pending row as soon as the new-row line is entered, enters itself again while doing so, and
''' commits the empty row when it is left, which fails on a column that refuses nulls. Under Mono
''' these grids skip that step and add the row when a value typed on the new-row line is
''' validated, as the grid adds it under .NET; an error goes to DataError.
''' </summary>
Friend Class BoundDataGridView
    Inherits DataGridView

    Private Shared ReadOnly mbMono As Boolean = Type.GetType("Mono.Runtime") IsNot Nothing

    Protected Overrides Sub OnUserAddedRow(ByVal e As DataGridViewRowEventArgs)
        If Not mbMono Then MyBase.OnUserAddedRow(e)
    End Sub

    Protected Overrides Sub OnCellValidating(ByVal e As DataGridViewCellValidatingEventArgs)
        Dim oCell As DataGridViewCell = Nothing
        If mbMono AndAlso e.RowIndex = NewRowIndex Then oCell = Rows(e.RowIndex).Cells(e.ColumnIndex)
        If oCell Is Nothing OrElse Equals(e.FormattedValue, oCell.FormattedValue) Then
            MyBase.OnCellValidating(e)
            Return
        End If
        e.Cancel = True
        Try
            Dim oTable As DataTable = CType(DataSource, DataView).Table
            Dim oRow As DataRow = oTable.NewRow()
            oRow(Columns(e.ColumnIndex).DataPropertyName) = oCell.ParseFormattedValue(e.FormattedValue, oCell.InheritedStyle, Nothing, Nothing)
            CancelEdit()
            oTable.Rows.Add(oRow)
        Catch ex As Exception
            OnDataError(True, New DataGridViewDataErrorEventArgs(ex, e.ColumnIndex, e.RowIndex, DataGridViewDataErrorContexts.Commit))
        End Try
    End Sub
End Class
