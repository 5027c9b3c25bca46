<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucDynamicListDesignControl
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
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents chkAutoSelect As System.Windows.Forms.CheckBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ucListSource = New FENVEVIK.VisualScribe.Utility.ucNodeSelector
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.chkAutoSelect = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'ucListSource
        '
        Me.ucListSource.Caption = "Which item is the source for the list?"
        Me.ucListSource.CastingAllowed = True
        Me.ucListSource.DataType = ""
        Me.ucListSource.Dock = System.Windows.Forms.DockStyle.Top
        Me.ucListSource.Name = "ucListSource"
        Me.ucListSource.Size = New System.Drawing.Size(372, 44)
        Me.ucListSource.TabIndex = 0
        Me.ucListSource.VarReferenceKey = "LISTSOURCE"
        '
        'chkAutoSelect
        '
        Me.chkAutoSelect.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkAutoSelect.Location = New System.Drawing.Point(0, 44)
        Me.chkAutoSelect.Name = "chkAutoSelect"
        Me.chkAutoSelect.Size = New System.Drawing.Size(372, 16)
        Me.chkAutoSelect.TabIndex = 1
        Me.chkAutoSelect.Text = "Auto select if only one item is present in list."
        '
        'ucDynamicListDesignControl
        '
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.chkAutoSelect, Me.ucListSource})
        Me.HelpProvider1.SetHelpKeyword(Me, "Parser_dlss_Design.htm")
        Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Name = "ucDynamicListDesignControl"
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.Size = New System.Drawing.Size(372, 68)
        Me.ResumeLayout(False)

    End Sub

End Class
