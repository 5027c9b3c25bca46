Imports System.ComponentModel
Imports System.Windows.Forms

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class ucEditLinked
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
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
    Friend WithEvents pnlLinkedDef As System.Windows.Forms.Panel
    Friend WithEvents pnlEditLinkedVarDef As System.Windows.Forms.Panel
    Friend WithEvents lnkEditVarDef As System.Windows.Forms.LinkLabel
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    <DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.pnlLinkedDef = New System.Windows.Forms.Panel
        Me.pnlEditLinkedVarDef = New System.Windows.Forms.Panel
        Me.lnkEditVarDef = New System.Windows.Forms.LinkLabel
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.pnlLinkedDef.SuspendLayout()
        Me.pnlEditLinkedVarDef.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlLinkedDef
        '
        Me.pnlLinkedDef.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label1, Me.pnlEditLinkedVarDef})
        Me.pnlLinkedDef.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlLinkedDef.Name = "pnlLinkedDef"
        Me.pnlLinkedDef.Size = New System.Drawing.Size(392, 72)
        Me.pnlLinkedDef.TabIndex = 1
        '
        'pnlEditLinkedVarDef
        '
        Me.pnlEditLinkedVarDef.Controls.AddRange(New System.Windows.Forms.Control() {Me.lnkEditVarDef, Me.Label3, Me.Label2})
        Me.pnlEditLinkedVarDef.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlEditLinkedVarDef.Location = New System.Drawing.Point(0, 52)
        Me.pnlEditLinkedVarDef.Name = "pnlEditLinkedVarDef"
        Me.pnlEditLinkedVarDef.Size = New System.Drawing.Size(392, 20)
        Me.pnlEditLinkedVarDef.TabIndex = 4
        '
        'lnkEditVarDef
        '
        Me.lnkEditVarDef.AutoSize = True
        Me.lnkEditVarDef.BackColor = System.Drawing.Color.Transparent
        Me.lnkEditVarDef.Location = New System.Drawing.Point(32, 4)
        Me.lnkEditVarDef.Name = "lnkEditVarDef"
        Me.lnkEditVarDef.Size = New System.Drawing.Size(27, 13)
        Me.lnkEditVarDef.TabIndex = 2
        Me.lnkEditVarDef.TabStop = True
        Me.lnkEditVarDef.Text = "here"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(56, 4)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(140, 16)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "to edit the source property."
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(4, 4)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(32, 16)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Click"
        '
        'Label1
        '
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(392, 52)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "This property cannot be edited directly because it is formed by linking to anothe" & _
            "r property. "
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ucEditLinked
        '
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.pnlLinkedDef})
        Me.Name = "ucEditLinked"
        Me.Size = New System.Drawing.Size(392, 72)
        Me.pnlLinkedDef.ResumeLayout(False)
        Me.pnlEditLinkedVarDef.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
