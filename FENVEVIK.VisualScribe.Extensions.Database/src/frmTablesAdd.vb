' Shows a modal dialog for choosing tables and views to add. ShowForm sets up the database-name
' panel, fills the Tables and Views tabs or removes a tab with nothing to list, then blocks in
' ShowDialog. Add clicks from either list are re-raised as this form's AddClick, and any change to
' the database name or its option pushes the current name to both lists.
Option Compare Text
Imports FENVEVIK.VisualScribe.Extensions.Database.DBTable
Imports FENVEVIK.VisualScribe.Extensions.Database.TableList
Friend Class frmTablesAdd

#Region " Declarations "

#End Region

#Region " Event Declarations "
    Public Event AddClick(ByVal sender As Object, ByVal e As TablesEventArgs)
#End Region

#Region " Event Handlers "
    Public Sub ShowForm(ByVal vfrmParent As Form, ByVal varyAllTables() As DataTableName, ByVal varyAllViews() As DataTableName, _
    ByVal vcolExistingTables As TableList.TablesCollection, ByVal vbDuplicatesAllowed As Boolean, ByVal vsDBName As String, ByVal vbShowDBNameEdit As Boolean)

        If vbShowDBNameEdit Then
            If vsDBName <> "" Then
                ucDBName.TextValue = vsDBName
            End If
        Else
            pnlDBName.Visible = False
        End If

        ' An upper bound of -1 means the array is empty, so the Views tab is dropped instead of
        ' showing an empty list.
        If varyAllViews.GetUpperBound(0) > -1 Then
            ucViews.Init(varyAllViews, vcolExistingTables, vbDuplicatesAllowed)
        Else
            tabMain.TabPages.Remove(tabViews)
        End If

        ' The Tables tab is also kept when there are no views, so with no tables and no views the
        ' dialog still shows one empty tab.
        If varyAllTables.GetUpperBound(0) > -1 OrElse varyAllViews.GetUpperBound(0) = -1 Then
            ucTables.Init(varyAllTables, vcolExistingTables, vbDuplicatesAllowed)
        Else
            tabMain.TabPages.Remove(tabTables)
        End If


        ' The name option starts ticked only when the name field holds text.
        ucDBName.OptionChecked = ucDBName.TextValue <> ""

        Me.ShowDialog(vfrmParent)

    End Sub
    Private Sub TableList_CloseClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ucTables.CloseClick, ucViews.CloseClick
        Me.Close()
    End Sub

    Private Sub TableList_AddClick(ByVal sender As Object, ByVal e As TablesEventArgs) Handles ucTables.AddClick, ucViews.AddClick
        ' The form takes the list control's place as sender, and the event arguments pass through
        ' unchanged.
        RaiseEvent AddClick(Me, e)
    End Sub

    Private Sub pUpdateList()

        Dim sTableName As String = ""

        ' An unticked option sends an empty name to both lists, even when the field holds text.
        If ucDBName.OptionChecked Then
            sTableName = ucDBName.TextValue
        End If

        ucTables.SetDBName(sTableName)
        ucViews.SetDBName(sTableName)

    End Sub

    Private Sub ucDBName_TextValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ucDBName.TextValueChanged
        Try
            pUpdateList()
        Catch ex As Exception
            ' Errors from updating the lists are shown to the user instead of escaping the event
            ' handler.
            ShowError(ex, "")
        End Try
    End Sub

    Private Sub ucDBName_OptionCheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ucDBName.OptionCheckedChanged
        Try
            pUpdateList()
        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub
#End Region

#Region " Methods "

#End Region

End Class
