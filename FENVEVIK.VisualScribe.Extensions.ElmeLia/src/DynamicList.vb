Option Compare Text
Option Strict On
Option Explicit On

Imports FENVEVIK.VisualScribe.Engine
Imports System.ComponentModel
''' <summary>
''' Parser for a single-select list whose items come from another property named by the LISTSOURCE
''' reference.
''' </summary>
<Description("Parser class for 'Dynamic List (single select)' data type.")> _
Public Class DynamicList
	Inherits SelectableList

	''' <summary>
	''' Holds the DynamicListInfo built by Init or InitFromValues; ObjectValue and ListInfo both
	''' return this same object, and it stays Nothing until one of those two has run.
	''' </summary>
	Private moInfo As DynamicListInfo

	<Description("The User-readable name for the Data Type of the Parser.")> _
	Public Overrides Function DisplayName() As String
		Return "Dynamic List (single select)"
	End Function

	Public Overrides Function DesignDataObject() As Object
		Return New ucDynamicListDesignControl
	End Function

	Public Overrides Function HelpOverviewContext() As String
		Return Me.HelpFileSuffix("dlss")
	End Function

	<Description("Gets the unique programmatic name of the Parser.")> _
	Public Overrides Function NativeType() As String
		Return "DynamicList"
	End Function

	<Description("Initialises the Parser from Element Property Data.")> _
	Public Overrides Sub Init(<Description("The Element of which the Parser represents a Property.")> ByVal voSourceElement As Engine.Element, <Description("The Property represented by this Parser.")> ByVal voVarDef As Engine.VarDefinition)
		MyBase.Init(voSourceElement, voVarDef)
		' Built after MyBase.Init from the same element and property definition, and replaces any
		' info set by an earlier Init or InitFromValues call.
		moInfo = New DynamicListInfo( _
		 voSourceElement, voVarDef)
	End Sub

	<Description("Initialises the Parser from calculated Data.")> _
	Public Overrides Sub InitFromValues(<Description("The custom object defined by this Parser.")> ByVal voObject As ParserValueObject)
		' The base class gets the value first; the cast throws InvalidCastException if it is not a
		' DynamicListInfo.
		MyBase.InitFromValues(voObject)
		moInfo = CType(voObject, DynamicListInfo)
	End Sub

	<Description("Gets the object that represents the data of the Parser.")> _
	Public Overrides ReadOnly Property ObjectValue() As ParserValueObject
		Get
			Return moInfo
		End Get
	End Property

	''' <summary>
	''' Overrides the base hook so that it returns the same object as ObjectValue rather than a
	''' separate copy.
	''' </summary>
	Protected Overrides Function ListInfo() As ListInfo
		Return moInfo
	End Function


	<Description("Returns true if the data of this type can be cast to the type specified.")> _
	Protected Overrides Function CanCastTo(<Description("The specified data type.")> ByVal vsDataType As String) As Boolean

		' Because of Option Compare Text at the top of the file, this Select Case matches type
		' names without regard to case, so "selectablelist" also returns True.
		Select Case vsDataType

			' Casting to "SelectableList" hands back the same object unchanged; other types are
			' left to the base class.
			Case "SelectableList"
				Return True

			Case Else
				Return MyBase.CanCastTo(vsDataType)

		End Select

	End Function

	<Description("Casts Data from the Native format to the type specified.")> _
	Protected Overrides Sub CastTo(<Description("The Data Type to which to data is to be cast.")> ByVal vsDataType As String, <Description("The Object Data in Native format.")> ByVal voCastFromObject As Engine.ParserValueObject, <Description("The Object Data to be returned in the new format.")> ByRef roCastObject As Engine.ParserValueObject, <Description("The Context in which the casting takes place.")> ByVal voCastingContext As Engine.Node)
		Dim loItem As ListItem
		Dim loList As DynamicListInfoItems
		Dim loSimple As SimpleListInfo
		Dim loInfo As SelectableListInfo

		' The case labels here must stay in step with CanCastTo, and they too are matched without
		' regard to case.
		Select Case vsDataType

			Case "SelectableList"
				' No copy is made, so the caller receives the very object passed in, and any
				' change to it also changes the source.
				roCastObject = voCastFromObject

			' The single selection becomes a list of zero or one items, so no selection gives an
			' empty list, never Nothing.
			Case "List"
				' Any source object that is not a SelectableListInfo throws InvalidCastException
				' at this cast.
				loInfo = CType(voCastFromObject, SelectableListInfo)
				loItem = loInfo.SelectedItem
				loList = New DynamicListInfoItems
				If Not loItem Is Nothing Then
					loList.Add(loItem)
				End If
				' For example, a selected item X gives a SimpleListInfo with the single item X,
				' tied to the same element as the source; with no selection, it holds an empty
				' item list.
				loSimple = New SimpleListInfo(loInfo.BelongsToElement, loList)
				roCastObject = loSimple

			Case Else
				' Any other type name, including ones this class never lists, goes to the base
				' class.
				MyBase.CastTo(vsDataType, voCastFromObject, roCastObject, voCastingContext)

		End Select
	End Sub

	Public Overrides Function EditDataObject() As Object
		Return New ucDynamicListEdit
	End Function

	<Description("Returns the design-time settings for the specified VarDefinition.  For Property Definitions only.")> _
	Public Overrides Function DesignTimeSettings(<Description("The specified Property definition")> ByVal voPropertyVarDef As VarDefinition) As DesignTimeSettings
		' Each call builds a new settings object for the given property definition.
		Return New DynamicListDesignTimeSettings(voPropertyVarDef)
	End Function

End Class
