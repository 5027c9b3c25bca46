Partial Class ucEditProperty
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.pnlProperties = New System.Windows.Forms.Panel
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Splitter3 = New System.Windows.Forms.Splitter
        Me.pnlPropertiesFieldsMain = New System.Windows.Forms.Panel
        Me.pnlPropertiesFields = New System.Windows.Forms.Panel
        Me.pnlPropertyCustom = New System.Windows.Forms.Panel
        Me.pnlGenericProperties = New System.Windows.Forms.Panel
        Me.pnlAutoLoad = New System.Windows.Forms.Panel
        Me.chkAutoLoad = New System.Windows.Forms.CheckBox
        Me.ucSelDataType = New FENVEVIK.VisualScribe.Utility.ucParserSelector
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.pnlOnMenu = New System.Windows.Forms.Panel
        Me.pnlOnMenuOptions = New System.Windows.Forms.Panel
        Me.cmdOnMenu = New System.Windows.Forms.Button
        Me.chkOnMenu = New System.Windows.Forms.CheckBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.txtPropertyDesc = New System.Windows.Forms.TextBox
        Me.txtPropertyName = New System.Windows.Forms.TextBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.tmrChanged = New System.Windows.Forms.Timer(Me.components)
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.pnlPropertiesControlsMain = New ShadePanel
        Me.pnlPropertiesControlsBorder = New FENVEVIK.VisualScribe.Utility.ucFrame
        Me.pnlPropertiesControls = New System.Windows.Forms.Panel
        Me.pnlPropertiesControls2 = New System.Windows.Forms.Panel
        Me.pnlProperties.SuspendLayout()
        Me.pnlPropertiesFieldsMain.SuspendLayout()
        Me.pnlPropertiesFields.SuspendLayout()
        Me.pnlGenericProperties.SuspendLayout()
        Me.pnlAutoLoad.SuspendLayout()
        Me.pnlOnMenu.SuspendLayout()
        Me.pnlOnMenuOptions.SuspendLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlPropertiesControlsMain.SuspendLayout()
        Me.pnlPropertiesControlsBorder.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlProperties
        '
        Me.pnlProperties.Controls.Add(Me.pnlPropertiesControlsMain)
        Me.pnlProperties.Controls.Add(Me.GroupBox2)
        Me.pnlProperties.Controls.Add(Me.Splitter3)
        Me.pnlProperties.Controls.Add(Me.pnlPropertiesFieldsMain)
        Me.pnlProperties.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlProperties.Location = New System.Drawing.Point(0, 0)
        Me.pnlProperties.Name = "pnlProperties"
        Me.pnlProperties.Size = New System.Drawing.Size(460, 384)
        Me.pnlProperties.TabIndex = 1
        '
        'GroupBox2
        '
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.GroupBox2.Location = New System.Drawing.Point(0, 174)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(460, 2)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "GroupBox2"
        '
        'Splitter3
        '
        Me.Splitter3.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Splitter3.Location = New System.Drawing.Point(0, 176)
        Me.Splitter3.Name = "Splitter3"
        Me.Splitter3.Size = New System.Drawing.Size(460, 4)
        Me.Splitter3.TabIndex = 2
        Me.Splitter3.TabStop = False
        '
        'pnlPropertiesFieldsMain
        '
        Me.pnlPropertiesFieldsMain.BackColor = System.Drawing.SystemColors.Control
        Me.pnlPropertiesFieldsMain.Controls.Add(Me.pnlPropertiesFields)
        Me.pnlPropertiesFieldsMain.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlPropertiesFieldsMain.Location = New System.Drawing.Point(0, 180)
        Me.pnlPropertiesFieldsMain.Name = "pnlPropertiesFieldsMain"
        Me.pnlPropertiesFieldsMain.Size = New System.Drawing.Size(460, 204)
        Me.pnlPropertiesFieldsMain.TabIndex = 6
        '
        'pnlPropertiesFields
        '
        Me.pnlPropertiesFields.Controls.Add(Me.pnlPropertyCustom)
        Me.pnlPropertiesFields.Controls.Add(Me.pnlGenericProperties)
        Me.pnlPropertiesFields.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlPropertiesFields.Location = New System.Drawing.Point(0, 0)
        Me.pnlPropertiesFields.Name = "pnlPropertiesFields"
        Me.pnlPropertiesFields.Size = New System.Drawing.Size(460, 204)
        Me.pnlPropertiesFields.TabIndex = 0
        Me.pnlPropertiesFields.Visible = False
        '
        'pnlPropertyCustom
        '
        Me.pnlPropertyCustom.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlPropertyCustom.Location = New System.Drawing.Point(0, 84)
        Me.pnlPropertyCustom.Name = "pnlPropertyCustom"
        Me.pnlPropertyCustom.Size = New System.Drawing.Size(460, 120)
        Me.pnlPropertyCustom.TabIndex = 1
        '
        'pnlGenericProperties
        '
        Me.pnlGenericProperties.Controls.Add(Me.pnlAutoLoad)
        Me.pnlGenericProperties.Controls.Add(Me.ucSelDataType)
        Me.pnlGenericProperties.Controls.Add(Me.GroupBox1)
        Me.pnlGenericProperties.Controls.Add(Me.pnlOnMenu)
        Me.pnlGenericProperties.Controls.Add(Me.Label8)
        Me.pnlGenericProperties.Controls.Add(Me.Label10)
        Me.pnlGenericProperties.Controls.Add(Me.txtPropertyDesc)
        Me.pnlGenericProperties.Controls.Add(Me.txtPropertyName)
        Me.pnlGenericProperties.Controls.Add(Me.Label9)
        Me.pnlGenericProperties.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlGenericProperties.Location = New System.Drawing.Point(0, 0)
        Me.pnlGenericProperties.Name = "pnlGenericProperties"
        Me.pnlGenericProperties.Size = New System.Drawing.Size(460, 84)
        Me.pnlGenericProperties.TabIndex = 0
        '
        'pnlAutoLoad
        '
        Me.pnlAutoLoad.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlAutoLoad.Controls.Add(Me.chkAutoLoad)
        Me.pnlAutoLoad.Location = New System.Drawing.Point(328, 24)
        Me.pnlAutoLoad.Name = "pnlAutoLoad"
        Me.pnlAutoLoad.Size = New System.Drawing.Size(128, 20)
        Me.pnlAutoLoad.TabIndex = 3
        Me.pnlAutoLoad.Visible = False
        '
        'chkAutoLoad
        '
        Me.chkAutoLoad.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAutoLoad.Location = New System.Drawing.Point(4, 4)
        Me.chkAutoLoad.Name = "chkAutoLoad"
        Me.chkAutoLoad.Size = New System.Drawing.Size(132, 16)
        Me.chkAutoLoad.TabIndex = 0
        Me.chkAutoLoad.Text = "AutoLoad on Library Load"
        '
        'ucSelDataType
        '
        Me.ucSelDataType.EllipsisVisible = True
        Me.ucSelDataType.Location = New System.Drawing.Point(88, 0)
        Me.ucSelDataType.Name = "ucSelDataType"
        Me.ucSelDataType.SelectedType = ""
        Me.ucSelDataType.Size = New System.Drawing.Size(232, 24)
        Me.ucSelDataType.TabIndex = 1
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Location = New System.Drawing.Point(-4, 72)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(476, 4)
        Me.GroupBox1.TabIndex = 8
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "GroupBox1"
        '
        'pnlOnMenu
        '
        Me.pnlOnMenu.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlOnMenu.Controls.Add(Me.pnlOnMenuOptions)
        Me.pnlOnMenu.Controls.Add(Me.chkOnMenu)
        Me.pnlOnMenu.Location = New System.Drawing.Point(328, 4)
        Me.pnlOnMenu.Name = "pnlOnMenu"
        Me.pnlOnMenu.Size = New System.Drawing.Size(128, 20)
        Me.pnlOnMenu.TabIndex = 2
        Me.pnlOnMenu.Visible = False
        '
        'pnlOnMenuOptions
        '
        Me.pnlOnMenuOptions.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlOnMenuOptions.Controls.Add(Me.cmdOnMenu)
        Me.pnlOnMenuOptions.Location = New System.Drawing.Point(100, 0)
        Me.pnlOnMenuOptions.Name = "pnlOnMenuOptions"
        Me.pnlOnMenuOptions.Size = New System.Drawing.Size(28, 20)
        Me.pnlOnMenuOptions.TabIndex = 1
        Me.pnlOnMenuOptions.Visible = False
        '
        'cmdOnMenu
        '
        Me.cmdOnMenu.Location = New System.Drawing.Point(4, 0)
        Me.cmdOnMenu.Name = "cmdOnMenu"
        Me.cmdOnMenu.Size = New System.Drawing.Size(24, 16)
        Me.cmdOnMenu.TabIndex = 0
        Me.cmdOnMenu.Text = "..."
        '
        'chkOnMenu
        '
        Me.chkOnMenu.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkOnMenu.Location = New System.Drawing.Point(4, 0)
        Me.chkOnMenu.Name = "chkOnMenu"
        Me.chkOnMenu.Size = New System.Drawing.Size(96, 16)
        Me.chkOnMenu.TabIndex = 0
        Me.chkOnMenu.Text = "Shortcut on Menu"
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(4, 28)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(84, 12)
        Me.Label8.TabIndex = 4
        Me.Label8.Text = "Property Name:"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(12, 4)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(72, 12)
        Me.Label10.TabIndex = 0
        Me.Label10.Text = "Data type:"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtPropertyDesc
        '
        Me.txtPropertyDesc.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPropertyDesc.Location = New System.Drawing.Point(88, 48)
        Me.txtPropertyDesc.Name = "txtPropertyDesc"
        Me.txtPropertyDesc.Size = New System.Drawing.Size(372, 20)
        Me.txtPropertyDesc.TabIndex = 7
        '
        'txtPropertyName
        '
        Me.txtPropertyName.Location = New System.Drawing.Point(88, 24)
        Me.txtPropertyName.Name = "txtPropertyName"
        Me.txtPropertyName.Size = New System.Drawing.Size(212, 20)
        Me.txtPropertyName.TabIndex = 5
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(4, 52)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(80, 12)
        Me.Label9.TabIndex = 6
        Me.Label9.Text = "Display Text:"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tmrChanged
        '
        Me.tmrChanged.Enabled = True
        Me.tmrChanged.Interval = 500
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        Me.ErrorProvider1.DataMember = ""
        '
        'pnlPropertiesControlsMain
        '
        Me.pnlPropertiesControlsMain.AutoScroll = True
        Me.pnlPropertiesControlsMain.BackColor = System.Drawing.SystemColors.Window
        Me.pnlPropertiesControlsMain.Border3DStyle = System.Windows.Forms.Border3DStyle.SunkenInner
        Me.pnlPropertiesControlsMain.BorderColor = System.Drawing.Color.Black
        Me.pnlPropertiesControlsMain.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlPropertiesControlsMain.Caption = ""
        Me.pnlPropertiesControlsMain.CaptionAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.pnlPropertiesControlsMain.Color1 = System.Drawing.Color.White
        Me.pnlPropertiesControlsMain.Color2 = System.Drawing.Color.WhiteSmoke
        Me.pnlPropertiesControlsMain.Controls.Add(Me.pnlPropertiesControlsBorder)
        Me.pnlPropertiesControlsMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlPropertiesControlsMain.GradientMode = System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal
        Me.pnlPropertiesControlsMain.Location = New System.Drawing.Point(0, 0)
        Me.pnlPropertiesControlsMain.Name = "pnlPropertiesControlsMain"
        Me.pnlPropertiesControlsMain.Picture = Nothing
        Me.pnlPropertiesControlsMain.PictureSize = ShadePanel.enumPictureSize.None
        Me.pnlPropertiesControlsMain.Size = New System.Drawing.Size(460, 174)
        Me.pnlPropertiesControlsMain.TabIndex = 0
        '
        'pnlPropertiesControlsBorder
        '
        Me.pnlPropertiesControlsBorder.BackColor = System.Drawing.SystemColors.Control
        Me.pnlPropertiesControlsBorder.Controls.Add(Me.pnlPropertiesControls)
        Me.pnlPropertiesControlsBorder.Controls.Add(Me.pnlPropertiesControls2)
        Me.pnlPropertiesControlsBorder.Location = New System.Drawing.Point(3, 3)
        Me.pnlPropertiesControlsBorder.Name = "pnlPropertiesControlsBorder"
        Me.pnlPropertiesControlsBorder.Size = New System.Drawing.Size(172, 108)
        Me.pnlPropertiesControlsBorder.TabIndex = 0
        '
        'pnlPropertiesControls
        '
        Me.pnlPropertiesControls.Location = New System.Drawing.Point(4, 4)
        Me.pnlPropertiesControls.Name = "pnlPropertiesControls"
        Me.pnlPropertiesControls.Size = New System.Drawing.Size(164, 100)
        Me.pnlPropertiesControls.TabIndex = 0
        '
        'pnlPropertiesControls2
        '
        Me.pnlPropertiesControls2.Location = New System.Drawing.Point(4, 4)
        Me.pnlPropertiesControls2.Name = "pnlPropertiesControls2"
        Me.pnlPropertiesControls2.Size = New System.Drawing.Size(164, 100)
        Me.pnlPropertiesControls2.TabIndex = 2
        Me.pnlPropertiesControls2.Visible = False
        '
        'ucEditProperty
        '
        Me.Controls.Add(Me.pnlProperties)
        Me.Name = "ucEditProperty"
        Me.Size = New System.Drawing.Size(460, 384)
        Me.pnlProperties.ResumeLayout(False)
        Me.pnlPropertiesFieldsMain.ResumeLayout(False)
        Me.pnlPropertiesFields.ResumeLayout(False)
        Me.pnlGenericProperties.ResumeLayout(False)
        Me.pnlGenericProperties.PerformLayout()
        Me.pnlAutoLoad.ResumeLayout(False)
        Me.pnlOnMenu.ResumeLayout(False)
        Me.pnlOnMenuOptions.ResumeLayout(False)
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlPropertiesControlsMain.ResumeLayout(False)
        Me.pnlPropertiesControlsBorder.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents pnlProperties As System.Windows.Forms.Panel
    Friend WithEvents pnlPropertiesControlsMain As ShadePanel
    Friend WithEvents Splitter3 As System.Windows.Forms.Splitter
    Friend WithEvents pnlPropertiesFieldsMain As System.Windows.Forms.Panel
    Friend WithEvents pnlPropertiesFields As System.Windows.Forms.Panel
    Friend WithEvents pnlPropertyCustom As System.Windows.Forms.Panel
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents txtPropertyDesc As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtPropertyName As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents pnlPropertiesControlsBorder As FENVEVIK.VisualScribe.Utility.ucFrame
    Friend WithEvents pnlPropertiesControls As System.Windows.Forms.Panel
    Friend WithEvents tmrChanged As System.Windows.Forms.Timer
    Friend WithEvents pnlOnMenu As System.Windows.Forms.Panel
    Friend WithEvents chkOnMenu As System.Windows.Forms.CheckBox
    Friend WithEvents pnlOnMenuOptions As System.Windows.Forms.Panel
    Friend WithEvents cmdOnMenu As System.Windows.Forms.Button
    Friend WithEvents pnlGenericProperties As System.Windows.Forms.Panel
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents ucSelDataType As FENVEVIK.VisualScribe.Utility.ucParserSelector
    Friend WithEvents pnlPropertiesControls2 As System.Windows.Forms.Panel
    Friend WithEvents pnlAutoLoad As System.Windows.Forms.Panel
    Friend WithEvents chkAutoLoad As System.Windows.Forms.CheckBox
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
End Class
