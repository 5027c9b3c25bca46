Partial Public MustInherit Class ucButtonAndText
    Inherits System.Windows.Forms.UserControl

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblMain As System.Windows.Forms.Label
    Friend WithEvents ttButton As System.Windows.Forms.ToolTip
    Protected WithEvents cmdOpen As System.Windows.Forms.Button
    Friend WithEvents lblWidth As System.Windows.Forms.Label

End Class
