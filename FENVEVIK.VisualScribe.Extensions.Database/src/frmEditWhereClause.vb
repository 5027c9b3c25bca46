''' <summary>
''' Dialog that edits a where clause in a WhereGrid. A double click on a field of the source
''' tables adds it to the grid.
''' </summary>
Friend Class frmEditWhereClause
    Inherits Form

    Private dgWhere As New WhereGrid
    Private WithEvents lstFields As New ListBox

    Public Sub New()
        Dim loButtons As New Panel, loOK As New Button, loCancel As New Button
        loButtons.Dock = DockStyle.Bottom
        loButtons.Height = 36
        loOK.Text = "OK"
        loOK.DialogResult = DialogResult.OK
        loOK.SetBounds(450, 6, 75, 23)
        loCancel.Text = "Cancel"
        loCancel.DialogResult = DialogResult.Cancel
        loCancel.SetBounds(531, 6, 75, 23)
        loButtons.Controls.AddRange(New Control() {loOK, loCancel})
        lstFields.Dock = DockStyle.Left
        lstFields.Width = 160
        dgWhere.Dock = DockStyle.Fill
        Controls.AddRange(New Control() {dgWhere, lstFields, loButtons})
        AcceptButton = loOK
        CancelButton = loCancel
        ClientSize = New Size(612, 320)
        loOK.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        loCancel.Anchor = loOK.Anchor
        StartPosition = FormStartPosition.CenterParent
    End Sub

    ''' <summary>
    ''' Shows the where clause for editing. On OK the grid is written back to voInfo and True is
    ''' returned; the caller saves or restores voInfo.
    ''' </summary>
    Public Function EditWhere(ByVal voParent As IWin32Window, ByVal voInfo As WhereClauseInfo, ByVal vbAllowOr As Boolean, _
                              ByVal vsCaption As String, ByVal vbAllowFreeForm As Boolean) As Boolean
        Text = vsCaption
        dgWhere.OrAllowed = vbAllowOr
        dgWhere.FromTables = voInfo.SelFields
        For Each loEntry As DictionaryEntry In voInfo.SelFields.Tables
            Dim loTable As DataTable = CType(loEntry.Value, DataTable)
            pAddField(New WhereClauseInfo.ColumnInfoAll(loTable))
            For Each loCol As DataColumn In loTable.Columns
                pAddField(New WhereClauseInfo.ColumnInfoSingle(loCol))
            Next
        Next
        dgWhere.GetWhereTable(voInfo, False, vbAllowFreeForm)
        If ShowDialog(voParent) = DialogResult.OK Then
            dgWhere.UpdateSourceTable()
            Return True
        End If
        Return False
    End Function

    Private Sub pAddField(ByVal voCol As WhereClauseInfo.ColumnInfoBase)
        lstFields.Items.Add(New Utility.GenericListItem(voCol.QualifiedDisplayString, voCol))
    End Sub

    Private Sub lstFields_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles lstFields.DoubleClick
        Try
            If lstFields.SelectedItem IsNot Nothing Then
                dgWhere.AddNewRow(CType(CType(lstFields.SelectedItem, Utility.GenericListItem).Value, WhereClauseInfo.ColumnInfoBase))
            End If
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub

End Class
