Partial Class frmPurchasePrompt
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents lblMes As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents lnkPurchase As System.Windows.Forms.LinkLabel
    Friend WithEvents lblClickHereMes As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblMes = New System.Windows.Forms.Label
        Me.cmdClose = New System.Windows.Forms.Button
        Me.lnkPurchase = New System.Windows.Forms.LinkLabel
        Me.lblClickHereMes = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'lblMes
        '
        Me.lblMes.Location = New System.Drawing.Point(12, 16)
        Me.lblMes.Name = "lblMes"
        Me.lblMes.Size = New System.Drawing.Size(392, 40)
        Me.lblMes.TabIndex = 0
        Me.lblMes.Text = "Saving is disabled in the trial version of xxxxx x x xxxxxx"
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.Location = New System.Drawing.Point(356, 124)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(52, 24)
        Me.cmdClose.TabIndex = 1
        Me.cmdClose.Text = "&Close"
        '
        'lnkPurchase
        '
        Me.lnkPurchase.Location = New System.Drawing.Point(4, 68)
        Me.lnkPurchase.Name = "lnkPurchase"
        Me.lnkPurchase.Size = New System.Drawing.Size(56, 16)
        Me.lnkPurchase.TabIndex = 2
        Me.lnkPurchase.TabStop = True
        Me.lnkPurchase.Text = "Click here"
        '
        'lblClickHereMes
        '
        Me.lblClickHereMes.Location = New System.Drawing.Point(56, 68)
        Me.lblClickHereMes.Name = "lblClickHereMes"
        Me.lblClickHereMes.Size = New System.Drawing.Size(348, 44)
        Me.lblClickHereMes.TabIndex = 3
        Me.lblClickHereMes.Text = "to purchase your copy of xxxxx"
        '
        'frmPurchasePrompt
        '
        Me.AcceptButton = Me.cmdClose
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(410, 150)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblClickHereMes, Me.lnkPurchase, Me.cmdClose, Me.lblMes})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmPurchasePrompt"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Purchase your copy today !"
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub

End Class
