<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucDynamicListMultiDesignControl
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

    Friend WithEvents ucListSource As FENVEVIK.VisualScribe.Utility.ucNodeSelector
    Friend WithEvents chkSelAll As System.Windows.Forms.CheckBox
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ucListSource = New FENVEVIK.VisualScribe.Utility.ucNodeSelector
        Me.chkSelAll = New System.Windows.Forms.CheckBox
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.SuspendLayout()
        '
        'ucListSource
        '
        Me.ucListSource.Caption = "Which item is the source for the list?"
        Me.ucListSource.CastingAllowed = True
        Me.ucListSource.DataType = ""
        Me.ucListSource.Dock = System.Windows.Forms.DockStyle.Top
        Me.ucListSource.Name = "ucListSource"
        Me.ucListSource.Size = New System.Drawing.Size(320, 44)
        Me.ucListSource.TabIndex = 1
        Me.ucListSource.VarReferenceKey = "LISTSOURCE"
        '
        'chkSelAll
        '
        Me.chkSelAll.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkSelAll.Location = New System.Drawing.Point(0, 44)
        Me.chkSelAll.Name = "chkSelAll"
        Me.chkSelAll.Size = New System.Drawing.Size(320, 16)
        Me.chkSelAll.TabIndex = 2
        Me.chkSelAll.Text = "Default to 'All selected'"
        '
        'ucDynamicListMultiDesignControl
        '
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.chkSelAll, Me.ucListSource})
        Me.HelpProvider1.SetHelpKeyword(Me, "Parser_dlms_Design.htm")
        Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Name = "ucDynamicListMultiDesignControl"
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.Size = New System.Drawing.Size(320, 96)
        Me.ResumeLayout(False)

    End Sub

End Class
