''' <summary>
''' Opens frmEditFieldSelect over the parent form with this control's variable and element, raising
''' OnDataChanged only when Edit returns True and reporting any exception through
''' modError.ShowError.
''' </summary>
Public Class ucFieldSelect
    Inherits FENVEVIK.VisualScribe.Utility.ucButtonAndText

    Public Overrides Sub TEOnButtonClick()
        ' Get the new Search from the form
        Dim ofrm As frmEditFieldSelect
        Try
            ofrm = New frmEditFieldSelect
            If ofrm.Edit(Me.ParentForm, moVar, moElem) Then
                OnDataChanged()
            End If
        Catch ex As Exception
            modError.ShowError(ex, "")
        End Try
    End Sub


End Class
