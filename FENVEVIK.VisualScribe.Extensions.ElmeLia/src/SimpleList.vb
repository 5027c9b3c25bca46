Option Compare Text

Imports FENVEVIK.VisualScribe.Engine
Imports System.ComponentModel
Imports System.Xml
Imports FENVEVIK.VisualScribe.Utility

''' <summary>
''' Gives scripts COUNT and an ITEMS loop over a list value, with ITEM.* functions for the current
''' item, and joins two lists with '+'.
''' </summary>
<Description("Parser class for 'List' data type.")> _
Public Class SimpleList
	Inherits ElmeLiaParser

	''' <summary>
	''' List value set by InitFromValues and returned as ObjectValue.
	''' </summary>
	Private moInfo As ListInfo
	''' <summary>
	''' Loop state shared by ITEMS and the ITEM.* calls made from its inner script: the current item
	''' is Nothing outside a loop, and the counter is -1 outside and 1-based inside.
	''' </summary>
	Protected moIterationItem As ListItem
	Protected mnIterationNum As Int32 = -1
	Protected moIterationItems As ListBase

	''' <summary>
	''' Generate reads the list only through this, so a subclass can supply a different list.
	''' </summary>
	Protected Overridable Function ListInfo() As ListInfo
		Return moInfo
	End Function

	<Description("Returns a collection of ParserFunction objects that represent the allowable functions in the Input Script.")> _
	Public Overrides Function FunctionName(<Description("Provides a Script Template context to allow dynamic functions.")> Optional ByVal voContextTemplate As ScriptTemplate = Nothing) As Microsoft.VisualBasic.Collection
		Dim vcol As Collection

		' The base parser's functions come first; the list functions are appended after them.
		vcol = MyBase.FunctionName(voContextTemplate)
		vcol.Add(New ParserFunction("COUNT", "The number of items in the list"))
		vcol.Add(New ParserFunction("ITEMS", "Iterates through each of the items in the list"))
		vcol.Add(New ParserFunction("ITEM.VALUE", "The value of the current item in the iteration"))
		vcol.Add(New ParserFunction("ITEM.TEXT", "The display text of the current item in the iteration"))
		vcol.Add(New ParserFunction("ITEM.ISFIRST", "'True' if the current item in the iteration is the first item"))
		vcol.Add(New ParserFunction("ITEM.ISLAST", "'True' if the current item in the iteration is the last item"))
		vcol.Add(New ParserFunction("ITEM.INDEX", "The current index of the current loop (1-based)"))
		Return vcol
	End Function

	Public Overrides Function EditDataObject() As Object

	End Function

	<Description("Generates the Output Script for a single function.")> _
	Public Overrides Sub Generate( _
		<Description("The context in which the Generation is to take place.")> ByVal voContextElement As Element, _
		<Description("The Property or Node that identifies the current Parser.")> ByVal voContextVarDef As VarDefinition, _
		<Description("The function to be generated.  May or may not be one of the functions from .FunctionName.")> ByVal vsFunction As String, _
		<Description("The collection of XMLNodes that represent inner scripts of the function.")> ByVal vcolScripts As Microsoft.VisualBasic.Collection, _
		<Description("The target Output Script.")> ByVal voScript As ScriptOutput _
	)
		If ListInfo() Is Nothing Then voScript.ScriptError("Unable to locate the List definition")

		' Under Option Compare Text these names match without regard to case, so "items" selects
		' ITEMS.
		Select Case vsFunction
			Case "COUNT"
				voScript.ScriptWrite(ListInfo.ListOfItems.Count)

			Case "ITEMS"
				' ITEMS takes exactly one inner script, which is generated once for each item.
				If vcolScripts.Count <> 1 Then voScript.ScriptError(voContextElement.Name & ".ITEMS must be used with one parameter")

				Dim voXML As XmlNode = CType(vcolScripts.Item(1), XmlNode)

				' The outer loop's state is saved, so an inner script that runs ITEMS again on
				' this parser gets the outer item, index and list back when it finishes.
				Dim nOldItemNum As Int32 = mnIterationNum
				Dim moOldItem As ListItem = moIterationItem
				Dim oOldItems As ListBase = moIterationItems

				Try

					mnIterationNum = 0

					moIterationItems = ListInfo().ListOfItems

					' The loop variable is the field itself, so ITEM.* calls during GenerateScript
					' see the current item; for three items the index runs 1, 2, 3, ISFIRST is
					' true at 1 and ISLAST at 3.
					For Each moIterationItem In moIterationItems
						mnIterationNum += 1

						voContextElement.GenerateScript(voXML)
					Next
				Catch ex As Exception
					' LogAndThrow rethrows, and the Finally block still restores the saved state.
					LogAndThrow(ex)
				Finally
					' At the outermost level this puts the item back to Nothing, so an ITEM.* call
					' after the loop is reported as misuse.
					moIterationItem = moOldItem
					mnIterationNum = nOldItemNum
					moIterationItems = oOldItems
				End Try

			Case "ITEM.VALUE", "ITEM.TEXT", "ITEM.ISFIRST", "ITEM.ISLAST", "ITEM.INDEX"
				' The ITEM.* functions are valid only while an ITEMS loop is running on this same
				' parser instance.
				If moIterationItem Is Nothing Then voScript.ScriptError(voContextVarDef.Name & "." & vsFunction & " can only be used inside a .ITEMS function")
				Select Case vsFunction
					Case "ITEM.VALUE"
						voScript.ScriptWrite(moIterationItem.ItemValue)
					Case "ITEM.TEXT"
						voScript.ScriptWrite(moIterationItem.DisplayValue)
					Case "ITEM.ISFIRST"
						voScript.ScriptWrite(mnIterationNum = 1)
					Case "ITEM.ISLAST"
						' Compares the 1-based counter with the list size, so a single-item list
						' is both first and last.
						voScript.ScriptWrite(mnIterationNum = moIterationItems.Count)
					Case "ITEM.INDEX"
						voScript.ScriptWrite(mnIterationNum)
					Case Else
						voScript.ScriptError("Function '" & vsFunction & "' not supported")
				End Select

			Case Else
				' Functions not handled here go to the base parser.
				MyBase.Generate(voContextElement, voContextVarDef, vsFunction, vcolScripts, voScript)
		End Select
	End Sub

	<Description("Returns true if the data of this type can be cast to the type specified.")> _
	Protected Overrides Function CanCastTo( _
		<Description("The specified data type.")> ByVal vsDataType As String) As Boolean
		Select Case vsDataType

			Case Else
				Return MyBase.CanCastTo(vsDataType)

		End Select
	End Function

	<Description("Casts Data from the Native format to the type specified.")> _
	Protected Overrides Sub CastTo( _
		<Description("The Data Type to which to data is to be cast.")> ByVal vsDataType As String, _
		<Description("The Object Data in Native format.")> ByVal voCastFromObject As ParserValueObject, _
		<Description("The Object Data to be returned in the new format.")> ByRef roCastObject As ParserValueObject, _
		<Description("The Context in which the casting takes place.")> ByVal voCastingContext As Node)
		Select Case vsDataType

			Case Else
				MyBase.CastTo(vsDataType, voCastFromObject, roCastObject, voCastingContext)

		End Select
	End Sub

	Public Overrides Function HelpOverviewContext() As String
		' Gives the help topic "Parser_list.htm".
		Return HelpFileSuffix("list")
	End Function

	<Description("Gets the unique programmatic name of the Parser.")> _
	Public Overrides Function NativeType() As String
		Return "List"
	End Function

	<Description("The User-readable name for the Data Type of the Parser.")> _
	Public Overrides Function DisplayName() As String
		Return "List"
	End Function

	Public Overrides Function DesignDataObject() As Object

	End Function

	Public Overrides Function DisplayDataObject() As Object
		Return New ucListDisplay
	End Function

	<Description("Gets the object that represents the data of the Parser.")> _
	Public Overrides ReadOnly Property ObjectValue() As FENVEVIK.VisualScribe.Engine.ParserValueObject
		Get
			Return moInfo
		End Get
	End Property

	<Description("Initialises the Parser from calculated Data.")> _
	Public Overrides Sub InitFromValues(<Description("The custom object defined by this Parser.")> ByVal voObject As ParserValueObject)
		MyBase.InitFromValues(voObject)
		' The base is initialised first; a value that is not a ListInfo makes CType raise
		' InvalidCastException.
		moInfo = CType(voObject, ListInfo)
	End Sub

	<Description("Initialises the Parser from Element Property Data.")> _
	Public Overrides Sub Init(<Description("The Element of which the Parser represents a Property.")> ByVal voSourceElement As Element, <Description("The Property represented by this Parser.")> ByVal voVarDef As VarDefinition)
		' Exact type check: the plain List type is refused as a property, but subclasses go on to
		' the base Init.
		If Me.GetType Is GetType(SimpleList) Then
			Throw New ApplicationException("You cannot use the 'List' data type as a Property.")
		End If
		MyBase.Init(voSourceElement, voVarDef)

	End Sub

	<Description("Returns a string collection of operators that can be used with this Parser.")> _
	Public Overrides Function CanCalculateFromOperator() As Microsoft.VisualBasic.Collection
		Dim vcol As Collection = MyBase.CanCalculateFromOperator
		' Adds '+' to the base operators; Combine handles it and hands all others to the base.
		vcol.Add("+")
		Return vcol
	End Function

	<Description("Performs a calculation on two operands using the specified operator.")> _
	Public Overrides Sub Combine( _
		<Description("The set of all loaded objects for the current project.")> ByVal voFinder As FindObject, _
		<Description("The custom object representing the Data for the left operand.")> ByVal voObject1 As ParserValueObject, <Description("The Parser that identifies the Data Type of the left operand.")> ByVal voParser1 As ParserBaseClass, _
		<Description("The operator to determine the type of Combination operation on the operands.")> ByVal vsOperator As String, _
		<Description("The custom object representing the Data for the right operand.")> ByVal voObject2 As ParserValueObject, <Description("The Parser that identifies the Data Type of the right operand.")> ByVal voParser2 As ParserBaseClass, _
		<Description("The result as the custom object for the current Parser.")> ByRef roObjectOut As ParserValueObject, _
		<Description("The context in which the Combination is taking place.")> ByVal voContext As Node)

		Dim voInfo1, voInfo2 As SimpleListInfo
		Dim loResultInfo As SimpleListInfo

		Select Case vsOperator
			Case "+"
				' Both operands are checked before anything is built, so a refusal leaves
				' roObjectOut unset.
				If Not CanCastDataFrom(voParser1) Then Throw New ApplicationException("Unable to cast '" & voParser1.DisplayName & "' data to '" & DisplayName() & "'")
				If Not CanCastDataFrom(voParser2) Then Throw New ApplicationException("Unable to cast '" & voParser2.DisplayName & "' data to '" & DisplayName() & "'")

				CastDataFrom(voObject1, voParser1, voInfo1, voContext)
				CastDataFrom(voObject2, voParser2, voInfo2, voContext)

				Dim voNewList As New DynamicListInfoItems
				' One key collection spans both merges, so duplicates are found across the two
				' lists as well as within each.
				Dim vcolCheck As New Microsoft.VisualBasic.Collection

				' Order is kept, so [a,b] + [c] gives [a,b,c]; [a] + [a] raises "already present".
				pMergeList(voNewList, voInfo1, vcolCheck)
				pMergeList(voNewList, voInfo2, vcolCheck)

				' The result belongs to the element of the context node.
				loResultInfo = New SimpleListInfo(voContext.NodeOfElement, voNewList)

				roObjectOut = loResultInfo

			Case Else
				MyBase.Combine(voFinder, voObject1, voParser1, vsOperator, voObject2, voParser2, roObjectOut, voContext)
		End Select
	End Sub

	''' <summary>
	''' Appends items in order, keyed by ItemValue; Collection keys ignore case, so "A" after "a"
	''' fails Add and is reported as a duplicate.
	''' </summary>
	Private Sub pMergeList(ByVal voNewList As DynamicListInfoItems, ByVal voFromList As SimpleListInfo, ByVal vcolCheck As Microsoft.VisualBasic.Collection)
		Dim vi As ListItem
		For Each vi In voFromList.ListOfItems
			Try
				vcolCheck.Add(vi, vi.ItemValue)
			Catch ex As Exception
				Throw New ApplicationException("Item '" & vi.ItemValue & "' is already present in the list")
			End Try
			voNewList.Add(vi)
		Next
	End Sub

	<Description("Returns the design-time settings for the specified VarDefinition.  For Property Definitions only.")> _
	Public Overrides Function DesignTimeSettings(<Description("The specified Property definition")> ByVal voPropertyVarDef As VarDefinition) As DesignTimeSettings
	End Function
End Class

''' <summary>
''' Abstract base for list values; SimpleList reads ListOfItems for COUNT, ITEMS and '+'.
''' </summary>
<Description("Provides a base ParserValueObject class for Values that exhibit List characteristics.")> _
Public MustInherit Class ListInfo
	Inherits ParserValueObject

	<Description("Creates a new instance of the class")> _
	Public Sub New(<Description("The Element to which this Value belongs")> ByVal voBelongsToElement As Element, <Description("The Property VarDefinition to which this Value belongs (Property Nodes only)")> Optional ByVal voPropertyVarDef As VarDefinition = Nothing)
		MyBase.New(voBelongsToElement, voPropertyVarDef)
	End Sub

	<Description("Returns the actual List of Items.")> _
	Public MustOverride Function ListOfItems() As ListBase
End Class

<Description("Provides a simple implementation of a ListInfo which provides list characteristics.")> _
Public Class SimpleListInfo
	Inherits ListInfo

	''' <summary>
	''' Returned as is by ListOfItems, so callers share this same ListBase.
	''' </summary>
	Private moItems As ListBase

	<Description("Creates a new instance of the class")> _
	Public Sub New(<Description("The Element to which this Value belongs")> ByVal voBelongsToElement As Element, <Description("A List of items")> ByVal voItems As ListBase)
		MyBase.New(voBelongsToElement)
		moItems = voItems
	End Sub

	Public Overrides Function ListOfItems() As ListBase
		Return moItems
	End Function

	Protected Overrides Sub OnSave()

	End Sub

	Protected Overrides Sub OnRestoreFromPropertyXML()

	End Sub

End Class

<Description("Provides a collection of ListItem objects")> _
Public Class ListBase
	Inherits CollectionBase

	''' <summary>
	''' Index is 0-based, unlike the 1-based ITEM.INDEX; a value outside 0 to Count-1 makes
	''' CollectionBase throw ArgumentOutOfRangeException.
	''' </summary>
	<Description("Returns the item identified by the index")> _
	Public Function Item(<Description("The specified (0-based) index")> ByVal vnIndex As Int32) As ListItem
		Item = CType(List.Item(vnIndex), ListItem)
	End Function

	''' <summary>
	''' Friend, so only this assembly can add items.
	''' </summary>
	Friend Sub fAdd(ByVal voItem As ListItem)
		List.Add(voItem)
	End Sub

	<Description("Returns true if the specified list item exists in the collection.")> _
	Public Function Contains(<Description("The item to be checked")> ByVal voItem As ListItem) As Boolean
		' ListItem does not override Equals, so this matches only the same object, not an item
		' with equal values.
		Return List.Contains(voItem)
	End Function
End Class

<Description("Represents a single item in a list.")> _
Public Class ListItem
	''' <summary>
	''' Display text read by ITEM.TEXT and ToString; the item value is read by ITEM.VALUE and is the
	''' key for duplicate checks in '+'.
	''' </summary>
	Private msDisplayValue As String
	Private msItemValue As String

	<Description("Creats a new instance.")> _
	Public Sub New(<Description("The Display value of the list item.")> ByVal vsDisplayValue As String, <Description("The 'real' or Item value of the list item.")> ByVal vsItemValue As String)
		msDisplayValue = vsDisplayValue
		msItemValue = vsItemValue
	End Sub

	<Description("The Display value of the list item.")> _
	Public Property DisplayValue() As String
		Get
			Return msDisplayValue
		End Get
		Set(ByVal Value As String)
			msDisplayValue = Value
		End Set
	End Property

	<Description("The 'real' or Item value of the list item.")> _
	Public Property ItemValue() As String
		Get
			Return msItemValue
		End Get
		Set(ByVal Value As String)
			msItemValue = Value
		End Set
	End Property

	<Description("Returns the Display value.")> _
	Public Overrides Function ToString() As String
		' Controls that list items use ToString, so they show the display text.
		Return msDisplayValue
	End Function
End Class
