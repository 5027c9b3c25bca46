Partial Class ucFieldSelectDesignControl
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
  Friend WithEvents chkQualified As System.Windows.Forms.CheckBox
  Friend WithEvents chkSingleSelection As System.Windows.Forms.CheckBox
  Friend WithEvents ucTableList As FENVEVIK.VisualScribe.Extensions.Database.ucFieldTableList
  Friend WithEvents ucGenFor As FENVEVIK.VisualScribe.Utility.ucNodeSelector
  Friend WithEvents HelpProvider1 As HelpProvider

  'Required by the Windows Form Designer
  Private components As System.ComponentModel.IContainer

  'NOTE: The following procedure is required by the Windows Form Designer
  'It can be modified using the Windows Form Designer.  
  'Do not modify it using the code editor.
  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Me.chkQualified = New System.Windows.Forms.CheckBox()
    Me.chkSingleSelection = New System.Windows.Forms.CheckBox()
    Me.ucTableList = New FENVEVIK.VisualScribe.Extensions.Database.ucFieldTableList()
    Me.ucGenFor = New FENVEVIK.VisualScribe.Utility.ucNodeSelector()
    Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
    Me.SuspendLayout()
    '
    'chkQualified
    '
    Me.chkQualified.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.chkQualified.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.chkQualified.Location = New System.Drawing.Point(0, 104)
    Me.chkQualified.Name = "chkQualified"
    Me.chkQualified.Size = New System.Drawing.Size(272, 16)
    Me.chkQualified.TabIndex = 2
    Me.chkQualified.Text = "Show fully qualified names in the Field Select List"
    '
    'chkSingleSelection
    '
    Me.chkSingleSelection.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.chkSingleSelection.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.chkSingleSelection.Location = New System.Drawing.Point(0, 120)
    Me.chkSingleSelection.Name = "chkSingleSelection"
    Me.chkSingleSelection.Size = New System.Drawing.Size(272, 16)
    Me.chkSingleSelection.TabIndex = 3
    Me.chkSingleSelection.Text = "Only allow one field to be selected"
    '
    'ucTableList
    '
    Me.ucTableList.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.ucTableList.Name = "ucTableList"
    Me.ucTableList.Size = New System.Drawing.Size(272, 64)
    Me.ucTableList.TabIndex = 0
    '
    'ucGenFor
    '
    Me.ucGenFor.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.ucGenFor.Caption = "Select the Item that determines which Database to Generate for"
    Me.ucGenFor.CastingAllowed = True
    Me.ucGenFor.DataType = ""
    Me.ucGenFor.Location = New System.Drawing.Point(0, 64)
    Me.ucGenFor.Name = "ucGenFor"
    Me.ucGenFor.Size = New System.Drawing.Size(272, 40)
    Me.ucGenFor.TabIndex = 1
    Me.ucGenFor.VarReferenceKey = "GENTYPE"
    '
    'ucFieldSelectDesignControl
    '
    Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.ucTableList, Me.ucGenFor, Me.chkSingleSelection, Me.chkQualified})
    Me.HelpProvider1.SetHelpKeyword(Me, "Parser_select_Design.htm")
    Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
    Me.Name = "ucFieldSelectDesignControl"
    Me.HelpProvider1.SetShowHelp(Me, True)
    Me.Size = New System.Drawing.Size(272, 136)
    Me.ResumeLayout(False)

  End Sub

End Class
