Partial Public Class ucStaticList
    Inherits System.Windows.Forms.UserControl

#Region " Windows Form Designer generated code "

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
    Friend WithEvents lblCaption As System.Windows.Forms.Label
    Friend WithEvents cmbItems As System.Windows.Forms.ComboBox
    Friend WithEvents lblWidth As System.Windows.Forms.Label
    Protected Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.lblCaption = New System.Windows.Forms.Label
        Me.cmbItems = New System.Windows.Forms.ComboBox
        Me.lblWidth = New System.Windows.Forms.Label
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.pnlMain = New System.Windows.Forms.Panel
        Me.pnlError = New System.Windows.Forms.Panel
        Me.lblError = New System.Windows.Forms.Label
        Me.pnlTop = New System.Windows.Forms.Panel
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.pnlMain.SuspendLayout()
        Me.pnlError.SuspendLayout()
        Me.pnlTop.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblCaption
        '
        Me.lblCaption.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblCaption.Location = New System.Drawing.Point(0, 0)
        Me.lblCaption.Name = "lblCaption"
        Me.lblCaption.Size = New System.Drawing.Size(336, 16)
        Me.lblCaption.TabIndex = 0
        Me.lblCaption.Text = "Xg"
        '
        'cmbItems
        '
        Me.cmbItems.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbItems.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbItems.Location = New System.Drawing.Point(0, 0)
        Me.cmbItems.Name = "cmbItems"
        Me.cmbItems.Size = New System.Drawing.Size(336, 21)
        Me.cmbItems.TabIndex = 1
        '
        'lblWidth
        '
        Me.lblWidth.AutoSize = True
        Me.lblWidth.Location = New System.Drawing.Point(244, 4)
        Me.lblWidth.Name = "lblWidth"
        Me.lblWidth.Size = New System.Drawing.Size(39, 13)
        Me.lblWidth.TabIndex = 2
        Me.lblWidth.Text = "Label1"
        Me.lblWidth.Visible = False

        '
        'pnlMain
        '
        Me.pnlMain.Controls.Add(Me.cmbItems)
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlMain.Location = New System.Drawing.Point(0, 14)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Size = New System.Drawing.Size(336, 24)
        Me.pnlMain.TabIndex = 3
        '
        'pnlError
        '
        Me.pnlError.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlError.Controls.Add(Me.lblError)
        Me.pnlError.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlError.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pnlError.Location = New System.Drawing.Point(0, 38)
        Me.pnlError.Name = "pnlError"
        Me.pnlError.Size = New System.Drawing.Size(336, 24)
        Me.pnlError.TabIndex = 4
        Me.pnlError.Visible = False
        '
        'lblError
        '
        Me.lblError.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblError.ForeColor = System.Drawing.Color.Red
        Me.lblError.Location = New System.Drawing.Point(0, 0)
        Me.lblError.Name = "lblError"
        Me.lblError.Size = New System.Drawing.Size(334, 22)
        Me.lblError.TabIndex = 6
        Me.lblError.Text = "Label1"
        Me.lblError.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlTop
        '
        Me.pnlTop.Controls.Add(Me.lblCaption)
        Me.pnlTop.Controls.Add(Me.lblWidth)
        Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(336, 14)
        Me.pnlTop.TabIndex = 5
        '
        'ucStaticList
        '
        Me.Controls.Add(Me.pnlError)
        Me.Controls.Add(Me.pnlMain)
        Me.Controls.Add(Me.pnlTop)
        Me.HelpProvider1.SetHelpKeyword(Me, "Parser_staticlist_GUI.htm")
        Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Name = "ucStaticList"
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.Size = New System.Drawing.Size(336, 156)
        Me.pnlMain.ResumeLayout(False)
        Me.pnlError.ResumeLayout(False)
        Me.pnlTop.ResumeLayout(False)
        Me.pnlTop.PerformLayout()
        Me.ResumeLayout(False)

    End Sub


    Protected Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
#End Region
    Friend WithEvents pnlMain As System.Windows.Forms.Panel
    Friend WithEvents pnlError As System.Windows.Forms.Panel
    Friend WithEvents pnlTop As System.Windows.Forms.Panel
    Friend WithEvents lblError As System.Windows.Forms.Label

End Class
