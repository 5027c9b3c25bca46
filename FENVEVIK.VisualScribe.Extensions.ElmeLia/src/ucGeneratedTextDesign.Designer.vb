<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class ucGeneratedTextDesign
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
    Friend WithEvents cmdEdit As System.Windows.Forms.Button
    Friend WithEvents seTest As IxreVio.ScriptEditor.ScriptEditControl
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.cmdEdit = New System.Windows.Forms.Button
        Me.seTest = New IxreVio.ScriptEditor.ScriptEditControl
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdEdit
        '
        Me.cmdEdit.Location = New System.Drawing.Point(0, 0)
        Me.cmdEdit.Name = "cmdEdit"
        Me.cmdEdit.Size = New System.Drawing.Size(52, 24)
        Me.cmdEdit.TabIndex = 0
        Me.cmdEdit.Text = "&Edit..."
        '
        'seTest
        '
        Me.seTest.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.seTest.ButtonsVisible = False
        Me.seTest.Dock = System.Windows.Forms.DockStyle.Fill
        Me.seTest.DropDowns = Nothing
        Me.seTest.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.seTest.HighlightScript = ""
        Me.seTest.IsReadOnly = True
        Me.seTest.Location = New System.Drawing.Point(0, 28)
        Me.seTest.Name = "seTest"
        Me.seTest.oText = Nothing
        Me.seTest.SingleLine = False
        Me.seTest.Size = New System.Drawing.Size(412, 122)
        Me.seTest.TabIndex = 1
        Me.seTest.WordWrap = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.cmdEdit)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(412, 28)
        Me.Panel1.TabIndex = 0
        '
        'ucGeneratedTextDesign
        '
        Me.Controls.Add(Me.seTest)
        Me.Controls.Add(Me.Panel1)
        Me.HelpProvider1.SetHelpKeyword(Me, "Parser_gentext_Design.htm")
        Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Name = "ucGeneratedTextDesign"
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.Size = New System.Drawing.Size(412, 150)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
