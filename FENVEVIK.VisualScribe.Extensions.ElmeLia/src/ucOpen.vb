''' <summary>
''' Keeps the control and its icon picture transparent, and on every resize reloads the first image
''' of imlIcon into picIcon.
''' </summary>
Public Class ucOpen
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        'Initializing is required
        Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        Me.BackColor = System.Drawing.Color.Transparent
    End Sub

    Private Sub ucOpen_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        On Error Resume Next
        Me.BackColor = System.Drawing.Color.Transparent
        picIcon.BackColor = System.Drawing.Color.Transparent
        picIcon.Image = imlIcon.Images.Item(0)
    End Sub
End Class
