Option Strict On

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucCurrentDBTableDesignControl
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
    Friend WithEvents ucTablesSource As FENVEVIK.VisualScribe.Utility.ucNodeSelector
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ucTablesSource = New FENVEVIK.VisualScribe.Utility.ucNodeSelector
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.SuspendLayout()
        '
        'ucTablesSource
        '
        Me.ucTablesSource.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ucTablesSource.Caption = "Select the Database Tables item from which to obtain the 'current table'."
        Me.ucTablesSource.CastingAllowed = True
        Me.ucTablesSource.DataType = ""
        Me.ucTablesSource.Name = "ucTablesSource"
        Me.ucTablesSource.Size = New System.Drawing.Size(416, 40)
        Me.ucTablesSource.TabIndex = 3
        Me.ucTablesSource.VarReferenceKey = "TABLESSOURCE"
        '
        'ucCurrentDBTableDesignControl
        '
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.ucTablesSource})
        Me.HelpProvider1.SetHelpKeyword(Me, "Parser_ctable_Design.htm")
        Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Name = "ucCurrentDBTableDesignControl"
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.Size = New System.Drawing.Size(416, 56)
        Me.ResumeLayout(False)

    End Sub

End Class
