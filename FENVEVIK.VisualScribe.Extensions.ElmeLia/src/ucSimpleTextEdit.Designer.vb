<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucSimpleTextEdit
    Inherits System.Windows.Forms.UserControl

  'UserControl overrides dispose to clean up the component list.
  Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
    If disposing Then
      If Not (components Is Nothing) Then
        components.Dispose()
      End If
    End If
    MyBase.Dispose(disposing)
  End Sub
  Friend WithEvents lblName As System.Windows.Forms.Label
  Friend WithEvents txtText As System.Windows.Forms.TextBox

  'Required by the Windows Form Designer
  Private components As System.ComponentModel.IContainer

  'NOTE: The following procedure is required by the Windows Form Designer
  'It can be modified using the Windows Form Designer.  
  'Do not modify it using the code editor.
  Friend WithEvents lblWidth As System.Windows.Forms.Label
  <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    Me.lblName = New System.Windows.Forms.Label()
    Me.txtText = New System.Windows.Forms.TextBox()
    Me.lblWidth = New System.Windows.Forms.Label()
    Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
    Me.SuspendLayout()
    '
    'lblName
    '
    Me.lblName.AutoSize = True
    Me.lblName.Name = "lblName"
    Me.lblName.Size = New System.Drawing.Size(14, 13)
    Me.lblName.TabIndex = 0
    Me.lblName.Text = "..."
    '
    'txtText
    '
    Me.txtText.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txtText.Location = New System.Drawing.Point(0, 15)
    Me.txtText.Name = "txtText"
    Me.txtText.Size = New System.Drawing.Size(210, 20)
    Me.txtText.TabIndex = 1
    Me.txtText.Text = ""
    '
    'lblWidth
    '
    Me.lblWidth.AutoSize = True
    Me.lblWidth.Location = New System.Drawing.Point(128, 0)
    Me.lblWidth.Name = "lblWidth"
    Me.lblWidth.Size = New System.Drawing.Size(38, 13)
    Me.lblWidth.TabIndex = 2
    Me.lblWidth.Text = "Label1"
    Me.lblWidth.Visible = False
    '
    'ucSimpleTextEdit
    '
    Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblWidth, Me.txtText, Me.lblName})
    Me.HelpProvider1.SetHelpKeyword(Me, "Parser_text_GUI.htm")
    Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
    Me.Name = "ucSimpleTextEdit"
    Me.HelpProvider1.SetShowHelp(Me, True)
    Me.Size = New System.Drawing.Size(212, 36)
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider

End Class
