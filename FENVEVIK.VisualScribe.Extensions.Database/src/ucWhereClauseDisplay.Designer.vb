Partial Class ucWhereClauseDisplay
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents lblDisplay As System.Windows.Forms.Label

    Public Sub New()
        MyBase.New()

        InitializeComponent()

    End Sub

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
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lblDisplay = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'lblDisplay
        '
        Me.lblDisplay.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblDisplay.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDisplay.Name = "lblDisplay"
        Me.lblDisplay.Size = New System.Drawing.Size(150, 150)
        Me.lblDisplay.TabIndex = 0
        Me.lblDisplay.Text = "Label1"
        Me.lblDisplay.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ucWhereClauseDisplay
        '
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblDisplay})
        Me.Name = "ucWhereClauseDisplay"
        Me.ResumeLayout(False)

    End Sub

End Class
