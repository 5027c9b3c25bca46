#If config <> "Lite" Then
Partial Friend Class frmResultGrid
  Inherits FENVEVIK.VisualScribe.Utility.PositionSavableForm

  Friend WithEvents Panel1 As System.Windows.Forms.Panel
  Friend WithEvents Panel2 As System.Windows.Forms.Panel
  Friend WithEvents Panel3 As System.Windows.Forms.Panel
  Friend WithEvents lblError As System.Windows.Forms.Label
  Friend WithEvents dgResults As System.Windows.Forms.DataGrid
  'UserForm overrides dispose to clean up the component list.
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
  <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    Me.Panel1 = New System.Windows.Forms.Panel
    Me.Panel2 = New System.Windows.Forms.Panel
    Me.dgResults = New System.Windows.Forms.DataGrid
    Me.lblError = New System.Windows.Forms.Label
    Me.Panel3 = New System.Windows.Forms.Panel
    Me.cmdRefresh = New System.Windows.Forms.Button
    Me.cmdClose = New System.Windows.Forms.Button
    Me.Panel2.SuspendLayout()
    CType(Me.dgResults, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.Panel3.SuspendLayout()
    Me.SuspendLayout()
    '
    'Panel1
    '
    Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
    Me.Panel1.Location = New System.Drawing.Point(0, 0)
    Me.Panel1.Name = "Panel1"
    Me.Panel1.Size = New System.Drawing.Size(432, 4)
    Me.Panel1.TabIndex = 0
    '
    'Panel2
    '
    Me.Panel2.Controls.Add(Me.dgResults)
    Me.Panel2.Controls.Add(Me.lblError)
    Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
    Me.Panel2.Location = New System.Drawing.Point(0, 4)
    Me.Panel2.Name = "Panel2"
    Me.Panel2.Size = New System.Drawing.Size(432, 273)
    Me.Panel2.TabIndex = 1
    '
    'dgResults
    '
    Me.dgResults.CaptionVisible = False
    Me.dgResults.DataMember = ""
    Me.dgResults.Dock = System.Windows.Forms.DockStyle.Fill
    Me.dgResults.HeaderForeColor = System.Drawing.SystemColors.ControlText
    Me.dgResults.Location = New System.Drawing.Point(0, 0)
    Me.dgResults.Name = "dgResults"
    Me.dgResults.Size = New System.Drawing.Size(432, 273)
    Me.dgResults.TabIndex = 1
    Me.dgResults.Visible = False
    '
    'lblError
    '
    Me.lblError.Dock = System.Windows.Forms.DockStyle.Fill
    Me.lblError.Location = New System.Drawing.Point(0, 0)
    Me.lblError.Name = "lblError"
    Me.lblError.Size = New System.Drawing.Size(432, 273)
    Me.lblError.TabIndex = 0
    Me.lblError.Text = "Error"
    Me.lblError.Visible = False
    '
    'Panel3
    '
    Me.Panel3.Controls.Add(Me.cmdRefresh)
    Me.Panel3.Controls.Add(Me.cmdClose)
    Me.Panel3.Dock = System.Windows.Forms.DockStyle.Bottom
    Me.Panel3.Location = New System.Drawing.Point(0, 277)
    Me.Panel3.Name = "Panel3"
    Me.Panel3.Size = New System.Drawing.Size(432, 28)
    Me.Panel3.TabIndex = 2
    '
    'cmdRefresh
    '
    Me.cmdRefresh.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.cmdRefresh.Location = New System.Drawing.Point(304, 4)
    Me.cmdRefresh.Name = "cmdRefresh"
    Me.cmdRefresh.Size = New System.Drawing.Size(60, 20)
    Me.cmdRefresh.TabIndex = 0
    Me.cmdRefresh.Text = "&Refresh"
    '
    'cmdClose
    '
    Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
    Me.cmdClose.Location = New System.Drawing.Point(368, 4)
    Me.cmdClose.Name = "cmdClose"
    Me.cmdClose.Size = New System.Drawing.Size(60, 20)
    Me.cmdClose.TabIndex = 1
    Me.cmdClose.Text = "&Close"
    '
    'frmResultGrid
    '
    Me.AcceptButton = Me.cmdRefresh
    Me.AutoScaleBaseSize = New System.Drawing.Size(4, 11)
    Me.CancelButton = Me.cmdClose
    Me.ClientSize = New System.Drawing.Size(432, 305)
    Me.Controls.Add(Me.Panel2)
    Me.Controls.Add(Me.Panel3)
    Me.Controls.Add(Me.Panel1)
    Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
    Me.Name = "frmResultGrid"
    Me.ShowInTaskbar = False
    Me.Text = "frmResultGrid"
    Me.Panel2.ResumeLayout(False)
    CType(Me.dgResults, System.ComponentModel.ISupportInitialize).EndInit()
    Me.Panel3.ResumeLayout(False)
    Me.ResumeLayout(False)

  End Sub

  Friend WithEvents cmdClose As System.Windows.Forms.Button
  Friend WithEvents cmdRefresh As System.Windows.Forms.Button

 End Class
#End If
