Public Class frmSplash

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#Region " Public Methods and Properties "
    Public Overridable Sub ShowSplash()
        ' Modal, so this returns only after the timer closes the form.
        Me.ShowDialog()
    End Sub
    Public Sub SetImage(ByVal voImage As Image)
        Me.picSplash.Image = voImage
        ' The AutoSize picture takes the image's size, so the form fits the image.
        Me.ClientSize = Me.picSplash.Size
    End Sub
    Public WriteOnly Property ShowScreenSecs() As Single
        Set(ByVal Value As Single)
            ' Seconds become milliseconds, so 2.5 gives 2500. Any value that rounds below 1 is
            ' rejected by the timer.
            Me.tmrClose.Interval = CType(Value * 1000, Integer)
        End Set
    End Property
#End Region

#Region " Private Methods "
    Private Sub frmSplash_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated, MyBase.Shown
        'Tick timer for splash screen duration
        Me.tmrClose.Enabled = True
    End Sub

    Private Sub tmrClose_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrClose.Tick
        'Close splash screen
        Me.tmrClose.Enabled = False
        Me.Visible = False
        Me.Close()
    End Sub
#End Region

End Class
