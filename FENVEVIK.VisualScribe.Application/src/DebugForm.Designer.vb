Partial Class DebugForm
    Inherits System.Windows.Forms.Form

End Class
