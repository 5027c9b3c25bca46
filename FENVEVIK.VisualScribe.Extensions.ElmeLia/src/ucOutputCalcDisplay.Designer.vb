<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucOutputCalcDisplay
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.rtfShow = New System.Windows.Forms.RichTextBox
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'rtfShow
        '
        Me.rtfShow.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.rtfShow.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rtfShow.Multiline = False
        Me.rtfShow.Name = "rtfShow"
        Me.rtfShow.ReadOnly = True
        Me.rtfShow.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
        Me.rtfShow.Size = New System.Drawing.Size(334, 154)
        Me.rtfShow.TabIndex = 0
        Me.rtfShow.Text = ""
        Me.rtfShow.WordWrap = False
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.AddRange(New System.Windows.Forms.Control() {Me.rtfShow})
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(336, 156)
        Me.Panel1.TabIndex = 1
        '
        'ucOutputCalcDisplay
        '
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Panel1})
        Me.Name = "ucOutputCalcDisplay"
        Me.Size = New System.Drawing.Size(336, 156)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents rtfShow As System.Windows.Forms.RichTextBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel

End Class
