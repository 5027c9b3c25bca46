' Holds the design-time settings for the multiple-select dynamic list: a LISTSOURCE reference to
' the node that supplies its items, and a DEFAULTUNSELECTED flag. The flag is read with Val and
' CBool, so a missing or non-numeric value means False. SaveToProperty writes the flag as "1" or
' "0".
Option Compare Text
Option Strict On
Option Explicit On

Imports FENVEVIK.VisualScribe.Engine
Imports System.ComponentModel
<Description("'Dynamic List (multiple select)' data type design time settings.")> _
Public Class DynamicListMultiDesignTimeSettings
	Inherits DesignTimeSettings

	Private moDefaultUnSel As CustomProperty
	Private mbDefaultUnsel As Boolean

	<Description("Creates a new instance.")> _
	Public Sub New(<Description("The Property definition for which to obtain the design time settings.")> ByVal voPropertyVarDef As VarDefinition)
		MyBase.New(voPropertyVarDef)

		References.Add( _
		  New VarDefinitionReference( _
		   voPropertyVarDef, "LISTSOURCE", "List Source"), _
		  "LISTSOURCE")

		moDefaultUnSel = voPropertyVarDef.Configuration.SubItem("DEFAULTUNSELECTED")
		mbDefaultUnsel = CBool(Val(moDefaultUnSel.Value))

	End Sub

	<Description("Sets/gets a value indicating if, by default, all items are initially unselected.")> _
	Public Property DefaultUnSelected() As Boolean
		Get
			Return mbDefaultUnsel
		End Get
		Set(ByVal Value As Boolean)
			mbDefaultUnsel = Value
		End Set
	End Property

	Protected Overrides Sub SaveToProperty()
		moDefaultUnSel.Value = CStr(IIf(mbDefaultUnsel, "1", "0"))
	End Sub

End Class
