Partial Class frmEditLicence
   Inherits System.Windows.Forms.Form

   'Form overrides dispose to clean up the component list.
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

   Friend WithEvents Label1 As System.Windows.Forms.Label
   Friend WithEvents txtLicenseId As System.Windows.Forms.TextBox
   Friend WithEvents txtType As System.Windows.Forms.TextBox
   Friend WithEvents Label2 As System.Windows.Forms.Label
   Friend WithEvents Panel1 As System.Windows.Forms.Panel
   Friend WithEvents cmdClose As System.Windows.Forms.Button
   Friend WithEvents grpCurrent As System.Windows.Forms.GroupBox
   Friend WithEvents cmdOrder As System.Windows.Forms.Button

   'NOTE: The following procedure is required by the Windows Form Designer
   'It can be modified using the Windows Form Designer.  
   'Do not modify it using the code editor.
   <System.Diagnostics.DebuggerStepThrough()> _
   Private Sub InitializeComponent()
      Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmEditLicence))
      Me.grpCurrent = New System.Windows.Forms.GroupBox
      Me.txtType = New System.Windows.Forms.TextBox
      Me.Label2 = New System.Windows.Forms.Label
      Me.txtLicenseId = New System.Windows.Forms.TextBox
      Me.Label1 = New System.Windows.Forms.Label
      Me.Panel1 = New System.Windows.Forms.Panel
      Me.cmdOrder = New System.Windows.Forms.Button
      Me.cmdClose = New System.Windows.Forms.Button
      Me.grpCurrent.SuspendLayout()
      Me.Panel1.SuspendLayout()
      Me.SuspendLayout()
      '
      'grpCurrent
      '
      Me.grpCurrent.Controls.AddRange(New System.Windows.Forms.Control() {Me.txtType, Me.Label2, Me.txtLicenseId, Me.Label1})
      Me.grpCurrent.Dock = System.Windows.Forms.DockStyle.Fill
      Me.grpCurrent.Name = "grpCurrent"
      Me.grpCurrent.Size = New System.Drawing.Size(370, 67)
      Me.grpCurrent.TabIndex = 0
      Me.grpCurrent.TabStop = False
      Me.grpCurrent.Text = "Current License"
      '
      'txtType
      '
      Me.txtType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                  Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.txtType.BackColor = System.Drawing.SystemColors.Control
      Me.txtType.BorderStyle = System.Windows.Forms.BorderStyle.None
      Me.txtType.Location = New System.Drawing.Point(92, 36)
      Me.txtType.Multiline = True
      Me.txtType.Name = "txtType"
      Me.txtType.ReadOnly = True
      Me.txtType.Size = New System.Drawing.Size(272, 16)
      Me.txtType.TabIndex = 3
      Me.txtType.Text = "Evaluation Licence"
      '
      'Label2
      '
      Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.Label2.Location = New System.Drawing.Point(8, 36)
      Me.Label2.Name = "Label2"
      Me.Label2.Size = New System.Drawing.Size(80, 16)
      Me.Label2.TabIndex = 2
      Me.Label2.Text = "License Type:"
      Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopRight
      '
      'txtLicenseId
      '
      Me.txtLicenseId.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                  Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.txtLicenseId.BackColor = System.Drawing.SystemColors.Control
      Me.txtLicenseId.BorderStyle = System.Windows.Forms.BorderStyle.None
      Me.txtLicenseId.Location = New System.Drawing.Point(92, 16)
      Me.txtLicenseId.Name = "txtLicenseId"
      Me.txtLicenseId.ReadOnly = True
      Me.txtLicenseId.Size = New System.Drawing.Size(272, 13)
      Me.txtLicenseId.TabIndex = 1
      Me.txtLicenseId.Text = "txtId"
      '
      'Label1
      '
      Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.Label1.Location = New System.Drawing.Point(8, 16)
      Me.Label1.Name = "Label1"
      Me.Label1.Size = New System.Drawing.Size(80, 16)
      Me.Label1.TabIndex = 0
      Me.Label1.Text = "Licence ID:"
      Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
      '
      'Panel1
      '
      Me.Panel1.Controls.AddRange(New System.Windows.Forms.Control() {Me.cmdOrder, Me.cmdClose})
      Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
      Me.Panel1.Location = New System.Drawing.Point(0, 67)
      Me.Panel1.Name = "Panel1"
      Me.Panel1.Size = New System.Drawing.Size(370, 28)
      Me.Panel1.TabIndex = 1
      '
      'cmdOrder
      '
      Me.cmdOrder.Location = New System.Drawing.Point(4, 4)
      Me.cmdOrder.Name = "cmdOrder"
      Me.cmdOrder.Size = New System.Drawing.Size(56, 20)
      Me.cmdOrder.TabIndex = 0
      Me.cmdOrder.Text = "&Order..."
      '
      'cmdClose
      '
      Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
      Me.cmdClose.Location = New System.Drawing.Point(316, 4)
      Me.cmdClose.Name = "cmdClose"
      Me.cmdClose.Size = New System.Drawing.Size(52, 20)
      Me.cmdClose.TabIndex = 1
      Me.cmdClose.Text = "&Close"
      '
      'frmEditLicence
      '
      Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
      Me.CancelButton = Me.cmdClose
      Me.ClientSize = New System.Drawing.Size(370, 95)
      Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.grpCurrent, Me.Panel1})
      Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
      Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
      Me.MaximizeBox = False
      Me.MinimizeBox = False
      Me.Name = "frmEditLicence"
      Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
      Me.Text = "Licence Details"
      Me.grpCurrent.ResumeLayout(False)
      Me.Panel1.ResumeLayout(False)
      Me.ResumeLayout(False)

   End Sub

End Class
