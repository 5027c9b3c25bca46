''' <summary>
''' Event data holding one read-only flag that tells the wizard whether its Next button should be
''' enabled.
''' </summary>
Public Class NextEventArgs
   Inherits EventArgs

   Private mbAvail As Boolean

   Public Sub New(ByVal vbNextAvail As Boolean)
      mbAvail = vbNextAvail
   End Sub

   Public ReadOnly Property NextAvail() As Boolean
      Get
         Return mbAvail
      End Get
   End Property

End Class
