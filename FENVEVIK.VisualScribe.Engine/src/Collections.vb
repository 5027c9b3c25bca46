' Keeps the elements of one work area as an XML-backed collection: each ELEMENT child of the work
' area node becomes an Element held in a key-indexed collection and registered with the document's
' Finder. Every add, remove, move or reload updates the XML, the collection and the Finder
' together. Elements carry a 1-based Order attribute that defines their sequence and a VertPos
' attribute for vertical placement, and Item, pInitNewElem, Remove and fMoveVert keep these in
' step. Copy and move rebuild the links between elements that travel together, and
' ElementOutputLink maps the parent element's outputs onto outputs of children, caching the
' resolved nodes.
Imports System.Xml
Imports System.ComponentModel


<Description("Represents the Root Element of a Project.")> Public Class RootElement
	Inherits Element

	Friend Sub New()
		MyBase.New()
	End Sub

	''' <summary>
	''' Sets the XML, document and template first and loads last, so loading runs only once all
	''' three are attached.
	''' </summary>
	Friend Overloads Sub fInitFromRoot(ByVal voElement As XmlNode, ByVal voDoc As Document, _
	   ByVal voTemplate As ScriptTemplate)
		fSetXML(voElement)
		fSetDoc(voDoc)
		fSetScriptTemplate(voTemplate)
		pLoad()
	End Sub
End Class

<System.ComponentModel.Description("Represents a particular Work Area (or collection of elements) within the project")> Public Class Elements

	''' <summary>
	''' The Element that owns this work area; Document and Finder are always reached through it.
	''' </summary>
	Private moParentElement As Element
	Private moSubElementsItem As SubElementsItem
	''' <summary>
	''' Elements keyed by their Key GUID; their sequence comes from the XML Order attribute, not
	''' from the order they were added here.
	''' </summary>
	Private mcolElements As clsCollection
	Private moCustom As CustomProperty
	''' <summary>
	''' The work area XML node whose ELEMENT children are the elements; it also holds the CUSTOM and
	''' OUTPUTLINKS nodes.
	''' </summary>
	Private moXML As System.Xml.XmlNode
	''' <summary>
	''' Cache of resolved output-link Nodes keyed by the parent template's output VarDefinition key;
	''' fClearCache and the setter of ElementOutputLink reset or update it.
	''' </summary>
	Private mcolParentElemOutput As New clsCollection

#Region " Method Handlers "

	<Description("Fired when the Elements collection is reloaded from XML")> Public Event Reloaded(ByVal sender As Object, ByVal e As EventArgs)
	<Description("Fired when an Element is removed from this collection")> Public Event ElementDeleted(ByVal sender As Object, ByVal e As ElementEventArgs)
	<Description("Fired when an Element is added to this collection")> Public Event ElementAdded(ByVal sender As Object, ByVal e As ElementEventArgs)

#End Region

#Region " Properties "

	<System.ComponentModel.Description("Returns the document to which this collection belongs")> Public Function Document() As Document
		Return moParentElement.Document()
	End Function

	<System.ComponentModel.Description("Returns the number of elements in this collection")> Public Function Count() As Short
		Count = mcolElements.Count()
	End Function

	<System.ComponentModel.Description("Returns an object into which custom information can be stored against the Elements collection")> Public Function CustomProperties() As CustomProperty
		CustomProperties = moCustom
	End Function

	<Description("Returns information about the structure of the available Sub Elements")> Public ReadOnly Property SubElementInfo() As SubElementsItem
		Get
			SubElementInfo = moSubElementsItem
		End Get
	End Property

#End Region

#Region " Move/Copy "

	<System.ComponentModel.Description("Copies the specified Elements to the current Work Area")> _
	 Public Function CopyTo(<Description("A collection containing the Element objects to copy.")> ByVal vcolElements As CollectionBase) As Collection
		CopyTo = pcolMoveCopy(vcolElements, vbMove:=False)
	End Function

	<System.ComponentModel.Description("Moves the specified Elements to the current Work Area.")> _
	 Public Function MoveTo(<Description("A collection containing the Element objects to move.")> ByVal vcolElements As CollectionBase) As Collection
		MoveTo = pcolMoveCopy(vcolElements, vbMove:=True)
	End Function

	''' <summary>
	''' Returns the new elements keyed by the keys of the elements they came from, so callers can
	''' match each source to its result; a move keeps keys, so both keys are equal.
	''' </summary>
	Private Function pcolMoveCopy(ByVal vcolElements As CollectionBase, ByVal vbMove As Boolean) As Collection
		''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
		' Procedure : pcolMoveCopy
		' Returns   : New Elements collection
		' Source input nodes are only added to the collection if the source
		' element is also to be moved/copied
		''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
		Dim vcolNewElems As New Collection
		Dim vcolSourceInputs As Collection
		Dim vcolElemPos As Collection
		Dim vcolCopyFromTo As Collection
		Dim voNewElem As Element
		Dim voElem As Element = Nothing
		Dim voExistingNewElem As Element
		Dim vnInputNum As Integer
		Dim vsInputName As String
		Dim voInputNode As Node
		Dim vsElemKey As String
		Dim vsSourceVarKey As String
		Dim vsVarDef As String
		Dim voCopyFromXML, voCopyToXML As System.Xml.XmlNode
		Dim voParentElements As Elements = Nothing
		Dim voSourceElem As Element
		Dim vsOldKeysArr() As String
		Dim voOldOutputNode As Node
		Dim vnDiffInPositions As Integer
		Dim vsNewSourceInput As String

		' An empty request returns an empty collection; the code below reads the first element and
		' so needs at least one.
		If vcolElements.Count() = 0 Then
			Return vcolNewElems
		End If

		' Take the first element
		For Each voElem In vcolElements
			Exit For
		Next
		' The first element anchors the placement of the whole block later on.
		vsSourceVarKey = voElem.Key

		''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
		' Iterate through the source elements and add them to the copy collection
		vcolCopyFromTo = New Collection
		' Mixed work areas are rejected before anything is changed, so this failure leaves both
		' collections untouched.
		For Each elem As Element In vcolElements
			If voParentElements Is Nothing Then
				voParentElements = elem.ParentElements()
			ElseIf Not voParentElements Is elem.ParentElements() Then
				Throw New ApplicationException("All Elements to be moved must be part of the same Work Area")
			End If
			vcolCopyFromTo.Add(elem, elem.Key)
		Next
		' In this case the result holds the original elements, keyed by their own keys.
		If (voParentElements Is Me) AndAlso (vbMove = True) Then
			' Copying a collection of elements to the same collection 
			' If that is what is specified, there is no sense in really moving them as that
			' would leave us back at the same point
			Return vcolCopyFromTo
		End If

		''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
		' Collect inputs for later processing
		vcolSourceInputs = New Collection	' Holds the input Source Element's input into the moved/copied elements
		vcolElemPos = New Collection
		' Records each element's old vertical position by key and, for each input fed by another
		' element in the same batch, maps "elementKey\inputName" to "sourceKey\outputName"; inputs
		' fed from outside the batch are not recorded and end up cleared.
		For Each elem As Element In vcolElements
			vcolElemPos.Add(elem.VerticalPosition, elem.Key)
			For vnInputNum = 1 To elem.Template.Inputs.Count
				vsInputName = elem.Template.Inputs.Item(vnInputNum).Name
				voInputNode = elem.InputNode(vsInputName)
				If Not voInputNode.SourceElement Is Nothing Then
					' This Input node has a Source Element
					vsElemKey = voInputNode.SourceElement.Key
					voExistingNewElem = Nothing ' Assume for now the source element does not exist in the collection
					Try
						' The collection lookup throws when the source is not part of the batch;
						' the catch turns that into Nothing.
						voExistingNewElem = vcolCopyFromTo.Item(vsElemKey)
					Catch e As Exception
						' ignore error
					End Try
					If Not voExistingNewElem Is Nothing Then
						' We have got a new Source Element - link from new to old
						vsVarDef = voInputNode.SourceVarDef.Name
						vcolSourceInputs.Add(voExistingNewElem.Key & "\" & vsVarDef, elem.Key & "\" & vsInputName)
					End If
				End If
			Next
		Next

		''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
		' Move/copy the current elements to new elements
		' (Inputs are done later)
		vcolCopyFromTo = New Collection
		For Each voElem In vcolElements

			If vbMove = True Then

				''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
				' Move the XML for the element
				voCopyFromXML = voElem.foRoot
				' The XML is imported into this work area's document before the element is removed
				' from its old work area, so the node data is kept.
				voCopyToXML = moXML.OwnerDocument.ImportNode(voCopyFromXML, True)
				moXML.AppendChild(voCopyToXML)

				''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
				' Remove elem from old collection
				voElem.ParentElements.Remove(voElem.Key)

				''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
				' Attach to this object
				voNewElem = New Element
				' A moved element keeps its original key, which pInitNewElem registers here as the
				' last element.
				voNewElem.fInitFromElements(voCopyToXML, Me, True)
				' Assign new key
				pInitNewElem(voNewElem, voNewElem.Key)
				vcolNewElems.Add(voNewElem, voNewElem.Key)
				vcolCopyFromTo.Add(voNewElem.Key, voNewElem.Key)

			Else

				''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
				' Create the new element
				voNewElem = Add(voElem)
				vcolNewElems.Add(voNewElem, voElem.Key)
				vcolCopyFromTo.Add(voElem.Key, voNewElem.Key)

			End If

		Next voElem

		''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
		' Insert the moved/copied block in the correct location
		vnDiffInPositions = CInt(vcolNewElems(vsSourceVarKey).VerticalPosition - Val(vcolElemPos(1)))
		For Each voNewElem In vcolNewElems
			fMoveVert(voNewElem, CShort(vnDiffInPositions + Val(vcolElemPos(vcolCopyFromTo(voNewElem.Key)))))
		Next voNewElem

		''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
		' Put all the source inputs back
		For Each voNewElem In vcolNewElems
			' The old source key finds the new source element in vcolNewElems, whose output of the
			' same name becomes the input; any missing map entry throws and the input is set to
			' Nothing.
			For vnInputNum = 1 To voNewElem.Template.Inputs.Count
				vsNewSourceInput = ""
				vsInputName = voNewElem.Template.Inputs.Item(vnInputNum).Name
				Try
					' Take the input element from the source collection
					vsNewSourceInput = vcolSourceInputs(vcolCopyFromTo(voNewElem.Key) & "\" & vsInputName)
					' Keys and names were joined with a backslash, so the first part is the source
					' key and the second the output name.
					vsOldKeysArr = vsNewSourceInput.Split("\"c)
					voSourceElem = vcolNewElems.Item(vsOldKeysArr(0))
					voOldOutputNode = voSourceElem.OutputNode(vsOldKeysArr(1))
					voNewElem.InputNode(vsInputName) = voOldOutputNode
				Catch
					' Unable to set, so set to empty
					voNewElem.InputNode(vsInputName) = Nothing
				End Try
			Next vnInputNum
		Next voNewElem

		Return vcolNewElems

	End Function

#End Region

	''' <summary>
	''' Deep-clones the source element's XML into this document, gives it a fresh GUID Key, appends
	''' it and registers it as the last element. If a step fails once the node exists, the node,
	''' collection entry and Finder entry are undone and ElementDeleted is raised before the
	''' exception is rethrown.
	''' </summary>
	<System.ComponentModel.Description("Creates a new Element by copying the details and data from another element.")> Public Overloads Function Add(<System.ComponentModel.Description("The existing Element to be copied.")> ByVal voCopyFromElement As Element) As Element

		' Purpose : Copies a specified element from another collection of Elements
		Dim voNewElemXML As System.Xml.XmlNode = Nothing
		Dim voNewElem As Element
		Dim voCopyFromXML As System.Xml.XmlNode
		Dim vsGUID As String = ""

		Try

			voCopyFromXML = voCopyFromElement.foRoot
			voNewElemXML = moXML.OwnerDocument.ImportNode(voCopyFromXML, True)
			vsGUID = Utility.GetGUID()
			modXML.SetAttribute(voNewElemXML, "Key", vsGUID)
			moXML.AppendChild(voNewElemXML)
			voNewElem = New Element
			voNewElem.fInitFromElements(voNewElemXML, Me, True)
			pInitNewElem(voNewElem, vsGUID)
			Add = voNewElem

		Catch e As Exception

			If Not voNewElemXML Is Nothing Then
				' Remove the added element
				voNewElemXML.ParentNode.RemoveChild(voNewElemXML)
				mcolElements.Remove(vsGUID)
				moParentElement.Document.Finder.fRemove(FindObjectType.fotElement, vsGUID)
				RaiseEvent ElementDeleted(Me, New ElementEventArgs(vsGUID))
			End If
			Throw e

		End Try

	End Function

	''' <summary>
	''' Builds a fresh ELEMENT node from a template found through the Finder, with a new GUID as Key
	''' and the template's name and key as attributes, then registers it as the last element. An
	''' unknown template key throws before any XML is added, so the catch has nothing to undo.
	''' </summary>
	<System.ComponentModel.Description("Creates a new Element and adds it to the bottom of the existing Elements collection")> Public Overloads Function Add(<System.ComponentModel.Description("The unique Identifier (GUID) of the Template the new Element is to be based on")> ByVal vsScriptTemplateKey As String) As Element

		Dim vsGUID As String = ""
		Dim voElem As Element
		Dim voElemXML As System.Xml.XmlNode = Nothing
		Dim voTemplate As ScriptTemplate

		Try

			voTemplate = DirectCast(moParentElement.Document().Finder.Item(FindObjectType.fotScriptTemplate, vsScriptTemplateKey), ScriptTemplate)
			If voTemplate Is Nothing Then Throw New TemplateNotFoundException("Unable to create Element - Script Template not found")
			vsGUID = Utility.GetGUID()
			voElem = New Element
			voElemXML = modXML.AddNode(moXML, "ELEMENT")
			modXML.SetAttribute(voElemXML, "Key", vsGUID)
			modXML.SetAttribute(voElemXML, "Name", voTemplate.Name)
			modXML.SetAttribute(voElemXML, "ScriptTemplate", voTemplate.Key)
			voElem.fInitFromElements(voElemXML, Me, True)
			pInitNewElem(voElem, vsGUID)
			Add = voElem

		Catch e As Exception

			If Not voElemXML Is Nothing Then
				' Remove the added element
				voElemXML.ParentNode.RemoveChild(voElemXML)
				mcolElements.Remove(vsGUID)
				moParentElement.Document.Finder.fRemove(FindObjectType.fotElement, vsGUID)
				RaiseEvent ElementDeleted(Me, New ElementEventArgs(vsGUID))
			End If

			Throw e

		End Try

	End Function

	''' <summary>
	''' Reads the current last element before adding; Item with the numeric count looks up by Order,
	''' so this is the element with the highest Order. The new element gets that element's vertical
	''' position plus one, or 0 in an empty work area, and an Order equal to the new count: with
	''' three elements and the third at position 7, the new one gets position 8 and Order 4.
	''' </summary>
	Private Sub pInitNewElem(ByVal voElem As Element, ByVal vsGUID As String)

		Dim voExistingElem As Element = Nothing
		Dim vnNewVertPos As Integer

		If mcolElements.Count() > 0 Then
			voExistingElem = Item(mcolElements.Count())
		End If

		mcolElements.Add(voElem, vsGUID)
		moParentElement.Document().Finder.fAdd(FindObjectType.fotElement, vsGUID, voElem)
		' Set the position of the element
		vnNewVertPos = 0
		If Not voExistingElem Is Nothing Then
			vnNewVertPos = voExistingElem.VerticalPosition + 1
		End If
		voElem.fVertPosNoCheck = vnNewVertPos
		voElem.fOrder = mcolElements.Count()
		' The document is told and the event raised only after the Finder entry, position and
		' Order are set, so handlers see a complete element.
		moParentElement.Document().fElementAdded(voElem)
		RaiseEvent ElementAdded(Me, New ElementEventArgs(voElem.Key))

	End Sub

	''' <summary>
	''' Get resolves the stored Element and OutputKey attributes into a child's output Node,
	''' returning Nothing when the child or its output cannot be found; Set with Nothing deletes the
	''' link.
	''' </summary>
	<System.ComponentModel.Description("Sets/gets the Node of the Child Element that is connected to the specified output of the parent element")> Default Public Property ElementOutputLink(<System.ComponentModel.Description("The name of the Output node")> ByVal vsOutputName As String) As Node
		Get

			Dim voNode As System.Xml.XmlNode
			Dim voVarDefinition As VarDefinition
			Dim voElement As Element
			Dim voNodeObject As Node

			voVarDefinition = Me.moParentElement.Template().Outputs().Item(vsOutputName)
			If voVarDefinition Is Nothing Then
				Err.Raise(-2147221504, , "Output key '" & vsOutputName & "' not recognised")
			End If
			voNodeObject = mcolParentElemOutput.Item(voVarDefinition.Key)
			If voNodeObject Is Nothing Then
				voNode = poOutputLinkNode(voVarDefinition.Key)
				Try
					' A missing attribute or unknown child key throws, which is caught and treated
					' as no link.
					voElement = Me.Item(voNode.Attributes.GetNamedItem("Element").Value)
				Catch
					voElement = Nothing
				End Try
				If Not voElement Is Nothing Then
					Try
						voNodeObject = voElement.fOutputNodeByGUID(voNode.Attributes.GetNamedItem("OutputKey").Value)
					Catch
						voNodeObject = Nothing
					End Try
				End If
			End If
			mcolParentElemOutput.Add(voNodeObject, voVarDefinition.Key)
			ElementOutputLink = voNodeObject

		End Get
		Set(ByVal Value As Node)

			Dim voVarDefinition As VarDefinition
			Dim voVarSearch As VarDefinition
			Dim voNodeXML As System.Xml.XmlNode

			voVarDefinition = Me.moParentElement.Template().Outputs().Item(vsOutputName)
			If voVarDefinition Is Nothing Then
				Err.Raise(-2147221504, , "Output key '" & vsOutputName & "' not recognised")
			End If
			voNodeXML = poOutputLinkNode(voVarDefinition.Key)
			' Clearing the link drops the XML node and the cache entry and clears the parent
			' element's cache so its output is resolved afresh.
			If Value Is Nothing Then
				' Delete the Output Node
				voNodeXML.ParentNode.RemoveChild(voNodeXML)
				mcolParentElemOutput.Remove(voVarDefinition.Key)
				moParentElement.fClearCache(True, False, True)
			Else
				' Only children in this work area may feed the parent's output, and the Node must
				' come from an output, that is, have a SourceVarDef.
				If Not Value.SourceElement.ParentElements Is Me Then
					Err.Raise(-2147221504, , "The output of a container element can only be sourced from one of its children")
				End If
				' Ensure the input connection is a node in the input collection
				voVarSearch = Value.SourceVarDef
				If voVarSearch Is Nothing Then
					Err.Raise(-2147221504, , "Unable to Link with Node '" & vsOutputName & "' - node is not an Output node")
				End If
				' Stores the child's key and the output VarDefinition key, which the getter
				' resolves through fOutputNodeByGUID.
				modXML.SetAttribute(voNodeXML, "Element", Value.SourceElement.Key)
				modXML.SetAttribute(voNodeXML, "OutputKey", voVarSearch.Key)
				mcolParentElemOutput.Add(Value, voVarDefinition.Key)
				Value.SourceElement.fClearCache(True, False, True)
			End If

		End Set
	End Property

	''' <summary>
	''' Returns the OUTPUTLINK node with the given Key under this work area's OUTPUTLINKS node; both
	''' the getter and the setter of ElementOutputLink go through it.
	''' </summary>
	Private Function poOutputLinkNode(ByVal vsKey As String) As System.Xml.XmlNode
		poOutputLinkNode = modXML.AddUniqueNode(modXML.AddSingleNode(moXML, "OUTPUTLINKS"), _
		   "OUTPUTLINK", "Key", vsKey)
	End Function


	''' <summary>
	''' Detaches an element from everything that refers to it: root properties for a template no
	''' longer used, its children, sibling inputs fed by it, its XML, the Order numbering, the next
	''' element's cache, the Finder and the collection, then raises ElementDeleted.
	''' </summary>
	<System.ComponentModel.Description("Removes an Element from collection")> Public Sub Remove(<System.ComponentModel.Description("The Key or Index of the element to be removed")> ByVal vvKey As Object)

		Dim voElemXML As System.Xml.XmlNode
		Dim voElemXMLList As System.Xml.XmlNodeList
		Dim voElem As Element
		Dim voElemNext As Element
		Dim i As Short
		Dim vsTemplateKey As String
		Dim voTemplate As ScriptTemplate
		Dim vcolUsedTemplates As Collection
		Dim colReqProp As Collection

		' Get the element
		voElem = CType(mcolElements.Item(vvKey), Element)
		If voElem Is Nothing Then Throw New ItemMissingException("Unable to Find Element to Delete")

		' Read while the element is still intact; the next element's cache is cleared once the
		' removal is done.
		voElemNext = voElem.NextElement
		vsTemplateKey = voElem.Template.Key
		vcolUsedTemplates = modScriptUtil.colUsedTemplates(moParentElement.Document, voElem)

		Try
			voTemplate = DirectCast(vcolUsedTemplates(vsTemplateKey), ScriptTemplate)
		Catch
			' we are about to delete an element using a script template that isn't referenced
			' anywhere else, so all script properties relating to that template must be removed
			' from the project
			' synchronise the project level custom properties with the inputs to the project root
			colReqProp = modScriptUtil.colRequiredProperties(vcolUsedTemplates, moParentElement.Document.Libraries)
			modScriptUtil.SynchroniseRootProperties(moParentElement.Document.DocumentElement, colReqProp, True)
		End Try

		' Remove all the child nodes
		voElem.fRemoveChildren()
		' Remove any outgoing links
		voElemXMLList = moXML.SelectNodes("ELEMENT/INPUTSOURCES/INPUTSOURCE[@Element = '" & voElem.Key & "']")
		For i = 0 To voElemXMLList.Count - 1
			voElemXML = voElemXMLList.Item(i)
			modXML.SetAttribute(voElemXML, "Element", "")
			modXML.SetAttribute(voElemXML, "Output", "")
		Next

		' Delete the element itself
		With voElem
			.foXML.ParentNode.RemoveChild(.foXML)
		End With

		' Update the orders
		voElemXMLList = moXML.SelectNodes("ELEMENT[@Order > '" & CStr(voElem.fOrder) & "']")
		For Each voElemXML In voElemXMLList
			modXML.SetAttribute(voElemXML, "Order", CStr(Val(voElemXML.Attributes.GetNamedItem("Order").Value) - 1))
		Next

		' The next element's neighbour has changed, so its cached data is cleared.
		If Not voElemNext Is Nothing Then voElemNext.fClearCache(True, True, True)

		voElem.Document.Finder().fRemove(FindObjectType.fotElement, voElem.Key)

		mcolElements.Remove(voElem.Key)

		' Only the key is passed, as the element is no longer in the collection.
		RaiseEvent ElementDeleted(Me, New ElementEventArgs(voElem.Key))

	End Sub

	''' <summary>
	''' A String key looks up the element by its Key; any other value is taken as a 1-based Order
	''' and matched against the Order attribute, so Item(2) returns the element whose Order is 2.
	''' When no node has that Order the result is Nothing.
	''' </summary>
	<System.ComponentModel.Description("Returns the specified Element")> Public Function Item(<Description("The Element key or (1-based) order within the current collection")> ByVal vvKey As Object) As Element

		Dim voNode As System.Xml.XmlNode

		If VarType(vvKey) = VariantType.String Then
			Item = CType(mcolElements.Item(vvKey), Element)
		Else
			voNode = moXML.SelectSingleNode("ELEMENT[@Order='" & vvKey & "']")
			If Not voNode Is Nothing Then
				Item = CType(mcolElements.Item(voNode.Attributes.GetNamedItem("Key").Value), Element)
			End If
		End If

	End Function

	' Purpose : Updates vertical positions of all elements
	Friend Sub fMoveVert(ByVal voElement As Element, ByVal vnNewPos As Short)

		Dim vnOldPos As Integer
		Dim voElem As Element
		Dim vnTempOrder As Short
		Dim voNewElemInPos As System.Xml.XmlNode
		Dim vbPosIsChanged As Boolean

		' Walks from the element toward the new position, swapping Order with each neighbour whose
		' position lies in the way, so the Order follows the new place. Neighbours shift by one
		' position only when another element already holds the target position; otherwise only the
		' orders change.
		vnOldPos = voElement.VerticalPosition
		If vnOldPos = vnNewPos Then Exit Sub
		voNewElemInPos = moXML.SelectSingleNode("ELEMENT[@VertPos='" & vnNewPos & "']")
		If Not voNewElemInPos Is Nothing Then vbPosIsChanged = True
		If vnNewPos > vnOldPos Then

			' Step forwards from this position

			Do
				voElem = voElement.NextElement
				If voElem Is Nothing Then Exit Do
				' Example: A at 0, B at 1, C at 2, moving A to 2: B and C each swap Order with A
				' and step back one, leaving B at 0, C at 1 and A at 2.
				If voElem.VerticalPosition <= vnNewPos Then
					vnTempOrder = CShort(voElement.fOrder)
					voElement.fOrder = voElem.fOrder
					voElem.fOrder = vnTempOrder
					If vbPosIsChanged = True Then
						voElem.fVertPosNoCheck = voElem.VerticalPosition - 1
					End If
				Else
					' We have gone far enough
					Exit Do
				End If
			Loop

		Else

			' Step back from this position

			Do
				voElem = voElement.PreviousElement
				If voElem Is Nothing Then Exit Do
				' Mirror of the forward case: neighbours at or beyond the new position swap Order
				' with the element and, if the target was taken, move down one.
				If voElem.VerticalPosition >= vnNewPos Then
					vnTempOrder = CShort(voElement.fOrder)
					voElement.fOrder = voElem.fOrder
					voElem.fOrder = vnTempOrder
					If vbPosIsChanged = True Then
						voElem.fVertPosNoCheck = voElem.VerticalPosition + 1
					End If
				Else
					' We have moved back far enough
					Exit Do
				End If
			Loop

		End If

		voElement.fVertPosNoCheck = vnNewPos

	End Sub

	''' <summary>
	''' Same Order lookup as Item with a numeric key; returns Nothing when no element has that
	''' Order.
	''' </summary>
	Friend Function fGetElementFromOrder(ByVal vnCurrentOrder As Short) As Element
		Dim voNode As System.Xml.XmlNode
		voNode = moXML.SelectSingleNode("ELEMENT[@Order = '" & CStr(vnCurrentOrder) & "']")
		If voNode Is Nothing Then Exit Function
		fGetElementFromOrder = CType(mcolElements.Item(voNode.Attributes.GetNamedItem("Key").Value), Element)
	End Function

	''' <summary>
	''' Generates every element in Order sequence after checking that the document has an output
	''' map. With vbDoPercentEvents the document gets a percentage after each element, such as 25,
	''' 50, 75 and 100 for four elements.
	''' </summary>
	Friend Sub fGenerate(ByVal voGenRes As GenerateResult, Optional ByVal vbDoPercentEvents As Boolean = False)

		Dim i As Short
		Dim voElem As Element

		If moParentElement.Document().OutputMap Is Nothing Then
			Err.Raise(-2147221504, , "Output Map not yet specified")
		End If

		For i = 1 To mcolElements.Count()
			voElem = Item(i)
			voElem.fGenerate(voGenRes)
			If vbDoPercentEvents Then
				moParentElement.Document().fOnPercentGenerated(New PercentDoneArgs(CInt(i * 100 / mcolElements.Count)))
			End If
		Next

	End Sub

	''' <summary>
	''' Takes its XML from the sub-element item, raising an error when there is none, then loads the
	''' existing elements.
	''' </summary>
	Friend Sub New(ByVal voParentElement As Element, ByVal voSubElementItem As SubElementsItem)
		MyBase.New()
		moParentElement = voParentElement
		moSubElementsItem = voSubElementItem
		moXML = voSubElementItem.XML
		If moXML Is Nothing Then
			Err.Raise(-2147221504, , "Unable to create Sub Elements - Sub Element data not found")
		End If
		pLoad()
	End Sub

	''' <summary>
	''' Moves this collection onto a new XML node: current elements and their children leave the
	''' Finder, the element collection and custom properties are dropped, the new node is stored on
	''' the sub-element item too, and pLoad rebuilds before Reloaded is raised.
	''' </summary>
	Friend Sub fReload(ByVal voNewXML As System.Xml.XmlNode)
		Dim voFinder As FindObject
		Dim i As Integer
		Dim voElem As Element

		voFinder = Me.Document.Finder()

		For i = 1 To mcolElements.Count
			voElem = CType(mcolElements.Item(i), Element)
			voElem.fRemoveChildrenFromFinder()
			voFinder.fRemove(FindObjectType.fotElement, voElem.Key)
		Next

		voFinder = Nothing

		' Must be Nothing, since pLoad only loads when the collection is unset.
		mcolElements = Nothing
		moXML = voNewXML
		moSubElementsItem.XML = moXML
		moCustom = Nothing

		pLoad()

		RaiseEvent Reloaded(Me, EventArgs.Empty)

	End Sub

	''' <summary>
	''' Builds an Element for each ELEMENT child in XML order, keyed by its Key and registered with
	''' the Finder; loaded elements are initialised with False where new ones use True. Does nothing
	''' once loaded.
	''' </summary>
	Private Sub pLoad()

		Dim i As Short
		Dim voElem As Element
		Dim voXML As System.Xml.XmlNode
		Dim voNode As System.Xml.XmlNodeList

		If mcolElements Is Nothing Then
			' Only load if not loaded yet 
			moCustom = New CustomProperty(modXML.AddSingleNode(moXML, "CUSTOM"))
			mcolElements = New clsCollection
			' Load the existing elements
			voNode = moXML.SelectNodes("ELEMENT")
			For i = 0 To voNode.Count - 1
				voXML = voNode.Item(i)
				voElem = New Element
				voElem.fInitFromElements(voXML, Me, False)
				mcolElements.Add(voElem, voElem.Key)
				moParentElement.Document().Finder().fAdd(FindObjectType.fotElement, voElem.Key, voElem)
			Next
		End If

	End Sub

	Friend Function foXML() As System.Xml.XmlNode
		foXML = moXML
	End Function

	''' <summary>
	''' Drops the cached output links so they are resolved again from XML; with vbClearChildren each
	''' child's cache is cleared too.
	''' </summary>
	Friend Sub fClearCache(ByVal vbClearChildren As Boolean)
		Dim vnCount As Integer
		Dim voElem As Element

		Me.mcolParentElemOutput = New clsCollection
		If vbClearChildren Then
			' Also clear the children's output source variable collections
			For vnCount = 1 To mcolElements.Count()
				voElem = CType(mcolElements.Item(vnCount), Element)
				voElem.fClearCache(False, True, True)
			Next
		End If

	End Sub

	<System.ComponentModel.Description("Returns the Element that this collection belongs to")> Public Function ParentElement() As Element

		ParentElement = moParentElement

	End Function

End Class

''' <summary>
''' Carries only the key, since a deleted element is no longer available from the collection.
''' </summary>
<Description("Provides Element Key information during an event")> Public Class ElementEventArgs
	Inherits EventArgs

	<Description("The Element Key")> Public ElementKey As String

	Public Sub New(ByVal vsElementKey As String)
		ElementKey = vsElementKey
	End Sub

End Class
