<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class ucLabelDesignControl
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents dlgFont As System.Windows.Forms.FontDialog
    Friend WithEvents cmdFont As System.Windows.Forms.Button
    Friend WithEvents cmbAlign As System.Windows.Forms.ComboBox
    Friend WithEvents chkUnderline As System.Windows.Forms.CheckBox
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label2 = New System.Windows.Forms.Label
        Me.dlgFont = New System.Windows.Forms.FontDialog
        Me.cmdFont = New System.Windows.Forms.Button
        Me.cmbAlign = New System.Windows.Forms.ComboBox
        Me.chkUnderline = New System.Windows.Forms.CheckBox
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.SuspendLayout()
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(60, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(88, 12)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Alignment"
        '
        'cmdFont
        '
        Me.cmdFont.Location = New System.Drawing.Point(0, 16)
        Me.cmdFont.Name = "cmdFont"
        Me.cmdFont.Size = New System.Drawing.Size(52, 20)
        Me.cmdFont.TabIndex = 0
        Me.cmdFont.Text = "&Font..."
        '
        'cmbAlign
        '
        Me.cmbAlign.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAlign.Location = New System.Drawing.Point(60, 16)
        Me.cmbAlign.Name = "cmbAlign"
        Me.cmbAlign.Size = New System.Drawing.Size(96, 20)
        Me.cmbAlign.TabIndex = 2
        '
        'chkUnderline
        '
        Me.chkUnderline.Location = New System.Drawing.Point(168, 20)
        Me.chkUnderline.Name = "chkUnderline"
        Me.chkUnderline.Size = New System.Drawing.Size(68, 16)
        Me.chkUnderline.TabIndex = 3
        Me.chkUnderline.Text = "Underline"
        '
        'ucLabelDesignControl
        '
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.chkUnderline, Me.cmbAlign, Me.cmdFont, Me.Label2})
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HelpProvider1.SetHelpKeyword(Me, "Parser_label_Design.htm")
        Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Name = "ucLabelDesignControl"
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.Size = New System.Drawing.Size(328, 150)
        Me.ResumeLayout(False)

    End Sub

End Class
