''' <summary>
''' Label with a transparent background, so its parent shows through behind the text.
''' </summary>
Public Class TransparentLabel
	Inherits System.Windows.Forms.Label

	Public Sub New()
		SetStyle(ControlStyles.SupportsTransparentBackColor, True)
		Me.BackColor = Color.Transparent
	End Sub

End Class
