' A toolbar subclass whose background painting override only calls the base class, so the default
' drawing stays unchanged.
Option Strict On
Option Explicit On 

Public Class ucToolBar
    Inherits System.Windows.Forms.ToolBar

    Public Sub New()
        MyBase.New()
        ' Required by the Windows Form Designer
        InitializeComponent()

    End Sub

    Protected Overrides Sub OnPaintBackground(ByVal pevent As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaintBackground(pevent)
    End Sub

End Class
