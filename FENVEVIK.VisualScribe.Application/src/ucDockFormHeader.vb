' Header strip that shows a caption through HeaderText and turns a close-button click into a
' parameterless CloseClick event for the owner.
Imports System.Windows.Forms

Friend Class ucDockFormHeader

    Public Event CloseClick()

    Public Property HeaderText() As String
        Get
            Return lblHeader.Text
        End Get
        Set(ByVal Value As String)
            lblHeader.Text = Value
        End Set
    End Property


    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        RaiseEvent CloseClick()
    End Sub
End Class
