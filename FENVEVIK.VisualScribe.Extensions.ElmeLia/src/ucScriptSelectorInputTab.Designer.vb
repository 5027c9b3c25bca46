Partial Class ucScriptSelectorInputTab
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
    Friend WithEvents seEdit As IxreVio.ScriptEditor.ScriptEditControl
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents chkRedirect As System.Windows.Forms.CheckBox
    Friend WithEvents cmbSameAs As System.Windows.Forms.ComboBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.seEdit = New IxreVio.ScriptEditor.ScriptEditControl()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.cmbSameAs = New System.Windows.Forms.ComboBox()
        Me.chkRedirect = New System.Windows.Forms.CheckBox()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'seEdit
        '
        Me.seEdit.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.seEdit.ButtonsVisible = True
        Me.seEdit.Dock = System.Windows.Forms.DockStyle.Fill
        Me.seEdit.DropDowns = Nothing
        Me.seEdit.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.seEdit.HighlightScript = ""
        Me.seEdit.IsReadOnly = False
        Me.seEdit.Location = New System.Drawing.Point(0, 28)
        Me.seEdit.Name = "seEdit"
        Me.seEdit.SingleLine = False
        Me.seEdit.Size = New System.Drawing.Size(428, 220)
        Me.seEdit.TabIndex = 1
        Me.seEdit.WordWrap = True
        '
        'Panel1
        '
        Me.Panel1.Controls.AddRange(New System.Windows.Forms.Control() {Me.cmbSameAs, Me.chkRedirect})
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(428, 28)
        Me.Panel1.TabIndex = 0
        '
        'cmbSameAs
        '
        Me.cmbSameAs.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSameAs.Enabled = False
        Me.cmbSameAs.Location = New System.Drawing.Point(136, 4)
        Me.cmbSameAs.Name = "cmbSameAs"
        Me.cmbSameAs.Size = New System.Drawing.Size(180, 21)
        Me.cmbSameAs.TabIndex = 1
        '
        'chkRedirect
        '
        Me.chkRedirect.Location = New System.Drawing.Point(4, 4)
        Me.chkRedirect.Name = "chkRedirect"
        Me.chkRedirect.Size = New System.Drawing.Size(144, 20)
        Me.chkRedirect.TabIndex = 0
        Me.chkRedirect.Text = "Use the same script as:"
        '
        'ucScriptSelectorInputTab
        '
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.seEdit, Me.Panel1})
        Me.Name = "ucScriptSelectorInputTab"
        Me.Size = New System.Drawing.Size(428, 248)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
