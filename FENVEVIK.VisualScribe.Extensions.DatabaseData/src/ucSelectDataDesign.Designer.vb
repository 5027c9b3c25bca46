<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucSelectDataDesign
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

    Friend WithEvents ucDB As FENVEVIK.VisualScribe.Utility.ucNodeSelector
    Friend WithEvents ucGenFor As FENVEVIK.VisualScribe.Utility.ucNodeSelector
    Friend WithEvents ucSQL As FENVEVIK.VisualScribe.Utility.ucNodeSelector

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ucDB = New FENVEVIK.VisualScribe.Utility.ucNodeSelector
        Me.ucGenFor = New FENVEVIK.VisualScribe.Utility.ucNodeSelector
        Me.ucSQL = New FENVEVIK.VisualScribe.Utility.ucNodeSelector
        Me.SuspendLayout()
        '
        'ucDB
        '
        Me.ucDB.Caption = "Select the Database to execute the Query against"
        Me.ucDB.CastingAllowed = True
        Me.ucDB.DataType = ""
        Me.ucDB.Dock = System.Windows.Forms.DockStyle.Top
        Me.ucDB.Location = New System.Drawing.Point(0, 40)
        Me.ucDB.Name = "ucDB"
        Me.ucDB.Size = New System.Drawing.Size(320, 40)
        Me.ucDB.TabIndex = 0
        Me.ucDB.VarReferenceKey = "DB"
        '
        'ucGenFor
        '
        Me.ucGenFor.Caption = "Select the item that determines which Database to Generate for"
        Me.ucGenFor.CastingAllowed = True
        Me.ucGenFor.DataType = ""
        Me.ucGenFor.Dock = System.Windows.Forms.DockStyle.Top
        Me.ucGenFor.Location = New System.Drawing.Point(0, 80)
        Me.ucGenFor.Name = "ucGenFor"
        Me.ucGenFor.Size = New System.Drawing.Size(320, 40)
        Me.ucGenFor.TabIndex = 1
        Me.ucGenFor.VarReferenceKey = "GENTYPE"
        '
        'ucSQL
        '
        Me.ucSQL.Caption = "Select the item that will supply the Query"
        Me.ucSQL.CastingAllowed = True
        Me.ucSQL.DataType = ""
        Me.ucSQL.Dock = System.Windows.Forms.DockStyle.Top
        Me.ucSQL.Name = "ucSQL"
        Me.ucSQL.Size = New System.Drawing.Size(320, 40)
        Me.ucSQL.TabIndex = 2
        Me.ucSQL.VarReferenceKey = "SQLSOURCE"
        '
        'ucSelectDataDesign
        '
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.ucGenFor, Me.ucDB, Me.ucSQL})
        Me.Name = "ucSelectDataDesign"
        Me.Size = New System.Drawing.Size(320, 220)
        Me.ResumeLayout(False)

    End Sub

End Class
