''' <summary>
''' Main menu subclass that runs the base clone, merge and handle-creation logic inside Try blocks,
''' handing any exception to ShowError instead of letting it escape.
''' </summary>
Friend Class DebugMainMenu


    Inherits System.Windows.Forms.MainMenu

    Public Overrides Function CloneMenu() As System.Windows.Forms.MainMenu

        Try
            CloneMenu = MyBase.CloneMenu
        Catch ex As Exception
            ShowError(ex, "")
            CloneMenu = Nothing
        End Try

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
            ' On failure the return value is never assigned, so the caller gets a zero handle.
            CreateMenuHandle = MyBase.CreateMenuHandle
        Catch ex As Exception
            ShowError(ex, "")
        End Try

    End Function

End Class
