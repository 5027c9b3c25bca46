Option Strict On
Option Explicit On

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucTableDisplay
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
    Private WithEvents dgTable As DataGridSchema
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.dgTable = New FENVEVIK.VisualScribe.Extensions.Database.DataGridSchema
        CType(Me.dgTable, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgTable
        '
        Me.dgTable.AllowUserToAddRows = False
        Me.dgTable.AllowUserToDeleteRows = False
        Me.dgTable.AllowUserToOrderColumns = True
        Me.dgTable.AllowUserToResizeRows = False
        Me.dgTable.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.dgTable.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dgTable.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgTable.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.None
        Me.dgTable.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.None
        Me.dgTable.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgTable.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgTable.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dgTable.Location = New System.Drawing.Point(0, 0)
        Me.dgTable.Name = "dgtable"
        Me.dgTable.ReadOnly = True
        Me.dgTable.RowHeadersVisible = False
        Me.dgTable.ShowPrimaryKey = True
        Me.dgTable.Size = New System.Drawing.Size(416, 284)
        Me.dgTable.TabIndex = 5
        Me.dgTable.Table = Nothing
        Me.dgTable.AutoGenerateColumns = False
        '
        'ucTableDisplay
        '
        Me.Controls.Add(Me.dgTable)
        Me.Name = "ucTableDisplay"
        Me.Size = New System.Drawing.Size(416, 284)
        CType(Me.dgTable, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
