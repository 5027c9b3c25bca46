Imports System.Windows.Forms

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEditRootProperties
	Inherits System.Windows.Forms.Form

	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not (components Is Nothing) Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub
	Friend WithEvents pnlTop As System.Windows.Forms.Panel
	Friend WithEvents pnlMain As System.Windows.Forms.Panel
	Friend WithEvents pnlBottom As System.Windows.Forms.Panel
	Friend WithEvents cmdNew As System.Windows.Forms.Button
	Friend WithEvents ucEditProp As FENVEVIK.VisualScribe.Application.ucEditProperty
	Friend WithEvents cmdClose As System.Windows.Forms.Button
	Friend WithEvents cmdDel As System.Windows.Forms.Button
	Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Me.pnlTop = New System.Windows.Forms.Panel
		Me.cmdDel = New System.Windows.Forms.Button
		Me.cmdNew = New System.Windows.Forms.Button
		Me.pnlMain = New System.Windows.Forms.Panel
		Me.ucEditProp = New FENVEVIK.VisualScribe.Application.ucEditProperty
		Me.pnlBottom = New System.Windows.Forms.Panel
		Me.cmdClose = New System.Windows.Forms.Button
		Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
		Me.pnlTop.SuspendLayout()
		Me.pnlMain.SuspendLayout()
		Me.pnlBottom.SuspendLayout()
		Me.SuspendLayout()
		'
		'pnlTop
		'
		Me.pnlTop.Controls.AddRange(New System.Windows.Forms.Control() {Me.cmdDel, Me.cmdNew})
		Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Top
		Me.pnlTop.Name = "pnlTop"
		Me.pnlTop.Size = New System.Drawing.Size(472, 32)
		Me.pnlTop.TabIndex = 0
		'
		'cmdDel
		'
		Me.cmdDel.Enabled = False
		Me.cmdDel.Location = New System.Drawing.Point(64, 4)
		Me.cmdDel.Name = "cmdDel"
		Me.cmdDel.Size = New System.Drawing.Size(56, 24)
		Me.cmdDel.TabIndex = 1
		Me.cmdDel.Text = "&Delete"
		'
		'cmdNew
		'
		Me.cmdNew.Location = New System.Drawing.Point(4, 4)
		Me.cmdNew.Name = "cmdNew"
		Me.cmdNew.Size = New System.Drawing.Size(56, 24)
		Me.cmdNew.TabIndex = 0
		Me.cmdNew.Text = "&New"
		'
		'pnlMain
		'
		Me.pnlMain.Controls.AddRange(New System.Windows.Forms.Control() {Me.ucEditProp})
		Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Fill
		Me.pnlMain.Location = New System.Drawing.Point(0, 32)
		Me.pnlMain.Name = "pnlMain"
		Me.pnlMain.Size = New System.Drawing.Size(472, 333)
		Me.pnlMain.TabIndex = 1
		'
		'ucEditProp
		'
		Me.ucEditProp.Dock = System.Windows.Forms.DockStyle.Fill
		Me.ucEditProp.Name = "ucEditProp"
		Me.ucEditProp.Size = New System.Drawing.Size(472, 333)
		Me.ucEditProp.TabIndex = 0
		'
		'pnlBottom
		'
		Me.pnlBottom.Controls.AddRange(New System.Windows.Forms.Control() {Me.cmdClose})
		Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
		Me.pnlBottom.Location = New System.Drawing.Point(0, 365)
		Me.pnlBottom.Name = "pnlBottom"
		Me.pnlBottom.Size = New System.Drawing.Size(472, 24)
		Me.pnlBottom.TabIndex = 2
		'
		'cmdClose
		'
		Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.OK
		Me.cmdClose.Location = New System.Drawing.Point(424, 0)
		Me.cmdClose.Name = "cmdClose"
		Me.cmdClose.Size = New System.Drawing.Size(48, 24)
		Me.cmdClose.TabIndex = 0
		Me.cmdClose.Text = "&Close"
		'
		'frmEditRootProperties
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.ClientSize = New System.Drawing.Size(472, 389)
		Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.pnlMain, Me.pnlTop, Me.pnlBottom})
		Me.HelpProvider1.SetHelpKeyword(Me, "Concepts_ProjectPropertiesWindow.html")
		Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
		Me.Name = "frmEditRootProperties"
		Me.HelpProvider1.SetShowHelp(Me, True)
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "Project Properties"
		Me.pnlTop.ResumeLayout(False)
		Me.pnlMain.ResumeLayout(False)
		Me.pnlBottom.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub

End Class
