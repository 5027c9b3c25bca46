''' <summary>
''' Menu item subclass that runs the base clone, merge, handle-creation and popup logic inside Try
''' blocks. Each exception goes to ShowError, and the method returns Nothing or a zero handle
''' instead of rethrowing.
''' </summary>
Friend Class DebugMenuItem
    Inherits System.Windows.Forms.MenuItem

    Public Overrides Function CloneMenu() As System.Windows.Forms.MenuItem

        Try
            CloneMenu = MyBase.CloneMenu
        Catch ex As Exception
            ShowError(ex, "")
            ' The jump skips Exit Function so the failure path clears the result, while success
            ' leaves through Exit Function with the base clone.
            GoTo jExit
        End Try
        Exit Function

jExit:
        CloneMenu = Nothing

    End Function

    Public Overrides Sub MergeMenu(ByVal menuSrc As System.Windows.Forms.Menu)

        Try
            MyBase.MergeMenu(menuSrc)
        Catch ex As Exception
            ShowError(ex, "")
        End Try

    End Sub

    Protected Overrides Function CreateMenuHandle() As System.IntPtr

        Try
            CreateMenuHandle = MyBase.CreateMenuHandle
        Catch ex As Exception
            ShowError(ex, "")
        End Try

    End Function

    Public Overrides Function MergeMenu() As System.Windows.Forms.MenuItem

        Try
            MergeMenu = MyBase.MergeMenu()
        Catch ex As Exception
            ShowError(ex, "")
            ' Returns Nothing when the base merge fails. Otherwise the item built by the base call
            ' is passed on.
            MergeMenu = Nothing
        End Try

    End Function

    Protected Overrides Sub OnPopup(ByVal e As System.EventArgs)

        Try
            ' A failure while raising Popup is reported and swallowed, so the exception never
            ' reaches the caller of OnPopup.
            MyBase.OnPopup(e)
        Catch ex As Exception
            ShowError(ex, "")
        End Try

    End Sub

End Class
