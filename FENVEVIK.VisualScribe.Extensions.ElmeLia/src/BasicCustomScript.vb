' Implements the 'Custom Script' data type as three cooperating classes: a parser, its design-time
' settings, and a value object that holds script XML. The parser's Init creates a CustomScriptInfo
' for the element property, or InitFromValues adopts a ready one. ObjectValue, Generate and CastTo
' all work through that moInfo field, so one of the two Init calls must run before them. The value
' object keeps the script in a SCRIPT child of the property XML and produces text by running that
' script through the owning element's test generation. The design settings read display flags from
' the DISPLAY and INLINE configuration sub-items and write them back as "1" or "0".
Option Compare Text
Option Strict On
Option Explicit On

Imports FENVEVIK.VisualScribe.Engine
Imports System.Xml
Imports System.ComponentModel

<Description("Parser class for 'Custom Script' data type.")> _
Public Class CustomScript
	Inherits SimpleTextBase

	''' <summary>
	''' Value object holding this property's script; it is Nothing until Init or InitFromValues
	''' runs.
	''' </summary>
	Private moInfo As CustomScriptInfo

	<Description("The User-readable name for the Data Type of the Parser.")> _
	Public Overrides Function DisplayName() As String
		Return "Custom Script"
	End Function

	Public Overrides Function DesignDataObject() As Object
		Return New ucCustomScriptDesignControl
	End Function

	Public Overrides Function DisplayDataObject() As Object
	End Function

	Public Overrides Function EditDataObject() As Object
		Return New ucCustomScript
	End Function

	Public Overrides Function HelpOverviewContext() As String
		Return Me.HelpFileSuffix("custom")
	End Function

	<Description("Gets the unique programmatic name of the Parser.")> _
	Public Overrides Function NativeType() As String
		Return "CustomScript"
	End Function

	<Description("Returns a collection of ParserFunction objects that represent the allowable functions in the Input Script.")> _
	Public Overloads Overrides Function FunctionName(<Description("Provides a Script Template context to allow dynamic functions.")> Optional ByVal voContextTemplate As ScriptTemplate = Nothing) As Collection
		Dim lcol As Collection
		Dim loParserItem As ParserFunction

		' Adds no functions of its own and returns the base collection unchanged.
		lcol = MyBase.FunctionName(voContextTemplate)
		Return lcol
	End Function

	<Description("Generates the Output Script for a single function.")> _
	Public Overrides Sub Generate( _
	 <Description("The context in which the Generation is to take place.")> ByVal voContextElement As Engine.Element, _
	 <Description("The Property or Node that identifies the current Parser.")> ByVal voContextVarDef As Engine.VarDefinition, _
	 <Description("The function to be generated.  May or may not be one of the functions from .FunctionName.")> ByVal vsFunction As String, _
	 <Description("The collection of XMLNodes that represent inner scripts of the function.")> ByVal vcolScripts As Collection, _
	 <Description("The target Output Script.")> ByVal voScript As Engine.ScriptOutput)

		' Option Compare Text makes these Select Case labels case-insensitive, so "text" also
		' takes the TEXT branch.
		Select Case vsFunction
			Case "TEXT"
				' The TEXT function hands the stored script XML to the context element's
				' GenerateScript. Every other function name goes to the base parser with all of
				' the original arguments.
				voContextElement.GenerateScript(moInfo.Script)

			Case Else
				MyBase.Generate(voContextElement, voContextVarDef, vsFunction, vcolScripts, voScript)

		End Select

	End Sub

	<Description("Returns true if the data of this type can be cast to the type specified.")> _
	Protected Overrides Function CanCastTo(<Description("The specified data type.")> ByVal vsDataType As String) As Boolean

		' Only "SimpleText", compared case-insensitively, returns True. Any other name falls out
		' of the Select, and the function returns the Boolean default, False.
		Select Case vsDataType

			Case "SimpleText"
				Return True

		End Select
	End Function

	<Description("Casts Data from the Native format to the type specified.")> _
	Protected Overrides Sub CastTo(<Description("The Data Type to which to data is to be cast.")> ByVal vsDataType As String, <Description("The Object Data in Native format.")> ByVal voCastFromObject As Engine.ParserValueObject, <Description("The Object Data to be returned in the new format.")> ByRef roCastObject As Engine.ParserValueObject, <Description("The Context in which the casting takes place.")> ByVal voCastingContext As Engine.Node)
		Dim loSimpleInfo As SimpleTextInfo

		Select Case vsDataType

			Case "SimpleText"
				' Builds the cast result for the element of the casting context and fills it from
				' this parser's moInfo text. Reading that text runs the custom script, so a script
				' error surfaces here as an ApplicationException. For names other than SimpleText,
				' roCastObject is left as it was passed.
				loSimpleInfo = New SimpleTextInfo(voCastingContext.NodeOfElement)
				loSimpleInfo.TextValue = moInfo.TextValue
				roCastObject = loSimpleInfo

		End Select
	End Sub

	<Description("Returns the design-time settings for the specified VarDefinition.  For Property Definitions only.")> _
	Public Overrides Function DesignTimeSettings(<Description("The specified Property definition")> ByVal voPropertyVarDef As VarDefinition) As DesignTimeSettings
		Return New CustomScriptDesignTimeSettings(voPropertyVarDef)
	End Function

	<Description("Initialises the Parser from Element Property Data.")> _
	Public Overrides Sub Init(<Description("The Element of which the Parser represents a Property.")> ByVal voSourceElement As Engine.Element, <Description("The Property represented by this Parser.")> ByVal voVarDef As Engine.VarDefinition)
		' The base is initialised first, and then the value object is created from the same
		' element and property.
		MyBase.Init(voSourceElement, voVarDef)
		moInfo = New CustomScriptInfo(voSourceElement, voVarDef)

	End Sub

	<Description("Initialises the Parser from calculated Data.")> _
	Public Overrides Sub InitFromValues(<Description("The custom object defined by this Parser.")> ByVal voObject As ParserValueObject)
		' CType raises InvalidCastException if the supplied object is not a CustomScriptInfo.
		moInfo = CType(voObject, CustomScriptInfo)
	End Sub

	<Description("Gets the object that represents the data of the Parser.")> _
	Public Overrides ReadOnly Property ObjectValue() As ParserValueObject
		Get
			Return moInfo
		End Get
	End Property

End Class

<Description("'Custom Script' data type design time settings.")> _
Public Class CustomScriptDesignTimeSettings
	Inherits DesignTimeSettings

	''' <summary>
	''' Wrappers for the DISPLAY and INLINE configuration sub-items. Inline is stored under DISPLAY,
	''' while ShowToolbar and Lines are stored under INLINE.
	''' </summary>
	Private moDisplay As CustomProperty
	Private moInline As CustomProperty

	<Description("Sets/gets a value to indicate if the Custom Script dialog is to be shown inline with other properties.")> _
	Public Inline As Boolean
	<Description("Sets/gets a value to indicate if the custom script toolbar is avaiable to the user.")> _
	Public ShowToolbar As Boolean
	<Description("Sets/gets the number of lines to be shown if the Custom Script dialog is shown inline.")> _
	Public Lines As Integer

	<Description("Creates a new instance.")> _
	Public Sub New(<Description("The Property definition for which to obtain the design time settings.")> ByVal voPropertyVarDef As VarDefinition)
		MyBase.New(voPropertyVarDef)
		With voPropertyVarDef.Configuration
			moDisplay = .SubItem("DISPLAY")
			moInline = .SubItem("INLINE")
		End With

		' Val turns a missing or non-numeric setting into 0, so such values read as False or as
		' zero lines. Any non-zero number, such as "1" or "2", reads as True.
		Inline = CBool(Val(moDisplay.Value("Inline")))
		ShowToolbar = CBool(Val(moInline.Value("ShowToolbar")))
		Lines = CInt(Val(moInline.Value("Lines")))
	End Sub

	Protected Overrides Sub SaveToProperty()
		' Booleans are written back as "1" or "0", so the constructor's Val and CBool reading
		' round-trips them.
		moDisplay.Value("Inline") = CStr(IIf(Inline, "1", "0"))
		moInline.Value("ShowToolbar") = CStr(IIf(ShowToolbar, "1", "0"))
		moInline.Value("Lines") = CStr(Lines)
	End Sub
End Class

<Description("'Custom Script' data type Value Object.")> _
Public Class CustomScriptInfo
	Inherits SimpleTextBaseInfo

	Private moXML As XMLNodeItem

	<Description("Creates a new instance.")> _
	Public Sub New(<Description("The Element to which the data belongs to.")> ByVal voBelongsToElement As Element, <Description("The definition of the Node to which the data belongs to.")> ByVal voPropertyVarDef As VarDefinition)
		MyBase.New(voBelongsToElement, voPropertyVarDef)

		pInit()
	End Sub

	''' <summary>
	''' Gets or adds the SCRIPT child of the property XML and wraps it. This is rerun after a
	''' restore so the wrapper points at the newly loaded XML rather than the old node.
	''' </summary>
	Private Sub pInit()
		moXML = New XMLNodeItem(AddSingleNode(PropertyXML, "SCRIPT"))
	End Sub

	Protected Overrides Sub OnRestoreFromPropertyXML()
		pInit()
	End Sub

	Protected Overrides Sub OnSave()
		moXML.Save()
	End Sub

	<Description("Returns the text value as a result of generating the custom script. Read only.")> _
	Public Overrides Property TextValue() As String
		Get
			Dim loResult As ScriptResult
			Dim lsResult As String

			' Computed on every read and never cached; the setter discards assigned values, so the
			' text changes only through Script. On success the generated script is the value, so a
			' script producing "Hello" yields "Hello". Otherwise the generation error's text is
			' thrown as an ApplicationException.
			loResult = BelongsToElement.GenerateTestScript(moXML.XML)
			If loResult.ScriptError() Is Nothing Then
				lsResult = loResult.Script
			Else
				Throw New ApplicationException(loResult.ScriptError.ErrorString)
			End If
			Return lsResult
		End Get
		Set(ByVal Value As String)
		End Set
	End Property

	<Description("Sets/gets the custom script XML.")> _
	Public Property Script() As XmlNode
		Get
			Return moXML.XML
		End Get
		Set(ByVal Value As XmlNode)
			' Replaces the XML held by the SCRIPT wrapper; it reaches the property XML when OnSave
			' calls moXML.Save.
			moXML.XML = Value
		End Set
	End Property

End Class
