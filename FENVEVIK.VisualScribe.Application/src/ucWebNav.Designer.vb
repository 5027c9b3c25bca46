<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucWebNav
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
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucWebNav))
		Me.pnlWebNav = New FENVEVIK.VisualScribe.Application.ShadePanel
		Me.tsWebNav = New System.Windows.Forms.ToolStrip
		Me.tsPrev = New System.Windows.Forms.ToolStripButton
		Me.tsNext = New System.Windows.Forms.ToolStripButton
		Me.tsOptions = New System.Windows.Forms.ToolStripDropDownButton
		Me.cmsOptions = New System.Windows.Forms.ContextMenuStrip(Me.components)
		Me.pnlWebNav.SuspendLayout()
		Me.tsWebNav.SuspendLayout()
		Me.SuspendLayout()
		'
		'pnlWebNav
		'
		Me.pnlWebNav.Border3DStyle = System.Windows.Forms.Border3DStyle.Raised
		Me.pnlWebNav.BorderColor = System.Drawing.Color.Black
		Me.pnlWebNav.Caption = ""
		Me.pnlWebNav.CaptionAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.pnlWebNav.Color1 = System.Drawing.Color.White
		Me.pnlWebNav.Color2 = System.Drawing.Color.Silver
		Me.pnlWebNav.Controls.Add(Me.tsWebNav)
		Me.pnlWebNav.Dock = System.Windows.Forms.DockStyle.Fill
		Me.pnlWebNav.GradientMode = System.Drawing.Drawing2D.LinearGradientMode.Vertical
		Me.pnlWebNav.Location = New System.Drawing.Point(0, 0)
		Me.pnlWebNav.Name = "pnlWebNav"
		Me.pnlWebNav.Picture = Nothing
		Me.pnlWebNav.PictureSize = FENVEVIK.VisualScribe.Application.ShadePanel.enumPictureSize.None
		Me.pnlWebNav.Size = New System.Drawing.Size(150, 25)
		Me.pnlWebNav.TabIndex = 6
		'
		'tsWebNav
		'
		Me.tsWebNav.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.tsWebNav.AutoSize = False
		Me.tsWebNav.Dock = System.Windows.Forms.DockStyle.None
		Me.tsWebNav.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
		Me.tsWebNav.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsPrev, Me.tsNext, Me.tsOptions})
		Me.tsWebNav.Location = New System.Drawing.Point(0, 0)
		Me.tsWebNav.Name = "tsWebNav"
		Me.tsWebNav.Size = New System.Drawing.Size(150, 25)
		Me.tsWebNav.TabIndex = 5
		Me.tsWebNav.Text = "ToolStrip1"
		'
		'tsPrev
		'
		Me.tsPrev.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
		Me.tsPrev.Image = CType(resources.GetObject("tsPrev.Image"), System.Drawing.Image)
		Me.tsPrev.ImageTransparentColor = System.Drawing.Color.Magenta
		Me.tsPrev.Name = "tsPrev"
		Me.tsPrev.Size = New System.Drawing.Size(23, 22)
		Me.tsPrev.Text = "ToolStripButton1"
		Me.tsPrev.ToolTipText = "Previous Page"
		'
		'tsNext
		'
		Me.tsNext.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
		Me.tsNext.Image = CType(resources.GetObject("tsNext.Image"), System.Drawing.Image)
		Me.tsNext.ImageTransparentColor = System.Drawing.Color.Magenta
		Me.tsNext.Name = "tsNext"
		Me.tsNext.Size = New System.Drawing.Size(23, 22)
		Me.tsNext.Text = "ToolStripButton2"
		Me.tsNext.ToolTipText = "Next Page"
		'
		'tsOptions
		'
		Me.tsOptions.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
		Me.tsOptions.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
		Me.tsOptions.DropDown = Me.cmsOptions
		Me.tsOptions.Image = CType(resources.GetObject("tsOptions.Image"), System.Drawing.Image)
		Me.tsOptions.ImageTransparentColor = System.Drawing.Color.Magenta
		Me.tsOptions.Name = "tsOptions"
		Me.tsOptions.Size = New System.Drawing.Size(29, 22)
		Me.tsOptions.Text = "ToolStripDropDownButton1"
		Me.tsOptions.ToolTipText = "Options"
		'
		'cmsOptions
		'
		Me.cmsOptions.Name = "cmsOptions"
		Me.cmsOptions.OwnerItem = Me.tsOptions
		Me.cmsOptions.Size = New System.Drawing.Size(153, 26)
		'
		'ucWebNav
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.Controls.Add(Me.pnlWebNav)
		Me.Name = "ucWebNav"
		Me.Size = New System.Drawing.Size(150, 25)
		Me.pnlWebNav.ResumeLayout(False)
		Me.tsWebNav.ResumeLayout(False)
		Me.tsWebNav.PerformLayout()
		Me.ResumeLayout(False)

	End Sub
	Friend WithEvents pnlWebNav As FENVEVIK.VisualScribe.Application.ShadePanel
	Friend WithEvents tsWebNav As System.Windows.Forms.ToolStrip
	Friend WithEvents tsPrev As System.Windows.Forms.ToolStripButton
	Friend WithEvents tsNext As System.Windows.Forms.ToolStripButton
	Friend WithEvents tsOptions As System.Windows.Forms.ToolStripDropDownButton
	Friend WithEvents cmsOptions As System.Windows.Forms.ContextMenuStrip

End Class
