Partial Class ucFieldMapDesignControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmbLeft As System.Windows.Forms.ComboBox
    Friend WithEvents cmbRight As System.Windows.Forms.ComboBox
    Friend WithEvents chkSingleSelection As System.Windows.Forms.CheckBox
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents pnlLR As System.Windows.Forms.Panel
    Friend WithEvents chkMultiLeft As System.Windows.Forms.CheckBox
    Friend WithEvents chkMultiRight As System.Windows.Forms.CheckBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cmbLeft = New System.Windows.Forms.ComboBox()
        Me.cmbRight = New System.Windows.Forms.ComboBox()
        Me.chkSingleSelection = New System.Windows.Forms.CheckBox()
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.pnlLR = New System.Windows.Forms.Panel()
        Me.chkMultiLeft = New System.Windows.Forms.CheckBox()
        Me.chkMultiRight = New System.Windows.Forms.CheckBox()
        Me.pnlLR.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 4)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(144, 20)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "The Left Hand Column List:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(0, 28)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(152, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "The Right Hand Column List:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'cmbLeft
        '
        Me.cmbLeft.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbLeft.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLeft.Location = New System.Drawing.Point(152, 0)
        Me.cmbLeft.Name = "cmbLeft"
        Me.cmbLeft.Size = New System.Drawing.Size(224, 21)
        Me.cmbLeft.TabIndex = 1
        '
        'cmbRight
        '
        Me.cmbRight.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbRight.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbRight.Location = New System.Drawing.Point(152, 24)
        Me.cmbRight.Name = "cmbRight"
        Me.cmbRight.Size = New System.Drawing.Size(224, 21)
        Me.cmbRight.TabIndex = 3
        '
        'chkSingleSelection
        '
        Me.chkSingleSelection.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkSingleSelection.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSingleSelection.Location = New System.Drawing.Point(4, 52)
        Me.chkSingleSelection.Name = "chkSingleSelection"
        Me.chkSingleSelection.Size = New System.Drawing.Size(372, 16)
        Me.chkSingleSelection.TabIndex = 4
        Me.chkSingleSelection.Text = "Only allow one field match to be selected"
        '
        'pnlLR
        '
        Me.pnlLR.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlLR.Controls.AddRange(New System.Windows.Forms.Control() {Me.chkMultiRight, Me.chkMultiLeft})
        Me.pnlLR.Location = New System.Drawing.Point(0, 68)
        Me.pnlLR.Name = "pnlLR"
        Me.pnlLR.Size = New System.Drawing.Size(376, 40)
        Me.pnlLR.TabIndex = 5
        '
        'chkMultiLeft
        '
        Me.chkMultiLeft.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkMultiLeft.Location = New System.Drawing.Point(16, 4)
        Me.chkMultiLeft.Name = "chkMultiLeft"
        Me.chkMultiLeft.Size = New System.Drawing.Size(332, 16)
        Me.chkMultiLeft.TabIndex = 5
        Me.chkMultiLeft.Text = "Allow fields on the Left side to map to mutiple fields on the Right side"
        '
        'chkMultiRight
        '
        Me.chkMultiRight.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkMultiRight.Location = New System.Drawing.Point(16, 24)
        Me.chkMultiRight.Name = "chkMultiRight"
        Me.chkMultiRight.Size = New System.Drawing.Size(332, 16)
        Me.chkMultiRight.TabIndex = 6
        Me.chkMultiRight.Text = "Allow fields on the Right side to map to mutiple fields on the Left side"
        '
        'ucFieldMapDesignControl
        '
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.pnlLR, Me.chkSingleSelection, Me.cmbRight, Me.cmbLeft, Me.Label2, Me.Label1})
        Me.HelpProvider1.SetHelpKeyword(Me, "Parser_map_Design.htm")
        Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Name = "ucFieldMapDesignControl"
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.Size = New System.Drawing.Size(376, 116)
        Me.pnlLR.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
