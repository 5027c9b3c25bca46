Public Class ucFrame

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Fills DisplayRectangle and draws an outset border in shades of BackColor, without
    ''' calling the base background painting.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal pevent As System.Windows.Forms.PaintEventArgs)
        Using oBrush As New System.Drawing.SolidBrush(Me.BackColor)
            pevent.Graphics.FillRectangle(oBrush, Me.DisplayRectangle)
        End Using
        ControlPaint.DrawBorder(pevent.Graphics, Me.DisplayRectangle, Me.BackColor, ButtonBorderStyle.Outset)
    End Sub

    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
        ' Queues a repaint so the border follows the new size; False leaves child controls
        ' out.
        Me.Invalidate(Me.DisplayRectangle, False)
        MyBase.OnResize(e)
    End Sub

End Class
