Public Class frmAskVideo

    ''' <summary>
    ''' Shows the form and returns the value Boolean value telling whether or not to show the valid upon<para/>
    ''' starting the 
    ''' </summary>
    ''' <param name="vsProductName"></param>
    ''' <returns></returns>
    ''' <remarks>Last Modified: 1/14/09</remarks>
    Public Function ShowForm(ByVal vsProductName As String) As Boolean
        picBox.Image = imlIcons.Images(0)
        ' The "%" placeholders are replaced in place, so a second call on the same instance finds
        ' none left.
        lblLine1.Text = lblLine1.Text.Replace("%", vsProductName)
        lblLine2.Text = lblLine2.Text.Replace("%", vsProductName)
        lblLine3.Text = lblLine3.Text.Replace("%", vsProductName)
        chkShowAtStartup.Text = chkShowAtStartup.Text.Replace("%", vsProductName)

        Me.ShowDialog()

        ' Read after ShowDialog returns, so it reflects the box however the dialog was closed.
        Return chkShowAtStartup.Checked
    End Function

    Private Sub cmdShow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdShow.Click
        Try
            Dim vsVideoURL As String = IO.Path.GetDirectoryName(Me.GetType.Assembly.Location) & "\GettingStarted\videos\BuildScript.html"
            Dim moProcStart As New Diagnostics.ProcessStartInfo(vsVideoURL)
            moProcStart.WorkingDirectory = "\"
            ' The form closes only once the video has started; if starting fails, the error is
            ' shown and the dialog stays open.
            Diagnostics.Process.Start(moProcStart)
            Me.Close()

        Catch ex As Exception
            ShowError(ex, "")
        End Try
    End Sub
End Class
