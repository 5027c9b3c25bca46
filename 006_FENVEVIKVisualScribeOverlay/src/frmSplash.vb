''' <summary>
''' Summary description for frmSplash.
''' </summary>
Public Class frmSplash
	Inherits System.Windows.Forms.Form

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

	End Sub

	Public Overridable Sub ShowSplash()
		Me.Show()
	End Sub

	Public Sub SetImage(ByVal voImage As Image)
		picSplash.Image = voImage
		' Client area follows the picture box size, leaving no margin around the image.
		Me.ClientSize = picSplash.Size
	End Sub

	Public WriteOnly Property ShowScreenSecs() As Single
		Set(ByVal Value As Single)
			' Seconds become milliseconds, e.g. 2.5 gives 2500; the timer rejects results below 1.
			tmrClose.Interval = CInt(Value * 1000.0F)
		End Set
	End Property
	Private Sub frmSplash_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
		' Countdown starts on activation, not at construction.
		tmrClose.Enabled = True
	End Sub

	Private Sub tmrClose_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrClose.Tick
		' Disabling first makes the timer act once before the form hides and closes.
		tmrClose.Enabled = False
		Me.Visible = False
		Me.Close()
	End Sub
End Class
