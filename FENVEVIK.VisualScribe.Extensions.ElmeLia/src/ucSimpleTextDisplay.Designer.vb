<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucSimpleTextDisplay
    Inherits System.Windows.Forms.UserControl

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents chkWrap As System.Windows.Forms.CheckBox
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents rtfText As System.Windows.Forms.RichTextBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    Me.Panel1 = New System.Windows.Forms.Panel()
    Me.chkWrap = New System.Windows.Forms.CheckBox()
    Me.Panel2 = New System.Windows.Forms.Panel()
    Me.rtfText = New System.Windows.Forms.RichTextBox()
    Me.Label1 = New System.Windows.Forms.Label()
    Me.Panel1.SuspendLayout()
    Me.Panel2.SuspendLayout()
    Me.SuspendLayout()
    '
    'Panel1
    '
    Me.Panel1.Controls.AddRange(New System.Windows.Forms.Control() {Me.chkWrap})
    Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
    Me.Panel1.Name = "Panel1"
    Me.Panel1.Size = New System.Drawing.Size(272, 16)
    Me.Panel1.TabIndex = 3
    '
    'chkWrap
    '
    Me.chkWrap.Appearance = System.Windows.Forms.Appearance.Button
    Me.chkWrap.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.chkWrap.Name = "chkWrap"
    Me.chkWrap.Size = New System.Drawing.Size(36, 16)
    Me.chkWrap.TabIndex = 0
    Me.chkWrap.Text = "Wrap"
    Me.chkWrap.TextAlign = System.Drawing.ContentAlignment.BottomCenter
    '
    'Panel2
    '
    Me.Panel2.AutoScroll = True
    Me.Panel2.Controls.AddRange(New System.Windows.Forms.Control() {Me.rtfText, Me.Label1})
    Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
    Me.Panel2.Location = New System.Drawing.Point(0, 16)
    Me.Panel2.Name = "Panel2"
    Me.Panel2.Size = New System.Drawing.Size(272, 188)
    Me.Panel2.TabIndex = 1
    '
    'rtfText
    '
    Me.rtfText.BorderStyle = System.Windows.Forms.BorderStyle.None
    Me.rtfText.DetectUrls = False
    Me.rtfText.Dock = System.Windows.Forms.DockStyle.Fill
    Me.rtfText.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.rtfText.Name = "rtfText"
    Me.rtfText.ReadOnly = True
    Me.rtfText.Size = New System.Drawing.Size(272, 188)
    Me.rtfText.TabIndex = 3
    Me.rtfText.Text = "RichTextBox1"
    '
    'Label1
    '
    Me.Label1.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label1.Location = New System.Drawing.Point(0, 16)
    Me.Label1.Name = "Label1"
    Me.Label1.Size = New System.Drawing.Size(100, 28)
    Me.Label1.TabIndex = 2
    Me.Label1.Text = "sdfsdfd df df df df "
    '
    'ucSimpleTextDisplay
    '
    Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Panel2, Me.Panel1})
    Me.Name = "ucSimpleTextDisplay"
    Me.Size = New System.Drawing.Size(272, 204)
    Me.Panel1.ResumeLayout(False)
    Me.Panel2.ResumeLayout(False)
    Me.ResumeLayout(False)

  End Sub

End Class
