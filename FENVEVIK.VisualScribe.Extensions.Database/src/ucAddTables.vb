' A picker control that lists database tables and raises AddClick with the names the user chooses,
' or CloseClick when the user closes it. Init must be called before anything else: it stores the
' full table list, the collection of existing tables and the duplicates flag, and then fills the
' list. When duplicates are barred, a table that is already in the existing collection's selected
' DataSet is left out. After each add the list is rebuilt, so a table that the AddClick handlers
' added drops out.
Option Explicit On
Option Strict On

Imports System.Data
Imports FENVEVIK.VisualScribe.VisualScribeException

Friend Class ucAddTables
    Inherits System.Windows.Forms.UserControl

    Public Event AddClick(sender As Object, e As TablesEventArgs)
    Public Event CloseClick(sender As Object, e As EventArgs)

    Private maryAllTables As DBTable.DataTableName()
    Private mcolExistingTables As TableList.TablesCollection
    Private mbDuplicatesAllowed As Boolean

    Public Sub Init(varyAllTables As DBTable.DataTableName(), _
                    vcolExistingTables As TableList.TablesCollection, _
                    vbDuplicatesAllowed As Boolean)
        maryAllTables = varyAllTables
        mcolExistingTables = vcolExistingTables
        mbDuplicatesAllowed = vbDuplicatesAllowed
        pPopulateForm()
    End Sub

    Public Sub SetDBName(vsDBName As String)
        ' Before Init the array is Nothing, so the call does nothing; otherwise each entry gets
        ' the new DBName and the list is rebuilt.
        If (Not maryAllTables Is Nothing) Then
            For Each loTable In maryAllTables
                loTable.DBName = vsDBName
            Next
            pPopulateForm()
        End If
    End Sub

    Private Sub pPopulateForm()
        lstTables.Items.Clear()
        ' The Add button is turned back on only by lstTables_SelectedIndexChanged, once items are
        ' selected.
        cmdAdd.Enabled = False
        Dim loTable As DBTable.DataTableName
        Dim loTbl As DataTable
        For Each loTable In maryAllTables
            ' This is reset on each pass so that, when duplicates are allowed, a lookup left over
            ' from an earlier table cannot hide this one.
            loTbl = Nothing
            If (Not mbDuplicatesAllowed) Then
                ' DataTableCollection.Item returns Nothing for a name it lacks, so only tables not
                ' yet in the DataSet get listed.
                loTbl = mcolExistingTables.Selection.DataSet.Tables.Item(loTable.FullTableName)
            End If

            If (loTbl Is Nothing) Then
                lstTables.Items.Add(loTable)
            End If
        Next
    End Sub

    Private Sub cmdAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdd.Click
        ' Add the currently selected tables
        Dim loCursor As Cursor = Me.Cursor
        Me.Cursor = Cursors.WaitCursor
        Try
            Dim loName As DBTable.DataTableName
            Dim loList As ArrayList = New ArrayList
            For Each loName In lstTables.SelectedItems
                loList.Add(loName)
            Next
            Dim laryNames() As DBTable.DataTableName
            ' Passing the element type to ToArray gives the typed array that TablesEventArgs
            ' needs.
            laryNames = DirectCast(loList.ToArray(GetType(DBTable.DataTableName)), DBTable.DataTableName())
            RaiseEvent AddClick(Me, New TablesEventArgs(laryNames))
            ' The list is rebuilt after the handlers have run, which also clears the selection and
            ' disables Add.
            pPopulateForm()
        Catch loEx As Exception
            ShowError(loEx, "")
        Finally
            ' Restoring the cursor in Finally stops the wait cursor from staying on after an
            ' error.
            Me.Cursor = loCursor
        End Try
    End Sub
    Private Sub lstTables_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstTables.SelectedIndexChanged
        cmdAdd.Enabled = (lstTables.SelectedIndices.Count > 0)
    End Sub
    Private Sub lstTables_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstTables.DoubleClick
        Try
            ' Add on a double click in the listbox
            If (lstTables.SelectedIndex > -1) Then
                Dim loName As DBTable.DataTableName
                loName = DirectCast(lstTables.SelectedItem, DBTable.DataTableName)
                ' A double click adds only the single selected item, wrapped in a one-element
                ' array.
                RaiseEvent AddClick(Me, New TablesEventArgs(New DBTable.DataTableName() {loName}))
                pPopulateForm()
            End If
        Catch loEx As Exception
            ShowError(loEx, "")
        End Try
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        ' Close
        RaiseEvent CloseClick(Me, e)
    End Sub
End Class
