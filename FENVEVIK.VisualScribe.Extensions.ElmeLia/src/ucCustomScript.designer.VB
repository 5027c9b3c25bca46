Partial Class ucCustomScript
    Inherits System.Windows.Forms.UserControl

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents seTest As IxreVio.ScriptEditor.ScriptEditControl
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents ucButton As Extensions.ElmeLia.ucCustomScriptButton
    Friend WithEvents pnlInLine As System.Windows.Forms.Panel
    Friend WithEvents lblCaption As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.seTest = New IxreVio.ScriptEditor.ScriptEditControl()
        Me.ucButton = New FENVEVIK.VisualScribe.Extensions.ElmeLia.ucCustomScriptButton()
        Me.pnlInLine = New System.Windows.Forms.Panel()
        Me.lblCaption = New System.Windows.Forms.Label()
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.pnlInLine.SuspendLayout()
        Me.SuspendLayout()
        '
        'seTest
        '
        Me.seTest.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.seTest.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.seTest.ButtonsVisible = True
        Me.seTest.DropDowns = Nothing
        Me.seTest.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.seTest.HighlightScript = ""
        Me.seTest.IsReadOnly = False
        Me.seTest.Location = New System.Drawing.Point(0, 16)
        Me.seTest.Name = "seTest"
        Me.seTest.SingleLine = False
        Me.seTest.Size = New System.Drawing.Size(312, 72)
        Me.seTest.TabIndex = 1
        Me.seTest.WordWrap = True
        '
        'ucButton
        '
        Me.ucButton.Location = New System.Drawing.Point(20, 24)
        Me.ucButton.Name = "ucButton"
        Me.ucButton.Size = New System.Drawing.Size(248, 28)
        Me.ucButton.TabIndex = 0
        '
        'pnlInLine
        '
        Me.pnlInLine.Controls.AddRange(New System.Windows.Forms.Control() {Me.seTest, Me.lblCaption})
        Me.pnlInLine.Location = New System.Drawing.Point(36, 64)
        Me.pnlInLine.Name = "pnlInLine"
        Me.pnlInLine.Size = New System.Drawing.Size(312, 88)
        Me.pnlInLine.TabIndex = 1
        '
        'lblCaption
        '
        Me.lblCaption.AutoSize = True
        Me.lblCaption.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblCaption.Name = "lblCaption"
        Me.lblCaption.Size = New System.Drawing.Size(38, 13)
        Me.lblCaption.TabIndex = 0
        Me.lblCaption.Text = "Label1"
        '
        'ucCustomScript
        '
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.pnlInLine, Me.ucButton})
        Me.HelpProvider1.SetHelpKeyword(Me, "Parser_custom_GUI.htm")
        Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Name = "ucCustomScript"
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.Size = New System.Drawing.Size(360, 316)
        Me.pnlInLine.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider

End Class
