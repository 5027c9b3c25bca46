''' <summary>
''' Shows the current licence id and status in a modal dialog, with a button that opens the
''' product's order web site in Internet Explorer. EditLicence fills the fields and stores the order
''' URL before showing the dialog, and the Order button uses that stored URL. If reading the licence
''' fails, the fields show "Error" and the exception message in red.
''' </summary>
Friend Class frmEditLicence
   Inherits System.Windows.Forms.Form
#Region "  Windows Form Designer generated code  "

   Public Sub New()
      MyBase.New()

      'This call is required by the Windows Form Designer.
      InitializeComponent()

      'Add any initialization after the InitializeComponent() call

   End Sub


#End Region

   Private msOrderURL As String = ""

   Public Overloads Sub EditLicence( _
               ByVal vfrmParent As Form, _
               ByVal voIdentity As Overlay.IProductIdentity)
      ' Must run before ShowDialog, which blocks until the dialog closes.
      pInitForm(voIdentity)
      MyBase.ShowDialog(vfrmParent)
   End Sub

   Private Sub pInitForm(ByVal voIdentity As Overlay.IProductIdentity)
      Dim voFgColour As System.Drawing.Color = Me.ForeColor
      Try

         msOrderURL = voIdentity.OrderWebSite

         Dim oLicence As Engine.LicenceInfo = Engine.Document.GetLicense
         Dim sLicenceType As String = oLicence.LicenceStatusString
         txtLicenseId.Text = CStr(oLicence.LicenceId)
         txtType.Text = sLicenceType
      Catch ex As Exception
         txtLicenseId.Text = "Error"
         txtType.Text = ex.Message
         ' Applied to both text boxes below, whether or not an error occurred.
         voFgColour = Drawing.Color.Red
      End Try

      txtLicenseId.ForeColor = voFgColour
      txtType.ForeColor = voFgColour

      cmdClose.Focus()
      Me.Height = 150
   End Sub

   Private Sub cmdOrder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
               Handles cmdOrder.Click
      Try
         System.Diagnostics.Process.Start("IExplore.exe", msOrderURL)
      Catch ex As Exception
         ShowError(ex, "")
      End Try
   End Sub
End Class
