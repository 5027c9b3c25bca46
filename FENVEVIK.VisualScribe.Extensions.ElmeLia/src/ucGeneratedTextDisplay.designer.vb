<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class ucGeneratedTextDisplay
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
    Friend WithEvents seTest As IxreVio.ScriptEditor.ScriptEditControl
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.seTest = New IxreVio.ScriptEditor.ScriptEditControl()
        Me.SuspendLayout()
        '
        'seTest
        '
        Me.seTest.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.seTest.ButtonsVisible = False
        Me.seTest.Dock = System.Windows.Forms.DockStyle.Fill
        Me.seTest.DropDowns = Nothing
        Me.seTest.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.seTest.HighlightScript = Nothing
        Me.seTest.IsReadOnly = True
        Me.seTest.Name = "seTest"
        Me.seTest.oText = Nothing
        Me.seTest.SingleLine = False
        Me.seTest.TabIndex = 0
        Me.seTest.WordWrap = True
        '
        'ucGeneratedTextDisplay
        '
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.seTest})
        Me.Name = "ucGeneratedTextDisplay"
        Me.ResumeLayout(False)

    End Sub

End Class
