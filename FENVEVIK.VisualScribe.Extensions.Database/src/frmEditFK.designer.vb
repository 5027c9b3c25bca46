Partial Class frmEditFK
    Inherits FENVEVIK.VisualScribe.Utility.PositionSavableForm

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents pnlMain As System.Windows.Forms.Panel
    Friend WithEvents pnlRight As System.Windows.Forms.Panel
    Friend WithEvents pnlJoinType As System.Windows.Forms.Panel
    Friend WithEvents dgJoin As System.Windows.Forms.DataGridView
    Friend WithEvents lblTable As System.Windows.Forms.Label
    Friend WithEvents lblRelatedTable As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents optInner As System.Windows.Forms.RadioButton
    Friend WithEvents optLeft As System.Windows.Forms.RadioButton
    Friend WithEvents optRight As System.Windows.Forms.RadioButton
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEditFK))
        Me.pnlMain = New System.Windows.Forms.Panel
        Me.dgJoin = New System.Windows.Forms.DataGridView
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.lblTable = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.lblRelatedTable = New System.Windows.Forms.Label
        Me.pnlRight = New System.Windows.Forms.Panel
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.pnlJoinType = New System.Windows.Forms.Panel
        Me.optInner = New System.Windows.Forms.RadioButton
        Me.optLeft = New System.Windows.Forms.RadioButton
        Me.optRight = New System.Windows.Forms.RadioButton
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.txtName = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.pnlMain.SuspendLayout()
        CType(Me.dgJoin, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        Me.pnlRight.SuspendLayout()
        Me.pnlJoinType.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlMain
        '
        Me.pnlMain.Controls.Add(Me.dgJoin)
        Me.pnlMain.Controls.Add(Me.Panel2)
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMain.Location = New System.Drawing.Point(0, 36)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Size = New System.Drawing.Size(302, 151)
        Me.pnlMain.TabIndex = 0
        '
        'dgJoin
        '
        Me.dgJoin.AllowDrop = True
        Me.dgJoin.ColumnHeadersVisible = False
        Me.dgJoin.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgJoin.Location = New System.Drawing.Point(0, 56)
        Me.dgJoin.Name = "dgJoin"
        Me.dgJoin.Size = New System.Drawing.Size(302, 95)
        Me.dgJoin.TabIndex = 1
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.lblTable)
        Me.Panel2.Controls.Add(Me.Label1)
        Me.Panel2.Controls.Add(Me.Label2)
        Me.Panel2.Controls.Add(Me.lblRelatedTable)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(302, 56)
        Me.Panel2.TabIndex = 1
        '
        'lblTable
        '
        Me.lblTable.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTable.Location = New System.Drawing.Point(36, 32)
        Me.lblTable.Name = "lblTable"
        Me.lblTable.Size = New System.Drawing.Size(120, 20)
        Me.lblTable.TabIndex = 2
        Me.lblTable.Text = "Label1"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(156, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(116, 20)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Related Table:"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(36, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(116, 20)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Table:"
        '
        'lblRelatedTable
        '
        Me.lblRelatedTable.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblRelatedTable.Location = New System.Drawing.Point(156, 32)
        Me.lblRelatedTable.Name = "lblRelatedTable"
        Me.lblRelatedTable.Size = New System.Drawing.Size(120, 20)
        Me.lblRelatedTable.TabIndex = 3
        Me.lblRelatedTable.Text = "Label1"
        '
        'pnlRight
        '
        Me.pnlRight.Controls.Add(Me.cmdOK)
        Me.pnlRight.Controls.Add(Me.cmdCancel)
        Me.pnlRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlRight.Location = New System.Drawing.Point(302, 0)
        Me.pnlRight.Name = "pnlRight"
        Me.pnlRight.Size = New System.Drawing.Size(92, 187)
        Me.pnlRight.TabIndex = 2
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(16, 16)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(68, 24)
        Me.cmdOK.TabIndex = 0
        Me.cmdOK.Text = "OK"
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(16, 44)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(68, 24)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = "Cancel"
        '
        'pnlJoinType
        '
        Me.pnlJoinType.Controls.Add(Me.optInner)
        Me.pnlJoinType.Controls.Add(Me.optLeft)
        Me.pnlJoinType.Controls.Add(Me.optRight)
        Me.pnlJoinType.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlJoinType.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pnlJoinType.Location = New System.Drawing.Point(0, 187)
        Me.pnlJoinType.Name = "pnlJoinType"
        Me.pnlJoinType.Size = New System.Drawing.Size(394, 108)
        Me.pnlJoinType.TabIndex = 1
        '
        'optInner
        '
        Me.optInner.Checked = True
        Me.optInner.Location = New System.Drawing.Point(8, 0)
        Me.optInner.Name = "optInner"
        Me.optInner.Size = New System.Drawing.Size(384, 36)
        Me.optInner.TabIndex = 0
        Me.optInner.TabStop = True
        Me.optInner.Text = "RadioButton1"
        '
        'optLeft
        '
        Me.optLeft.Location = New System.Drawing.Point(8, 36)
        Me.optLeft.Name = "optLeft"
        Me.optLeft.Size = New System.Drawing.Size(384, 36)
        Me.optLeft.TabIndex = 1
        Me.optLeft.Text = "RadioButton1"
        '
        'optRight
        '
        Me.optRight.Location = New System.Drawing.Point(8, 72)
        Me.optRight.Name = "optRight"
        Me.optRight.Size = New System.Drawing.Size(384, 36)
        Me.optRight.TabIndex = 2
        Me.optRight.Text = "RadioButton1"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.txtName)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(302, 36)
        Me.Panel1.TabIndex = 0
        '
        'txtName
        '
        Me.txtName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtName.Location = New System.Drawing.Point(60, 4)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(242, 20)
        Me.txtName.TabIndex = 1
        Me.txtName.Text = "TextBox1"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(4, 6)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(64, 20)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Key Name:"
        '
        'frmEditFK
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(394, 295)
        Me.Controls.Add(Me.pnlMain)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.pnlRight)
        Me.Controls.Add(Me.pnlJoinType)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmEditFK"
        Me.ShowInTaskbar = False
        Me.Text = "Foreign Key / Join"
        Me.pnlMain.ResumeLayout(False)
        CType(Me.dgJoin, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.pnlRight.ResumeLayout(False)
        Me.pnlJoinType.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
