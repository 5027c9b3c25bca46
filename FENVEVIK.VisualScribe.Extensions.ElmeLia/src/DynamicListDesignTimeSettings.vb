' Holds the design-time settings for the single-select dynamic list: a LISTSOURCE reference naming
' the node that supplies the list, and an AUTOCHECK flag. The constructor reads both from the
' property definition. SaveToProperty writes the flag as "1" or "0" and then saves the references.
Option Compare Text
Option Strict On
Option Explicit On

Imports FENVEVIK.VisualScribe.Engine
Imports System.ComponentModel

<Description("'Dynamic List (single select)' data type design time settings.")> _
Public Class DynamicListDesignTimeSettings
	Inherits DesignTimeSettings

	Private mbAutoCheck As Boolean
	Private moAutoCheck As CustomProperty

	<Description("Creates a new instance.")> _
	Public Sub New( _
	  <Description("The Property definition for which to obtain the design time settings.")> ByVal voPropertyVarDef As FENVEVIK.VisualScribe.Engine.VarDefinition)
		MyBase.New(voPropertyVarDef)

		' Registered under the key "LISTSOURCE", which DynamicListInfo.ListOfItems looks up to
		' find its source list.
		References.Add( _
		  New VarDefinitionReference(voPropertyVarDef, "LISTSOURCE", "List Source"), _
		  "LISTSOURCE")

		moAutoCheck = voPropertyVarDef.Configuration.SubItem("AUTOCHECK")
		' Val maps a missing or non-numeric value to 0, so AutoCheck then starts as False.
		mbAutoCheck = CBool(Val(moAutoCheck.Value))
	End Sub

	<Description("Sets/gets value that indicates if an item should be automatically selected if only one item is present in the list.")> _
	Public Property AutoCheck() As Boolean
		Get
			Return mbAutoCheck
		End Get
		Set(ByVal Value As Boolean)
			mbAutoCheck = Value
		End Set
	End Property


	Protected Overrides Sub SaveToProperty()
		moAutoCheck.Value = CStr(IIf(mbAutoCheck, "1", "0"))
		References.Save()
	End Sub
End Class
