''' <summary>
''' Button-and-text editor whose button opens a dialog and raises DataChanged only when Edit returns
''' True.
''' </summary>
Public Class ucDynamicListMultiEdit : Inherits Utility.ucButtonAndText


    Public Overrides Sub TEOnButtonClick()
        Dim oForm As New frmDynamicListMulti

        If oForm.Edit(Me.ParentForm, moVar, moElem) Then
            MyBase.OnDataChanged()
        End If
    End Sub

End Class
