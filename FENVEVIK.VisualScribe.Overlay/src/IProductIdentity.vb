' Declares what a product supplies: its name, order web site, splash screen and about box.
Imports System.Windows.Forms
Imports System.Reflection

Public Interface IProductIdentity
    Function ProductName() As String
    Sub SplashScreen()
    Sub ShowAboutBox(ByVal vParentForm As Form, ByVal voParentApplication As Assembly)
    Function OrderWebSite() As String
End Interface
