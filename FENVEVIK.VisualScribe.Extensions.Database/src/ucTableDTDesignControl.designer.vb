Option Strict On
Option Explicit On
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucTableDTDesignControl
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

    Friend WithEvents ucGenFor As FENVEVIK.VisualScribe.Utility.ucNodeSelector
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents cmdSchema As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents pnlDisplay As System.Windows.Forms.Panel
    Friend WithEvents ucTDisplay As ucTableDisplay
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ucGenFor = New FENVEVIK.VisualScribe.Utility.ucNodeSelector
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Label1 = New System.Windows.Forms.Label
        Me.cmdSchema = New System.Windows.Forms.Button
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.pnlDisplay = New System.Windows.Forms.Panel
        Me.ucTDisplay = New FENVEVIK.VisualScribe.Extensions.Database.ucTableDisplay
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.pnlDisplay.SuspendLayout()
        Me.SuspendLayout()
        '
        'ucGenFor
        '
        Me.ucGenFor.Caption = "Select the Item that determines which Database to Generate for"
        Me.ucGenFor.CastingAllowed = True
        Me.ucGenFor.DataType = ""
        Me.ucGenFor.Dock = System.Windows.Forms.DockStyle.Top
        Me.ucGenFor.Location = New System.Drawing.Point(0, 28)
        Me.ucGenFor.Name = "ucGenFor"
        Me.ucGenFor.Size = New System.Drawing.Size(340, 40)
        Me.ucGenFor.TabIndex = 1
        Me.ucGenFor.VarReferenceKey = "GENTYPE"
        '
        'Panel1
        '
        Me.Panel1.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label1, Me.cmdSchema})
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(340, 28)
        Me.Panel1.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(32, 4)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(140, 16)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Edit the Database table Schema"
        '
        'cmdSchema
        '
        Me.cmdSchema.Name = "cmdSchema"
        Me.cmdSchema.Size = New System.Drawing.Size(28, 20)
        Me.cmdSchema.TabIndex = 0
        Me.cmdSchema.Text = "..."
        '
        'Panel2
        '
        Me.Panel2.Controls.AddRange(New System.Windows.Forms.Control() {Me.ucGenFor, Me.Panel1})
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(340, 150)
        Me.Panel2.TabIndex = 0
        '
        'pnlDisplay
        '
        Me.pnlDisplay.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlDisplay.Controls.AddRange(New System.Windows.Forms.Control() {Me.ucTDisplay})
        Me.pnlDisplay.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlDisplay.Location = New System.Drawing.Point(344, 0)
        Me.pnlDisplay.Name = "pnlDisplay"
        Me.pnlDisplay.Size = New System.Drawing.Size(156, 150)
        Me.pnlDisplay.TabIndex = 6
        '
        'ucTDisplay
        '
        Me.ucTDisplay.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ucTDisplay.Name = "ucTDisplay"
        Me.ucTDisplay.Size = New System.Drawing.Size(152, 146)
        Me.ucTDisplay.TabIndex = 1
        '
        'Splitter1
        '
        Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Right
        Me.Splitter1.Location = New System.Drawing.Point(340, 0)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(4, 150)
        Me.Splitter1.TabIndex = 1
        Me.Splitter1.TabStop = False
        '
        'ucTableDTDesignControl
        '
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Panel2, Me.Splitter1, Me.pnlDisplay})
        Me.HelpProvider1.SetHelpKeyword(Me, "Parser_dbtabledt_Design.htm")
        Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Name = "ucTableDTDesignControl"
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.Size = New System.Drawing.Size(500, 150)
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.pnlDisplay.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
