<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucDisplayTable
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents ucMainFrame As FENVEVIK.VisualScribe.Utility.ucFrame

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents SplitterR As System.Windows.Forms.Splitter
    Friend WithEvents SplitterL As System.Windows.Forms.Splitter
    Friend WithEvents SplitterT As System.Windows.Forms.Splitter
    Friend WithEvents PanelInner As System.Windows.Forms.Panel
    Friend WithEvents SplitterB As System.Windows.Forms.Splitter
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents PanelOuter As System.Windows.Forms.Panel
    Friend WithEvents tmrTop As System.Windows.Forms.Timer
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvFields As System.Windows.Forms.ListView
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.ucMainFrame = New FENVEVIK.VisualScribe.Utility.ucFrame
        Me.PanelOuter = New System.Windows.Forms.Panel
        Me.PanelInner = New System.Windows.Forms.Panel
        Me.lvFields = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.lblName = New System.Windows.Forms.Label
        Me.SplitterB = New System.Windows.Forms.Splitter
        Me.SplitterT = New System.Windows.Forms.Splitter
        Me.SplitterL = New System.Windows.Forms.Splitter
        Me.SplitterR = New System.Windows.Forms.Splitter
        Me.tmrTop = New System.Windows.Forms.Timer(Me.components)
        Me.ucMainFrame.SuspendLayout()
        Me.PanelOuter.SuspendLayout()
        Me.PanelInner.SuspendLayout()
        Me.SuspendLayout()
        '
        'ucMainFrame
        '
        Me.ucMainFrame.Controls.AddRange(New System.Windows.Forms.Control() {Me.PanelOuter})
        Me.ucMainFrame.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ucMainFrame.Name = "ucMainFrame"
        Me.ucMainFrame.Size = New System.Drawing.Size(308, 280)
        Me.ucMainFrame.TabIndex = 3
        '
        'PanelOuter
        '
        Me.PanelOuter.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PanelOuter.Controls.AddRange(New System.Windows.Forms.Control() {Me.PanelInner, Me.SplitterB, Me.SplitterT, Me.SplitterL, Me.SplitterR})
        Me.PanelOuter.Location = New System.Drawing.Point(2, 2)
        Me.PanelOuter.Name = "PanelOuter"
        Me.PanelOuter.Size = New System.Drawing.Size(304, 276)
        Me.PanelOuter.TabIndex = 0
        '
        'PanelInner
        '
        Me.PanelInner.Controls.AddRange(New System.Windows.Forms.Control() {Me.lvFields, Me.lblName})
        Me.PanelInner.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelInner.Location = New System.Drawing.Point(2, 2)
        Me.PanelInner.Name = "PanelInner"
        Me.PanelInner.Size = New System.Drawing.Size(300, 272)
        Me.PanelInner.TabIndex = 5
        '
        'lvFields
        '
        Me.lvFields.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.lvFields.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvFields.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lvFields.FullRowSelect = True
        Me.lvFields.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lvFields.HideSelection = False
        Me.lvFields.LabelWrap = False
        Me.lvFields.Location = New System.Drawing.Point(0, 16)
        Me.lvFields.MultiSelect = False
        Me.lvFields.Name = "lvFields"
        Me.lvFields.Size = New System.Drawing.Size(300, 256)
        Me.lvFields.TabIndex = 5
        Me.lvFields.View = System.Windows.Forms.View.Details
        '
        'lblName
        '
        Me.lblName.BackColor = System.Drawing.SystemColors.Desktop
        Me.lblName.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblName.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(300, 16)
        Me.lblName.TabIndex = 2
        Me.lblName.Text = "Table"
        '
        'SplitterB
        '
        Me.SplitterB.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.SplitterB.Location = New System.Drawing.Point(2, 274)
        Me.SplitterB.Name = "SplitterB"
        Me.SplitterB.Size = New System.Drawing.Size(300, 2)
        Me.SplitterB.TabIndex = 8
        Me.SplitterB.TabStop = False
        '
        'SplitterT
        '
        Me.SplitterT.Dock = System.Windows.Forms.DockStyle.Top
        Me.SplitterT.Location = New System.Drawing.Point(2, 0)
        Me.SplitterT.Name = "SplitterT"
        Me.SplitterT.Size = New System.Drawing.Size(300, 2)
        Me.SplitterT.TabIndex = 7
        Me.SplitterT.TabStop = False
        '
        'SplitterL
        '
        Me.SplitterL.Name = "SplitterL"
        Me.SplitterL.Size = New System.Drawing.Size(2, 276)
        Me.SplitterL.TabIndex = 6
        Me.SplitterL.TabStop = False
        '
        'SplitterR
        '
        Me.SplitterR.Dock = System.Windows.Forms.DockStyle.Right
        Me.SplitterR.Location = New System.Drawing.Point(302, 0)
        Me.SplitterR.Name = "SplitterR"
        Me.SplitterR.Size = New System.Drawing.Size(2, 276)
        Me.SplitterR.TabIndex = 4
        Me.SplitterR.TabStop = False
        '
        'tmrTop
        '
        Me.tmrTop.Enabled = True
        Me.tmrTop.Interval = 300
        '
        'ucDisplayTable
        '
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.ucMainFrame})
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ucDisplayTable"
        Me.Size = New System.Drawing.Size(308, 280)
        Me.ucMainFrame.ResumeLayout(False)
        Me.PanelOuter.ResumeLayout(False)
        Me.PanelInner.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
