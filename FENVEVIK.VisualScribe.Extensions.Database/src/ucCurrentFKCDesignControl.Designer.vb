Option Strict On

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucCurrentFKCDesignControl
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
    Friend WithEvents ucTablesSource As FENVEVIK.VisualScribe.Utility.ucInterfaceNodeSelector
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ucTablesSource = New FENVEVIK.VisualScribe.Utility.ucInterfaceNodeSelector
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.SuspendLayout()
        '
        'ucTablesSource
        '
        Me.ucTablesSource.Caption = "Select the Database Tables item from which to obtain the 'current Foreign Key'."
        Me.ucTablesSource.Dock = System.Windows.Forms.DockStyle.Top
        Me.ucTablesSource.Name = "ucTablesSource"
        Me.ucTablesSource.Size = New System.Drawing.Size(416, 40)
        Me.ucTablesSource.SupportsInterface = Nothing
        Me.ucTablesSource.TabIndex = 4
        Me.ucTablesSource.VarReferenceKey = "TABLESSOURCE"
        '
        'ucCurrentFKCDesignControl
        '
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.ucTablesSource})
        Me.HelpProvider1.SetHelpKeyword(Me, "Parser_cfk_Design.htm")
        Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Name = "ucCurrentFKCDesignControl"
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.Size = New System.Drawing.Size(416, 48)
        Me.ResumeLayout(False)

    End Sub

End Class
