Friend Module modScriptEditor

#Region "Management of Windows Singleton Helper"

    Private WithEvents mfrmSearch As frmSearch
    ''' <summary>
    ''' Returns the one shared dialog, and creates it again after the previous one has gone.
    ''' </summary>
    Public Function GetSearchForm() As frmSearch

        Dim bFirstUse As Boolean = False
        If mfrmSearch Is Nothing Then
            mfrmSearch = New frmSearch
        End If

        Return mfrmSearch

    End Function

    ''' <summary>
    ''' Clearing the field on both Closed and Disposed makes the next GetSearchForm build a new form
    ''' instead of returning a disposed one.
    ''' </summary>
    Private Sub mfrmSearch_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles mfrmSearch.Closed
        'Allow the form instance to be destroyed.
        mfrmSearch = Nothing
    End Sub

    Private Sub mfrmSearch_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles mfrmSearch.Disposed
        'Allow the form instance to be destroyed.
        mfrmSearch = Nothing
    End Sub

#End Region 'Management of Windows Singleton Helper

End Module
