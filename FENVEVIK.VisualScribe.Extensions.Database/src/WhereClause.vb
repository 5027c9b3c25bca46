' Parser for the Where Clause property type, which hands most of its work to a WhereClause_Basics
' object built around a WhereClauseInfo. Init builds that info from the element and property
' definition, while InitFromValues wraps an existing value object instead, and one of the two must
' run first. Generate lets WhereClause_Basics try each function and passes the call to the base
' parser when it is not handled. FunctionName adds those functions to the base list without a
' prefix. The design, display and edit methods each return a new control instance.
Option Compare Text

Imports System.ComponentModel
Imports FENVEVIK.VisualScribe.Engine
Imports FENVEVIK.VisualScribe.Extensions
Imports FENVEVIK.VisualScribe.UI.Forms

<Description("Parser class for 'Where Clause' data type.")> _
Public Class WhereClause : Inherits DalnoRexParser

	Private moWhereBasics As WhereClause_Basics

	Public Overrides Function DesignDataObject() As Object
		Return New ucWhereClauseDesignControl()
	End Function
	
	Public Overrides Function DisplayDataObject() As Object
		Return New ucWhereClauseDisplay()
	End Function

	Public Overrides Function HelpOverviewContext() As String
		Return HelpFileSuffix("where")
	End Function


	<Description("The User-readable name for the Data Type of the Parser.")> _
		Overrides Function DisplayName() As String
		DisplayName = "Where Clause"
	End Function

	Public Overrides Function EditDataObject() As Object
		Return New ucWhereClauseEdit()
	End Function

	<Description("Gets the unique programmatic name of the Parser.")> _
	Overrides Function NativeType() As String
		' This is the programmatic type name, separate from the text that DisplayName returns.
		NativeType = "DBWhereClause"
	End Function

	Public Overridable Function WhereInfo() As WhereClauseInfo
        ' If moWhereBasics has not been created, On Error Resume Next lets the function return
        ' Nothing instead of raising an exception; ObjectValue uses the same pattern.
        On Error Resume Next
		Return moWhereBasics.WhereInfo
	End Function

	<Description("Calculates the WHERE string.")> _
	Public Function WhereString( _
		<Description("When true, inserts line breaks before OR words.")> ByVal vbORLineBreaks As Boolean, _
		<Description("When true, generates a SET clause instead of a WHERE clause.")> Optional ByVal vbAsSetClause As Boolean = False) As String
		' vbAsSetClause chooses between SET output and a qualified WHERE clause. IIf returns
		' Object, so CType converts the result back to OutputMode, and the last argument is always
		' False.
		Return WhereInfo.WhereString _
			(vbORLineBreaks, _
			CType(IIf(vbAsSetClause, WhereClauseInfo.OutputMode.SetClause, WhereClauseInfo.OutputMode.WhereClauseQualified), WhereClauseInfo.OutputMode), _
			False)
	End Function
 
	<Description("Initialises the Parser from Element Property Data.")> _
	Public Overrides Sub Init( _
		<Description("The Element of which the Parser represents a Property.")> ByVal voSourceElement As Element, _
		<Description("The Property represented by this Parser.")> ByVal voVarDef As VarDefinition)
		MyBase.Init(voSourceElement, voVarDef)
		Dim oWhereInfo As New WhereClauseInfo(voSourceElement, voVarDef)
		moWhereBasics = New WhereClause_Basics(oWhereInfo)
	End Sub

	<Description("Initialises the Parser from calculated Data.")> _
	Public Overrides Sub InitFromValues( _
		<Description("The custom object defined by this Parser.")> ByVal voObject As ParserValueObject)
		MyBase.InitFromValues(voObject)
		' The value object must really be a WhereClauseInfo, or the cast throws.
		moWhereBasics = New WhereClause_Basics(CType(voObject, WhereClauseInfo))
	End Sub

	<Description("Gets the object that represents the data of the Parser.")> _
	Overrides ReadOnly Property ObjectValue() As ParserValueObject
		Get
            On Error Resume Next
			Return moWhereBasics.WhereInfo
		End Get
	End Property

	<Description("Returns a collection of ParserFunction objects that represent the allowable functions in the Input Script.")> _
		Public Overrides Function FunctionName( _
		<Description("Provides a Script Template context to allow dynamic functions.")> Optional ByVal voContextTemplate As ScriptTemplate = Nothing) As Collection
		Dim colRtn As Collection = MyBase.FunctionName(voContextTemplate)

		' An empty prefix means the functions are exposed under their plain names.
		WhereClause_Basics.AddScriptFunctions(colRtn, "")

		Return colRtn
	End Function

	<Description("Generates the Output Script for a single function.")> _
		Public Overrides Sub Generate( _
		<Description("The context in which the Generation is to take place.")> ByVal voContextElement As Element, _
		<Description("The Property or Node that identifies the current Parser.")> ByVal voContextVarDef As VarDefinition, _
		<Description("The function to be generated.  May or may not be one of the functions from .FunctionName.")> ByVal vsFunction As String, _
		<Description("The collection of XMLNodes that represent inner scripts of the function.")> ByVal vcolScripts As Collection, _
		<Description("The target Output Script.")> ByVal voScript As ScriptOutput)

		' A False result means the Basics object did not handle the function, so the call falls
		' back to the base parser.
		If Not moWhereBasics.Generate(voContextElement, voContextVarDef, vsFunction, vcolScripts, voScript) Then
			MyBase.Generate(voContextElement, voContextVarDef, vsFunction, vcolScripts, voScript)
		End If
	End Sub


	<Description("Returns the design-time settings for the specified VarDefinition.  For Property Definitions only.")> _
	Public Overrides Function DesignTimeSettings( _
		<Description("The specified Property definition")> ByVal voPropertyVarDef As VarDefinition) As DesignTimeSettings
		' A fresh settings object is created for the given property on every call.
		Return New WhereClauseDesignTimeSettings(voPropertyVarDef)
	End Function
End Class
