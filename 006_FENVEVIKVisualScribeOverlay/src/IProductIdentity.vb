''' <summary>
''' A product's name, splash screen, about box and ordering website, supplied through one contract.
''' </summary>
Public Interface IProductIdentity
	Function ProductName() As String
	Sub SplashScreen()
	Sub ShowAboutBox(ByVal vParentForm As System.Windows.Forms.Form, ByVal voParentApplication As System.Reflection.Assembly)
	Function OrderWebSite() As String
End Interface
