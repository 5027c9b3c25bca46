Partial Friend Class frmManualInstall
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private moProcess As clsProcess

    ''' <summary>
    ''' Shows the dialog modally only when ucKeys reports at least one valid key after Init;
    ''' otherwise it returns without showing anything.
    ''' </summary>
    Public Sub ProcessManual(ByVal voProcess As clsProcess)

        moProcess = voProcess
        ucKeys.Init(moProcess)

        If ucKeys.ValidKeys > 0 Then
            ucKeys.Visible = True
            Me.ShowDialog()
        End If

    End Sub
    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub frmManualInstall_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Errors are ignored here, so a failure leaves the label unchanged.
        On Error Resume Next
        Me.lblInstallDir.Text = IO.Path.GetDirectoryName(Application.ExecutablePath)
    End Sub
End Class
