Partial Class ucDBTablesSelectorDesign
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
    Friend WithEvents chkAllFks As System.Windows.Forms.CheckBox
    Friend WithEvents chkSelAll As System.Windows.Forms.CheckBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ucTablesSource = New FENVEVIK.VisualScribe.Utility.ucInterfaceNodeSelector
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.chkAllFks = New System.Windows.Forms.CheckBox
        Me.chkSelAll = New System.Windows.Forms.CheckBox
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
        'chkAllFks
        '
        Me.chkAllFks.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkAllFks.Location = New System.Drawing.Point(0, 40)
        Me.chkAllFks.Name = "chkAllFks"
        Me.chkAllFks.Size = New System.Drawing.Size(416, 20)
        Me.chkAllFks.TabIndex = 5
        Me.chkAllFks.Text = "Retain all Foreign Keys regardless of selection"
        '
        'chkSelAll
        '
        Me.chkSelAll.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkSelAll.Location = New System.Drawing.Point(0, 60)
        Me.chkSelAll.Name = "chkSelAll"
        Me.chkSelAll.Size = New System.Drawing.Size(416, 20)
        Me.chkSelAll.TabIndex = 6
        Me.chkSelAll.Text = "Default to 'All selected'"
        '
        'ucDBTablesSelectorDesign
        '
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.chkSelAll, Me.chkAllFks, Me.ucTablesSource})
        Me.HelpProvider1.SetHelpKeyword(Me, "Parser_tsel_Design.htm")
        Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Name = "ucDBTablesSelectorDesign"
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.Size = New System.Drawing.Size(416, 92)
        Me.ResumeLayout(False)

    End Sub

End Class
