Partial Class ucOLEDBDisplay
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents lblMain As System.Windows.Forms.Label
    Friend WithEvents lblTop As System.Windows.Forms.Label
    Friend WithEvents pnlConnected As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents lblProviderHeader As System.Windows.Forms.Label
    Friend WithEvents lblProvider As System.Windows.Forms.Label
    Friend WithEvents lblFilter As System.Windows.Forms.Label
    Friend WithEvents pgDetails As System.Windows.Forms.PropertyGrid
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lblMain = New System.Windows.Forms.Label()
        Me.lblTop = New System.Windows.Forms.Label()
        Me.pnlConnected = New System.Windows.Forms.Panel()
        Me.pgDetails = New System.Windows.Forms.PropertyGrid()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblFilter = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lblProvider = New System.Windows.Forms.Label()
        Me.lblProviderHeader = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.pnlConnected.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblMain
        '
        Me.lblMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblMain.ForeColor = System.Drawing.Color.Blue
        Me.lblMain.Location = New System.Drawing.Point(0, 16)
        Me.lblMain.Name = "lblMain"
        Me.lblMain.Size = New System.Drawing.Size(240, 32)
        Me.lblMain.TabIndex = 0
        '
        'lblTop
        '
        Me.lblTop.BackColor = System.Drawing.Color.LightSkyBlue
        Me.lblTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblTop.Location = New System.Drawing.Point(0, 0)
        Me.lblTop.Name = "lblTop"
        Me.lblTop.Size = New System.Drawing.Size(240, 16)
        Me.lblTop.TabIndex = 1
        Me.lblTop.Text = "Database Connection:"
        '
        'pnlConnected
        '
        Me.pnlConnected.Controls.Add(Me.pgDetails)
        Me.pnlConnected.Controls.Add(Me.Label2)
        Me.pnlConnected.Controls.Add(Me.lblFilter)
        Me.pnlConnected.Controls.Add(Me.Label3)
        Me.pnlConnected.Controls.Add(Me.lblProvider)
        Me.pnlConnected.Controls.Add(Me.lblProviderHeader)
        Me.pnlConnected.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlConnected.Location = New System.Drawing.Point(0, 48)
        Me.pnlConnected.Name = "pnlConnected"
        Me.pnlConnected.Size = New System.Drawing.Size(240, 200)
        Me.pnlConnected.TabIndex = 2
        Me.pnlConnected.Visible = False
        '
        'pgDetails
        '
        Me.pgDetails.Dock = System.Windows.Forms.DockStyle.Top
        Me.pgDetails.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pgDetails.HelpVisible = False
        Me.pgDetails.Location = New System.Drawing.Point(0, 102)
        Me.pgDetails.Name = "pgDetails"
        Me.pgDetails.PropertySort = System.Windows.Forms.PropertySort.NoSort
        Me.pgDetails.SelectedObject = Me.Label2
        Me.pgDetails.Size = New System.Drawing.Size(240, 71)
        Me.pgDetails.TabIndex = 8
        Me.pgDetails.ToolbarVisible = False
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.LightSkyBlue
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label2.Location = New System.Drawing.Point(0, 86)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(240, 16)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Details:"
        '
        'lblFilter
        '
        Me.lblFilter.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblFilter.ForeColor = System.Drawing.Color.Blue
        Me.lblFilter.Location = New System.Drawing.Point(0, 64)
        Me.lblFilter.Name = "lblFilter"
        Me.lblFilter.Size = New System.Drawing.Size(240, 22)
        Me.lblFilter.TabIndex = 5
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.LightSkyBlue
        Me.Label3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label3.Location = New System.Drawing.Point(0, 48)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(240, 16)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Database Filter:"
        '
        'lblProvider
        '
        Me.lblProvider.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblProvider.ForeColor = System.Drawing.Color.Blue
        Me.lblProvider.Location = New System.Drawing.Point(0, 16)
        Me.lblProvider.Name = "lblProvider"
        Me.lblProvider.Size = New System.Drawing.Size(240, 32)
        Me.lblProvider.TabIndex = 3
        '
        'lblProviderHeader
        '
        Me.lblProviderHeader.BackColor = System.Drawing.Color.LightSkyBlue
        Me.lblProviderHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblProviderHeader.Location = New System.Drawing.Point(0, 0)
        Me.lblProviderHeader.Name = "lblProviderHeader"
        Me.lblProviderHeader.Size = New System.Drawing.Size(240, 16)
        Me.lblProviderHeader.TabIndex = 2
        Me.lblProviderHeader.Text = "OLE DB Provider:"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.lblMain)
        Me.Panel2.Controls.Add(Me.lblTop)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(240, 48)
        Me.Panel2.TabIndex = 3
        '
        'ucOLEDBDisplay
        '
        Me.Controls.Add(Me.pnlConnected)
        Me.Controls.Add(Me.Panel2)
        Me.Name = "ucOLEDBDisplay"
        Me.Size = New System.Drawing.Size(240, 248)
        Me.pnlConnected.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub 'InitializeComponent

End Class 'ucOLEDBDisplay
