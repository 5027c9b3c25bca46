' Turns an SQL select query into a result set that script can walk with the inherited .ROWS and
' FIELD functions. It keeps a SQLSelectDataInfo in moInfo and returns it as TableInfo, which the
' base Generate and casts read. .EXECUTEQUERY builds query text from its first inner script, swaps
' a new info object into moInfo while the second inner script runs, and then restores the previous
' one. GetResultSet reads the query's table once into moTable and writes query errors into the
' output script before rethrowing them. The data can be cast onward to the Result Set type, but no
' type is accepted as a source.
Option Compare Text
Option Explicit On
Option Strict On

Imports System.ComponentModel
Imports System.Xml
Imports Microsoft.VisualBasic

Imports FENVEVIK.VisualScribe.Engine

<Description("Parser class for 'SQL Select Statement' data type.")> _
Public Class SQLSelectData
	Inherits ResultSet

	''' <summary>
	''' Holds the table from the first successful read in GetResultSet, and later calls reuse it
	''' instead of reading moInfo again.
	''' </summary>
	Private moTable As DataTable
	''' <summary>
	''' Current query info. Every inherited member that reads TableInfo sees this object, including
	''' the temporary one set during .EXECUTEQUERY.
	''' </summary>
	Private moInfo As SQLSelectDataInfo

	Public Sub New()

		MyBase.New()

		KeyValid.CheckCurrentLicence()
	End Sub

    Public Overrides Function HelpOverviewContext() As String
        Return HelpFileSuffix("select")
    End Function

    <Description("Gets the unique programmatic name of the Parser.")> _
    Public Overrides Function NativeType() As String
		Return "SQLSelect"
	End Function

	<Description("The User-readable name for the Data Type of the Parser.")> _
	Public Overrides Function DisplayName() As String
		Return "SQL Select Statement"
	End Function

	Public Overrides Function DesignDataObject() As Object
		Return New ucSelectDataDesign
	End Function

	Public Overrides Function DisplayDataObject() As Object
		Return Nothing
	End Function

	Public Overrides Function EditDataObject() As Object
		Return Nothing
	End Function

	<Description("Returns a collection of ParserFunction objects that represent the allowable functions in the Input Script.")> _
	Public Overrides Function FunctionName(<Description("Provides a Script Template context to allow dynamic functions.")> Optional ByVal voContextTemplate As ScriptTemplate = Nothing) As Collection
		Dim oColl As Collection
		oColl = MyBase.FunctionName(voContextTemplate)

		oColl.Add(New ParserFunction("EXECUTEQUERY", "Executes the specified SQL Query and provides access to the results."))

		Return oColl
	End Function

	''' <summary>
	''' Reads moInfo.Table only while no table is held. A QueryException is reported by writing a
	''' banner and the attempted SQL text to voScript, then rethrown so the caller still sees the
	''' failure.
	''' </summary>
	Private Sub GetResultSet(ByVal voScript As ScriptOutput, ByVal voContextElement As Element)

		If moTable Is Nothing Then
			Try
				moTable = moInfo.Table
			Catch ex As SQLSelectDataInfo.QueryException
				voScript.ScriptWrite(vbCrLf & "*** An SQL Error occurred. **************")
				voScript.ScriptWrite(vbCrLf & "*** The following query was attempted: **")
				voScript.ScriptWrite(vbCrLf & moInfo.SourceSQL.TextValue)
				voScript.ScriptWrite(vbCrLf & "*****************************************")
				Throw ex
			Catch ex As Exception
				Throw ex
			End Try
		End If
	End Sub

	<Description("Generates the Output Script for a single function.")> _
	Public Overrides Sub Generate(<Description("The context in which the Generation is to take place.")> ByVal voContextElement As Element, _
		<Description("The Property or Node that identifies the current Parser.")> ByVal voContextVarDef As VarDefinition, _
		<Description("The function to be generated.  May or may not be one of the functions from .FunctionName.")> ByVal vsFunction As String, _
		<Description("The collection of XMLNodes that represent inner scripts of the function.")> ByVal vcolScripts As Collection, _
		<Description("The target Output Script.")> ByVal voScript As ScriptOutput)

		Dim oResult As ScriptResult
		Dim oOldInfo As Extensions.Database.DBTableInfo
		Dim sSQL As String
		Dim oNewInfo As SQLSelectDataInfo

		Select Case vsFunction
			Case "EXECUTEQUERY"
				' The first inner script yields the SQL text, and the second is the body that runs
				' against its results.
				If vcolScripts.Count <> 2 Then
					voScript.ScriptError(".EXECUTEQUERY must contain exactly 2 paramaters")
				End If

				oResult = voContextElement.GenerateTestScript( _
					CType(vcolScripts(1), XmlNode))

				' The first script's generated text becomes the query after Trim, so "  SELECT *
				' FROM T" followed by a line break becomes "SELECT * FROM T".
				sSQL = oResult.Script.Trim()

				' The new query reuses the current info's element, GenerateFor and connection
				' references, so only the SQL text differs.
				oNewInfo = New SQLSelectDataInfo( _
				    TableInfo.BelongsToElement, _
				    TableInfo.GenerateForNodeRef, _
				    TableInfo.DBConnectionNodeRef, _
				    sSQL)

				' Swapping moInfo redirects TableInfo, so .ROWS, .FIELD.VALUE and the rest inside
				' the body run against the new query. The Finally restores the old info even on
				' error, so nested .EXECUTEQUERY calls unwind in order.
				oOldInfo = TableInfo()
				moInfo = oNewInfo

				Try
					voContextElement.GenerateScript( _
						CType(vcolScripts(2), XmlNode))
				Catch ex As Exception
					Throw ex
				Finally
					' oOldInfo was read from moInfo through TableInfo, so the cast back to
					' SQLSelectDataInfo matches the type it had.
					moInfo = CType(oOldInfo, SQLSelectDataInfo)
				End Try
				Exit Sub
		End Select
		' Every other function, including those of ResultSet, goes to the base parser, which reads
		' moInfo through TableInfo.
		Call MyBase.Generate(voContextElement, voContextVarDef, vsFunction, vcolScripts, voScript)
	End Sub

	<Description("Initialises the Parser from Element Property Data.")> _
	Public Overrides Sub Init(<Description("The Element of which the Parser represents a Property.")> ByVal voSourceElement As Element, _
		<Description("The Property represented by this Parser.")> ByVal voVarDef As VarDefinition)
		' Both initialisers set moInfo: Init from an element property, and InitFromValues from a
		' computed value, which the cast requires to be a SQLSelectDataInfo.
		moInfo = New SQLSelectDataInfo(voSourceElement, voVarDef)
	End Sub

	<Description("Initialises the Parser from calculated Data.")> _
	Public Overrides Sub InitFromValues(<Description("The custom object defined by this Parser.")> ByVal voObject As ParserValueObject)
		moInfo = CType(voObject, SQLSelectDataInfo)
	End Sub

	<Description("Gets the object that represents the data of the Parser.")> _
	Public Overrides ReadOnly Property ObjectValue() As ParserValueObject
		Get
			Return moInfo
		End Get
	End Property

	<Description("Returns true if the data of this type can be cast to the type specified.")> _
	Protected Overrides Function CanCastTo(<Description("The specified data type.")> ByVal vsDataType As String) As Boolean
		' MyBase.NativeType() here is ResultSet's "DBTableWithData", so a query can be handed on
		' as a plain result set.
		Select Case vsDataType
			Case MyBase.NativeType()
				Return True
			Case Else
				Return MyBase.CanCastTo(vsDataType)
		End Select
	End Function

	Protected Overrides Function CanCastFrom(ByVal vsDataType As String) As Boolean
		' No data type is accepted as a source for casting into this type.
		Return False
	End Function

	<Description("Casts Data from the specified format to the native format.")> _
	Protected Overrides Sub CastFrom(<Description("The type from which to cast the data.")> ByVal vsDataType As String, _
		<Description("The Object data in the specified format.")> ByVal voCastForeignObject As ParserValueObject, _
		<Description("The cast Object data to be returned in the native format.")> ByRef roCastNativeObject As ParserValueObject, _
		<Description("The context in which the casting takes place.")> ByVal voCastingContext As Node)

		'Obtain the Result Set from the data source, including query execution
		Call GetResultSet(Nothing, voCastingContext.NodeOfElement())
	End Sub

	<Description("Casts Data from the Native format to the type specified.")> _
	Protected Overrides Sub CastTo(<Description("The Data Type to which to data is to be cast.")> ByVal vsDataType As String, _
		<Description("The Object Data in Native format.")> ByVal voCastFromObject As ParserValueObject, _
		<Description("The Object Data to be returned in the new format.")> ByRef roCastObject As ParserValueObject, _
		<Description("The Context in which the casting takes place.")> ByVal voCastingContext As Node)

		Select Case vsDataType
			Case MyBase.NativeType()
				roCastObject = voCastFromObject
			Case Else
				' Other targets go through ResultSet.CastTo first. The repeated call with
				' "DBTableWithData" then takes the pass-through branch above.
				Call MyBase.CastTo(vsDataType, _
					voCastFromObject, roCastObject, voCastingContext)

				Call Me.CastTo(MyBase.NativeType(), _
					roCastObject, roCastObject, voCastingContext)
		End Select
	End Sub

	<Description("Performs a calculation on two operands using the specified operator.")> _
	Public Overrides Sub Combine(<Description("The set of all loaded objects for the current project.")> ByVal voFinder As FindObject, _
		<Description("The custom object representing the Data for the left operand.")> ByVal voObject1 As ParserValueObject, _
		<Description("The Parser that identifies the Data Type of the left operand.")> ByVal voParser1 As ParserBaseClass, _
		<Description("The operator to determine the type of Combination operation on the operands.")> ByVal vsOperator As String, _
		<Description("The custom object representing the Data for the right operand.")> ByVal voObject2 As ParserValueObject, _
		<Description("The Parser that identifies the Data Type of the right operand.")> ByVal voParser2 As ParserBaseClass, _
		<Description("The result as the custom object for the current Parser.")> ByRef roObjectOut As ParserValueObject, _
		<Description("The context in which the Combination is taking place.")> ByVal voContext As Node)
	End Sub

	<Description("Returns a string collection of operators that can be used with this Parser.")> _
	Public Overrides Function CanCalculateFromOperator() As Collection
		' Both calculation lists return Nothing, and Combine has an empty body, so this type
		' offers no operators or operand types of its own.
		Return Nothing
	End Function

	<Description("Returns a string collection of Data Types can be used in calculations with this Parser.")> _
	Public Overrides Function CanCalculateFromType() As Collection
		Return Nothing
	End Function

	''' <summary>
	''' This override links the inherited Generate, casts and field functions to this parser's query
	''' info.
	''' </summary>
	Protected Overrides ReadOnly Property TableInfo() As Database.DBTableInfo
		Get
			Return moInfo
		End Get
	End Property

	<Description("Returns the design-time settings for the specified VarDefinition.  For Property Definitions only.")> _
	Public Overrides Function DesignTimeSettings( _
			<Description("The specified Property definition")> ByVal voPropertyVarDef As VarDefinition) As DesignTimeSettings
		' A new settings object is built for the given property definition on every call.
		Return New SQLSelectDataDesignTimeSettings(voPropertyVarDef)
	End Function
End Class
