' Holds the selection of a multiple-select dynamic list whose items come from the node referenced
' as LISTSOURCE. Selected items are stored as ITEM children, each with a Value attribute, under a
' SELECTEDITEMS node of the property XML. SelectedItems rebuilds the selection from that XML on
' its first call and caches it, and OnSave writes the cache back.
Option Compare Text
Option Strict On
Option Explicit On

Imports FENVEVIK.VisualScribe.Engine
Imports System.Xml
Imports System.ComponentModel
<Description("'Dynamic List (multiple select)' data type Value Object.")> _
Public Class DynamicListMultiInfo
	Inherits SelectableListMultiInfo

	Private moInfo As ListBase
	Private moSelItems As SelectedListItems
	Private moDesign As DynamicListMultiDesignTimeSettings

	<Description("Creates a new instance.")> _
	Public Sub New( _
	  <Description("The Element to which the data belongs to.")> ByVal voBelongsToElement As Element, _
	  <Description("The definition of the Node to which the data belongs to.")> ByVal voPropertyVarDef As VarDefinition)
		MyBase.New(voBelongsToElement, voPropertyVarDef)

		moDesign = CType( _
		  voPropertyVarDef.DesignTimeSettings, _
		  DynamicListMultiDesignTimeSettings)
	End Sub

	<Description("Creates a new instance.")> _
	Public Sub New(<Description("The Element to which the data belongs to.")> ByVal voBelongsToElement As Element, <Description("The source list to select from.")> ByVal voList As ListBase)
		' Creates the selection collection at once, so for instances built this way SelectedItems
		' never reaches the XML and design-settings path.
		MyBase.New(voBelongsToElement, Nothing)
		moInfo = voList
		moSelItems = New SelectedListItems(Me)
	End Sub

	Public Overrides Function ListOfItems() As ListBase
		Dim loInfo As SimpleListInfo
		If moInfo Is Nothing Then
			loInfo = CType(NodeReferences.Item("LISTSOURCE").FindNodeRef.ValueObject("List"), SimpleListInfo)
			moInfo = loInfo.ListOfItems
		End If
		Return moInfo
	End Function

	Public Overrides Function SelectedItems() As SelectedListItems
		Dim loItem As ListItem
		Dim loChild As XmlNode
		Dim lbAll As Boolean
		Dim loDesign As DynamicListMultiDesignTimeSettings

		If moSelItems Is Nothing Then
			loDesign = Me.DesignTimeSettings
			moSelItems = New SelectedListItems(Me)

			loChild = PropertyXML.SelectSingleNode("SELECTEDITEMS")

			' If nothing selected, or set so...
			lbAll = loChild Is Nothing AndAlso Not loDesign.DefaultUnSelected

			' Example: with items A, B and C, no SELECTEDITEMS node and DefaultUnSelected False,
			' all three are selected. A node holding only ITEM Value="B" selects just B. An empty
			' node, or no node with DefaultUnSelected True, selects none.
			For Each loItem In ListOfItems()
				If lbAll Then
					' It's all there
					moSelItems.Add(loItem)
				Else
					' Look for it
					If poGetNode(loChild, loItem.ItemValue) Is Nothing Then
						' Not there
					Else
						' Got it
						moSelItems.Add(loItem)
					End If
				End If
			Next

			loDesign = Nothing
		End If

		Return moSelItems

	End Function

	Private Function poGetNode(ByVal voRoot As XmlNode, ByVal vsItemValue As String) As XmlNode
		If voRoot Is Nothing Then Return Nothing
		' The item value goes through XPathLiteral before it is placed in the predicate. XPath
		' equality is case-sensitive, unlike the Option Compare Text comparisons elsewhere in
		' these classes.
		Return voRoot.SelectSingleNode("ITEM[@Value=" & XPathLiteral(vsItemValue) & "]")
	End Function

	Protected Overrides Sub OnSave()
		Dim loRoot As XmlNode
		Dim loItem As ListItem

		' Gets or creates SELECTEDITEMS and clears it, then adds one ITEM for each currently
		' selected item.
		loRoot = AddSingleNode(PropertyXML, "SELECTEDITEMS")
		loRoot.RemoveAll()

		For Each loItem In SelectedItems()
			AddUniqueNode(loRoot, "ITEM", "Value", loItem.ItemValue)
		Next

	End Sub

	Protected Overrides ReadOnly Property VarReferences() As VarDefinitionReferenceDictionary
		Get
			' When moDesign is Nothing, as after the list-based constructor, reading References
			' raises an error. The error is suppressed and the getter returns Nothing.
			On Error Resume Next
			Return DesignTimeSettings.References
		End Get
	End Property

	Protected Overridable ReadOnly Property DesignTimeSettings() As DynamicListMultiDesignTimeSettings
		Get
			Return moDesign
		End Get
	End Property

	Protected Overrides Sub OnRestoreFromPropertyXML()
		Dim lcolCache As Object = Nothing
		Dim loDN As Object = Nothing

	End Sub
End Class
