Partial Class ucTablesDesign
	Inherits System.Windows.Forms.UserControl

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

	Friend WithEvents ucDB As FENVEVIK.VisualScribe.Utility.ucNodeSelector
	Friend WithEvents ucGenFor As FENVEVIK.VisualScribe.Utility.ucNodeSelector
	Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.ucDB = New FENVEVIK.VisualScribe.Utility.ucNodeSelector
		Me.ucGenFor = New FENVEVIK.VisualScribe.Utility.ucNodeSelector
		Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
		Me.SuspendLayout()
		'
		'ucDB
		'
		Me.ucDB.Caption = "Please select the Database that contains the source table(s):"
		Me.ucDB.CastingAllowed = True
		Me.ucDB.DataType = ""
		Me.ucDB.Dock = System.Windows.Forms.DockStyle.Top
		Me.ucDB.Name = "ucDB"
		Me.ucDB.ShowScriptBuildingTimeOption = True
		Me.ucDB.Size = New System.Drawing.Size(448, 36)
		Me.ucDB.TabIndex = 0
		Me.ucDB.VarReferenceKey = "DB"
		'
		'ucGenFor
		'
		Me.ucGenFor.Caption = "Select the Item that determines which Database to Generate for"
		Me.ucGenFor.CastingAllowed = True
		Me.ucGenFor.DataType = ""
		Me.ucGenFor.Dock = System.Windows.Forms.DockStyle.Top
		Me.ucGenFor.Location = New System.Drawing.Point(0, 36)
		Me.ucGenFor.Name = "ucGenFor"
		Me.ucGenFor.ShowScriptBuildingTimeOption = False
		Me.ucGenFor.Size = New System.Drawing.Size(448, 36)
		Me.ucGenFor.TabIndex = 1
		Me.ucGenFor.VarReferenceKey = "GENTYPE"
		'
		'ucTablesDesign
		'
		Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.ucGenFor, Me.ucDB})
		Me.HelpProvider1.SetHelpKeyword(Me, "Parser_dbtables_Design.htm")
		Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
		Me.Name = "ucTablesDesign"
		Me.HelpProvider1.SetShowHelp(Me, True)
		Me.Size = New System.Drawing.Size(448, 150)
		Me.ResumeLayout(False)

	End Sub

End Class
