' Holds the selection for a single-select dynamic list whose items come from another node,
' referenced as LISTSOURCE. The selected value is stored as the Value attribute of a SELECTEDVALUE
' child of the property XML. SelectedItem resolves it lazily to a ListItem, and OnSave writes it
' back. Resolution needs the design-time settings, so only instances built from a property
' definition resolve stored values; the list-based constructor sets the selection directly.
Option Compare Text
Option Strict On
Option Explicit On

Imports FENVEVIK.VisualScribe.Engine
Imports System.Xml
Imports System.ComponentModel
<Description("'Dynamic List (single select)' data type Value Object.")> _
Public Class DynamicListInfo
	Inherits SelectableListInfo

	''' <summary>
	''' Cached selected item and source list. OnRestoreFromPropertyXML clears both so they are
	''' resolved again from the restored XML.
	''' </summary>
	Private moSelItem As ListItem
	Private moSelValueXML As XmlNode
	Private moInfo As ListBase
	Private moDesign As DynamicListDesignTimeSettings

	<Description("Creates a new instance (Property nodes).")> _
	Public Sub New( _
	  <Description("The Element to which the data belongs to.")> ByVal voBelongsToElement As Element, _
	  <Description("The definition of the Node to which the data belongs to.")> ByVal voPropertyVarDef As VarDefinition)
		MyBase.New(voBelongsToElement, voPropertyVarDef)

		moDesign = CType( _
		  voPropertyVarDef.DesignTimeSettings, _
		  DynamicListDesignTimeSettings)

		moSelValueXML = AddSingleNode(PropertyXML, "SELECTEDVALUE")
	End Sub

	<Description("Creates a new instance.")> _
	Public Sub New( _
	  <Description("The Element to which this value belongs.")> ByVal voBelongsToElement As Element, _
	  <Description("A List of Items.")> ByVal voList As ListBase, _
	  <Description("The Item Value that identifies the selected item.")> ByVal vsSelectedValue As String)
		' No property definition is given here, so moDesign and moSelValueXML stay Nothing and the
		' selection comes only from SetSelectedValue.
		MyBase.New(voBelongsToElement, Nothing)
		moInfo = voList
		SetSelectedValue(vsSelectedValue)
	End Sub

	Private Property psSelValue() As String
		Get
			Return GetAttribute(moSelValueXML, "Value")
		End Get
		Set(ByVal Value As String)
			SetAttribute(moSelValueXML, "Value", Value)
		End Set
	End Property

	Public Overrides Function SelectedItem() As ListItem
		Dim lsVal As String
		Dim loItem As ListItem
		Dim loDesign As DynamicListDesignTimeSettings

		' Example: a stored value "B" with items A and B gives B. A stored "X" that is not in the
		' list, with AutoCheck on and a single item A, gives A. An empty value with two items
		' gives Nothing even when AutoCheck is on.
		If moSelItem Is Nothing Then
			If Not moDesign Is Nothing Then
				lsVal = psSelValue
				loDesign = moDesign
				If lsVal = "" Then
					'Select automatically
					If loDesign.AutoCheck Then
						If ListOfItems.Count = 1 Then
							moSelItem = ListOfItems.Item(0)
						End If
					End If
				Else
					For Each loItem In ListOfItems()
						' Option Compare Text makes this match case-insensitive.
						If loItem.ItemValue = lsVal Then
							moSelItem = loItem
							Exit For
						End If
					Next

					'Select automatically
					If moSelItem Is Nothing Then
						If loDesign.AutoCheck Then
							If ListOfItems.Count = 1 Then
								moSelItem = ListOfItems.Item(0)
							End If
						End If
					End If
				End If
				loDesign = Nothing
			End If
		End If

		Return moSelItem
	End Function

	Public Overrides Sub SetSelectedValue(ByVal vsSelectedValue As String)
		Dim loItem As ListItem

		' Cleared first so that an unmatched value leaves no selection.
		moSelItem = Nothing
		For Each loItem In ListOfItems()
			If loItem.ItemValue = vsSelectedValue Then
				moSelItem = loItem
				Exit For
			End If
		Next

	End Sub

	Public Overrides Function ListOfItems() As ListBase
		Dim loInfo As SimpleListInfo
		If moInfo Is Nothing Then
			' Follows the LISTSOURCE reference to the referenced node's "List" value and caches
			' its items. The cast fails if that value is not a SimpleListInfo.
			loInfo = CType(NodeReferences.Item("LISTSOURCE").FindNodeRef.ValueObject("List"), SimpleListInfo)
			moInfo = loInfo.ListOfItems
		End If
		Return moInfo
	End Function

	Protected Overrides Sub OnSave()
		If SelectedItem() Is Nothing Then
			' An empty value is saved when nothing is selected, and SelectedItem later treats it
			' as eligible for auto-selection.
			psSelValue = ""
		Else
			psSelValue = SelectedItem.ItemValue
		End If
	End Sub

	Protected Overrides Sub OnRestoreFromPropertyXML()
		moInfo = Nothing
		moSelItem = Nothing
	End Sub

End Class
