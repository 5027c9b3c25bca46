<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTablesAdd
     Inherits FENVEVIK.VisualScribe.Utility.PositionSavableForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents tabMain As System.Windows.Forms.TabControl
    Friend WithEvents tabTables As System.Windows.Forms.TabPage
    Friend WithEvents ucTables As FENVEVIK.VisualScribe.Extensions.Database.ucAddTables
    Friend WithEvents tabViews As System.Windows.Forms.TabPage
    Friend WithEvents ucViews As FENVEVIK.VisualScribe.Extensions.Database.ucAddTables
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents ucDBName As FENVEVIK.VisualScribe.Extensions.Database.ucOptionalText
    Friend WithEvents pnlDBName As System.Windows.Forms.Panel
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.tabMain = New System.Windows.Forms.TabControl
        Me.tabTables = New System.Windows.Forms.TabPage
        Me.ucTables = New FENVEVIK.VisualScribe.Extensions.Database.ucAddTables
        Me.tabViews = New System.Windows.Forms.TabPage
        Me.ucViews = New FENVEVIK.VisualScribe.Extensions.Database.ucAddTables
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.pnlDBName = New System.Windows.Forms.Panel
        Me.ucDBName = New FENVEVIK.VisualScribe.Extensions.Database.ucOptionalText
        Me.tabMain.SuspendLayout()
        Me.tabTables.SuspendLayout()
        Me.tabViews.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.pnlDBName.SuspendLayout()
        Me.SuspendLayout()
        '
        'tabMain
        '
        Me.tabMain.Controls.Add(Me.tabTables)
        Me.tabMain.Controls.Add(Me.tabViews)
        Me.tabMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabMain.Location = New System.Drawing.Point(0, 0)
        Me.tabMain.Name = "tabMain"
        Me.tabMain.SelectedIndex = 0
        Me.tabMain.Size = New System.Drawing.Size(308, 232)
        Me.tabMain.TabIndex = 0
        '
        'tabTables
        '
        Me.tabTables.Controls.Add(Me.ucTables)
        Me.tabTables.Location = New System.Drawing.Point(4, 22)
        Me.tabTables.Name = "tabTables"
        Me.tabTables.Size = New System.Drawing.Size(300, 206)
        Me.tabTables.TabIndex = 0
        Me.tabTables.Text = "Tables"
        '
        'ucTables
        '
        Me.ucTables.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ucTables.Location = New System.Drawing.Point(0, 0)
        Me.ucTables.Name = "ucTables"
        Me.ucTables.Size = New System.Drawing.Size(300, 206)
        Me.ucTables.TabIndex = 0
        '
        'tabViews
        '
        Me.tabViews.Controls.Add(Me.ucViews)
        Me.tabViews.Location = New System.Drawing.Point(4, 22)
        Me.tabViews.Name = "tabViews"
        Me.tabViews.Size = New System.Drawing.Size(300, 206)
        Me.tabViews.TabIndex = 1
        Me.tabViews.Text = "Views"
        '
        'ucViews
        '
        Me.ucViews.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ucViews.Location = New System.Drawing.Point(0, 0)
        Me.ucViews.Name = "ucViews"
        Me.ucViews.Size = New System.Drawing.Size(300, 206)
        Me.ucViews.TabIndex = 1
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.tabMain)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(308, 232)
        Me.Panel1.TabIndex = 1
        '
        'pnlDBName
        '
        Me.pnlDBName.Controls.Add(Me.ucDBName)
        Me.pnlDBName.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlDBName.Location = New System.Drawing.Point(0, 232)
        Me.pnlDBName.Name = "pnlDBName"
        Me.pnlDBName.Size = New System.Drawing.Size(308, 24)
        Me.pnlDBName.TabIndex = 2
        '
        'ucDBName
        '
        Me.ucDBName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ucDBName.Caption = "Include the Database Name"
        Me.ucDBName.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ucDBName.Location = New System.Drawing.Point(4, 4)
        Me.ucDBName.Name = "ucDBName"
        Me.ucDBName.OptionChecked = False
        Me.ucDBName.Size = New System.Drawing.Size(300, 20)
        Me.ucDBName.TabIndex = 1
        Me.ucDBName.TextValue = ""
        '
        'frmTablesAdd
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(308, 256)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.pnlDBName)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.MinimizeBox = False
        Me.Name = "frmTablesAdd"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Add Tables"
        Me.tabMain.ResumeLayout(False)
        Me.tabTables.ResumeLayout(False)
        Me.tabViews.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.pnlDBName.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
