Partial Class ucDBTableSelectorDesign
    Inherits System.Windows.Forms.UserControl

    'UserControl1 overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ucTablesSource As FENVEVIK.VisualScribe.Utility.ucInterfaceNodeSelector
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents chkAutoSelect As System.Windows.Forms.CheckBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ucTablesSource = New FENVEVIK.VisualScribe.Utility.ucInterfaceNodeSelector
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.chkAutoSelect = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'ucTablesSource
        '
        Me.ucTablesSource.Caption = "Select the Database Tables item from which to select the Table."
        Me.ucTablesSource.Dock = System.Windows.Forms.DockStyle.Top
        Me.ucTablesSource.Name = "ucTablesSource"
        Me.ucTablesSource.Size = New System.Drawing.Size(416, 40)
        Me.ucTablesSource.SupportsInterface = Nothing
        Me.ucTablesSource.TabIndex = 4
        Me.ucTablesSource.VarReferenceKey = "TABLESSOURCE"
        '
        'chkAutoSelect
        '
        Me.chkAutoSelect.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkAutoSelect.Location = New System.Drawing.Point(0, 40)
        Me.chkAutoSelect.Name = "chkAutoSelect"
        Me.chkAutoSelect.Size = New System.Drawing.Size(416, 16)
        Me.chkAutoSelect.TabIndex = 5
        Me.chkAutoSelect.Text = "Auto select if only one item is present in list."
        '
        'ucDBTableSelectorDesign
        '
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.chkAutoSelect, Me.ucTablesSource})
        Me.HelpProvider1.SetHelpKeyword(Me, "Parser_dbtsel_Design.htm")
        Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Name = "ucDBTableSelectorDesign"
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.Size = New System.Drawing.Size(416, 68)
        Me.ResumeLayout(False)

    End Sub

End Class
