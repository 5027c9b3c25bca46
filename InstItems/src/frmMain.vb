Public Class frmMain

    Private mbDone As Boolean = False

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#Region "Show messages"


    '   Input : vsStatus - the status message
    '   Effect : show a status message on the window
    Public Sub ShowStatus(ByVal vsStatus As String)

        Me.lblStatus.Text = vsStatus
        ' Repaints the label now, since the install steps block the UI thread between messages.
        Application.DoEvents()

    End Sub
#End Region

End Class
