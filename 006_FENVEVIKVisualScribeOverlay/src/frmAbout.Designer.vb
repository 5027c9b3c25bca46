Partial Class frmAbout
    Inherits System.Windows.Forms.Form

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

    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Friend WithEvents TransparentLabel1 As Overlay.TransparentLabel
    Friend WithEvents lblGUIVersion As System.Windows.Forms.Label
    Friend WithEvents lblAppVer As System.Windows.Forms.Label
    Friend WithEvents lblEngineVer As System.Windows.Forms.Label
    Friend WithEvents Label2 As Overlay.TransparentLabel
    Friend WithEvents Label1 As Overlay.TransparentLabel
    Friend WithEvents cmdClose As System.Windows.Forms.Button
End Class
