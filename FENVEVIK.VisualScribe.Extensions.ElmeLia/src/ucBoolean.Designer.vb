<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucBoolean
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(ucBoolean))
        Me.pnlCheckBox = New System.Windows.Forms.Panel()
        Me.chkBox = New System.Windows.Forms.CheckBox()
        Me.pnlOption = New System.Windows.Forms.Panel()
        Me.optNo = New System.Windows.Forms.RadioButton()
        Me.optYes = New System.Windows.Forms.RadioButton()
        Me.lblOptCaption = New System.Windows.Forms.Label()
        Me.lblWidth = New System.Windows.Forms.Label()
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.imlIcons = New System.Windows.Forms.ImageList(Me.components)
        Me.pnlCheckBox.SuspendLayout()
        Me.pnlOption.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlCheckBox
        '
        Me.pnlCheckBox.Controls.AddRange(New System.Windows.Forms.Control() {Me.chkBox})
        Me.pnlCheckBox.Name = "pnlCheckBox"
        Me.pnlCheckBox.Size = New System.Drawing.Size(172, 44)
        Me.pnlCheckBox.TabIndex = 0
        Me.pnlCheckBox.Visible = False
        '
        'chkBox
        '
        Me.chkBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chkBox.Name = "chkBox"
        Me.chkBox.Size = New System.Drawing.Size(172, 44)
        Me.chkBox.TabIndex = 0
        Me.chkBox.Text = "CheckBox1"
        '
        'pnlOption
        '
        Me.pnlOption.Controls.AddRange(New System.Windows.Forms.Control() {Me.optNo, Me.optYes, Me.lblOptCaption})
        Me.pnlOption.Location = New System.Drawing.Point(156, 48)
        Me.pnlOption.Name = "pnlOption"
        Me.pnlOption.Size = New System.Drawing.Size(164, 36)
        Me.pnlOption.TabIndex = 1
        Me.pnlOption.Visible = False
        '
        'optNo
        '
        Me.optNo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.optNo.Checked = True
        Me.optNo.Location = New System.Drawing.Point(68, 20)
        Me.optNo.Name = "optNo"
        Me.optNo.Size = New System.Drawing.Size(52, 16)
        Me.optNo.TabIndex = 2
        Me.optNo.TabStop = True
        Me.optNo.Text = "No"
        '
        'optYes
        '
        Me.optYes.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.optYes.Location = New System.Drawing.Point(8, 20)
        Me.optYes.Name = "optYes"
        Me.optYes.Size = New System.Drawing.Size(52, 16)
        Me.optYes.TabIndex = 1
        Me.optYes.Text = "Yes"
        '
        'lblOptCaption
        '
        Me.lblOptCaption.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lblOptCaption.Name = "lblOptCaption"
        Me.lblOptCaption.Size = New System.Drawing.Size(164, 16)
        Me.lblOptCaption.TabIndex = 0
        Me.lblOptCaption.Text = "Label1"
        '
        'lblWidth
        '
        Me.lblWidth.AutoSize = True
        Me.lblWidth.Location = New System.Drawing.Point(28, 48)
        Me.lblWidth.Name = "lblWidth"
        Me.lblWidth.Size = New System.Drawing.Size(38, 13)
        Me.lblWidth.TabIndex = 0
        Me.lblWidth.Text = "Label1"
        Me.lblWidth.Visible = False
        '
        'imlIcons
        '
        Me.imlIcons.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.imlIcons.ImageSize = New System.Drawing.Size(16, 16)
        Me.imlIcons.ImageStream = CType(resources.GetObject("imlIcons.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlIcons.TransparentColor = System.Drawing.Color.Transparent
        '
        'ucBoolean
        '
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblWidth, Me.pnlOption, Me.pnlCheckBox})
        Me.HelpProvider1.SetHelpKeyword(Me, "Parser_Boolean_GUI.htm")
        Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Name = "ucBoolean"
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.Size = New System.Drawing.Size(380, 150)
        Me.pnlCheckBox.ResumeLayout(False)
        Me.pnlOption.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlCheckBox As System.Windows.Forms.Panel
    Friend WithEvents pnlOption As System.Windows.Forms.Panel
    Friend WithEvents chkBox As System.Windows.Forms.CheckBox
    Friend WithEvents lblWidth As System.Windows.Forms.Label
    Friend WithEvents lblOptCaption As System.Windows.Forms.Label
    Friend WithEvents optYes As System.Windows.Forms.RadioButton
    Friend WithEvents optNo As System.Windows.Forms.RadioButton
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents imlIcons As System.Windows.Forms.ImageList

End Class
