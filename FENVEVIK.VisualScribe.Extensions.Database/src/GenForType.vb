Option Strict Off
Option Explicit On

Imports FENVEVIK.VisualScribe.Engine
Imports FENVEVIK.VisualScribe.Extensions.ElmeLia
Imports System.ComponentModel
Imports FENVEVIK.VisualScribe.Extensions.FileAndCodeGeneration

''' <summary>
''' Resolves the server type chosen for an element and passes field-type and data-string
''' requests to the matching handler. When no handler matches, the default handler is used and a
''' warning is reported once.
''' </summary>
Public Class GenForType
	Private WithEvents moDefGenServer As DBServerHandler
	Private mcolTypes As Collection
	'UPGRADE_WARNING: Collection has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="92AFD8A3-B4F8-476D-ABF3-315C7122513C"'
	Private mcolGenFor As New Collection
	'UPGRADE_WARNING: Collection has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="92AFD8A3-B4F8-476D-ABF3-315C7122513C"'
	Private mcolGenForNode As New Collection
	Protected moElement As Engine.Element
	Protected moFor As StaticList
	Protected moNode As Engine.Node
	Protected msFor As String
	''' <summary>
	''' This is shared by all instances and created lazily by the first instance that resolves a
	''' handler.
	''' </summary>
	Private Shared moDBServerManager As DBServerHandlerManager
	Private mbUsingDefault As Boolean = False
	Private moCurScript As ScriptOutput
	Private mbShowWarning As Boolean = True
	Public Sub New(ByVal vsGenForKey As String, ByVal voElement As Element)
		moElement = voElement
		GetGenFor(moElement, vsGenForKey, moFor, moNode)
		' When vsGenForKey names nothing FindNode can resolve, moFor stays Nothing. In that
		' case msFor and the handler stay unset, and sGetFieldType reports a script error.
		If Not moFor Is Nothing Then
			msFor = moFor.SelectedValue(moNode.NodeOfVarDef)
			pInitDBServerType()
		End If
	End Sub
	''' <summary>
	''' Shares the element, list and node of the source instance but resolves its own handler.
	''' Its warning flag and type table start fresh, so a copy that falls back to the default
	''' handler warns again.
	''' </summary>
	Public Sub New(ByVal voCopyGenFor As GenForType)
		moElement = voCopyGenFor.moElement
		moFor = voCopyGenFor.moFor
		msFor = voCopyGenFor.msFor
		moNode = voCopyGenFor.moNode
		pInitDBServerType()
	End Sub
	'When implemented.  Takes a DataField created in the GenCatBaseClass (a database field
	'Loaded from a database in your Generate Structure Script), and returns a string with the
	'Data Type for the database required.
	Public Function sGetFieldType(ByVal voScript As ScriptOutput, ByVal voField As DataColumn, ByVal vbFullDef As Boolean) As String
		If moFor Is Nothing Then
			voScript.ScriptError("Unable to determine which DataBase Type to Generate for.  Element '" + moElement.Name + "' is not correctly configured")
		End If
		GetTypes()
		'UPGRADE_WARNING: Couldn't resolve default property of object mcolTypes(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		Dim vsDefault As String = mcolTypes(voField.DataType.ToString)
		Return GetFieldType(voScript, voField, vsDefault, vbFullDef)
	End Function
	Private Sub pInitDBServerType()
		If moDBServerManager Is Nothing Then
			moDBServerManager = New DBServerHandlerManager()
		End If
		' The lookup result is checked for Nothing. In that case the default handler is used
		' and mbUsingDefault is set, which triggers the one-time warning in pCheckGenParams.
		moDefGenServer = moDBServerManager.GenServerTypes.Item(msFor)
		If moDefGenServer Is Nothing Then
			moDefGenServer = moDBServerManager.DefaultGenServerType
			mbUsingDefault = True
		End If
	End Sub
	Public Overridable Function SQLDataString(ByVal voScript As ScriptOutput, ByVal voRow As DataRow, ByVal voColumn As DataColumn) As String
		pCheckGenParams(voScript)
		Try
			' moCurScript is set only for the duration of the handler call, so Warning events
			' from the handler reach the script being generated. Finally clears it on both
			' success and failure, so warnings raised outside a call are dropped.
			moCurScript = voScript
			'UPGRADE_WARNING: Couldn't resolve default property of object moDefGenServer.SQLDataString(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			Return moDefGenServer.SQLDataString(voRow, voColumn)
		Catch ex As Exception
			Throw ex
		Finally
			moCurScript = Nothing
		End Try
	End Function
	Protected Overridable Function GetFieldType(ByVal voScript As ScriptOutput, ByVal voField As DataColumn, ByVal vsDefault As String, ByVal vbFullDef As Boolean) As String
		pCheckGenParams(voScript)
		Try
			moCurScript = voScript
			'UPGRADE_WARNING: Couldn't resolve default property of object moDefGenServer.GetFieldType(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			Return moDefGenServer.GetFieldType(voField, vsDefault, vbFullDef)
		Catch ex As Exception
			Throw ex
		Finally
			moCurScript = Nothing
		End Try
	End Function
	Private Sub pCheckGenParams(ByVal voScript As ScriptOutput)
		If moDefGenServer Is Nothing Then
			voScript.ScriptError("Unable to Generate for this Database Server Type")
		End If
		' mbShowWarning starts True in each instance and is cleared here, so each GenForType
		' instance reports the fallback warning at most once.
		If mbUsingDefault AndAlso mbShowWarning Then
			voScript.Warning("A Database-specific handler does not exist for '" + msFor + "'.  Default field type ('" + moDefGenServer.ServerTypeName + "') used instead.")
			mbShowWarning = False
		End If
	End Sub
	Public Function GetTypes() As Collection
		If mcolTypes Is Nothing Then
			mcolTypes = DataGridDBType.GetTypeNames()
		End If
		Return mcolTypes
	End Function
	''' <summary>
	''' Results come back through roGenFor and roGenForNode, not the return value. An empty key
	''' throws. A key that resolves to something other than a StaticList also throws. A key that
	''' does not resolve at all returns Nothing in both outputs.
	''' </summary>
	Private Function GetGenFor(ByVal voElement As Element, ByVal vsGenForKey As String, ByRef roGenFor As StaticList, ByRef roGenForNode As Node)
		Dim oGenFor As StaticList
		Dim oGenForNode As Node
		Try
			'UPGRADE_WARNING: Couldn't resolve default property of object oGenFor. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			oGenFor = mcolGenFor.Item(voElement.Key)
			oGenForNode = mcolGenForNode.Item(voElement.Key)
		Catch
		End Try
		If oGenFor Is Nothing Then
			If vsGenForKey <> "" Then
				Dim oResolver As NameResolver = voElement.FindNode("", vsGenForKey, True)
				If Not oResolver Is Nothing Then
					Dim oParser As ParserBaseClass = oResolver.oParser
					If TypeOf oParser Is StaticList Then
						'UPGRADE_WARNING: Couldn't resolve default property of object oGenFor. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
						oGenFor = CType(oParser, StaticList)
						oGenForNode = oResolver.oNode
						' This is reached only after the lookup above missed, so the key is
						' not yet present and Add does not hit a duplicate.
						mcolGenFor.Add(oGenFor, voElement.Key, Nothing, Nothing)
						mcolGenForNode.Add(oGenForNode, voElement.Key, Nothing, Nothing)
					Else
						Throw New System.ApplicationException("Generate For definition found, but it's type is invalid (" + oParser.DisplayName + ")")
					End If
				End If
			Else
				Throw New System.ApplicationException("Generate For definition not found.  The template for Element '" + moElement.Name + "' is not correctly configured.")
			End If
		End If
		roGenFor = oGenFor
		roGenForNode = oGenForNode
	End Function
	''' <summary>
	''' Forwards handler warnings only while a call made through this class is in progress.
	''' Other warnings are discarded.
	''' </summary>
	Private Sub moDBServer_Warning(ByVal sender As Object, ByVal e As DBServerHandler.WarningEventArgs) Handles moDefGenServer.Warning
		If Not moCurScript Is Nothing Then
			moCurScript.Warning(e.WarningMessage)
		End If
	End Sub

End Class

''' <summary>
''' Concrete handlers supply the server name, the column type syntax and the value text. The
''' Correct* hooks default to doing nothing.
''' </summary>
<Description("The base class for any Implemented Database Server Type handler")> Public MustInherit Class DBServerHandler

	''' <summary>
	''' Provides notification that a Warning condition has occurred during a particular operation
	''' </summary>
	''' <param name="sender"></param>
	''' <param name="e"></param>
	''' <remarks></remarks>
	<Description("Provides notification that a Warning condition has occurred during a particular operation")> Public Event Warning(ByVal sender As Object, ByVal e As WarningEventArgs)

	<Description("When overridden, provides a string description of the Database Server handler being Implemented")> Public MustOverride Function ServerTypeName() As String

	''' <summary>
	''' When overridden, returns a string representing the data from the Column in the Data Row provided
	''' </summary>
	''' <param name="voDataRow">The row containing the required item of data</param>
	''' <param name="voColumn">The column identifying the item of Data</param>
	''' <returns></returns>
	''' <remarks></remarks>
	<Description("When overridden, returns a string representing the data from the Column in the Data Row provided")> Public MustOverride Function SQLDataString(<Description("The row containing the required item of data")> ByVal voDataRow As DataRow, <Description("The column identifying the item of Data")> ByVal voColumn As DataColumn) As String


	''' <summary>
	''' <para>When overridden, returns a string value that represents the syntax used in a 
	''' CREATE TABLE statement for the specified field.</para>
	''' </summary>
	''' <param name="voField">The Database Field for which to provide the string representation</param>
	''' <param name="vsDefault">A default representation</param>
	''' <param name="vbFullDef">When true, requires full qualification, including field sizes, 
	''' precision, scale etc.</param>
	''' <returns></returns>
	''' <remarks></remarks>
	<Description("When overridden, returns a string value that represents the syntax used in a CREATE TABLE statement for the specified field.")> Public MustOverride Function GetFieldType(<Description("The Database Field for which to provide the string representation")> ByVal voField As DataColumn, <Description("A default representation")> ByVal vsDefault As String, <Description("When true, requires full qualification, including field sizes, precision, scale etc.")> ByVal vbFullDef As Boolean) As String

	''' <summary>
	''' Raises the Warning event
	''' </summary>
	''' <param name="e">Warning event Parameters</param>
	''' <remarks>
	''' Raises the Warning event
	''' </remarks>
	<Description("Raises the Warning event")> Protected Overridable Sub OnWarning(<Description("Warning event Parameters")> ByVal e As DBServerHandler.WarningEventArgs)
		' GenForType handles this event and passes the message to the script currently
		' generating, if any.
		RaiseEvent Warning(Me, e)
	End Sub


	''' <summary>
	''' Corrects the Field Type, precision, scale and column size Imported from the database if required.
	''' </summary>
	''' <param name="roType">The type to be adjusted</param>
	''' <param name="rnPrecision">The precision to be adjusted</param>
	''' <param name="rnScale">The scale to be adjusted</param>
	''' <param name="rnColSize">The column size to be adjusted</param>
	''' <remarks></remarks>
	<Description("Corrects the Field Type, precision, scale and column size Imported from the database if required.")> Public Overridable Sub CorrectType(<Description("The type to be adjusted")> ByRef roType As System.Type, <Description("The precision to be adjusted")> ByRef rnPrecision As Integer, <Description("The scale to be adjusted")> ByRef rnScale As Integer, <Description("The column size to be adjusted")> ByRef rnColSize As Integer)
		'Overrides as applicable 
	End Sub

	''' <summary>
	''' Allows the correction of a Table name imported from a Database
	''' </summary>
	''' <param name="rsTableName">The table name to be corrected</param>
	''' <remarks></remarks>
	<Description("Allows the correction of a Table name imported from a Database")> Public Overridable Sub CorrectTableName(<Description("The table name to be corrected")> ByRef rsTableName As String)
		'Overrides as applicable
	End Sub

	''' <summary>
	''' Returns the true scale of the Field
	''' </summary>
	''' <param name="voField"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	<Description("Returns the true scale of the Field")> Protected Function Scale(ByVal voField As DataColumn) As Integer
		' An absent Scale property gives 0, and the same applies to Precision below, so
		' callers cannot tell "zero" from "not set".
		If Not voField.ExtendedProperties.Item("Scale") Is Nothing Then
			Return voField.ExtendedProperties.Item("Scale")
		Else
			Return 0
		End If
	End Function

	''' <summary>
	''' Returns the true Precision of the Field
	''' </summary>
	''' <param name="voField"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	<Description("Returns the true Precision of the Field")> Protected Function Precision(ByVal voField As DataColumn) As Integer
		If Not voField.ExtendedProperties.Item("Precision") Is Nothing Then
			Return voField.ExtendedProperties.Item("Precision")
		Else
			Return 0
		End If
	End Function

	''' <summary>
	''' Returns a string in the format (Precision, Scale), or an empty string if not applicable for the specified field
	''' </summary>
	''' <param name="voField"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	<Description("Returns a string in the format (Precision, Scale), or an empty string if not applicable for the specified field")> Protected Function GetNumericQualifiers(ByVal voField As DataColumn) As String
		' Only Precision decides whether qualifiers are emitted. For example, Precision 10 and
		' Scale 2 give "(10, 2)".
		If Not voField.ExtendedProperties.Item("Precision") Is Nothing Then
			Return "(" + CStr(voField.ExtendedProperties.Item("Precision")) + ", " + CStr(Scale(voField)) + ")"
		Else
			Return ""
		End If
	End Function

	''' <summary>
	''' Returns the column size, or 0 if not applicable for the specified field
	''' </summary>
	''' <param name="voCol"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	<Description("Returns the column size, or 0 if not applicable for the specified field")> Protected Property ColumnSize(ByVal voCol As DataColumn) As Integer
		Get
			' A MaxLength of -1 means no length is set. In that case the "Size" extended
			' property is used, or 0 if it is absent. For example, MaxLength -1 with Size 8
			' gives 8. Any failure reading MaxLength also yields 0.
			Dim nLen As Integer = 0
			Try
				nLen = voCol.MaxLength
			Catch
			End Try
			If nLen = -1 Then
				If voCol.ExtendedProperties.Item("Size") Is Nothing Then
					nLen = 0
				Else
					nLen = CInt(voCol.ExtendedProperties.Item("Size"))
				End If
			End If
			Return nLen
		End Get
		Set(ByVal Value As Integer)
			'Infinite size
			If Value = -1 Then
				Try
					voCol.MaxLength = -1
				Catch
				End Try
				' Removing Size makes the getter report 0 afterwards, so an unlimited size is
				' read back as "not applicable".
				voCol.ExtendedProperties.Remove("Size")
			Else
				Try
					' A failure setting MaxLength is ignored. Size is still recorded below,
					' and the getter reads it whenever MaxLength remains -1.
					voCol.MaxLength = Value
				Catch
				End Try
				voCol.ExtendedProperties.Item("Size") = Value
			End If
		End Set
	End Property



	Public Class WarningEventArgs
		Inherits EventArgs

		Private msWarning As String
		''' <summary>
		''' Creates a Warning Event argument with the specified warning message
		''' </summary>
		''' <param name="vsWarningMessage"></param>
		''' <remarks></remarks>
		Public Sub New(ByVal vsWarningMessage As String)
			msWarning = vsWarningMessage
		End Sub

		''' <summary>
		''' The Warning Message
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public ReadOnly Property WarningMessage() As String
			Get
				Return msWarning
			End Get
		End Property
	End Class
End Class
''' <summary>
''' This is the fallback handler. GetFieldType returns the type-name default unchanged, and no
''' server-specific mapping is applied.
''' </summary>
Class NullDBServer
	Inherits DBServerHandler
	Public Overrides Function GetFieldType(ByVal voField As System.Data.DataColumn, ByVal vsDefault As String, ByVal vbFullDef As Boolean) As String
		Return vsDefault
	End Function

	Public Overrides Function ServerTypeName() As String
		Return "Default Handler"
	End Function

	''' <summary>
	''' When overridden, returns a string representing the data in from the Column in the Data Row provided
	''' </summary>
	''' <param name="voDataRow">The row containing the required item of data</param>
	''' <param name="voColumn">The column identifying the item of Data</param>
	''' <returns></returns>
	''' <remarks></remarks>
	<Description("When overridden, returns a string representing the data in from the Column in the Data Row provided")> Public Overrides Function SQLDataString(<Description("The row containing the required item of data")> ByVal voDataRow As System.Data.DataRow, <Description("The column identifying the item of Data")> ByVal voColumn As System.Data.DataColumn) As String
		Dim vData As Object = voDataRow.Item(voColumn)

		' This is raised on every call, not once. GenForType forwards it only while
		' moCurScript is set.
		OnWarning(New WarningEventArgs("No Database server Handler specified. Default data representation used."))
		' If the conversion fails, execution resumes past the Return, so the function returns
		' Nothing instead of throwing.
		On Error Resume Next
		Return vData.ToString
	End Function
End Class
