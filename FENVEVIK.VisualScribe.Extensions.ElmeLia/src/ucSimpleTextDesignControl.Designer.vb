Partial Class ucSimpleTextDesignControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtDefault As System.Windows.Forms.TextBox
    Friend WithEvents chkSpace As System.Windows.Forms.CheckBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtDefault = New System.Windows.Forms.TextBox()
        Me.chkSpace = New System.Windows.Forms.CheckBox()
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.chkHide = New System.Windows.Forms.CheckBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(76, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Default Text"
        '
        'txtDefault
        '
        Me.txtDefault.Anchor = (((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right))
        Me.txtDefault.Location = New System.Drawing.Point(0, 16)
        Me.txtDefault.Name = "txtDefault"
        Me.txtDefault.Size = New System.Drawing.Size(232, 20)
        Me.txtDefault.TabIndex = 1
        Me.txtDefault.Text = ""
        '
        'chkSpace
        '
        Me.chkSpace.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkSpace.Location = New System.Drawing.Point(0, 40)
        Me.chkSpace.Name = "chkSpace"
        Me.chkSpace.Size = New System.Drawing.Size(232, 24)
        Me.chkSpace.TabIndex = 1
        Me.chkSpace.Text = "Allow spaces in the text"
        '
        'chkHide
        '
        Me.chkHide.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkHide.Location = New System.Drawing.Point(0, 64)
        Me.chkHide.Name = "chkHide"
        Me.chkHide.Size = New System.Drawing.Size(232, 24)
        Me.chkHide.TabIndex = 2
        Me.chkHide.Text = "Hide from user at Script Building Time."
        '
        'Panel1
        '
        Me.Panel1.Controls.AddRange(New System.Windows.Forms.Control() {Me.txtDefault, Me.Label1})
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(232, 40)
        Me.Panel1.TabIndex = 0
        '
        'ucSimpleTextDesignControl
        '
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.chkHide, Me.chkSpace, Me.Panel1})
        Me.HelpProvider1.SetHelpKeyword(Me, "Parser_text_Design.htm")
        Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Name = "ucSimpleTextDesignControl"
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.Size = New System.Drawing.Size(232, 150)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents chkHide As System.Windows.Forms.CheckBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel

End Class
