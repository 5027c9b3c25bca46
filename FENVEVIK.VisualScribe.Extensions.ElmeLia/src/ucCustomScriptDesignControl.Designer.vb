<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucCustomScriptDesignControl
    Inherits System.Windows.Forms.UserControl

    'UserControl-Überschreibungen bereinigen die Komponentenliste.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents optInline As System.Windows.Forms.RadioButton
    Friend WithEvents fraInLine As System.Windows.Forms.GroupBox
    Friend WithEvents chkShowButtons As System.Windows.Forms.CheckBox
    Friend WithEvents txtLines As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents optPopup As System.Windows.Forms.RadioButton
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.optPopup = New System.Windows.Forms.RadioButton()
        Me.optInline = New System.Windows.Forms.RadioButton()
        Me.fraInLine = New System.Windows.Forms.GroupBox()
        Me.chkShowButtons = New System.Windows.Forms.CheckBox()
        Me.txtLines = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.GroupBox1.SuspendLayout()
        Me.fraInLine.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.AddRange(New System.Windows.Forms.Control() {Me.optPopup, Me.optInline})
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(248, 52)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Display Options:"
        '
        'optPopup
        '
        Me.optPopup.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.optPopup.Checked = True
        Me.optPopup.Location = New System.Drawing.Point(8, 10)
        Me.optPopup.Name = "optPopup"
        Me.optPopup.Size = New System.Drawing.Size(232, 16)
        Me.optPopup.TabIndex = 0
        Me.optPopup.TabStop = True
        Me.optPopup.Text = "Show text box in it's own window"
        '
        'optInline
        '
        Me.optInline.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.optInline.Location = New System.Drawing.Point(8, 26)
        Me.optInline.Name = "optInline"
        Me.optInline.Size = New System.Drawing.Size(232, 16)
        Me.optInline.TabIndex = 1
        Me.optInline.Text = "Place the text box 'In-line' with other properties."
        '
        'fraInLine
        '
        Me.fraInLine.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraInLine.Controls.AddRange(New System.Windows.Forms.Control() {Me.chkShowButtons, Me.txtLines, Me.Label2, Me.Label1})
        Me.fraInLine.Location = New System.Drawing.Point(16, 52)
        Me.fraInLine.Name = "fraInLine"
        Me.fraInLine.Size = New System.Drawing.Size(232, 56)
        Me.fraInLine.TabIndex = 1
        Me.fraInLine.TabStop = False
        Me.fraInLine.Text = "In-line settings:"
        Me.fraInLine.Visible = False
        '
        'chkShowButtons
        '
        Me.chkShowButtons.Location = New System.Drawing.Point(8, 16)
        Me.chkShowButtons.Name = "chkShowButtons"
        Me.chkShowButtons.Size = New System.Drawing.Size(84, 12)
        Me.chkShowButtons.TabIndex = 0
        Me.chkShowButtons.Text = "Show Toolbar"
        '
        'txtLines
        '
        Me.txtLines.Location = New System.Drawing.Point(40, 32)
        Me.txtLines.Name = "txtLines"
        Me.txtLines.Size = New System.Drawing.Size(24, 18)
        Me.txtLines.TabIndex = 2
        Me.txtLines.Text = "1"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 36)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(52, 16)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Show"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(68, 36)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(52, 16)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "lines of text"
        '
        'ucCustomScriptDesignControl
        '
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.fraInLine, Me.GroupBox1})
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HelpProvider1.SetHelpKeyword(Me, "Parser_Custom_Design.htm")
        Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Name = "ucCustomScriptDesignControl"
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.Size = New System.Drawing.Size(252, 116)
        Me.GroupBox1.ResumeLayout(False)
        Me.fraInLine.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider

End Class
