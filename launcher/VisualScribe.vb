Imports FENVEVIK.VisualScribe.Overlay
Imports FENVEVIK.VisualScribe.Application

''' <summary>
''' The program's start and the product it presents: its name, splash screen, About box and order
''' site, handed to the main window through StartUp.
''' </summary>
Public Class VisualScribe
    Implements IProductIdentity

    Public Shared Sub Main()
        System.Windows.Forms.Application.EnableVisualStyles()
        Call New StartUp(New VisualScribe()).StartApplication()
    End Sub

    Public Function ProductName() As String Implements IProductIdentity.ProductName
        Return My.Application.Info.ProductName
    End Function

    ''' <summary>
    ''' Shows the product name on a shaded card for two seconds.
    ''' </summary>
    Public Sub SplashScreen() Implements IProductIdentity.SplashScreen
        Dim loImage As New Bitmap(360, 180)
        Using g As Graphics = Graphics.FromImage(loImage)
            g.FillRectangle(New Drawing2D.LinearGradientBrush(New Rectangle(0, 0, 360, 180), Color.FromArgb(0, 78, 230), Color.FromArgb(0, 78, 100), 90), 0, 0, 360, 180)
            g.DrawString(ProductName(), New Font("Microsoft Sans Serif", 24, FontStyle.Bold), Brushes.White, 24, 56)
            g.DrawString("Version " & My.Application.Info.Version.ToString(2), New Font("Microsoft Sans Serif", 9), Brushes.White, 28, 104)
        End Using

        Dim loSplash As New frmSplash
        loSplash.SetImage(loImage)
        loSplash.ShowScreenSecs = 2
        loSplash.ShowSplash()
    End Sub

    Public Sub ShowAboutBox(ByVal vParentForm As Form, ByVal voParentApplication As System.Reflection.Assembly) Implements IProductIdentity.ShowAboutBox
        Dim loAbout As New frmAbout
        loAbout.Text = "About " & ProductName()
        loAbout.ShowAbout(vParentForm, voParentApplication)
    End Sub

    Public Function OrderWebSite() As String Implements IProductIdentity.OrderWebSite
        Return "http://www.vendor.example/order"
    End Function

End Class
