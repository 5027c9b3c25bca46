' Implements the parser for the multiple-select dynamic list. Its value object is a
' DynamicListMultiInfo, either supplied through InitFromValues or created on the first read of
' ObjectValue from the parser's source element and property definition. ListInfo exposes that same
' object to the base class. Casting to SelectableListMulti hands back the object unchanged, and
' other target types go to the base parser.
Option Compare Text
Option Strict On
Option Explicit On

Imports FENVEVIK.VisualScribe.Engine
Imports System.ComponentModel

<Description("Parser class for 'Dynamic List (multiple select)' data type.")> _
Public Class DynamicListMulti
	Inherits SelectableListMulti

	''' <summary>
	''' Nothing until InitFromValues runs or ObjectValue is first read.
	''' </summary>
	Private moInfo As DynamicListMultiInfo

	Protected moVarDef As VarDefinition

	<Description("The User-readable name for the Data Type of the Parser.")> _
	Public Overrides Function DisplayName() As String
		Return "Dynamic List (multiple select)"
	End Function

	Public Overrides Function DesignDataObject() As Object
		Return New ucDynamicListMultiDesignControl
	End Function

	Public Overrides Function HelpOverviewContext() As String
		Return Me.HelpFileSuffix("dlms")
	End Function

	<Description("Gets the unique programmatic name of the Parser.")> _
	Public Overrides Function NativeType() As String
		Return "DynamicListMulti"
	End Function


	<Description("Initialises the Parser from Element Property Data.")> _
	Public Overrides Sub Init(<Description("The Element of which the Parser represents a Property.")> ByVal voSourceElement As Engine.Element, <Description("The Property represented by this Parser.")> ByVal voVarDef As Engine.VarDefinition)
		MyBase.Init(voSourceElement, voVarDef)
		' Kept after the base has been initialised.
		moVarDef = voVarDef
	End Sub

	<Description("Initialises the Parser from calculated Data.")> _
	Public Overrides Sub InitFromValues(<Description("The custom object defined by this Parser.")> ByVal voObject As ParserValueObject)
		MyBase.InitFromValues(voObject)
		moInfo = CType(voObject, DynamicListMultiInfo)
	End Sub

	<Description("Gets the object that represents the data of the Parser.")> _
	Public Overrides ReadOnly Property ObjectValue() As ParserValueObject
		Get
			' Because creation is lazy, every later ObjectValue and ListInfo call on this parser
			' shares one info object.
			If moInfo Is Nothing Then
				moInfo = New DynamicListMultiInfo(SourceElement, SourceVarDef)
			End If
			Return moInfo
		End Get
	End Property

	Protected Overrides Function ListInfo() As ListInfo
		' Returns the same object as ObjectValue, so this call also triggers the lazy creation.
		Return CType(ObjectValue, ListInfo)
	End Function


	<Description("Returns true if the data of this type can be cast to the type specified.")> _
	Protected Overrides Function CanCastTo(<Description("The specified data type.")> ByVal vsDataType As String) As Boolean

		Select Case vsDataType

			' Compared case-insensitively because of Option Compare Text.
			Case "SelectableListMulti"
				Return True

			Case Else
				Return MyBase.CanCastTo(vsDataType)

		End Select

	End Function

	<Description("Casts Data from the Native format to the type specified.")> _
	Protected Overrides Sub CastTo(<Description("The Data Type to which to data is to be cast.")> ByVal vsDataType As String, <Description("The Object Data in Native format.")> ByVal voCastFromObject As Engine.ParserValueObject, <Description("The Object Data to be returned in the new format.")> ByRef roCastObject As Engine.ParserValueObject, <Description("The Context in which the casting takes place.")> ByVal voCastingContext As Engine.Node)

		Select Case vsDataType

			Case "SelectableListMulti"
				' No conversion takes place: the native object is passed through unchanged as the
				' cast result.
				roCastObject = voCastFromObject

			Case Else
				MyBase.CastTo(vsDataType, voCastFromObject, roCastObject, voCastingContext)

		End Select
	End Sub

	Public Overrides Function EditDataObject() As Object
		Return New ucDynamicListMultiEdit
	End Function

	<Description("Returns the design-time settings for the specified VarDefinition.  For Property Definitions only.")> _
	Public Overrides Function DesignTimeSettings(<Description("The specified Property definition")> ByVal voPropertyVarDef As VarDefinition) As DesignTimeSettings
		Return New DynamicListMultiDesignTimeSettings(voPropertyVarDef)
	End Function

End Class
