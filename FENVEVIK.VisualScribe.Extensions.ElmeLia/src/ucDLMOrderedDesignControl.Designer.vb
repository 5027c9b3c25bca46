<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucDLMOrderedDesignControl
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
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents txtMax As System.Windows.Forms.TextBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ucListSource = New FENVEVIK.VisualScribe.Utility.ucNodeSelector
        Me.chkSelAll = New System.Windows.Forms.CheckBox
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.Label1 = New System.Windows.Forms.Label
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.txtMax = New System.Windows.Forms.TextBox
        Me.Panel1.SuspendLayout()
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
        Me.ucListSource.TabIndex = 0
        Me.ucListSource.VarReferenceKey = "LISTSOURCE"
        '
        'chkSelAll
        '
        Me.chkSelAll.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkSelAll.Location = New System.Drawing.Point(0, 44)
        Me.chkSelAll.Name = "chkSelAll"
        Me.chkSelAll.Size = New System.Drawing.Size(320, 16)
        Me.chkSelAll.TabIndex = 1
        Me.chkSelAll.Text = "Default to 'All selected'"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(0, 4)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(212, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Maximum no. of selected items allowed:"
        '
        'Panel1
        '
        Me.Panel1.Controls.AddRange(New System.Windows.Forms.Control() {Me.txtMax, Me.Label1})
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 60)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(320, 20)
        Me.Panel1.TabIndex = 2
        '
        'txtMax
        '
        Me.txtMax.Location = New System.Drawing.Point(200, 0)
        Me.txtMax.Name = "txtMax"
        Me.txtMax.Size = New System.Drawing.Size(60, 20)
        Me.txtMax.TabIndex = 1
        Me.txtMax.Text = ""
        '
        'ucDLMOrderedDesignControl
        '
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Panel1, Me.chkSelAll, Me.ucListSource})
        Me.HelpProvider1.SetHelpKeyword(Me, "Parser_dlmo_Design.htm")
        Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Name = "ucDLMOrderedDesignControl"
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.Size = New System.Drawing.Size(320, 96)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
