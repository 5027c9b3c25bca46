<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucBooleanDisplay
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
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(ucBooleanDisplay))
        Me.lblDisplay = New System.Windows.Forms.Label()
        Me.imlIcons = New System.Windows.Forms.ImageList(Me.components)
        Me.SuspendLayout()
        '
        'lblDisplay
        '
        Me.lblDisplay.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lblDisplay.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDisplay.Image = CType(resources.GetObject("lblDisplay.Image"), System.Drawing.Bitmap)
        Me.lblDisplay.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblDisplay.ImageIndex = 0
        Me.lblDisplay.ImageList = Me.imlIcons
        Me.lblDisplay.Location = New System.Drawing.Point(18, 48)
        Me.lblDisplay.Name = "lblDisplay"
        Me.lblDisplay.Size = New System.Drawing.Size(76, 24)
        Me.lblDisplay.TabIndex = 0
        Me.lblDisplay.Text = "false"
        Me.lblDisplay.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'imlIcons
        '
        Me.imlIcons.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.imlIcons.ImageSize = New System.Drawing.Size(16, 16)
        Me.imlIcons.ImageStream = CType(resources.GetObject("imlIcons.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlIcons.TransparentColor = System.Drawing.Color.Transparent
        '
        'ucBooleanDisplay
        '
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblDisplay})
        Me.Name = "ucBooleanDisplay"
        Me.Size = New System.Drawing.Size(108, 120)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblDisplay As System.Windows.Forms.Label
    Friend WithEvents imlIcons As System.Windows.Forms.ImageList

End Class
