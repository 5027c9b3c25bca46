<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucSelectResultSet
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents dgResult As System.Windows.Forms.DataGrid
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.dgResult = New System.Windows.Forms.DataGrid
        CType(Me.dgResult, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgResult
        '
        Me.dgResult.DataMember = ""
        Me.dgResult.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgResult.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.dgResult.Name = "dgResult"
        Me.dgResult.Size = New System.Drawing.Size(272, 300)
        Me.dgResult.TabIndex = 0
        '
        'ucSelectResultSet
        '
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.dgResult})
        Me.Name = "ucSelectResultSet"
        Me.Size = New System.Drawing.Size(272, 300)
        CType(Me.dgResult, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
