Option Compare Text
Option Explicit On
Option Strict On

Imports FENVEVIK.VisualScribe.Engine


''' -----------------------------------------------------------------------------
''' <summary>
''' Parser class for 'Simple Text' data type.
''' </summary>
''' <remarks>
''' </remarks>
''' <history>
''' 	13/2/2006	Created
''' </history>
''' -----------------------------------------------------------------------------
<System.ComponentModel.Description("Parser class for 'Simple Text' data type.")> Public Class SimpleText
	Inherits SimpleTextBase
	Implements ISetParserValue

	''' <summary>
	''' Backs ObjectValue; replaced by Init, InitFromValues and SetParserValue, and Nothing until
	''' one of them runs.
	''' </summary>
	Private moInfo As SimpleTextInfo

	<System.ComponentModel.Description("Called to set the text value of a Parser")> Public Overridable Sub SetParserValue(<System.ComponentModel.Description("The text value")> ByVal vsInitString As String) Implements ISetParserValue.SetParserValue
        ' A fresh info object is built, so any previously held value is dropped rather than
        ' edited.
        moInfo = New SimpleTextInfo(Me.SourceElement, Me.SourceVarDef)
		moInfo.TextValue = vsInitString
		' Save is what makes the new text persist; OnSave writes it to the TEXTVALUE node.
		moInfo.Save()
	End Sub

	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Returns the main Help topic as VS_TEXT
	''' </summary>
	''' <remarks>
	''' </remarks>
	''' <history>
	''' 	6/04/2007	Tidied up.  Removed UnitTestMode from initialisation.
	''' </history>
	''' -----------------------------------------------------------------------------
	Overrides Function HelpOverviewContext() As String
		HelpOverviewContext = Me.HelpFileSuffix("text")
	End Function

	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Initialises the Parser
	''' </summary>
	''' <param name="voSourceElement"></param>
	''' <param name="voVarDef"></param>
	''' <remarks>
	''' </remarks>
	''' <history>
	''' 	6/04/2007	Tidied up.  Removed UnitTestMode from initialisation.
	''' </history>
	''' -----------------------------------------------------------------------------
	<System.ComponentModel.Description("Initialises the Parser from Element Property Data.")> Overrides Sub Init(<System.ComponentModel.Description("The Element of which the Parser represents a Property.")> ByVal voSourceElement As FENVEVIK.VisualScribe.Engine.Element, <System.ComponentModel.Description("The Property represented by this Parser.")> ByVal voVarDef As FENVEVIK.VisualScribe.Engine.VarDefinition)
		' The new info object loads TEXTVALUE from the property XML, or the design-time default
		' when that node is absent.
		MyBase.Init(voSourceElement, voVarDef)
		moInfo = New SimpleTextInfo(voSourceElement, voVarDef)
	End Sub

	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Initialise a Parser from Values
	''' </summary>
	''' <remarks>
	''' </remarks>
	''' <history>
	''' 	30/06/2007	Corrected bug
	''' </history>
	''' -----------------------------------------------------------------------------
	<System.ComponentModel.Description("Initialises the Parser from calculated Data.")> Public Overrides Sub InitFromValues(<System.ComponentModel.Description("The custom object defined by this Parser.")> ByVal voObject As ParserValueObject)
		MyBase.InitFromValues(voObject)
		' Takes the object the base class has just stored, so ObjectValue returns that same
		' instance; the cast fails if it is not a SimpleTextInfo.
		moInfo = CType(MyBase.ObjectValue, SimpleTextInfo)
	End Sub

	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Gets the object that represents the data of the Parser.
	''' </summary>
	''' <remarks>
	''' </remarks>
	''' <history>
	''' 	8/08/2006	Created
	''' </history>
	''' -----------------------------------------------------------------------------
	<System.ComponentModel.Description("Gets the object that represents the data of the Parser.")> Public Overrides ReadOnly Property ObjectValue() As ParserValueObject
		Get
			ObjectValue = Me.moInfo
		End Get
	End Property

	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Returns the Design Time Settings for this Element/Property.
	''' </summary>
	''' <param name="voPropertyVarDef"></param>
	''' <returns>
	''' [DesignTimeSettings]   
	''' </returns>
	''' <remarks>
	''' </remarks>
	''' <history>
	''' 	14/2/2006	Created
	''' </history>
	''' -----------------------------------------------------------------------------
	<System.ComponentModel.Description("Returns the design-time settings for the specified VarDefinition.  For Property Definitions only.")> Overrides Function DesignTimeSettings(<System.ComponentModel.Description("The specified Property definition")> ByVal voPropertyVarDef As FENVEVIK.VisualScribe.Engine.VarDefinition) As FENVEVIK.VisualScribe.Engine.DesignTimeSettings
        ' A new settings object is built on each call, so it always reflects the property's
        ' current configuration.
        DesignTimeSettings = New SimpleTextDesignTimeSettings(voPropertyVarDef)
	End Function

End Class
