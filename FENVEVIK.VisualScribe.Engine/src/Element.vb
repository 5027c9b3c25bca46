' Wraps one project element's XML node, storing its name, key, vertical position and order as
' attributes, and resolving its input, output and property nodes against the ScriptTemplate it is
' based on. Inputs are linked by writing Element, Output, SrcInput and ParentInput attributes
' under INPUTSOURCES, and the InputNode getter reads them back into Node objects. Script
' generation walks an input script's T, TAB, CR, TOKEN and SCRIPT children into a ScriptOutput.
' Tokens are split, resolved to a node or parser by pResolveToken, and handed to that parser.
' Resolved nodes and tokens are cached in several collections, which fClearCache resets for this
' element, its sub-elements and the elements after it. fInitFromElements must run first: it sets
' the XML, the owning collection, the document and the template, then calls pLoad.
Option Compare Text
Imports FENVEVIK.VisualScribe.Engine.Script
Imports System.ComponentModel
Imports System.Xml

<DescriptionAttribute("Represents a single Element in the Project")> _
Public Class Element
	''' <summary>
	''' The Elements collection holding this element and its siblings; NextElement, PreviousElement
	''' and fMoveVert go through it, and fClearCache reaches the container element through its
	''' ParentElement.
	''' </summary>
	Private moElements As Elements
	''' <summary>
	''' Declared WithEvents so the evReplacedWith and BeforeVarDefDelete handlers at the end of the
	''' class follow whichever template is assigned here.
	''' </summary>
	Private WithEvents moScriptTemplate As ScriptTemplate
	''' <summary>
	''' The element's own XML node; every persisted attribute (Name, Key, VertPos, Order,
	''' ScriptTemplate) and child section (INPUTSOURCES, NODES, CUSTOM and the DATAS sections) lives
	''' beneath it.
	''' </summary>
	Private moXML As XmlNode
	Private moDoc As Document
	Private moCustom As CustomProperty
	''' <summary>
	''' One Elements collection per SubElementsItem, keyed by the item's Key; pLoad builds it,
	''' SubElements reads it, and fRemoveChildren replaces it with an empty one.
	''' </summary>
	Private mcolSubElement As Collection
	''' <summary>
	''' Parallel to mcolSubElement and keyed the same way.
	''' </summary>
	Private mcolSubElementNode As Collection
	''' <summary>
	''' The output currently being generated into; it is swapped in before each pGenerate and
	''' restored afterwards, so that GenerateScript calls made by parsers write into the right
	''' target.
	''' </summary>
	Private moCurScriptOutput As ScriptOutput
	''' <summary>
	''' Index of the template input script now being generated; fGenerate and
	''' fGenerateScriptWithOutput save it, change it and restore it around each run.
	''' </summary>
	Private mnCurrentInpScript As Integer

	'Collections to cache temporary values:
	Private mcolResolve As New Collection
	''' <summary>
	''' Result of resolving one token: the text before the first dot goes in Token, the text after
	''' it in sFunction, and either Node or InternalParser (or both) says what handles it.
	''' </summary>
	Private Class clsResolveToken
		Public FullToken As String
		Public Node As Node
		Public sFunction As String
		Public InternalParser As ParserBaseClass
		Public Token As String
		Public Sub New(ByVal vsFullToken As String)
			FullToken = vsFullToken
		End Sub
		''' <summary>
		''' Used to build the separate per-Token entry stored in mcolResolveToken, so other tokens
		''' with the same leading name but a different function reuse the resolved node and parser.
		''' </summary>
		Public Sub New(ByVal vsFullToken As String, ByVal voNode As Node, ByVal vsFunction As String, ByVal voInternalParser As ParserBaseClass, ByRef vsToken As String)
			FullToken = vsFullToken
			Node = voNode
			sFunction = vsFunction
			InternalParser = voInternalParser
			Token = vsToken
		End Sub
	End Class
	''' <summary>
	''' Keyed by the bare Token (the part before the first dot).
	''' </summary>
	Private mcolResolveToken As New Collection ' Collection of Resolved internal tokens to parsers
	''' <summary>
	''' FindNode results, keyed by name &amp; "/" &amp; key; only successful lookups are stored.
	''' </summary>
	Private mcolNode As New Collection ' Collection of resolved node (GUID ref, Node)
	''' <summary>
	''' Prefix for relative tokens that start with "."; pProcessToken sets it while a parser with
	''' parameters is generating and restores it afterwards.
	''' </summary>
	Private msCurToken As String = ""

	''' <summary>
	''' Output and property nodes, keyed "OUT:" &amp; GUID and "PROP:" &amp; property name; the
	''' lookups below test the result for Nothing instead of catching a missing key.
	''' </summary>
	Private mcolCache As New clsCollection
	''' <summary>
	''' Input nodes keyed by input name. They are kept apart from mcolCache so that fClearCache can
	''' keep them when vbClearInputs is False.
	''' </summary>
	Private mcolInpCache As New clsCollection

	Friend Function foXML() As XmlNode
		foXML = moXML
	End Function
	''' <summary>
	''' Assigning the WithEvents field also moves the template event handlers to the new template.
	''' </summary>
	Friend Sub fSetScriptTemplate(ByVal voTemplate As ScriptTemplate)
		moScriptTemplate = voTemplate
	End Sub
	Friend Sub fSetXML(ByVal voXML As XmlNode)
		moXML = voXML
	End Sub
	Friend Sub fSetDoc(ByVal voDoc As Document)
		moDoc = voDoc
	End Sub

	<Description("Fired when the Name of the Element is changed")> Public Event NameChanged(ByVal sender As Object, ByVal e As EventArgs)
	<Description("Raises the NameChanged event.")> Protected Overridable Sub OnNameChanged()
		RaiseEvent NameChanged(Me, EventArgs.Empty)
	End Sub

	<Description("Fired when the value of a particular Property Node has changed")> Public Event PropertyNodeValueChanged(ByVal sender As Object, ByVal e As NodeEventArgs)
	<Description("Raises the PropertyNodeValueChanged event.")> Protected Overridable Sub OnPropertyNodeValueChanged(ByVal e As NodeEventArgs)
		RaiseEvent PropertyNodeValueChanged(Me, e)
	End Sub
	''' <summary>
	''' Lets friend code raise PropertyNodeValueChanged with this element as the sender.
	''' </summary>
	Friend Sub fPropertyNodeValueChanged(ByVal e As NodeEventArgs)
		OnPropertyNodeValueChanged(e)
	End Sub


	<Description("Returns the collection of Elements of which this Element is a member")> _
	Public Function ParentElements() As Elements
		ParentElements = moElements
	End Function

	<Description("Returns the Document that the Element belongs to.")> _
	Public Function [Document]() As Document
		[Document] = moDoc
	End Function

	''' <summary>
	''' Exposes mnCurrentInpScript to callers while generation is under way.
	''' </summary>
	Friend Function fnCurrentInputScript() As Integer
		fnCurrentInputScript = mnCurrentInpScript
	End Function

	<DescriptionAttribute("Returns the Script Template on which this Element is based.")> _
	Public Function Template() As ScriptTemplate
		Template = moScriptTemplate
	End Function

	<DescriptionAttribute("Provides a place for any custom data relating to the Element to be stored.")> _
	Public Function Properties() As CustomProperty
		Properties = moCustom
	End Function

	''' <summary>
	''' Writes Element = parent key, SrcInput = parent input key and ParentInput = "1" on this
	''' input's INPUTSOURCE, which the InputNode getter reads as a link to an input of the parent
	''' element.
	''' </summary>
	<Description("Creates a link between the Input Node of a Parent with the Input Node of this Element (container Elements only)")> _
	Public Sub LinkInputToParent(<Description("The name of the Input of this Element")> vsMyInputName As String, <Description("The name of the Input of the Parent Element")> vsParentInputName As String)
		Dim moMyInput As VarDefinition
		Dim moParentElement As Element
		Dim moParentInput As VarDefinition
		Dim moSource As XmlNode

		' Chek our inputs item we are linking to exists.
		moMyInput = moScriptTemplate.Inputs().Item(vsMyInputName)
		If moMyInput Is Nothing Then
			' Oops
			Err.Raise(vbObjectError, , "Non-existent input '" & vsMyInputName & "'")
		End If

		' Get parent
		moParentElement = ParentElements.ParentElement()
		If moParentElement Is Nothing Then
			Err.Raise(vbObjectError, , "Unable to link to non-existent parent")
		End If
		' Both inputs are looked up by name, but only their Keys are stored; the getter maps them
		' back with ItemFromKey.
		moParentInput = moParentElement.Template().Inputs().Item(vsParentInputName)
		If moParentInput Is Nothing Then
			Err.Raise(vbObjectError + 1, , "Non-existent parent input '" & vsParentInputName & "'")
		End If

		' Obtain our input XML node
		moSource = poInputSource(vsMyInputName)

		modXML.SetAttribute(moSource, "Element", moParentElement.Key)
		modXML.SetAttribute(moSource, "SrcInput", moParentInput.Key)
		modXML.SetAttribute(moSource, "ParentInput", "1")

		' Drops the stale cached node for this input by itself, because the fClearCache call below
		' keeps mcolInpCache (vbClearInputs is False).
		mcolInpCache.Remove(vsMyInputName)

		' Clear the cache
		fClearCache(True, False, True)
	End Sub

	''' <summary>
	''' Default property, so element("Name") returns an input node; the getter relies on this when
	''' it follows a link into the parent element.
	''' </summary>
	<Description("Gets or sets the Input Node corresponding to the specified Node Name")> _
	Default Public Property InputNode(<Description("The name of the Input node")> vsNodeName As String) As Node
		Get
			Dim moInputNode As VarDefinition
			Dim moNode As Node
			Dim moSource As XmlNode
			Dim moSourceElemAttrib As XmlNode
			Dim moSourceElem As Element
			Dim moSourceOutputAttrib As XmlNode
			Dim moSourceInputAttrib As XmlNode
			Dim moSourceInput As VarDefinition
			Dim moOutput As VarDefinition
			Dim moParentInputAttrib As XmlNode
			Dim msParentInput As String

			moInputNode = moScriptTemplate.Inputs().Item(vsNodeName)
			If moInputNode Is Nothing Then
				Throw New ApplicationException("Non-existent input '" & vsNodeName & "'")
			End If

			' We can store this node, as it only changes from a parent when
			' the Element is moved or deleted (clear cache then)
			moNode = mcolInpCache.Item(vsNodeName)
			If moNode Is Nothing Then
				' ParentInput "" means unconnected, "0" means the Output of a sibling element, and
				' "1" means an input of the parent element; if either Element or ParentInput is
				' missing, the node is left unconnected.
				moSource = poInputSource(vsNodeName)
				moSourceElemAttrib = moSource.Attributes.GetNamedItem("Element")
				moParentInputAttrib = moSource.Attributes.GetNamedItem("ParentInput")
				If Not ((moSourceElemAttrib Is Nothing) Or (moParentInputAttrib Is Nothing)) Then
					msParentInput = moParentInputAttrib.Value
					Select Case (msParentInput)
						Case ""
							moNode = New Node(Nothing, Nothing, Nothing, Me, moInputNode)
						Case "0", "1"
							'An link from a parent or ssub element.
							moSourceElem = moDoc.Finder.Item(FindObjectType.fotElement, moSourceElemAttrib.Value)
							If moSourceElem Is Nothing = False Then

								If msParentInput = "0" Then
									'Try and create the output node
									moSourceOutputAttrib = moSource.Attributes.GetNamedItem("Output")
									If moSourceOutputAttrib Is Nothing Then
										Err.Raise(vbObjectError, , "Unable to link output from Element '" & moSourceElem.Name & "' to Input of Element '" & Name & " - Output Node not specified.")
									End If
									' A sibling link is only accepted when both elements sit in
									' the very same Elements collection instance.
									If moSourceElem.ParentElements Is ParentElements() = False Then
										Err.Raise(vbObjectError, , "Unable to link output from Element '" & moSourceElem.Name & "' to Input of Element '" & Name & " - Elements not in same grouping.")
									End If
									moOutput = moSourceElem.Template().Outputs().ItemFromKey(moSourceOutputAttrib.Value)
									' The output is resolved by its GUID through the source
									' element's cached output nodes, so this input shares the Node
									' the source hands out.
									moNode = New Node(moSourceElem.fOutputNodeByGUID(moSourceOutputAttrib.Value), moSourceElem, moOutput, Me, moInputNode)
								Else
									'Then it's an input from a sub-element.
									moSourceInputAttrib = moSource.Attributes.GetNamedItem("SrcInput")
									If moSourceInputAttrib Is Nothing Then
										Err.Raise(vbObjectError, , "Unable to link Input from Element '" & moSourceElem.Name & "' to Input of Element '" & Name & " - Input Node not specified.")
									End If
									' A "1" link must point at the element that contains this one,
									' not at an arbitrary ancestor.
									If moSourceElem Is ParentElements.ParentElement = False Then
										Err.Raise(vbObjectError, , "Unable to link Input from Element '" & moSourceElem.Name & "' to Input of Element '" & Name & " - Element is not the parent Element.")
									End If
									moSourceInput = moSourceElem.Template().Inputs().ItemFromKey(moSourceInputAttrib.Value)
									If moSourceInput Is Nothing Then
										Err.Raise(vbObjectError, , "Unable to link Input from Element '" & moSourceElem.Name & "' to Input of Element '" & Name & " - specified Input Node is not valid.")
									End If
									' Calls the parent's default InputNode property, so a chain of
									' parent links is followed upward one container at a time, and
									' each level caches its own result.
									moNode = New Node(moSourceElem(moSourceInput.Name), moSourceElem, moSourceInput, Me, moInputNode)

								End If
							End If
					End Select
				End If
				' Covers missing attributes, an unknown source element and any ParentInput value
				' other than "", "0" or "1".
				If moNode Is Nothing Then
					moNode = New Node(Nothing, Nothing, Nothing, Me, moInputNode)
				End If
				' Cached even when unconnected; the entry is dropped by LinkInputToParent, by the
				' setter below, or by fClearCache with vbClearInputs.
				mcolInpCache.Add(moNode, vsNodeName)
			End If
			Return moNode
		End Get
		Set(ByVal value As Node)
			Dim moSource As XmlNode

			' First check that our input node is valid:
			If moScriptTemplate.Inputs().Item(vsNodeName) Is Nothing Then
				Err.Raise(vbObjectError, , "Non-existent input '" & vsNodeName & "'")
			End If


			moSource = poInputSource(vsNodeName)

			' Blanking all three attributes makes the getter take the ParentInput "" branch on the
			' next read.
			If value Is Nothing Then
				modXML.SetAttribute(moSource, "Element", "")
				modXML.SetAttribute(moSource, "Output", "")
				modXML.SetAttribute(moSource, "ParentInput", "")
			Else
				' Only siblings can be linked through this setter; links to a parent input go
				' through LinkInputToParent.
				If value.SourceElement().ParentElements Is moElements Then
					' The source must sit strictly above this element: a source at VertPos 3
					' feeding this element at 5 is accepted, but a source at 5 raises.
					If value.SourceElement.VerticalPosition >= VerticalPosition Then
						Err.Raise(vbObjectError + 1, , "Unable to link output from Element '" & value.SourceElement.Name & "' to Input of Element '" & Name & " - Output is lower than the input.")
					End If
					modXML.SetAttribute(moSource, "Element", value.SourceElement().Key)
					' The source output's Key is stored, and the getter resolves it with
					' ItemFromKey and fOutputNodeByGUID.
					modXML.SetAttribute(moSource, "Output", value.SourceVarDef.Key)
					modXML.SetAttribute(moSource, "ParentInput", "0")
				Else
					Err.Raise(vbObjectError, , "Unable to connect Input to a node from a different group")
				End If
			End If

			' Inputs are cleared as well, because the new link replaces the node cached under this
			' input's name.
			fClearCache(True, True, True)
		End Set
	End Property

	<DescriptionAttribute("Gets or sets the Vertical Position of the Element within the applicable Work Area.")> _
	Public Property VerticalPosition() As Integer
		Get
			' If reading VertPos fails, the error is skipped and the Integer default 0 is
			' returned.
			On Error Resume Next ' Prevents GPF getting VertPos for root element
			VerticalPosition = Val(modXML.GetAttribute(moXML, "VertPos"))
		End Get
		Set(ByVal value As Integer)
			Dim mnOldPos As Integer = VerticalPosition
			Dim mnLoop As Integer, moInput As Node, moElem As Element, moPrev As Element

			' Setting the current value does no checks or moves; only the Order write at the end
			' can happen.
			If mnOldPos <> value Then

				' Sanity check - need to ensure that we can't move an Element above any of its
				' Input nodes. If we can, then Script generation could fall over!
				' This is the price that is paid for the efficiency benifits of performing
				' Script generation using recursive parsing.

				For mnLoop = 1 To moScriptTemplate.Inputs.Count

					' Get the associated node:
					moInput = InputNode(moScriptTemplate.Inputs.Item(mnLoop).Name)
					moElem = moInput.SourceElement()

					If moElem Is Nothing = False Then
						If (moElem.ParentElements Is ParentElements) Then
							If moElem.VerticalPosition >= value Then
								Throw New IllegalPositionException("Unable to Move Element - Input nodes cannot be above their source Nodes")
							End If
						End If
					End If
				Next mnLoop

				'Do the same for any Elements below where this element is moving to.
				If moScriptTemplate.Outputs.Count > 0 Then
					'Start the loop by getting the first element after the value position
					moElem = NextElement()
					' Loop through providing we don't get to the end of the elements
					Do Until moElem Is Nothing
						' The walk follows Order from this element onward and stops at the first
						' element whose position is beyond the target. For example, moving from 2
						' to 6 checks the elements at 3 to 6, and any of them fed by this element
						' would end up above its source.
						If moElem.VerticalPosition > value Then
							Exit Do
						End If
						With moElem ' Save type.
							For mnLoop = 1 To .Template.Inputs.Count
								' Check this element's inputs aren't linked to THIS element
								moInput = moElem.InputNode(.Template.Inputs.Item(mnLoop).Name)
								moPrev = moInput.SourceElement()
								'If there is no source, then continue
								If moPrev Is Nothing = False Then
									' Only a sibling input whose source is this very element
									' blocks the move.
									If moPrev Is Me AndAlso moPrev.ParentElements Is ParentElements Then
										Throw New IllegalPositionException("Unable to Move Element - Input nodes cannot be above their source Nodes")
									End If
								End If
							Next
						End With
						moElem = moElem.NextElement()
					Loop
				End If

				' We can now toodle off and move the element
				moElements.fMoveVert(Me, value)
				modXML.SetAttribute(moXML, "VertPos", value)

			Else
				' Writes the current Order back, so the Order attribute is stored even when
				' position 0 is set on an element already at 0.
				If mnOldPos = 0 Then fOrder = fOrder 'Set the Order Property
			End If
		End Set

	End Property

	''' <summary>
	''' Writes VertPos directly, skipping the link checks and fMoveVert, for friend callers that
	''' arrange positions themselves.
	''' </summary>
	Friend WriteOnly Property fVertPosNoCheck() As Integer
		Set(ByVal value As Integer)
			modXML.SetAttribute(moXML, "VertPos", value)
		End Set
	End Property
	''' <summary>
	''' The element's place in its collection's top-to-bottom sequence; NextElement and
	''' PreviousElement look up fOrder + 1 and fOrder - 1.
	''' </summary>
	Friend Property fOrder() As Integer
		Get
			On Error Resume Next ' Prevents GPF getting VertPos for root element
			fOrder = Val(modXML.GetAttribute(moXML, "Order"))
		End Get
		Set(ByVal value As Integer)
			modXML.SetAttribute(moXML, "Order", value)
		End Set
	End Property

	<DescriptionAttribute("Gets or sets the name of the Element")> Public Property Name() As String
		Get
			On Error Resume Next ' Prevents GPF getting name of root element!
			Name = modXML.GetAttribute(moXML, "Name")
		End Get
		Set(ByVal Value As String)
			' Under Option Compare Text this test ignores case, so renaming "total" to "Total"
			' writes nothing and raises no NameChanged event.
			If Value <> Name Then
				fSetNameNoEvent(Value)
				OnNameChanged()
			End If
		End Set
	End Property
	''' <summary>
	''' Writes the Name attribute without raising NameChanged.
	''' </summary>
	Friend Sub fSetNameNoEvent(ByVal Value As String)
		modXML.SetAttribute(moXML, "Name", Value)
	End Sub

	''' <summary>
	''' The Key is what the finder, INPUTSOURCE links and fRemoveChildrenFromFinder use to identify
	''' this element.
	''' </summary>
	<DescriptionAttribute("Returns the GUID that uniquely identifies this Element")> _
	Public ReadOnly Property Key() As String
		Get
			On Error Resume Next ' Prevents GPF getting name of root element!
			Key = modXML.GetAttribute(moXML, "Key")
		End Get
	End Property
	''' <summary>
	''' Finds or creates INPUTSOURCES/INPUTSOURCE with Input equal to the named input's Key; the
	''' lookup is by name but the stored key is the GUID. It returns Nothing for an unknown input,
	''' so callers check the name first.
	''' </summary>
	Private Function poInputSource(ByVal vsNodeKey As String) As XmlNode
		Dim moSources As XmlNode
		Dim moVarDef As VarDefinition
		Dim moOutput As XmlNode

		moSources = modXML.AddSingleNode(moXML, "INPUTSOURCES")
		moVarDef = moScriptTemplate.Inputs().Item(vsNodeKey)
		If Not moVarDef Is Nothing Then
			moOutput = modXML.AddUniqueNode(moSources, "INPUTSOURCE", "Input", moVarDef.Key)
		End If
		poInputSource = moOutput
	End Function

	<Description("Returns the Property Node corresponding to the specified Property Node name")> _
	Public Function PropertyNode(<Description("The Property Node name")> vsPropertyName As String) As Node
		Dim moNode As Node, moVarDef As VarDefinition, moTemplate As TemplateTypeBaseClass
		Dim moParserInfo As ParserBaseClass
		Try
			' We need to find the Property Node nodeet the first time the Node
			' is accessed, because the Node's Data type is defined in the Script
			' Template, which can change before (or during, in the case of the
			' Script Template editor) the call to Generate the Script.
			' e.g. The source element is removed from the project "tree-view" &
			' written to the clipbord and then rewritten back to the project
			' (This can happen in Visual Manga.
			moNode = mcolCache.Item("PROP:" & vsPropertyName)
			' Built on first use and then served from mcolCache until a cache clear or a
			' BeforeVarDefDelete for this property.
			If (moNode Is Nothing) Then

				moVarDef = moScriptTemplate.Properties().Item(vsPropertyName)
				If moVarDef Is Nothing Then
					Err.Raise(vbObjectError, , "The Property '" & vsPropertyName & "' does not exist")
				End If
				moTemplate = moScriptTemplate.fTemplate()
				' Get the parser for this Property Node, and if its type is settable, then set return a 
				' settable node
				moParserInfo = moDoc.Finder.Item(FindObjectType.fotParser, moVarDef.DataType)
				If (moParserInfo Is Nothing = False) AndAlso (TypeOf moParserInfo Is ISetParserValue) Then
					' Property nodes live at NODES/PROPERTY/NODE, keyed by the property name,
					' whereas output nodes are keyed by GUID.
					moNode = New TextSettableNode(modXML.AddUniqueNode(modXML.AddSingleNode(modXML.AddSingleNode(moXML, "NODES"), "PROPERTY"), "NODE", "Key", vsPropertyName), moVarDef, Me)
				Else
					moNode = New Node(modXML.AddUniqueNode(modXML.AddSingleNode(modXML.AddSingleNode(moXML, "NODES"), "PROPERTY"), "NODE", "Key", vsPropertyName), moVarDef, Me)
				End If

				mcolCache.Add(moNode, "PROP:" & vsPropertyName)
			End If
		Catch ex As Exception
			mbInITemplate = False
			Throw ex
		End Try
		Return moNode
	End Function
	Private mbInITemplate As Boolean

	<DescriptionAttribute("Returns an Input Node, Output Node or Property Node of the current Element")> _
	Public Function Node(<Description("The name of the Node")> ByVal vsNodeName As String, <Description("The type of node (Input, Output, Property)")> ByVal vnType As enumVarDefType) As Node
		' Any vnType other than the three cases returns Nothing.
		Select Case vnType
			Case enumVarDefType.vdtInput
				Node = InputNode(vsNodeName)
			Case enumVarDefType.vdtOutput
				Node = OutputNode(vsNodeName)
			Case enumVarDefType.vdtProperty
				Node = PropertyNode(vsNodeName)
		End Select
	End Function

	<Description("Returns the Output Node corresponding to the specified Node name.")> _
	Public Function OutputNode(<Description("The name of the Output Node")> vsNodeName As String) As Node
		Dim moOutput As VarDefinition

		moOutput = moScriptTemplate.Outputs().Item(vsNodeName)
		If moOutput Is Nothing Then
			Err.Raise(vbObjectError, , "Output node '" & vsNodeName & "' not found")
		End If

		' Output nodes are cached and stored by GUID, so the name is turned into the Key first.
		OutputNode = fOutputNodeByGUID(moOutput.Key)
	End Function
	''' <summary>
	''' Builds or reuses the Node at NODES/OUTPUT/NODE whose Key is the GUID; it shares mcolCache
	''' with property nodes, kept apart by the "OUT:" prefix.
	''' </summary>
	Friend Function fOutputNodeByGUID(ByVal vsGUID As String) As Node
		Dim moOutput As Node, moVarDef As VarDefinition
		Dim msName As String
		Try
			' Get the Output Node corresponding to the supplied GUID:
			moOutput = mcolCache.Item("OUT:" & vsGUID)
			If moOutput Is Nothing Then

				moVarDef = moScriptTemplate.Outputs().ItemFromKey(vsGUID)
				If moVarDef Is Nothing Then
					Err.Raise(vbObjectError, , "Output node '" & vsGUID & "' not found")
				End If
				msName = moVarDef.Name
				moOutput = New Node(modXML.AddUniqueNode(modXML.AddSingleNode(modXML.AddSingleNode(moXML, "NODES"), "OUTPUT"), "NODE", "Key", vsGUID), moVarDef, Me)
				mcolCache.Add(moOutput, "OUT:" & vsGUID)
			End If
			fOutputNodeByGUID = moOutput
		Catch ex As Exception
			mbInITemplate = False
			Throw ex
		End Try

	End Function

	<Description("Returns an XML Node in which data can be stored relating to the specified Input Node")> _
	Public Function InputNodeData(<Description("The Input Node Index or Name")> ByVal vvNodeKey As Object) As XmlNode
		Dim moVarDef As VarDefinition, moData As XmlNode, moRootData As XmlNode
		Dim moNodeData As XmlNode

		moVarDef = moScriptTemplate.Inputs.Item(vvNodeKey)


		If moVarDef Is Nothing Then
			Throw New NullReferenceException("Input '" & vvNodeKey & "' not found")
		Else
			' Creates INPUTDATAS/INPUTDATA[Key]/DATA on first access and returns the same DATA
			' node afterwards.
			moRootData = modXML.AddSingleNode(moXML, "INPUTDATAS")
			moData = modXML.AddUniqueNode(moRootData, "INPUTDATA", "Key", moVarDef.Key)
			moNodeData = modXML.AddSingleNode(moData, "DATA")
		End If

		Return moNodeData
	End Function

	<Description("Returns an XML Node against which can stored data relating to the specified Output Node")> _
	Public Function OutputNodeData(<Description("The Output Node Index or Name")> ByVal vvNodeKey As Object) As XmlNode
		Dim moVarDef As VarDefinition, moData As XmlNode, moRootData As XmlNode
		Dim moNodeData As XmlNode

		moVarDef = moScriptTemplate.Outputs.Item(vvNodeKey)
		If moVarDef Is Nothing Then
			Err.Raise(vbObjectError, , "Output '" & vvNodeKey & "' not found")
		Else
			' Same layout as input data, under OUTPUTDATAS/OUTPUTDATA.
			moRootData = modXML.AddSingleNode(moXML, "OUTPUTDATAS")
			moData = modXML.AddUniqueNode(moRootData, "OUTPUTDATA", "Key", moVarDef.Key)
			moNodeData = modXML.AddSingleNode(moData, "DATA")
		End If
		Return moNodeData
	End Function

	<Description("Returns an XML Node against which can stored data relating to the specified Property Node")> _
	Public Function PropertyNodeData(<Description("The Property Node Index or Name")> ByVal vvNodeNameOrNum As Object) As XmlNode
		Dim moVarDef As VarDefinition, moData As XmlNode, moRootData As XmlNode
		Dim moNodeData As XmlNode

		moVarDef = moScriptTemplate.Properties.Item(vvNodeNameOrNum)
		If moVarDef Is Nothing Then
			Throw New ApplicationException("Property '" & vvNodeNameOrNum & "' not found")
		Else
			' Property data sits under the PROPERTYDATAS node that foPropertyRoot creates on
			' demand.
			moRootData = foPropertyRoot()
			moData = modXML.AddUniqueNode(moRootData, "PROPERTYDATA", "Key", moVarDef.Key)
			moNodeData = modXML.AddSingleNode(moData, "DATA")
		End If
		Return moNodeData
	End Function

	Friend Function foRoot() As XmlNode
		foRoot = moXML
	End Function

	Friend Function foPropertyRoot() As XmlNode
		Dim moRootData As XmlNode
		moRootData = modXML.AddSingleNode(moXML, "PROPERTYDATAS")
		Return moRootData
	End Function

	<Description("Returns a set of Sub Elements (container Elements only)")> _
	Public Function SubElements(<Description("A key that defines which set of Sub Elements to return. The default returns the 'current' sub elements, as defined by the Script Template Type.")> Optional ByVal vsSubElementKey As String = "") As Elements
		Dim mbCurrentElementsExists As Boolean = False, mcolSubElems As Collection, moNode As XmlNode
		Dim moElements As Elements, moSubItm As SubElementsItem
		Dim moTemplate As TemplateTypeBaseClass

		' Find the Upper or Lower Elements collection
		' For a container Element
		moTemplate = moScriptTemplate.fTemplate()
		' The template type decides which sub-element sets exist and which of them is Current.
		mcolSubElems = moTemplate.SubElementsList(Me)
		If mcolSubElems Is Nothing Then
			Err.Raise(vbObjectError, , "Unable to retrieve Sub Elements information")
		End If

		For Each moSubItm In mcolSubElems
			' Bug-Fix: Lesser Scribe Compatability Stuff: vsSubElementKey asserts Sub Element collection
			If (vsSubElementKey = "" And moSubItm.Current) Or (vsSubElementKey <> "" And moSubItm.Key = vsSubElementKey) Then
				mbCurrentElementsExists = True
				Exit For
			End If
		Next
		moTemplate = Nothing

		If mbCurrentElementsExists Then
			Try
				' A VB Collection throws on a missing key, so the Catch builds the missing
				' Elements collection and registers it under the item's Key.
				moElements = mcolSubElement.Item(moSubItm.Key)
			Catch
				If moElements Is Nothing Then
					moElements = New Elements(Me, moSubItm)
					mcolSubElement.Add(moElements, moSubItm.Key)
					mcolSubElementNode.Add(moNode, moSubItm.Key)
				End If
			End Try
		End If
		SubElements = moElements
	End Function

	Private Function poCreateOutput(ByVal voParentOutput As ScriptOutput, ByVal vbUseExistingOutputTarget As Boolean, ByVal vbUseDirect As Boolean) As ScriptOutput
		Dim moOut As ScriptOutput, moRoot As XmlNode
		Dim moDocument As XmlDocument

		' With an existing target, the new output has no root of its own and chains to
		' voParentOutput; otherwise it gets a fresh XmlDocument whose SCRIPT root keeps
		' whitespace.
		If vbUseExistingOutputTarget Then
			If vbUseDirect Then
				' The parent is cast to ScriptOutputDirect, so this branch expects a direct
				' parent.
				moOut = New ScriptOutputDirect(moDoc, Nothing, CType(voParentOutput, ScriptOutputDirect), Nothing)
			Else
				moOut = New ScriptOutput(moDoc, Nothing, voParentOutput, Nothing)
			End If

		Else
			'Create a new XML data file to contain the Output Script
			moDocument = New XmlDocument

			moDocument.PreserveWhitespace = True
			moRoot = moDocument.CreateElement("SCRIPT")
			moDocument.AppendChild(moRoot)

			' We want to preserve white space with our script data
			moDocument.PreserveWhitespace = True

			If vbUseDirect Then
				moOut = New ScriptOutputDirect(moDoc, moRoot, CType(voParentOutput, ScriptOutputDirect), Nothing)
			Else
				moOut = New ScriptOutput(moDoc, moRoot, voParentOutput, Nothing)
			End If
		End If
		Return moOut
	End Function

	''' <summary>
	''' Generates template input script vnInputScript into voScriptOutput, with mnCurrentInpScript
	''' pointing at that script only for the duration; the Finally restores it on success and on
	''' failure.
	''' </summary>
	Friend Sub fGenerateScriptWithOutput(ByVal vnInputScript As Integer, ByVal voScriptOutput As ScriptOutput)
		Dim mnOldCurRecGrp As Integer
		mnOldCurRecGrp = mnCurrentInpScript
		mnCurrentInpScript = vnInputScript
		Try
			poGenerateNewScriptOutput(Template.Script(vnInputScript), voScriptOutput, True)
		Catch ex As Exception
			Throw ex
		Finally
			mnCurrentInpScript = mnOldCurRecGrp
		End Try
	End Sub

	<Description("Generates the specified Input Script in the context of this Element to the current Output Script.")> _
	Public Sub GenerateScript(<Description("The Input Script from which to generate.")> ByVal voScript As XmlNode)
		' Only meaningful while generation is under way, when moCurScriptOutput has been set, as
		' for parsers called from pProcessToken.
		If moCurScriptOutput Is Nothing = True Then
			Throw New NoOutputScriptException("Internal Error: Current Output Script not set")
		End If

		poGenerateNewScriptOutput(voScript, moCurScriptOutput, True)

	End Sub

	Private Function poGenerateNewScriptOutput(ByVal voScript As XmlNode, ByVal voScriptOutput As ScriptOutput, ByVal vbUseExistingOutputTarget As Boolean) As ScriptOutput
		Dim moNewScript As ScriptOutput, moOut As ScriptOutput

		Dim mbCreate As Boolean = False
		' With an existing target, a wrapping output is needed only when voScript is not inside
		' the target's root script; a fragment of the script already being written goes straight
		' into that output.
		If vbUseExistingOutputTarget Then
			mbCreate = Not modXML.IsParentOf(voScriptOutput.foRootScript(), voScript)
		Else
			mbCreate = True
		End If

		' A ScriptOutputDirect is not wrapped in a new output, except by a test script, which
		' always gets a fresh output of its own.
		If mbCreate And (Not vbUseExistingOutputTarget Or Not TypeOf voScriptOutput Is ScriptOutputDirect) Then
			moOut = poCreateOutput(voScriptOutput, vbUseExistingOutputTarget, False)
		Else
			moOut = voScriptOutput
		End If

		moNewScript = moOut


		Dim moOldOut As ScriptOutput
		' moCurScriptOutput is swapped so that nested GenerateScript calls inside pGenerate write
		' into the new output, and is restored straight afterwards.
		moOldOut = moCurScriptOutput
		moCurScriptOutput = moNewScript
		pGenerate(voScript, moNewScript)
		moCurScriptOutput = moOldOut
		' An error recorded on the inner output is copied to the enclosing output, so the outer
		' pGenerate loop stops on it.
		If Not moNewScript.fScriptError Is Nothing Then
			' We need to reflect this error in the current output script.
			If Not moOldOut Is Nothing Then
				moOldOut.ScriptError(moNewScript.fScriptError.ErrorString)
			End If
		End If
		' A wrapper created here is detached from its parent once generation has finished with it.
		If Not moNewScript Is voScriptOutput Then
			moNewScript.fClearParent()
		End If
		Return moNewScript
	End Function

	<Description("Generates the specified Input Script and returns the Result directly.")> _
	Public Function GenerateTestScript(<Description("The Input Script to be generated.")> ByVal voScript As XmlNode) As ScriptResult
		Dim moNewScript As ScriptOutput


		moNewScript = poGenerateNewScriptOutput(voScript, moCurScriptOutput, False)

		Return New ScriptResult(moNewScript)
	End Function

	Friend Sub fGenerate(ByVal voResult As GenerateResult)
		Dim lnOutputLoop As Short, lsIncludeRecGrps As String, lnRecGrpLoop As Short
		Dim mnCurrentInput As Integer, moTargetScript As ScriptOutput, moOutputScript As ScriptOutput
		Dim mex As Exception, [me] As Exception


		With voResult
			' Outputs whose script or target cannot be obtained are skipped without error.
			For lnOutputLoop = 1 To .fOutputMap.Outputs

				'Get the target script so as to prevent generation if target isn't available
				moOutputScript = Nothing
				Try
					moOutputScript = .Script(lnOutputLoop).foScriptOutput()
				Catch
				End Try

				If Not moOutputScript Is Nothing Then

					'Get list of input script recs that are associated with an output script
					lsIncludeRecGrps = .fOutputMap.OutputItems(lnOutputLoop)

					Dim ma() As String
					ma = Split(lsIncludeRecGrps, "+")
					If UBound(ma) < 0 Then
						Err.Raise(vbObjectError, , "Output Script '" &
								.fOutputMap.OutputName(lnOutputLoop) &
								"' has no input scripts assigned to it")
					End If
					For lnRecGrpLoop = LBound(ma) To UBound(ma)
						' An empty entry, such as the middle one in "1++3", means the mapping is
						' malformed.
						If ma(lnRecGrpLoop) = "" Then
							Err.Raise(vbObjectError, , "The Mapping for Output Script '" & .fOutputMap.OutputName(lnOutputLoop) & "' is not correctly defined")
						End If

						' Backup the current working input script record
						mnCurrentInput = mnCurrentInpScript
						' Val turns the entry into the script index; a non-numeric entry gives 0.
						mnCurrentInpScript = Val(ma(lnRecGrpLoop))

						' Get the appropriate output script
						Try
							' Each input script has its own target within the output, found by
							' output number and input script number.
							moTargetScript = .fGetInputScript(lnOutputLoop, mnCurrentInpScript).foScriptOutput()
						Catch mex
							Err.Raise(vbObjectError, , "Output script Target not found")
						End Try

						' mnCurrentInpScript is restored on both the failure path and the normal
						' path.
						Try
							pGenerateAndHandle(moScriptTemplate.Script(mnCurrentInpScript), moTargetScript)
						Catch [me]
							mnCurrentInpScript = mnCurrentInput
							Throw [me]
						End Try

						' Restore the current working input script record
						mnCurrentInpScript = mnCurrentInput

					Next lnRecGrpLoop
				End If
			Next lnOutputLoop
		End With
	End Sub

	''' <summary>
	''' Like the core of poGenerateNewScriptOutput, but with a fixed target and no wrapper: it swaps
	''' the current output, generates, and copies any recorded error to the previous output.
	''' </summary>
	Private Sub pGenerateAndHandle(ByVal voScript As XmlNode, ByVal voOut As ScriptOutput)
		Dim moOld As ScriptOutput

		moOld = moCurScriptOutput
		moCurScriptOutput = voOut
		pGenerate(voScript, voOut)
		moCurScriptOutput = moOld
		If Not voOut.fScriptError Is Nothing Then
			' We need to reflect this error in the current output script.
			If Not moOld Is Nothing Then
				moOld.ScriptError(voOut.fScriptError.ErrorString)
			End If
		End If

	End Sub

	Private Sub pGenerate(ByVal voInputScript As XmlNode, ByVal voOut As ScriptOutput)
		Dim loScriptRoot As XmlNode
		Dim loInputNodes As XmlNodeList, loInputNode As XmlNode
		Dim loTmp As XmlNode, lsNodeType As String
		Dim loOldRecGroup As Element
		Dim loToken As XmlNode

		' The document's generating context is set to this element and put back in the Finally, so
		' nested generation for other elements restores the caller's context.
		loOldRecGroup = moDoc.foCurrentGeneratingContext
		Try
			'this ensures corrrect funciton of new engine code
			'while still allowing for out-of-context work with C++ API.
			moDoc.foCurrentGeneratingContext = Me

			loScriptRoot = voOut.foRootScript()
			' Save as root script (so downlines go to bottom!)
			voOut.fSetRootInpScript(Me, voInputScript, False)

			'Select node directly below node (could be SCRIPT, TAB, CR, TOKEN)
			loInputNodes = voInputScript.SelectNodes("T | TAB | CR | TOKEN | SCRIPT")

			For Each loInputNode In loInputNodes

				voOut.fCurrentParsing(loInputNode)

				' If Document's generation cancelled flag set, then
				' Stop Script generation and clear the Script
				If moDoc.fbGenerationCancelled Then
					Throw New ApplicationException("Script Generation cancelled by the user")
				End If

				Select Case (loInputNode.Name)

					Case "SCRIPT"
						pGenerate(loInputNode, voOut)

					Case "TOKEN"
						loToken = loInputNode.Attributes.GetNamedItem("Name")
						' A TOKEN with no Name attribute is passed on as the token "?????" and
						' goes through normal token processing.
						If loToken Is Nothing Then
							lsNodeType = "?????"
						Else
							lsNodeType = loToken.Value
						End If

						' Matching follows Option Compare Text, so "warning" and "Warning" are
						' treated as WARNING.
						Select Case lsNodeType
							Case "_COMMENT"
								' Do nothing with comments
							Case "WARNING"
								pProcessWarning(loInputNode, voOut)
							Case "RAISEERROR"
								pProcessError(loInputNode, voOut)
							Case Else
								pProcessToken(lsNodeType, loInputNode, voOut)
						End Select

					Case "CR"
						voOut.ScriptWrite(vbNewLine)

					Case "T"
						' The optional spc attribute gives a count of leading spaces: spc="4"
						' writes four spaces before the element's text.
						loTmp = loInputNode.Attributes.GetNamedItem("spc")
						If Not loTmp Is Nothing Then
							voOut.ScriptWrite(New String(" "c, Val(loTmp.Value)))
						End If
						voOut.ScriptWrite(loInputNode.InnerText)

					Case "TAB"
						voOut.ScriptWrite(vbTab)

				End Select
				' Any error recorded on the output, for example by RAISEERROR or by a parser,
				' stops the loop at this child.
				If Not voOut.fScriptError Is Nothing Then
					Err.Raise(vbObjectError, , voOut.fScriptError.ErrorString)
				End If
			Next

			' Restore the current root script (so downlines go to bottom!)
			voOut.fSetRootInpScript(Me, loScriptRoot, True)
		Catch ex As Exception
			' The first failure is recorded on the output as a script error and swallowed here.
			' Once an error is recorded, any later exception is rethrown, including the one an
			' enclosing level raises at its own error check above.
			If voOut.fScriptError Is Nothing Then
				voOut.ScriptError(ex.Message)
			Else
				Throw ex
			End If
		Finally
			moDoc.foCurrentGeneratingContext = loOldRecGroup
		End Try
	End Sub

	''' <summary>
	''' The single SCRIPT parameter is generated as a separate test script, and its text becomes a
	''' warning; if that text cannot be generated, no warning is issued.
	''' </summary>
	Private Sub pProcessWarning(ByVal voNode As XmlNode, ByVal voOut As ScriptOutput)
		'<TOKEN Name="WARNING">
		'  <SCRIPT>
		'     <T>Warning Text</T>
		'  </SCRIPT>
		' </TOKEN>

		Dim mcolParams As Collection, moWarning As ScriptResult
		Dim moNode As XmlNode

		' Indentation is undone on both the failure path and the normal path.
		voOut.fIndentScript()

		Try
			mcolParams = pcolGetParameters(voNode)
			If mcolParams.Count <> 1 Then
				Err.Raise(vbObjectError, , "Warnings require a single Warning Message")
			End If
			moNode = mcolParams.Item(1)
			moWarning = GenerateTestScript(moNode)
			' Do we want to warn if it can't be created?????
			If moWarning.ScriptError() Is Nothing Then
				voOut.Warning(moWarning.Script)
			End If
		Catch ex As Exception
			voOut.fUnIndentScript()
			Throw ex
		End Try

		voOut.fUnIndentScript()

	End Sub

	''' <summary>
	''' The generated message is recorded as a script error on voOut, which makes pGenerate stop at
	''' its error check after this token.
	''' </summary>
	Private Sub pProcessError(ByVal voNode As XmlNode, ByVal voOut As ScriptOutput)
		Dim mcolParams As Collection, moError As ScriptResult
		Dim moNode As XmlNode

		' TOKEN Name="RAISEERROR">
		'    <SCRIPT>
		'      <T>ERror Text</T>
		'    </SCRIPT>
		'  </TOKEN>

		voOut.fIndentScript()

		Try
			mcolParams = pcolGetParameters(voNode)
			If mcolParams.Count <> 1 Then
				voOut.ScriptError("Error raised (Error message not provided)")
			End If

			moNode = mcolParams.Item(1)
			moError = GenerateTestScript(moNode)

			' Do we want to warn if it can't be created?????
			If moError.ScriptError() Is Nothing Then
				voOut.ScriptError(moError.Script)
			Else
				' If the message itself fails to generate, a fallback error text still gets
				' recorded, quoting the inner error.
				voOut.ScriptError("Error raised (Unable to determine error message: " & moError.ScriptError().ErrorString & ")")
			End If

		Catch ex As Exception
			voOut.fUnIndentScript()
			Throw ex
		End Try

		voOut.fUnIndentScript()
	End Sub

	Private Sub pProcessToken(ByVal vsFullToken As String, ByVal voTokenNode As XmlNode, ByVal voOutput As ScriptOutput)
		Dim moVarDef As VarDefinition
		Dim mbNodeFunc As Boolean, mcolParams As Collection
		Dim moResolved As clsResolveToken, msOldCurToken As String

		msOldCurToken = msCurToken

		mbNodeFunc = False

		' A relative token is prefixed with the enclosing token: with msCurToken "Total", ".NAME"
		' becomes "Total.NAME".
		If vsFullToken.StartsWith(".") Then
			vsFullToken = (msCurToken & vsFullToken)
		End If

		moResolved = pResolveToken(vsFullToken)

		With moResolved

			' A token needs a node, a parser or both; with neither it raises "not found".
			If (.Node Is Nothing) And (.InternalParser Is Nothing) Then
				Err.Raise(vbObjectError, , "Token '" & .Token & "' not found")
			End If

			' The NODE.* functions are answered here without a parser; the Select below compares
			' without regard to case because of Option Compare Text.
			If .sFunction.ToUpper().StartsWith("NODE.") Then
				' Internal Node function:
				'   NODE.DESCRIPTION, NODE.DATATYPE, NODE.ISCONNECTED, NODE.NAME, NODE.SOURCE.*
				mbNodeFunc = True
				Select Case .sFunction
					Case "NODE.DATATYPE", "NODE.DESCRIPTION", "NODE.ISCONNECTED", "NODE.NAME", "NODE.SOURCE.NAME", "NODE.SOURCE.DATATYPE", "NODE.SOURCE.DESCRIPTION"
						' If the token resolved to a parser, NODE.* functions are rejected.
						If .InternalParser Is Nothing Then
							'Is a node function.
							Select Case .sFunction
								Case "NODE.DATATYPE"
									If .Node.DataType = "" Then
										voOutput.ScriptWrite("** Unknown **")
										voOutput.Warning("Data Type not set for Node '" & .Node.NodeOfVarDef().Name & "'")
									Else
										voOutput.ScriptWrite(.Node.foParser(.Node.DataType()).DisplayName)
									End If
								Case "NODE.NAME"
									voOutput.ScriptWrite(.Node.NodeOfVarDef().Name)
								Case "NODE.DESCRIPTION"
									voOutput.ScriptWrite(.Node.NodeOfVarDef().Description)
								Case "NODE.ISCONNECTED"
									' Writes the Boolean result of the test, True when the input
									' has a source.
									voOutput.ScriptWrite(.Node.SourceVarDef Is Nothing = False)
								Case "NODE.SOURCE.NAME", "NODE.SOURCE.DATATYPE", "NODE.SOURCE.DESCRIPTION"
									'Is a node function - NODE.SOURCE functions should be applied to Input nodes.
									If .Node.NodeOfVarDef.DefType = enumVarDefType.vdtInput Then
										If .Node.SourceVarDef Is Nothing Then
											Throw New ApplicationException("Source Node is not available because the Input Node '" & .Node.NodeOfVarDef().Name & "' is not connected")
										Else
											Select Case .sFunction
												Case "NODE.SOURCE.NAME"
													voOutput.ScriptWrite(.Node.SourceVarDef().Name)
												Case "NODE.SOURCE.DATATYPE"
													If .Node.DataType = "" Then
														voOutput.ScriptWrite("** Unknown **")
														voOutput.Warning("Data Type not set for Node '" & .Node.SourceVarDef().Name & "' in Element '" & .Node.SourceElement.Name & "'")
													Else
														voOutput.ScriptWrite(.Node.foParser(.Node.SourceVarDef().DataType).DisplayName)
													End If
												Case "NODE.SOURCE.DESCRIPTION"
													voOutput.ScriptWrite(.Node.SourceVarDef().Description)
												Case Else
													'Unknown function error
													mbNodeFunc = False
											End Select
										End If
									Else
										Throw New ApplicationException("'" & .sFunction & "' is only valid for Input Nodes")
									End If
								Case Else
									'Unknown function error
									mbNodeFunc = False
							End Select
						Else
							Err.Raise(vbObjectError, , "'" & .sFunction & "' cannot be used with '" & .Token & "' function")
						End If
					Case Else
						'Unknown function error
						mbNodeFunc = False
				End Select
			End If
			' Every other function goes to a parser: the token's own parser, or the one for the
			' node's data type.
			If Not mbNodeFunc Then
				' Not an internal function, so use the Internal parser or get one and implement
				If .InternalParser Is Nothing Then
					Dim msDataType As String
					msDataType = .Node.DataType
					If msDataType = "" Then
						Err.Raise(vbObjectError, , "Unable to Parse token " & .Token & " - Data type not set")
					End If
					' The parser is stored on the cached clsResolveToken, so later uses of the
					' same full token text reuse it without another lookup.
					.InternalParser = .Node.foParser(msDataType)
					If .InternalParser Is Nothing Then
						Err.Raise(vbObjectError, , "Unable to Parse token " & .Token & " - Data type not set")
					End If
				End If

				If .Node Is Nothing = False Then
					' The parser receives the node's source VarDefinition, which is Nothing for an
					' unconnected input.
					moVarDef = .Node.SourceVarDef()
				End If

				' Get the parameters corresponding to the current token (if any)
				mcolParams = pcolGetParameters(voTokenNode)

				voOutput.fIndentScript()

				If mcolParams.Count > 0 Then

					Dim msDelim As String
					' When the token has parameters, the parser's delimiter sets the prefix for
					' relative tokens inside them. With delimiter ".", msCurToken becomes just
					' "Total", because relative tokens already begin with "."; for example, ".Y"
					' later becomes "Total.Y".
					msDelim = moDoc.fsParentToken(.InternalParser, .sFunction)

					If msDelim <> "" Then
						msCurToken = .Token & IIf(msDelim = ".", "", msDelim)
					End If

				End If

				' msCurToken and the indent are restored whether Generate succeeds or throws.
				Try
					.InternalParser.Generate(Me, moVarDef, .sFunction, mcolParams, voOutput)
				Catch ex As Exception
					msCurToken = msOldCurToken
					voOutput.fUnIndentScript()
					Throw ex
				End Try

				msCurToken = msOldCurToken
				voOutput.fUnIndentScript()

			End If
		End With

	End Sub

	''' <summary>
	''' Collects the node's direct SCRIPT children in document order, into a 1-based Collection.
	''' </summary>
	Private Function pcolGetParameters(ByVal voNode As XmlNode) As Collection
		Dim mcol As New Collection, moSNode As XmlNode

		For Each moSNode In voNode.SelectNodes("SCRIPT")
			mcol.Add(moSNode)
		Next

		pcolGetParameters = mcol
	End Function

	<Description("Returns a collection of all Nodes within the scope of the current Element.")> Public Function GetAllNodesInScope(<Description("If specified, indicates a Node NOT to be added in the collection.")> Optional ByVal voIgnoreNode As VarDefinition = Nothing) As Collection
		GetAllNodesInScope = NameResolver.GetAllNodesInScope(Me, voIgnoreNode)
	End Function

	<Description("Returns an object that represents an Input, Output or Property Node found within the context of this Element.")> Public Function FindNode(<Description("The Name of the Node to find.")> Optional ByVal vsNodeName As String = "", <Description("The GUID key of the Node to find.")> Optional ByVal vsNodeKey As String = "", <Description("When true, searches for any Node that may override the Node found by GUID if the Node is has the same name.")> Optional ByVal vbAllowNamedOverride As Boolean = True, <Description("When set, will deliberately overlook this node when searching.")> Optional ByVal voIgnoreNode As Node = Nothing) As NameResolver
		Dim moRes As NameResolver
		' This function is used for just returning the first node found 
		' (no hidden nodes), so we will cache the result
		Try
			' A VB Collection throws on a missing key, so a cache miss falls into the Catch. The
			' key joins name and key, e.g. "Total/" for a name-only search.
			moRes = CType(mcolNode(vsNodeName & "/" & vsNodeKey), NameResolver)
			FindNode = moRes
		Catch
			moRes = New NameResolver(Me, vsNodeName, vsNodeKey, True, voIgnoreNode)
			' Only successful searches are cached. A failed search with a recorded exception
			' throws it; otherwise the unfound resolver is returned, uncached.
			If moRes.fbFind Then
				mcolNode.Add(moRes, vsNodeName & "/" & vsNodeKey)
				FindNode = moRes
			Else
				If Not moRes.fException Is Nothing Then
					Throw moRes.fException
				End If
				FindNode = moRes
			End If
		End Try
	End Function

	Private Function pResolveToken(ByVal vsFullToken As String) As clsResolveToken
		Dim moResolved As clsResolveToken, mnPos As Integer, moTemplate As ScriptTemplate
		Dim moNode As NameResolver, mcrit As clsResolveToken, moParser As ParserBaseClass

		' A cache hit on the full token text skips all the work below; a miss throws and falls
		' into the Catch.
		Try
			moResolved = CType(mcolResolve.Item(vsFullToken), clsResolveToken)
		Catch
			' The token is split at the first dot. For "Total.NODE.NAME", InStr gives 6, so Token
			' is "Total" and sFunction is "NODE.NAME"; a token without a dot gets an empty
			' function.
			mnPos = InStr(vsFullToken, ".")
			moResolved = New clsResolveToken(vsFullToken)

			With moResolved

				If mnPos > 0 Then
					.Token = vsFullToken.Substring(0, mnPos - 1)
					.sFunction = vsFullToken.Substring(mnPos)
				Else
					.Token = vsFullToken
					.sFunction = ""
				End If

				Try
					' Try and resolve the first token into a node
					mcrit = CType(mcolResolveToken.Item(.Token), clsResolveToken)
					.InternalParser = mcrit.InternalParser
					.Node = mcrit.Node
				Catch
					' The order of resolution is the built-in IF and ME parsers first, then a
					' required parent template with that name, then a node found by FindNode.
					Select Case .Token
						Case "IF", "ME"
							.InternalParser = moDoc.foGetBuiltInParser(.Token)
						Case Else
							' Search for required template by name
							moTemplate = moScriptTemplate.RequiredItems().ParentTemplates().Item(.Token)
							If moTemplate Is Nothing = False Then
								moParser = New RequiredTemplateParser
								moParser.InitFromValues(New RequiredTemplateParserInfo(Me, moTemplate))
								.InternalParser = moParser
							End If
					End Select
					If .InternalParser Is Nothing Then
						' Could use this as a cache in the future:
						moNode = FindNode(.Token, "")
						If moNode Is Nothing = False Then
							.Node = moNode.oNode
						End If
					End If
					' Collection.Add throws on a duplicate key, and that error is ignored so that
					' the existing entry stays.
					Try
						mcolResolveToken.Add(New clsResolveToken(vsFullToken, .Node, .sFunction, .InternalParser, .Token), .Token)
					Catch
					End Try
				End Try
			End With

			Try
				mcolResolve.Add(moResolved, vsFullToken)
			Catch
			End Try

		End Try
		Return moResolved
	End Function

	<Description("Returns the Next Element in the top-to-bottom order of Elements in the current scope.")> Public Function NextElement() As Element
		' Any error, such as moElements being Nothing, is skipped, and the function then returns
		' Nothing.
		On Error Resume Next ' Will create GPF otherwise
		NextElement = moElements.fGetElementFromOrder(fOrder + 1)
	End Function

	<Description("Returns the Previous Element in the top-to-bottom order of Elements in the current scope.")> Public Function PreviousElement() As Element
		On Error Resume Next ' Will create GPF otherwise
		PreviousElement = moElements.fGetElementFromOrder(fOrder - 1)
	End Function

	Friend Sub fInitFromElements(ByVal voElement As XmlNode, ByVal voElements As Elements, ByVal vbAutoCreateProjectProperties As Boolean)

		moXML = voElement
		moElements = voElements
		moDoc = voElements.Document

		' Get the appropriate Script Template
		Dim msTemplate As String, moTemplate As ScriptTemplate

		' The element's XML must carry a ScriptTemplate attribute, which is looked up in the
		' document's finder.
		msTemplate = moXML.Attributes.GetNamedItem("ScriptTemplate").Value

		' Get the Script Template:
		moTemplate = moDoc.Finder.Item(FindObjectType.fotScriptTemplate, msTemplate)
		If moTemplate Is Nothing Then
			' moXML is already set at this point, so Name can supply the element's name for the
			' message.
			Throw New TemplateNotFoundException("Unable to locate the Script Template for Element '" & Name & "'")
		Else
			moScriptTemplate = moTemplate
		End If
		pLoad()

	End Sub

	''' <summary>
	''' Clearing moCustom makes pLoad rebuild the custom properties and sub-element collections for
	''' the new XML; the resolution caches are left as they are.
	''' </summary>
	Friend Sub fReload(ByVal voXML As XmlNode)
		moXML = voXML
		moCustom = Nothing
		mcolSubElement = Nothing
		mcolSubElementNode = Nothing
		pLoad()
	End Sub

	Friend Sub fReloadProperties()
	End Sub

	Friend Sub pLoad()
		Dim moSICol As Collection
		Dim moNode As XmlNode
		Dim moElems As Elements
		Dim moItm As SubElementsItem

		' moCustom doubles as the "already loaded" marker, so repeated calls do nothing until
		' fReload clears it.
		If moCustom Is Nothing Then
			moCustom = New CustomProperty(modXML.AddSingleNode(moXML, "CUSTOM"))

			moSICol = moScriptTemplate.fTemplate().SubElementsList(Me)
			' Template types return an empty list when they have no sub-elements; only a list of
			' Nothing leaves the sub-element collections as Nothing.
			If Not moSICol Is Nothing Then
				mcolSubElement = New Collection
				mcolSubElementNode = New Collection
				For Each moItm In moSICol
					moElems = New Elements(Me, moItm)
					mcolSubElement.Add(moElems, moItm.Key)
					mcolSubElementNode.Add(moNode, moItm.Key)
				Next
			End If
		End If
	End Sub

	''' <summary>
	''' Recurses depth-first, so each sub-element's descendants leave the finder before the
	''' sub-element itself; only items that have XML are visited.
	''' </summary>
	Friend Sub fRemoveChildrenFromFinder()
		Dim moNode As XmlNode, moElem As Elements
		Dim moSICol As Collection, moItm As SubElementsItem
		Dim mnSubElemLoop As Integer, moEle As Element

		moSICol = moScriptTemplate.fTemplate().SubElementsList(Me)
		If Not moSICol Is Nothing Then
			For Each moItm In moSICol
				' Bug Fix: 7-Dec-1999: if Current element node is
				' not present and super=1, GPF
				moNode = moItm.XML
				If Not moNode Is Nothing Then
					moElem = SubElements(moItm.Key)
					For mnSubElemLoop = 1 To moElem.Count()
						moEle = moElem.Item(mnSubElemLoop)
						moEle.fRemoveChildrenFromFinder()
						moDoc.Finder.fRemove(FindObjectType.fotElement, moEle.Key)
					Next
				End If
			Next
		End If
	End Sub

	Friend Sub fRemoveChildren()
		Dim moNode As XmlNode, moElem As Elements
		Dim moSICol As Collection, moItm As SubElementsItem, moEle As Element

		' Get the collection of sub element information
		' to get the components XML node (e.g. moNode 
		' in SubElements collection)
		moSICol = moScriptTemplate.fTemplate().SubElementsList(Me)
		If Not moSICol Is Nothing Then
			For Each moItm In moSICol
				moNode = moItm.XML

				' Bug Fix: 7-Dec-1999: if Current element node is
				' not present and super=1, GPF
				If Not moNode Is Nothing Then

					' Remove each Element from the
					' sub element collection in turn
					moElem = SubElements(moItm.Key)
					' Item(1) is removed each time because removal shifts the remaining items
					' down, until the collection is empty.
					Do While moElem.Count() > 0
						moEle = moElem.Item(1)
						moElem.Remove(moEle.Key)
					Loop
				End If
			Next
		End If

		' Wipe out the Components collection
		' (which will also set it initially)
		mcolSubElement = New Collection
		mcolSubElementNode = New Collection

	End Sub

	''' <summary>
	''' Clears this element's resolution caches, its sub-elements and the elements after it, but
	''' keeps the cached input nodes, since input links are not property data.
	''' </summary>
	<Description("Called to Notify the Visual Scribe Engine that XML Data for one of the Properties of the Element has changed.")> Public Sub PropertyDataChanged()
		fClearCache(True, False, True)
	End Sub

	''' <summary>
	''' Resets every per-element resolution cache. vbClearInputs also drops input nodes,
	''' vbClearChildren cascades into each sub-element collection, and vbDoNext moves the clearing
	''' on to the following elements.
	''' </summary>
	Friend Sub fClearCache(ByVal vbDoNext As Boolean, ByVal vbClearInputs As Boolean, ByVal vbClearChildren As Boolean)

		mcolCache = New clsCollection
		mcolResolve = New Collection
		mcolResolveToken = New Collection
		mcolNode = New Collection
		If vbClearInputs Then
			mcolInpCache = New clsCollection
		End If

		If vbClearChildren Then
			Dim moSubElements As Elements


			For Each moSubElements In mcolSubElement
				moSubElements.fClearCache(True)
			Next
		End If

		' The next sibling is cleared fully, and it passes the clearing on in turn, so every later
		' sibling is reached. After the last one, the owning collection and its container element
		' are cleared.
		If vbDoNext Then
			Dim me1 As Element
			me1 = NextElement()
			If me1 Is Nothing Then
				If Not moElements Is Nothing Then
					moElements.fClearCache(False)
					' Children are not cleared again here, since the collection was just cleared
					' on the line above.
					moElements.ParentElement.fClearCache(True, False, False)
				End If
			Else
				me1.fClearCache(True, True, True)
			End If
		End If
	End Sub

	''' <summary>
	''' Friend, so Elements are only created inside this assembly and then set up through
	''' fInitFromElements.
	''' </summary>
	Friend Sub New()
		' Dummy constructor to stop New being used outside of
		' class
	End Sub

	''' <summary>
	''' Reassigning the WithEvents field moves these handlers to the replacement template; caches
	''' are cleared so nodes and tokens resolve against it.
	''' </summary>
	Private Sub moScriptTemplate_evReplacedWith(ByVal sender As Object, ByVal voNewTemplate As ScriptTemplate) Handles moScriptTemplate.evReplacedWith
		moScriptTemplate = voNewTemplate
		fClearCache(False, True, True)
	End Sub

	Private Sub moScriptTemplate_BeforeVarDefDelete(ByVal sender As Object, ByVal vsName As String, ByVal vnType As enumVarDefType) Handles moScriptTemplate.BeforeVarDefDelete
		' Only property nodes are cached by name; output nodes are keyed by GUID, and input nodes
		' live in mcolInpCache.
		If vnType = enumVarDefType.vdtProperty Then
			Dim lsKey As String = "PROP:" & vsName
			If Not mcolCache(lsKey) Is Nothing Then
				mcolCache.Remove(lsKey)
			End If
		End If
	End Sub

	''' <summary>
	''' Carries the name of the property whose node value changed, for PropertyNodeValueChanged.
	''' </summary>
	<Description("Provides Property Name information during an event.")> _
	Public Class NodeEventArgs
		Inherits EventArgs

		Private msName As String

		<Description("Creates a new instance.")> _
		Public Sub New(<Description("The name of the Property.")> ByVal vsPropertyName As String)
			msName = vsPropertyName
		End Sub

		<Description("Returns the name of the Property.")> _
		Public ReadOnly Property PropertyName() As String
			Get
				PropertyName = msName
			End Get
		End Property
	End Class
End Class
