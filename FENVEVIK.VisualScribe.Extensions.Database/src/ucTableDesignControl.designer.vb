Option Strict On
Option Explicit On
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucTableDesignControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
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

    Friend WithEvents ucDB As FENVEVIK.VisualScribe.Utility.ucNodeSelector
    Friend WithEvents chkShowName As System.Windows.Forms.CheckBox
    Friend WithEvents ucGenFor As FENVEVIK.VisualScribe.Utility.ucNodeSelector
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ucDB = New FENVEVIK.VisualScribe.Utility.ucNodeSelector
        Me.chkShowName = New System.Windows.Forms.CheckBox
        Me.ucGenFor = New FENVEVIK.VisualScribe.Utility.ucNodeSelector
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.SuspendLayout()
        '
        'ucDB
        '
        Me.ucDB.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ucDB.Caption = "Please select the database containing the source table:"
        Me.ucDB.CastingAllowed = True
        Me.ucDB.DataType = ""
        Me.ucDB.Name = "ucDB"
        Me.ucDB.Size = New System.Drawing.Size(272, 44)
        Me.ucDB.TabIndex = 0
        Me.ucDB.VarReferenceKey = "DB"
        '
        'chkShowName
        '
        Me.chkShowName.Location = New System.Drawing.Point(0, 80)
        Me.chkShowName.Name = "chkShowName"
        Me.chkShowName.Size = New System.Drawing.Size(188, 16)
        Me.chkShowName.TabIndex = 2
        Me.chkShowName.Text = "Show the 'Table Name' text box."
        '
        'ucGenFor
        '
        Me.ucGenFor.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ucGenFor.Caption = "Select the Item that determines which Database to Generate for"
        Me.ucGenFor.CastingAllowed = True
        Me.ucGenFor.DataType = ""
        Me.ucGenFor.Location = New System.Drawing.Point(0, 40)
        Me.ucGenFor.Name = "ucGenFor"
        Me.ucGenFor.Size = New System.Drawing.Size(272, 40)
        Me.ucGenFor.TabIndex = 1
        Me.ucGenFor.VarReferenceKey = "GENTYPE"
        '
        'ucTableDesignControl
        '
        Me.Controls.Add(Me.ucGenFor)
        Me.Controls.Add(Me.chkShowName)
        Me.Controls.Add(Me.ucDB)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HelpProvider1.SetHelpKeyword(Me, "Parser_dbtable_Design.htm")
        Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Name = "ucTableDesignControl"
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.Size = New System.Drawing.Size(272, 150)
        Me.ResumeLayout(False)

    End Sub

End Class
