Partial Public Class frmSearch
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Find As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Combo1 As System.Windows.Forms.ComboBox
    Friend WithEvents WholeWord As System.Windows.Forms.CheckBox
    Friend WithEvents MatchCase As System.Windows.Forms.CheckBox
    Friend WithEvents Cancel As System.Windows.Forms.Button
    Friend WithEvents Replace As System.Windows.Forms.Button
    Friend WithEvents ReplaceAll As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents SearchText As System.Windows.Forms.RichTextBox
    Friend WithEvents ReplaceText As System.Windows.Forms.RichTextBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmSearch))
        Me.Label1 = New System.Windows.Forms.Label
        Me.Find = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.Combo1 = New System.Windows.Forms.ComboBox
        Me.Cancel = New System.Windows.Forms.Button
        Me.WholeWord = New System.Windows.Forms.CheckBox
        Me.MatchCase = New System.Windows.Forms.CheckBox
        Me.Replace = New System.Windows.Forms.Button
        Me.ReplaceAll = New System.Windows.Forms.Button
        Me.Label3 = New System.Windows.Forms.Label
        Me.SearchText = New System.Windows.Forms.RichTextBox
        Me.ReplaceText = New System.Windows.Forms.RichTextBox
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(64, 23)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Find What"
        '
        'Find
        '
        Me.Find.Location = New System.Drawing.Point(256, 5)
        Me.Find.Name = "Find"
        Me.Find.Size = New System.Drawing.Size(80, 24)
        Me.Find.TabIndex = 8
        Me.Find.Text = "Find &Next"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 70)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(56, 24)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Direction:"
        '
        'Combo1
        '
        Me.Combo1.Location = New System.Drawing.Point(104, 64)
        Me.Combo1.Name = "Combo1"
        Me.Combo1.Size = New System.Drawing.Size(120, 21)
        Me.Combo1.TabIndex = 5
        '
        'Cancel
        '
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.Location = New System.Drawing.Point(256, 92)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(80, 24)
        Me.Cancel.TabIndex = 11
        Me.Cancel.Text = "&Cancel"
        '
        'WholeWord
        '
        Me.WholeWord.Location = New System.Drawing.Point(8, 95)
        Me.WholeWord.Name = "WholeWord"
        Me.WholeWord.Size = New System.Drawing.Size(144, 24)
        Me.WholeWord.TabIndex = 6
        Me.WholeWord.Text = "Find &Whole Word Only"
        '
        'MatchCase
        '
        Me.MatchCase.Location = New System.Drawing.Point(156, 95)
        Me.MatchCase.Name = "MatchCase"
        Me.MatchCase.Size = New System.Drawing.Size(92, 24)
        Me.MatchCase.TabIndex = 7
        Me.MatchCase.Text = "&Match Case"
        '
        'Replace
        '
        Me.Replace.Location = New System.Drawing.Point(256, 34)
        Me.Replace.Name = "Replace"
        Me.Replace.Size = New System.Drawing.Size(80, 24)
        Me.Replace.TabIndex = 9
        Me.Replace.Text = "&Replace"
        '
        'ReplaceAll
        '
        Me.ReplaceAll.Location = New System.Drawing.Point(256, 63)
        Me.ReplaceAll.Name = "ReplaceAll"
        Me.ReplaceAll.Size = New System.Drawing.Size(80, 24)
        Me.ReplaceAll.TabIndex = 10
        Me.ReplaceAll.Text = "Replace &All"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 40)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(88, 16)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Replace With:"
        '
        'SearchText
        '
        Me.SearchText.Location = New System.Drawing.Point(104, 8)
        Me.SearchText.Multiline = False
        Me.SearchText.Name = "SearchText"
        Me.SearchText.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
        Me.SearchText.Size = New System.Drawing.Size(120, 20)
        Me.SearchText.TabIndex = 1
        Me.SearchText.Text = ""
        Me.SearchText.WordWrap = False
        '
        'ReplaceText
        '
        Me.ReplaceText.Location = New System.Drawing.Point(104, 36)
        Me.ReplaceText.Multiline = False
        Me.ReplaceText.Name = "ReplaceText"
        Me.ReplaceText.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
        Me.ReplaceText.Size = New System.Drawing.Size(120, 20)
        Me.ReplaceText.TabIndex = 3
        Me.ReplaceText.Text = ""
        Me.ReplaceText.WordWrap = False
        '
        'frmSearch
        '
        Me.AcceptButton = Me.Find
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(344, 121)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.ReplaceText, Me.SearchText, Me.Label3, Me.ReplaceAll, Me.Replace, Me.MatchCase, Me.WholeWord, Me.Cancel, Me.Combo1, Me.Label2, Me.Find, Me.Label1})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "frmSearch"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Find"
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub

End Class
