Imports System.ComponentModel
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucTableExtProperties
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
        Me.pnlIdentity = New System.Windows.Forms.Panel
        Me.pnlIdentDetails = New System.Windows.Forms.Panel
        Me.txtIdentitySeed = New System.Windows.Forms.TextBox
        Me.txtIdentityStep = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.chkIdentity = New System.Windows.Forms.CheckBox
        Me.pnlDefaultValue = New System.Windows.Forms.Panel
        Me.txtDefault = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.pnlIdentity.SuspendLayout()
        Me.pnlIdentDetails.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.pnlDefaultValue.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlIdentity
        '
        Me.pnlIdentity.Controls.Add(Me.pnlIdentDetails)
        Me.pnlIdentity.Controls.Add(Me.Panel4)
        Me.pnlIdentity.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlIdentity.Location = New System.Drawing.Point(0, 0)
        Me.pnlIdentity.Name = "pnlIdentity"
        Me.pnlIdentity.Size = New System.Drawing.Size(391, 21)
        Me.pnlIdentity.TabIndex = 0
        '
        'pnlIdentDetails
        '
        Me.pnlIdentDetails.Controls.Add(Me.txtIdentitySeed)
        Me.pnlIdentDetails.Controls.Add(Me.txtIdentityStep)
        Me.pnlIdentDetails.Controls.Add(Me.Label2)
        Me.pnlIdentDetails.Controls.Add(Me.Label1)
        Me.pnlIdentDetails.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlIdentDetails.Location = New System.Drawing.Point(66, 0)
        Me.pnlIdentDetails.Name = "pnlIdentDetails"
        Me.pnlIdentDetails.Size = New System.Drawing.Size(325, 21)
        Me.pnlIdentDetails.TabIndex = 5
        Me.pnlIdentDetails.Visible = False
        '
        'txtIdentitySeed
        '
        Me.txtIdentitySeed.Location = New System.Drawing.Point(32, 0)
        Me.txtIdentitySeed.Name = "txtIdentitySeed"
        Me.txtIdentitySeed.Size = New System.Drawing.Size(31, 18)
        Me.txtIdentitySeed.TabIndex = 2
        '
        'txtIdentityStep
        '
        Me.txtIdentityStep.Location = New System.Drawing.Point(101, 0)
        Me.txtIdentityStep.Name = "txtIdentityStep"
        Me.txtIdentityStep.Size = New System.Drawing.Size(31, 18)
        Me.txtIdentityStep.TabIndex = 4
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(71, 3)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(24, 12)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Step"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(0, 3)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(26, 12)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Seed"
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.chkIdentity)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel4.Location = New System.Drawing.Point(0, 0)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(66, 21)
        Me.Panel4.TabIndex = 6
        '
        'chkIdentity
        '
        Me.chkIdentity.AutoSize = True
        Me.chkIdentity.Location = New System.Drawing.Point(3, 2)
        Me.chkIdentity.Name = "chkIdentity"
        Me.chkIdentity.Size = New System.Drawing.Size(62, 16)
        Me.chkIdentity.TabIndex = 0
        Me.chkIdentity.Text = "Identity ?"
        Me.chkIdentity.UseVisualStyleBackColor = True
        '
        'pnlDefaultValue
        '
        Me.pnlDefaultValue.Controls.Add(Me.txtDefault)
        Me.pnlDefaultValue.Controls.Add(Me.Label3)
        Me.pnlDefaultValue.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlDefaultValue.Location = New System.Drawing.Point(0, 21)
        Me.pnlDefaultValue.Name = "pnlDefaultValue"
        Me.pnlDefaultValue.Size = New System.Drawing.Size(391, 22)
        Me.pnlDefaultValue.TabIndex = 1
        '
        'txtDefault
        '
        Me.txtDefault.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDefault.Location = New System.Drawing.Point(66, 0)
        Me.txtDefault.Name = "txtDefault"
        Me.txtDefault.Size = New System.Drawing.Size(325, 18)
        Me.txtDefault.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(3, 3)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(60, 12)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Default value"
        '
        'ucTableExtProperties
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlDefaultValue)
        Me.Controls.Add(Me.pnlIdentity)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ucTableExtProperties"
        Me.Size = New System.Drawing.Size(391, 138)
        Me.pnlIdentity.ResumeLayout(False)
        Me.pnlIdentDetails.ResumeLayout(False)
        Me.pnlIdentDetails.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.pnlDefaultValue.ResumeLayout(False)
        Me.pnlDefaultValue.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlIdentity As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents chkIdentity As System.Windows.Forms.CheckBox
    Friend WithEvents pnlDefaultValue As System.Windows.Forms.Panel
    Friend WithEvents pnlIdentDetails As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents txtIdentitySeed As System.Windows.Forms.TextBox
    Friend WithEvents txtIdentityStep As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtDefault As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label

End Class
