Option Compare Text
Option Explicit On
Option Strict On

Imports System.ComponentModel
Imports Microsoft.VisualBasic

Imports FENVEVIK.VisualScribe.Engine

'''<summary>
''' 'SQL Select Statement' data type design time settings.
'''</summary>
<Description("'SQL Select Statement' data type design time settings.")> _
Public Class SQLSelectDataDesignTimeSettings
	Inherits DesignTimeSettings

	''' <summary>
	''' Registers three references from the property definition to named variables as this
	''' property's design time settings, keyed DB, GENTYPE and SQLSOURCE, each with a caption.
	''' </summary>
	<Description("Creates a new instance.")> _
	Public Sub New(<Description("The Property definition for which to obtain the design time settings.")> ByVal voPropertyVarDef As VarDefinition)

		MyBase.New(voPropertyVarDef)

		Dim oVarRef As VarDefinitionReference

		oVarRef = New VarDefinitionReference(voPropertyVarDef, _
			"QUERYDB", "Database to Query against")
		' The key given here differs from the variable name, as it does for GENFOR, so lookups
		' must use DB and GENTYPE rather than QUERYDB or GENFOR.
		Me.References.Add(oVarRef, "DB")

		oVarRef = New VarDefinitionReference(voPropertyVarDef, _
			"GENFOR", "Generate For")
		Me.References.Add(oVarRef, "GENTYPE")

		oVarRef = New VarDefinitionReference(voPropertyVarDef, _
			"SQLSOURCE", "SQL Source")
		Me.References.Add(oVarRef, "SQLSOURCE")
	End Sub

	''' <summary>
	''' Left empty, so nothing is written back to the property when saving.
	''' </summary>
	Protected Overrides Sub SaveToProperty()
	End Sub
End Class
