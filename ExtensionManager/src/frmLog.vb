''' <summary>
''' Shows a list of messages, such as the loader errors of an extension file that failed to load.
''' </summary>
Public Class frmLog
    Inherits System.Windows.Forms.Form

    Friend WithEvents txtLog As System.Windows.Forms.TextBox

    Public Sub New()
        MyBase.New()
        txtLog = New System.Windows.Forms.TextBox
        txtLog.Multiline = True
        txtLog.ReadOnly = True
        txtLog.ScrollBars = System.Windows.Forms.ScrollBars.Both
        txtLog.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Controls.Add(txtLog)
        Me.ClientSize = New System.Drawing.Size(464, 280)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Extension Load Errors"
    End Sub

    Public Sub AddLog(ByVal vsText As String)
        txtLog.AppendText(vsText & vbCrLf)
    End Sub

End Class
