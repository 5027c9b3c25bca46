<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmUndoPopup
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lstUndo As FENVEVIK.VisualScribe.Application.ListBoxNoFocus
    Friend WithEvents sbUndo As System.Windows.Forms.StatusBar

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lstUndo = New FENVEVIK.VisualScribe.Application.ListBoxNoFocus
        Me.sbUndo = New System.Windows.Forms.StatusBar
        Me.SuspendLayout()
        '
        'lstUndo
        '
        Me.lstUndo.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lstUndo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstUndo.IntegralHeight = False
        Me.lstUndo.Name = "lstUndo"
        Me.lstUndo.SelectionMode = System.Windows.Forms.SelectionMode.MultiSimple
        Me.lstUndo.Size = New System.Drawing.Size(158, 78)
        Me.lstUndo.TabIndex = 0
        '
        'sbUndo
        '
        Me.sbUndo.Location = New System.Drawing.Point(0, 78)
        Me.sbUndo.Name = "sbUndo"
        Me.sbUndo.Size = New System.Drawing.Size(158, 16)
        Me.sbUndo.SizingGrip = False
        Me.sbUndo.TabIndex = 1
        Me.sbUndo.Text = "Undo 0 actions"
        '
        'frmUndoPopup
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(158, 94)
        Me.ControlBox = False
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.lstUndo, Me.sbUndo})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmUndoPopup"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.ResumeLayout(False)

    End Sub
End Class
