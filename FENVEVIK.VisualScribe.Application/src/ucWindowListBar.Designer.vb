<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucWindowListBar
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents tmrPoll As System.Windows.Forms.Timer

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents cmnItem As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents CloseToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CloseAllSimilarWindowsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents sp3D As ShadePanel
    Friend WithEvents ttButtons As System.Windows.Forms.ToolTip
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.tmrPoll = New System.Windows.Forms.Timer(Me.components)
        Me.ttButtons = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmnItem = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CloseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator
        Me.CloseAllSimilarWindowsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.sp3D = New ShadePanel
        Me.cmnItem.SuspendLayout()
        Me.SuspendLayout()
        '
        'tmrPoll
        '
        Me.tmrPoll.Interval = 800
        '
        'cmnItem
        '
        Me.cmnItem.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CloseToolStripMenuItem, Me.ToolStripMenuItem1, Me.CloseAllSimilarWindowsToolStripMenuItem})
        Me.cmnItem.Name = "cmnItem"
        Me.cmnItem.ShowImageMargin = False
        Me.cmnItem.Size = New System.Drawing.Size(178, 54)
        '
        'CloseToolStripMenuItem
        '
        Me.CloseToolStripMenuItem.Name = "CloseToolStripMenuItem"
        Me.CloseToolStripMenuItem.Size = New System.Drawing.Size(177, 22)
        Me.CloseToolStripMenuItem.Text = "&Close"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(174, 6)
        '
        'CloseAllSimilarWindowsToolStripMenuItem
        '
        Me.CloseAllSimilarWindowsToolStripMenuItem.Name = "CloseAllSimilarWindowsToolStripMenuItem"
        Me.CloseAllSimilarWindowsToolStripMenuItem.Size = New System.Drawing.Size(177, 22)
        Me.CloseAllSimilarWindowsToolStripMenuItem.Text = "Close &all similar Windows"
        '
        'sp3D
        '
        Me.sp3D.Border3DStyle = System.Windows.Forms.Border3DStyle.Raised
        Me.sp3D.BorderColor = System.Drawing.Color.Black
        Me.sp3D.Caption = ""
        Me.sp3D.CaptionAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.sp3D.Color1 = System.Drawing.Color.White
        Me.sp3D.Color2 = System.Drawing.Color.White
        Me.sp3D.Dock = System.Windows.Forms.DockStyle.Fill
        Me.sp3D.GradientMode = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.sp3D.Location = New System.Drawing.Point(0, 0)
        Me.sp3D.Name = "sp3D"
        Me.sp3D.Picture = Nothing
        Me.sp3D.PictureSize = ShadePanel.enumPictureSize.None
        Me.sp3D.Size = New System.Drawing.Size(500, 24)
        Me.sp3D.TabIndex = 1
        '
        'ucWindowListBar
        '
        Me.Controls.Add(Me.sp3D)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ucWindowListBar"
        Me.Size = New System.Drawing.Size(500, 24)
        Me.cmnItem.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
