Imports System.Windows.Forms

Imports FENVEVIK.VisualScribe.Engine
Imports FENVEVIK.VisualScribe.Utility

''' <summary>
''' Design-time editor with two node selectors, one for the database and one for the generate-for
''' item; a change in either is raised as this control's DataChanged.
''' </summary>
Public Class ucTablesDesign
	Implements IDesignProperty

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call

	End Sub

	Private moVar As VarDefinition

	Private moConf As CustomProperty
	Private moXML As System.Xml.XmlNode

	'=========================================================
	' Purpose: Provides the event that ucDesignProperty will
	'          listen for changes to the DataProperty

	Public Event DataChanged(ByVal sender As System.Object, ByVal ev As System.EventArgs) Implements FENVEVIK.VisualScribe.Utility.IDesignProperty.DataChanged

	Public Sub Init(ByVal voVarDef As VarDefinition) Implements FENVEVIK.VisualScribe.Utility.IDesignProperty.Init
		'=========================================================
		'Purpose:
		'Called when the usercontrol is instantiated.
		'----------------------------
		'Assumptions:
		'None
		'----------------------------
		'Effects:
		'Initializes the control in preperation for DisplayProperty
		'=========================================================
		moVar = voVarDef
		moConf = moVar.Configuration
		moXML = moConf.XMLNode

		'Connect to Database
		ucDB.DataType = "OLEDBConnection"
		ucDB.Init(moVar)

		ucGenFor.DataType = "DBSelection"
		ucGenFor.Init(moVar)

	End Sub

	''' <summary>
	''' One handler serves both selectors and re-raises with Me as sender, so listeners see this
	''' control rather than the inner selector.
	''' </summary>
	Private Sub ucDB_evDataChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ucDB.DataChanged, ucGenFor.DataChanged
		'=========================================================
		' Purpose: When the user control is changed in any way
		'          its value is immediately updated in the DataProperty

		RaiseEvent DataChanged(Me, e)
	End Sub

	'=========================================================
	' Purpose: When the form loads set the help file name

	Private Sub ucTablesDesign_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		' The help file is assigned at load; the topic keyword is set in the designer.
		HelpProvider1.HelpNamespace = DalnoRexHelpFile()
	End Sub
End Class
