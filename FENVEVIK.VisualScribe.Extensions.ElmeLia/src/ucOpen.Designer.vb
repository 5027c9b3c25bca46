<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucOpen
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

    Friend WithEvents imlIcon As System.Windows.Forms.ImageList
    Friend WithEvents picIcon As System.Windows.Forms.PictureBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(ucOpen))
        Me.imlIcon = New System.Windows.Forms.ImageList(Me.components)
        Me.picIcon = New System.Windows.Forms.PictureBox
        Me.SuspendLayout()
        '
        'imlIcon
        '
        Me.imlIcon.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.imlIcon.ImageSize = New System.Drawing.Size(16, 16)
        Me.imlIcon.ImageStream = CType(resources.GetObject("imlIcon.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlIcon.TransparentColor = System.Drawing.Color.Transparent
        '
        'picIcon
        '
        Me.picIcon.Dock = System.Windows.Forms.DockStyle.Fill
        Me.picIcon.Name = "picIcon"
        Me.picIcon.Size = New System.Drawing.Size(150, 150)
        Me.picIcon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picIcon.TabIndex = 0
        Me.picIcon.TabStop = False
        '
        'ucOpen
        '
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.picIcon})
        Me.Name = "ucOpen"
        Me.ResumeLayout(False)

    End Sub

End Class
