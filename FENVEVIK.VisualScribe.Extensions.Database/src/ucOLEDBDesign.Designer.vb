Partial Class ucOLEDBDesign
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
    Friend WithEvents chkAutoConnect As System.Windows.Forms.CheckBox
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.chkAutoConnect = New System.Windows.Forms.CheckBox()
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.SuspendLayout()
        '
        'chkAutoConnect
        '
        Me.chkAutoConnect.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkAutoConnect.Name = "chkAutoConnect"
        Me.chkAutoConnect.Size = New System.Drawing.Size(348, 32)
        Me.chkAutoConnect.TabIndex = 0
        Me.chkAutoConnect.Text = "Automatically attempt to connect to the default database upon initialisation"
        '
        'ucOLEDBDesign
        '
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.chkAutoConnect})
        Me.HelpProvider1.SetHelpKeyword(Me, "Parser_db_Design.htm")
        Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Name = "ucOLEDBDesign"
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.Size = New System.Drawing.Size(348, 188)
        Me.ResumeLayout(False)

    End Sub 'InitializeComponent

End Class 'ucOLEDBDesign
