Imports FENVEVIK.VisualScribe.Utility
Imports FENVEVIK.VisualScribe.Engine

Partial Class ucStdTemplateOutputCalc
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
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents txtCalc As ucOutputCalcDisplay
    Friend WithEvents cmdEditCalcText As System.Windows.Forms.Button
    Friend WithEvents pnlLink As System.Windows.Forms.Panel
    Friend WithEvents cmbLinkInput As System.Windows.Forms.ComboBox
    Friend WithEvents chkLinkOutput As System.Windows.Forms.CheckBox
    Friend WithEvents grpLinkMain As System.Windows.Forms.Panel
    Friend WithEvents chkVisibleExt As System.Windows.Forms.CheckBox
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.Label1 = New System.Windows.Forms.Label
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.chkVisibleExt = New System.Windows.Forms.CheckBox
        Me.txtCalc = New FENVEVIK.VisualScribe.Extensions.ElmeLia.ucOutputCalcDisplay
        Me.cmdEditCalcText = New System.Windows.Forms.Button
        Me.grpLinkMain = New System.Windows.Forms.Panel
        Me.pnlLink = New System.Windows.Forms.Panel
        Me.cmbLinkInput = New System.Windows.Forms.ComboBox
        Me.chkLinkOutput = New System.Windows.Forms.CheckBox
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.grpLinkMain.SuspendLayout()
        Me.pnlLink.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(0, 94)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(72, 16)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "This output = "
        '
        'ToolTip1
        '
        Me.ToolTip1.ShowAlways = True
        '
        'chkVisibleExt
        '
        Me.chkVisibleExt.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkVisibleExt.Location = New System.Drawing.Point(4, 120)
        Me.chkVisibleExt.Name = "chkVisibleExt"
        Me.chkVisibleExt.Size = New System.Drawing.Size(344, 16)
        Me.chkVisibleExt.TabIndex = 4
        Me.chkVisibleExt.Text = "This output is visible on an external node."
        Me.ToolTip1.SetToolTip(Me.chkVisibleExt, "Check to make this node and its data available as an output node available for use" & _
                " by other elements.  Uncheck to only make it available ""internally"" for use withi" & _
                "n this script template.")
        '
        'txtCalc
        '
        Me.txtCalc.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtCalc.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCalc.Location = New System.Drawing.Point(72, 92)
        Me.txtCalc.Name = "txtCalc"
        Me.txtCalc.Size = New System.Drawing.Size(260, 16)
        Me.txtCalc.TabIndex = 2
        '
        'cmdEditCalcText
        '
        Me.cmdEditCalcText.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdEditCalcText.Location = New System.Drawing.Point(332, 92)
        Me.cmdEditCalcText.Name = "cmdEditCalcText"
        Me.cmdEditCalcText.Size = New System.Drawing.Size(20, 16)
        Me.cmdEditCalcText.TabIndex = 3
        Me.cmdEditCalcText.Text = "..."
        '
        'grpLinkMain
        '
        Me.grpLinkMain.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpLinkMain.Controls.AddRange(New System.Windows.Forms.Control() {Me.pnlLink, Me.chkLinkOutput})
        Me.grpLinkMain.Location = New System.Drawing.Point(0, 52)
        Me.grpLinkMain.Name = "grpLinkMain"
        Me.grpLinkMain.Size = New System.Drawing.Size(352, 32)
        Me.grpLinkMain.TabIndex = 0
        '
        'pnlLink
        '
        Me.pnlLink.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlLink.Controls.AddRange(New System.Windows.Forms.Control() {Me.cmbLinkInput})
        Me.pnlLink.Enabled = False
        Me.pnlLink.Location = New System.Drawing.Point(180, 4)
        Me.pnlLink.Name = "pnlLink"
        Me.pnlLink.Size = New System.Drawing.Size(172, 24)
        Me.pnlLink.TabIndex = 1
        '
        'cmbLinkInput
        '
        Me.cmbLinkInput.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbLinkInput.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLinkInput.ItemHeight = 13
        Me.cmbLinkInput.Name = "cmbLinkInput"
        Me.cmbLinkInput.Size = New System.Drawing.Size(172, 21)
        Me.cmbLinkInput.TabIndex = 0
        '
        'chkLinkOutput
        '
        Me.chkLinkOutput.Location = New System.Drawing.Point(4, 8)
        Me.chkLinkOutput.Name = "chkLinkOutput"
        Me.chkLinkOutput.Size = New System.Drawing.Size(184, 16)
        Me.chkLinkOutput.TabIndex = 0
        Me.chkLinkOutput.Text = "This output is the same node as"
        '
        'ucStdTemplateOutputCalc
        '
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.chkVisibleExt, Me.grpLinkMain, Me.cmdEditCalcText, Me.txtCalc, Me.Label1})
        Me.HelpProvider1.SetHelpKeyword(Me, "TemplateType_Template_Design.htm")
        Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Name = "ucStdTemplateOutputCalc"
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.Size = New System.Drawing.Size(352, 176)
        Me.grpLinkMain.ResumeLayout(False)
        Me.pnlLink.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
