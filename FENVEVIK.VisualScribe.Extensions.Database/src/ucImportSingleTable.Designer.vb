Partial Class ucImportSingleTable
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents cmdSchemaImport As System.Windows.Forms.Button
    Friend WithEvents cmbTables As System.Windows.Forms.ComboBox
    Friend WithEvents lblCaption As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.cmdSchemaImport = New System.Windows.Forms.Button()
        Me.cmbTables = New System.Windows.Forms.ComboBox()
        Me.lblCaption = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'cmdSchemaImport
        '
        Me.cmdSchemaImport.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSchemaImport.Enabled = False
        Me.cmdSchemaImport.Location = New System.Drawing.Point(356, 20)
        Me.cmdSchemaImport.Name = "cmdSchemaImport"
        Me.cmdSchemaImport.Size = New System.Drawing.Size(60, 20)
        Me.cmdSchemaImport.TabIndex = 2
        Me.cmdSchemaImport.Text = "Import"
        '
        'cmbTables
        '
        Me.cmbTables.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbTables.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTables.Location = New System.Drawing.Point(0, 20)
        Me.cmbTables.Name = "cmbTables"
        Me.cmbTables.Size = New System.Drawing.Size(356, 21)
        Me.cmbTables.TabIndex = 1
        '
        'lblCaption
        '
        Me.lblCaption.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCaption.Name = "lblCaption"
        Me.lblCaption.Size = New System.Drawing.Size(368, 16)
        Me.lblCaption.TabIndex = 0
        Me.lblCaption.Text = "Import the schema of an existing table by selecting from the list below, then cli" & _
            "ck 'Import'."
        '
        'ucImportSingleTable
        '
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.cmdSchemaImport, Me.cmbTables, Me.lblCaption})
        Me.Name = "ucImportSingleTable"
        Me.Size = New System.Drawing.Size(420, 164)
        Me.ResumeLayout(False)

    End Sub 'InitializeComponent

End Class 'ucImportSingleTable
