''' <summary>
''' A Label that enables transparent back colours and starts with a transparent background.
''' </summary>
Public Class TransparentLabel
    Inherits System.Windows.Forms.Label

    Public Sub New()
        MyBase.New()
        Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        Me.BackColor = Color.Transparent
    End Sub

End Class
