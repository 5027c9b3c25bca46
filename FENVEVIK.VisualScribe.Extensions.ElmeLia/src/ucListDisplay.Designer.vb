<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucListDisplay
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

    Friend WithEvents trvList As System.Windows.Forms.TreeView
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.trvList = New System.Windows.Forms.TreeView
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'trvList
        '
        Me.trvList.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.trvList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.trvList.ImageIndex = -1
        Me.trvList.Indent = 15
        Me.trvList.Name = "trvList"
        Me.trvList.SelectedImageIndex = -1
        Me.trvList.ShowRootLines = False
        Me.trvList.Size = New System.Drawing.Size(392, 150)
        Me.trvList.TabIndex = 0
        '
        'ucListDisplay
        '
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.trvList})
        Me.Name = "ucListDisplay"
        Me.Size = New System.Drawing.Size(392, 150)
        Me.ResumeLayout(False)

    End Sub

End Class
