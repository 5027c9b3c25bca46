' Stand-in for the Windows COM "Data Link" dialog (MSDASC.DataLinks) and the ADODB.Connection it
' fills in; neither exists outside Windows. The dialog here takes a typed connection string.
Namespace Global.ADODB
    Public Class Connection
        Public Property ConnectionString As String = ""
    End Class

    Public Class ConnectionClass
        Inherits Connection
    End Class
End Namespace

Namespace Global.MSDASC
    Public Class DataLinks
        Public Property hWnd As Integer

        ' Returns Nothing when the user cancels.
        Public Function PromptNew() As ADODB.Connection
            Dim loCon As New ADODB.ConnectionClass
            If PromptEdit(loCon) Then Return loCon
            Return Nothing
        End Function

        ' Sets the connection string of voCon to the typed one; False when the user cancels.
        Public Function PromptEdit(ByVal voCon As ADODB.Connection) As Boolean
            Using loForm As New System.Windows.Forms.Form, _
                  loText As New System.Windows.Forms.TextBox, _
                  loOK As New System.Windows.Forms.Button, loCancel As New System.Windows.Forms.Button
                loForm.Text = "Data Link Properties: connection string"
                loForm.ClientSize = New System.Drawing.Size(480, 64)
                loForm.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
                loText.SetBounds(8, 8, 464, 20)
                loText.Text = voCon.ConnectionString
                loOK.SetBounds(316, 36, 75, 23) : loOK.Text = "OK"
                loOK.DialogResult = System.Windows.Forms.DialogResult.OK
                loCancel.SetBounds(397, 36, 75, 23) : loCancel.Text = "Cancel"
                loCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
                loForm.Controls.AddRange(New System.Windows.Forms.Control() {loText, loOK, loCancel})
                loForm.AcceptButton = loOK : loForm.CancelButton = loCancel
                If loForm.ShowDialog(System.Windows.Forms.Control.FromHandle(New IntPtr(hWnd))) <> System.Windows.Forms.DialogResult.OK Then Return False
                voCon.ConnectionString = loText.Text
                Return True
            End Using
        End Function
    End Class
End Namespace
