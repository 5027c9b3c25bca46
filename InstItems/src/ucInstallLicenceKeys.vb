''' <summary>
''' A user control that lists the licence keys supplied by a clsProcess. Each row shows the
''' component's assembly title, its current licence status and the result of checking the new key.
''' The buttons install either every key or the selected one through the same process. During an
''' install, the process's Status events are shown in a frmMain window that is created on first use.
''' When the install ends, that window is closed and Init rebuilds the list. Init must run first
''' because it sets moProcess.
''' </summary>
Friend Class ucInstallLicenceKeys
    Private mfrmStatus As InstItems.frmMain
    ''' <summary>
    ''' Holds the full collection returned by GetLicenceKeys, including entries whose rows were
    ''' skipped, and Install All passes it unchanged.
    ''' </summary>
    Private mcolAll As Collection

    Private WithEvents moProcess As clsProcess

    Public Sub Init(ByVal voProcess As clsProcess)
        moProcess = voProcess
        mcolAll = moProcess.GetLicenceKeys
        pPopulateList(mcolAll)
        Me.ParentForm.Focus()
        Me.Focus()
    End Sub

    Private Sub pPopulateList(ByVal vcolKeys As Collection)
        Dim loItem As ListViewItem
        Dim loLic As clsLicenceKeyInfo
        Dim loTitle As Reflection.AssemblyTitleAttribute
        Me.lvKeys.Items.Clear()

        For Each loLic In vcolKeys
            ' Any failure here, such as an assembly with no title attribute making index 0 fail,
            ' silently drops that key's row.
            Try
                'get the dll title
                loTitle = CType(loLic.DLL.GetCustomAttributes(GetType(Reflection.AssemblyTitleAttribute), True)(0), Reflection.AssemblyTitleAttribute)

                loItem = New ListViewItem(loTitle.Title)
                ' Without this, the red error cells below would take the row's colours.
                loItem.UseItemStyleForSubItems = False

                'get the current key status
                Try
                    loItem.SubItems.Add(loLic.KeyProcessor.CurrentLicenceStatus)
                Catch ex As Exception
                    ' The error text goes in the cell, so each row keeps three subitems and the
                    ' selection handler can read SubItems(1) and (2).
                    loItem.SubItems.Add(New ListViewItem.ListViewSubItem(loItem, ex.Message, Color.White, Color.Red, loItem.Font))
                End Try

                'see if the status is the same/different
                Try
                    loItem.SubItems.Add(loLic.KeyProcessor.CheckLicenceStatus(loLic.Key))
                Catch ex As Exception
                    loItem.SubItems.Add(New ListViewItem.ListViewSubItem(loItem, ex.Message, Color.White, Color.Red, loItem.Font))
                End Try

                ' Install Selected reads the key back from this Tag.
                loItem.Tag = loLic

                Me.lvKeys.Items.Add(loItem)
            Catch ex As Exception
            End Try
        Next loLic
        Me.cmdInstSel.Enabled = False
    End Sub

    Public Function ValidKeys() As Integer
        ' Counts listed rows, including rows whose status cells show errors.
        ValidKeys = Me.lvKeys.Items.Count
    End Function

    Private Sub Process_Status(ByVal sender As Object, ByVal e As ProcessStatusArgs) Handles moProcess.Status
        ' Created lazily, so an install that raises no Status event opens no window.
        If mfrmStatus Is Nothing Then
            mfrmStatus = New InstItems.frmMain
            mfrmStatus.Owner = Me.FindForm
            mfrmStatus.Show()
        End If
        mfrmStatus.ShowStatus(e.StatusMessage)
    End Sub

    Private Sub lvKeys_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvKeys.SelectedIndexChanged
        Try
            Me.cmdInstSel.Enabled = Me.lvKeys.SelectedItems.Count > 0

            If Me.lvKeys.SelectedItems.Count > 0 Then
                Dim loItem As ListViewItem = Me.lvKeys.SelectedItems(0)
                Me.ttDisplay.SetToolTip(Me.lvKeys, "Component: " & loItem.Text & vbNewLine & "Current: " & loItem.SubItems(1).Text & vbNewLine & "New: " & loItem.SubItems(2).Text)
            Else
                Me.ttDisplay.SetToolTip(Me.lvKeys, "")
            End If
        Catch loError As Exception
            MsgBox(loError.Message)
        End Try

    End Sub

    Private Sub pInstallKey(ByVal vcolKeys As Collection)
        Try
            moProcess.InstallLicenceKeys(vcolKeys)
        Catch loError As Exception
            MsgBox(loError.Message)
        Finally
            ' These steps run even when the install fails, so the window is closed and the list is
            ' always reloaded from the process.
            If mfrmStatus IsNot Nothing Then
                mfrmStatus.Close()
                mfrmStatus = Nothing
            End If
            Init(moProcess)
        End Try
    End Sub

    Private Sub cmdInstAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInstAll.Click
        Try
            pInstallKey(mcolAll)
        Catch loError As Exception
            MsgBox(loError.Message)
        End Try
    End Sub

    Private Sub cmdInstSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInstSel.Click
        Try
            Dim lcolItems As New Collection
            ' Only the first selected row is installed.
            lcolItems.Add(Me.lvKeys.SelectedItems(0).Tag)
            pInstallKey(lcolItems)
        Catch loError As Exception
            MsgBox(loError.Message)
        End Try
    End Sub
End Class
