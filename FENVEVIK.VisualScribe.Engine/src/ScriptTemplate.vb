' Wraps one script template held as an XML node, exposing its input, output and property
' definitions, script bodies, design-time configuration and data types to the rest of the engine.
' Construction and fReload both run pInit, which resolves the template type from the Type
' attribute before pLoad builds the three VarDefinitions collections, because pLoad reads each
' collection's add/remove permission from that type. The three collections share one uniqueness
' checker, and their add, delete and rename events clear the cached combined dictionaries built by
' VarDefinitions. Input and output data types come from the resolved template type, while property
' data types are read from and written to the property definitions themselves.
Imports System.Xml
Imports System.ComponentModel

<DescriptionAttribute("Represents a single Script Template.")> _
Public Class ScriptTemplate

	''' <summary>
	''' Set through fLockTemplate; in this class only the Name setter checks it, through
	''' pCheckLocked.
	''' </summary>
	Private mbLockTemplate As Boolean

	Private moType As TemplateTypeBaseClass
    Private moXML As XmlNode
	Private moTemplates As ScriptTemplates
	''' <summary>
	''' Declared WithEvents so moProps can be bound with a Handles clause; pLoad also wires all
	''' three collections to the cache-clearing handlers with AddHandler.
	''' </summary>
	Private WithEvents moInps As VarDefinitions, moOuts As VarDefinitions, moProps As VarDefinitions
	''' <summary>
	''' Recreated on every pInit and handed to all three collections, so a reload never keeps
	''' uniqueness state from the previous XML.
	''' </summary>
	Private moUnique As clsUniqueCheck
	Private moPropCustom As XmlNode
	Private moOutCustom As XmlNode
	Private moInpCustom As XmlNode
    Private moPropTypes As XmlNode

	''' <summary>
	''' Stays Nothing until RequiredItems is first called, and is cleared again by fReload.
	''' </summary>
	Private moReq As RequiredItems

	<DescriptionAttribute("Returns an object that represents the Items Required by this Script Template.")> _
	Public Function RequiredItems() As RequiredItems
		'Create the instance of RequiredItems
		' Don't create it initially since for most TemplateTypes, it won't ever be used
		If moReq Is Nothing Then
			' The REQUIRED child of the template XML becomes the backing node, so later calls
			' return the same instance until a reload.
			moReq = New RequiredItems(Me, modXML.AddSingleNode(moXML, "REQUIRED"))
		End If
		RequiredItems = moReq
	End Function

	<DescriptionAttribute("Gets the collection of Script Templates if which this Script Template is a member.")> _
	Public Function Templates() As ScriptTemplates
		Templates = moTemplates
	End Function

	<DescriptionAttribute("Returns the collection of Input Nodes defined in this Script Template.")> _
	Public Function Inputs() As VarDefinitions
		Inputs = moInps
	End Function

	<DescriptionAttribute("Returns the collection of Output Nodes defined in this Script Template.")> _
	Public Function Outputs() As VarDefinitions
		Outputs = moOuts
	End Function

	<DescriptionAttribute("Returns the collection of Property Nodes defined in this Script Template.")> _
	Public Function Properties() As VarDefinitions
		Properties = moProps
	End Function

	<DescriptionAttribute("Returns a boolean value that indicates if this Script Template is used or refererenced in the current project.")> _
	Public ReadOnly Property IsReferenced() As Boolean
		Get
			Dim i As Integer
			Dim vbNoRefs As Boolean = False
			Dim voElem As Element

			' Scans every element the document's Finder reports, 1-based, and stops at the first
			' one whose Template is this exact instance; the result is True only when such an
			' element is found.
			With moTemplates.Library.Document.Finder()
				For i = 1 To .Count(FindObjectType.fotElement)
					voElem = .Item(FindObjectType.fotElement, i)

					If voElem.Template Is Me Then
						vbNoRefs = True
						Exit For
					End If
				Next
			End With
			IsReferenced = vbNoRefs

		End Get
	End Property

	<Description("Returns a collection of all Input, Output and Property Node definitions defined in this Script Template.")> _
	Public Function VarDefinitions( _
				<Description("Specifies how to key the collection.")> _
				ByVal vnKeyMode As enumKeyBy) As VarDefinitionRODictionary

		Dim voColl As VarDefinitionRODictionary
		Dim voVarDef As DictionaryEntry

		' Each key mode keeps its own cache, so a caller asking by Name never receives a
		' dictionary keyed by Key.
		voColl = IIf(vnKeyMode = enumKeyBy.Key, mcolAllVarDefKey, mcolAllVarDefName)
		If voColl Is Nothing Then
			Dim voOut As VarDefinition
			Dim voInp As VarDefinition
			Dim voProp As VarDefinition
			Dim vsKey As String

			' Entries are added in the order inputs, outputs, then properties. DictionaryBase
			' rejects a duplicate key, so two definitions sharing a name or key would make this
			' build raise.
			voColl = New VarDefinitionRODictionary
			For Each voVarDef In moInps
				voInp = voVarDef.Value

				vsKey = IIf(vnKeyMode = enumKeyBy.Name, voInp.Name, voInp.Key)
				voColl.fAdd(voInp, vsKey)
				voInp = Nothing
			Next


			For Each voVarDef In moOuts
				voOut = voVarDef.Value

				vsKey = IIf(vnKeyMode = enumKeyBy.Name, voOut.Name, voOut.Key)
				voColl.fAdd(voOut, vsKey)
				voOut = Nothing
			Next

			For Each voVarDef In moProps
				voProp = voVarDef.Value

				vsKey = IIf(vnKeyMode = enumKeyBy.Name, voProp.Name, voProp.Key)
				voColl.fAdd(voProp, vsKey)
				voProp = Nothing
			Next


			' Only the dictionary for the requested mode is cached; the other is built on its own
			' first request.
			If vnKeyMode = enumKeyBy.Key Then
				mcolAllVarDefKey = voColl
			Else
				mcolAllVarDefName = voColl
			End If
		End If

		VarDefinitions = voColl

	End Function

	<Description("Returns the Data Type of the specified Input Node.")> _
	Public Function InputDataType( _
				<Description("The name of the Input Node.")> _
				ByVal vsInputName As String) As String

		' The template type, not the stored definition, decides an input's data type.
		InputDataType = moType.InputTypeFromTemplate(vsInputName, Me)

	End Function

	<Description("Returns the Data Type of the specified Output Node.")> _
	Public Function OutputDataType( _
				<Description("The name of the Output Node.")> _
				ByVal vsOutputName As String) As String

		OutputDataType = moType.OutputTypeFromTemplate(vsOutputName, Me)

	End Function

	''' <summary>
	''' Being the Default property, template("Size") reads or writes the data type of the property
	''' named Size.
	''' </summary>
	<Description("Returns the Data Type of the specified Property.")> _
	Default Public Property PropertyDataType( _
				<Description("The name of the Property.")> _
				ByVal vsPropertyName As String) As String
		Get
			PropertyDataType = pDataType(moProps, "Property", vsPropertyName)
		End Get

		Set(ByVal Value As String)
			pDataType(moProps, "Property", vsPropertyName) = Value
		End Set

	End Property

	''' <summary>
	''' Shared by the property getter and setter; both raise through poGetVar when the key does not
	''' resolve.
	''' </summary>
	Private Property pDataType(ByVal voVars As VarDefinitions, ByVal vsType As String, ByVal vsKey As String) As String
		Get
			Dim voDef As VarDefinition
			voDef = poGetVar(voVars, vsType, vsKey)

			pDataType = voDef.DataType
		End Get

		Set(ByVal Value As String)
			Dim voDef As VarDefinition
			voDef = poGetVar(voVars, vsType, vsKey)
			voDef.DataType = Value
		End Set
	End Property

	Private Function poGetVar(ByVal voVars As VarDefinitions, ByVal vsType As String, ByVal vvKey As Object) As VarDefinition
		Dim voVar As VarDefinition

		' The key may be a name or an index, since it is passed as Object straight to the
		' collection.
		voVar = voVars.Item(vvKey)
		If voVar Is Nothing Then
			' A missing entry raises a message built from the kind, such as "Property 'Size'
			' doesn't exist", rather than returning Nothing.
			Err.Raise(vbObjectError, , vsType & " '" & vvKey & "' doesn't exist")
		End If

		Return voVar
	End Function

	Public ReadOnly Property DataType( _
				<Description("The name of the Node.")> _
				ByVal vsName As String, _
				<Description("The type of the Node (Input, Output, Property).")> _
				ByVal vnVarDefType As enumVarDefType) As String
		Get
			' An enum value outside the three cases falls through and returns Nothing.
			Select Case vnVarDefType
				Case enumVarDefType.vdtInput
					DataType = InputDataType(vsName)

				Case enumVarDefType.vdtOutput
					DataType = OutputDataType(vsName)

				Case enumVarDefType.vdtProperty
					DataType = Me.PropertyDataType(vsName)
			End Select
		End Get
	End Property

	<DescriptionAttribute("Gets or sets the name of the Script Template.")> _
	Public Property Name() As String
		Get
			' A missing Name attribute raises inside the getter, and that error is swallowed, so
			' the getter returns its default value.
			On Error Resume Next
			Name = moXML.Attributes.GetNamedItem("Name").Value
		End Get
		Set(ByVal Value As String)
			pCheckLocked()
			SetAttribute(moXML, "Name", Value)
		End Set
	End Property

	''' <summary>
	''' Called before the Name attribute changes so a locked template raises instead of being
	''' renamed.
	''' </summary>
	Private Sub pCheckLocked()
		If mbLockTemplate Then
            Err.Raise(vbObjectError, , "This item cannot be altered in this Template")
		End If
	End Sub


	<DescriptionAttribute("Gets the GUID that identifies this Script Template.")> _
	Public ReadOnly Property Key() As String
		Get
			On Error Resume Next
			Key = moXML.Attributes.GetNamedItem("Key").Value
		End Get
	End Property


	<DescriptionAttribute("Gets or sets a Description of this Script Template.")> _
		Public Property Description() As String
		Get
			' The text lives in a DESCRIPTION child element rather than in an attribute.
			Description = AddSingleNode(moXML, "DESCRIPTION").InnerText
		End Get
		Set(ByVal Value As String)
			AddSingleNode(moXML, "DESCRIPTION").InnerText = Value
		End Set
	End Property

	<Description("Returns an object that can be used to store Design time data for an Output Node.")> _
	Public Function OutputConfiguration( _
						<Description("The Output Node index.")> _
						ByVal vnOutputIndex As Integer) As CustomProperty

		OutputConfiguration = poGetConfiguration(moOuts, "Output", vnOutputIndex)
	End Function

	<Description("Returns an object that can be used to store Design time data for an Output Node.")> _
	Public Function OutputConfiguration( _
						<Description("The Output Node name.")> _
						ByVal vsOutputName As String) As CustomProperty

		OutputConfiguration = poGetConfiguration(moOuts, "Output", vsOutputName)
	End Function


    <Description("Returns true if the specified output node is visible as an external node.")> _
    Public Function OutputIsVisibleExternally( _
                <Description("The Output Node key.")> _
	                ByVal vsOutputKey As String) As Boolean

        OutputIsVisibleExternally = moType.OutputNodeIsVisibleExternally(Me, vsOutputKey)
    End Function

	<Description("Returns an object that can be used to store Design time data for a Node.")> _
	Public Function Configuration( _
						<Description("The Node index.")> _
						ByVal vnNodeIndex As Integer, _
						<Description("The Node type.")> _
						ByVal vnDataType As enumVarDefType) As CustomProperty


		' The integer index is forwarded unchanged, so the Output branch picks the Integer
		' overload of OutputConfiguration.
		Select Case vnDataType
			Case enumVarDefType.vdtInput
				Configuration = InputConfiguration(vnNodeIndex)
			Case enumVarDefType.vdtOutput
				Configuration = OutputConfiguration(vnNodeIndex)
			Case enumVarDefType.vdtProperty
				Configuration = PropertyConfiguration(vnNodeIndex)
		End Select
	End Function

	<Description("Returns an object that can be used to store Design time data for a Node.")> _
	Public Function Configuration( _
						<Description("The Node name.")> _
						ByVal vsNodeName As String, _
						<Description("The Node type.")> _
						ByVal vnDataType As enumVarDefType) As CustomProperty


		Select Case vnDataType
			Case enumVarDefType.vdtInput
				Configuration = InputConfiguration(vsNodeName)
			Case enumVarDefType.vdtOutput
				Configuration = OutputConfiguration(vsNodeName)
			Case enumVarDefType.vdtProperty
				Configuration = PropertyConfiguration(vsNodeName)
		End Select
	End Function

	<Description("Returns an object that can be used to store Design time data for an Input Node.")> _
	Public Function InputConfiguration( _
						<Description("The Input Node name or index.")> _
						ByVal vvInputKey As Object) As CustomProperty

		InputConfiguration = poGetConfiguration(moInps, "Input", vvInputKey)
	End Function

	<Description("Returns an object that can be used to store Design time data for an Property Node.")> _
	Public Function PropertyConfiguration( _
						<Description("The Property name or index.")> _
						ByVal vvPropertyKey As Object) As CustomProperty

		PropertyConfiguration = poGetConfiguration(moProps, "Property", vvPropertyKey)
	End Function

	''' <summary>
	''' Both overload families funnel through here, so an unknown name or index raises the same
	''' "doesn't exist" error as the data-type lookups.
	''' </summary>
	Private Function poGetConfiguration(ByVal voVars As VarDefinitions, ByVal vsType As String, ByVal vvKey As Object) As CustomProperty
		Dim voVar As VarDefinition

		voVar = poGetVar(voVars, vsType, vvKey)
		Return voVar.Configuration
	End Function

	Friend Sub fReqPropertiesChanged()
		' A change to required properties is pushed up to the owning document so its root
		' properties stay in step.
		Templates.Library.Document.fSyncRootProperties()
	End Sub

	Friend Sub fRekey(ByVal vsOldKey As String, ByVal vsNewKey As String, ByVal voWho As VarDefinitions)
		If voWho Is moProps Then
			Dim voCP As CustomProperty

			' The lookup uses the old key, so this must run while the old key still resolves in
			' moProps, or poGetVar raises. Only property definitions have their configuration node
			' renamed.
			voCP = PropertyConfiguration(vsOldKey)
			SetAttribute(voCP.XMLNode(), "Name", vsNewKey)
		End If
	End Sub

	Friend Function fTemplate() As TemplateTypeBaseClass
		Return moType
	End Function

	<Description("Returns the name of the Script Template type.")> _
	Public ReadOnly Property TemplateType() As String
		Get
			On Error Resume Next
			Return moXML.Attributes.GetNamedItem("Type").Value
		End Get
	End Property

	Public Property Script( _
					<Description("The index of the Input Script.")> _
					ByVal vnScriptIndex As Integer) As XmlNode
		Get
			' Index 2 resolves to SCRIPTS, then the INPUTSCRIPT whose Index attribute is "2", then
			' its SCRIPT child; the getter is also how the setter locates the node it replaces.
			Return AddSingleNode(modXML.AddUniqueNode(AddSingleNode(moXML, "SCRIPTS"), "INPUTSCRIPT", "Index", CStr(vnScriptIndex)), "SCRIPT")
		End Get
		Set(ByVal Value As XmlNode)
			Dim voScriptContainer As XmlNode
			Dim voNode As XmlNode

			voNode = Script(vnScriptIndex)
			voScriptContainer = voNode.ParentNode

			voScriptContainer.RemoveChild(voNode)
			' The incoming node may belong to another XmlDocument, and XmlNode.AppendChild rejects
			' foreign nodes, so a deep import into the template's own document comes first.
			voNode = voScriptContainer.OwnerDocument.ImportNode(Value, True)
			voScriptContainer.AppendChild(voNode)
		End Set
	End Property

	Friend WriteOnly Property fLockTemplate() As Boolean
		Set(ByVal Value As Boolean)
			mbLockTemplate = Value
		End Set
	End Property

	''' <summary>
	''' The collection reference must be set before pInit, because type resolution reaches the
	''' document through moTemplates.
	''' </summary>
	Friend Sub New(ByVal voNode As XmlNode, ByVal voTemplates As ScriptTemplates)
		moXML = voNode
		moTemplates = voTemplates

		pInit()
	End Sub

	''' <summary>
	''' Rebuilds the template from new XML while letting each existing property definition learn
	''' which new definition replaces it.
	''' </summary>
	Friend Sub fReload(ByVal voXML As XmlNode)
		Dim vcolOldProps As New Collection
		Dim voOldProp As VarDefinition
		Dim voNewProp As VarDefinition
		Dim vnIdx As Integer

		moInps = Nothing
		moOuts = Nothing

		' The old property definitions are captured by Key before moProps is cleared; the snapshot
		' is lost once the reference is dropped.
		For vnIdx = 1 To moProps.Count
			voOldProp = moProps.Item(vnIdx)
			vcolOldProps.Add( _
						Item:=voOldProp, _
						Key:=voOldProp.Key)
		Next
		moProps = Nothing

		moReq = Nothing

		' Both combined dictionaries still point at the old definitions, so they are dropped
		' before reloading.
		mcolAllVarDefKey = Nothing
		mcolAllVarDefName = Nothing

		' moInps is already Nothing here, which is what lets pLoad rebuild all three collections
		' from the new XML.
		moXML = voXML
		pInit()

		' Each old definition is paired with the new one carrying the same Key and notified
		' through fVarDefReplaced.
		For Each voOldProp In vcolOldProps
			voNewProp = moProps.ItemFromKey(voOldProp.Key)
			voOldProp.fVarDefReplaced(voNewProp)
		Next


		vcolOldProps = Nothing

	End Sub

	<Description("Returns true if this Script Template is the Script Template that defines the Root Element of the project.")> _
	Public ReadOnly Property IsRootTemplate() As Boolean
		Get
			IsRootTemplate = TypeOf (moType) Is clsRootTemplate
		End Get
	End Property

	Private Sub pInit()
		Dim v As XmlNode

        ' The checker gets a back-reference to this template so it can reach the other
        ' collections.
        moUnique = New clsUniqueCheck()
		moUnique.foScriptTemplate = Me

		v = moXML.Attributes.GetNamedItem("Type")
		If v Is Nothing Then
            Err.Raise(vbObjectError, , "Unable to Load Script Template '" & Name & "' - Could not determine Type of Template")
		Else
			' The reserved type name "_Root" maps to the built-in root type; any other name must
			' resolve through the document's Finder, otherwise loading raises.
			If v.Value = "_Root" Then
				moType = New clsRootTemplate
			Else
				moType = moTemplates.Library.Document.Finder.Item(FindObjectType.fotScriptTemplateType, v.Value)
				If moType Is Nothing Then
                    Err.Raise(vbObjectError, , "Unable to Load Script Template '" & Name & "' - Template Type not found")
				End If
			End If
		End If

		pLoad()
	End Sub

	''' <summary>
	''' Does its work only when moInps is Nothing, so a repeat call after a successful load changes
	''' nothing.
	''' </summary>
	Private Sub pLoad()
		Dim voParentXML As XmlNode
		Dim vnIdx As Short
		Dim voCProp As CustomProperty
		Dim voNodeList As XmlNodeList


		If moInps Is Nothing Then
			voParentXML = AddSingleNode(moXML, "INPUTS")
			moInps = New VarDefinitions(Me, voParentXML, enumVarDefType.vdtInput)
			' Whether users may add or remove entries comes from the resolved template type, which
			' is why pInit sets moType first.
			moInps.fAddRemoveAllowed = moType.UserInputs
			moInps.fUniqueChecker = moUnique

            AddHandler moInps.DefAdded, AddressOf Me.moVarDefs_DefAdded
            AddHandler moInps.DefDeleted, AddressOf Me.moVarDefs_DefDeleted
            AddHandler moInps.DefRenamed, AddressOf Me.moVarDefs_DefRenamed

			voParentXML = AddSingleNode(moXML, "OUTPUTS")
			moOuts = New VarDefinitions(Me, voParentXML, enumVarDefType.vdtOutput)
			moOuts.fAddRemoveAllowed = moType.UserOutputs
			moOuts.fUniqueChecker = moUnique

            AddHandler moOuts.DefAdded, AddressOf Me.moVarDefs_DefAdded
            AddHandler moOuts.DefDeleted, AddressOf Me.moVarDefs_DefDeleted
            AddHandler moOuts.DefRenamed, AddressOf Me.moVarDefs_DefRenamed

			voParentXML = AddSingleNode(moXML, "PROPERTIES")
			moProps = New VarDefinitions(Me, voParentXML, enumVarDefType.vdtProperty)
			moProps.fAddRemoveAllowed = moType.UserProperties
			moProps.fUniqueChecker = moUnique

            AddHandler moProps.DefAdded, AddressOf Me.moVarDefs_DefAdded
            AddHandler moProps.DefDeleted, AddressOf Me.moVarDefs_DefDeleted
            AddHandler moProps.DefRenamed, AddressOf Me.moVarDefs_DefRenamed


			' Each custom container node is fetched through AddSingleNode and kept in a field.
			moPropCustom = AddSingleNode(moXML, "PROPERTIESCUSTOM")
			voNodeList = moPropCustom.SelectNodes("PROPERTYCUSTOM")
			For vnIdx = 0 To voNodeList.Count - 1
				voParentXML = voNodeList.Item(vnIdx)
                voCProp = New CustomProperty(voParentXML)
			Next

			moOutCustom = AddSingleNode(moXML, "OUTPUTSCUSTOM")
			voNodeList = moOutCustom.SelectNodes("OUTPUTCUSTOM")
			For vnIdx = 0 To voNodeList.Count - 1
				voParentXML = voNodeList.Item(vnIdx)
                voCProp = New CustomProperty(voParentXML)
			Next

			moInpCustom = AddSingleNode(moXML, "INPUTCUSTOM")
			voNodeList = moInpCustom.SelectNodes("INPUTCUSTOM")
			For vnIdx = 0 To voNodeList.Count - 1
				voParentXML = voNodeList.Item(vnIdx)
                voCProp = New CustomProperty(voParentXML)
			Next

			moPropTypes = AddSingleNode(moXML, "PROPTYPES")

		End If

	End Sub

	'******************************************************************
	' Events from variable collections

	Private mcolAllVarDefKey As VarDefinitionRODictionary
    ''' <summary>
    ''' Both cached dictionaries produced by VarDefinitions are set to Nothing by any add, delete or
    ''' rename in any of the three collections, so the next request rebuilds them.
    ''' </summary>
    Private mcolAllVarDefName As VarDefinitionRODictionary
    Private Sub moVarDefs_DefRenamed(ByVal sender As Object, ByVal e As VarDefinitions.VarDefRenameEventArgs)
        mcolAllVarDefKey = Nothing
        mcolAllVarDefName = Nothing
    End Sub
    Private Sub moVarDefs_DefDeleted(ByVal sender As Object, ByVal e As VarDefinitions.VarDefOldNameEventArgs)
        mcolAllVarDefKey = Nothing
        mcolAllVarDefName = Nothing
    End Sub
    Private Sub moVarDefs_DefAdded(ByVal sender As Object, ByVal e As VarDefinitions.VarDefNewNameEventArgs)
        mcolAllVarDefKey = Nothing
        mcolAllVarDefName = Nothing
    End Sub


    '******************************************************************
    Friend Function foXML() As XmlNode
        foXML = moXML
    End Function

    ''' <summary>
    ''' A new key is rejected if it matches an entry in any of the three collections, keeping keys
    ''' unique across inputs, outputs and properties together.
    ''' </summary>
    Friend Sub IsOKToChange(ByVal vsOldKey As String, ByVal vsNewKey As String)
        ' Raises an error if a VarDef by the new name already exists
        CheckUnique(moInps, vsNewKey)
        CheckUnique(moOuts, vsNewKey)
        CheckUnique(moProps, vsNewKey)
    End Sub
    ''' <summary>
    ''' Relies on the collection's Item returning Nothing for an unknown key; any hit throws
    ''' DuplicateNameException instead of using Err.Raise.
    ''' </summary>
    Private Sub CheckUnique(ByVal voVars As VarDefinitions, ByVal vsNewKey As String)
        Dim voVar As VarDefinition
        voVar = voVars.Item(vsNewKey)
        If Not voVar Is Nothing Then
            Throw New Data.DuplicateNameException("Item '" & vsNewKey & "' already exists as an Input, Output, or Property.")
        End If
    End Sub

    ''' <summary>
    ''' Raised only through fReplaceWithNotify, passing the template that takes this one's place.
    ''' </summary>
    Friend Event evReplacedWith(ByVal sender As Object, ByVal voNewTemplate As ScriptTemplate)
    <Description("Fired before the Script Template is deleted.")> _
    Public Event BeforeDelete(ByVal sender As Object, ByVal e As System.EventArgs)
    Friend Event BeforeVarDefDelete(ByVal sender As Object, ByVal vsName As String, ByVal vnType As enumVarDefType)

    ''' <summary>
    ''' Overridable so a subclass can add work around raising BeforeDelete; fBeforeDelete always
    ''' passes EventArgs.Empty.
    ''' </summary>
    Protected Overridable Sub OnBeforeDelete(ByVal e As EventArgs)
        RaiseEvent BeforeDelete(Me, e)
    End Sub
    Friend Sub fBeforeDelete()
        OnBeforeDelete(System.EventArgs.Empty)
    End Sub
    Friend Sub fReplaceWithNotify(ByVal voWithTemplate As ScriptTemplate)
        RaiseEvent evReplacedWith(Me, voWithTemplate)
    End Sub

    ''' <summary>
    ''' Runs besides the AddHandler cache-clearing handler on the same event, so deleting a property
    ''' both resets the caches and announces the deletion with its old name.
    ''' </summary>
    Private Sub moProps_DefDeleted(ByVal sender As Object, ByVal e As VarDefinitions.VarDefOldNameEventArgs) Handles moProps.DefDeleted
        RaiseEvent BeforeVarDefDelete(Me, e.OldName, enumVarDefType.vdtProperty)
    End Sub

    ''' <summary>
    ''' Callers outside the assembly can only read entries, since fAdd and the constructor are
    ''' Friend and only VarDefinitions fills the dictionary.
    ''' </summary>
    <Description("Provides a read only dictionary of VarDefinition objects")> _
    Public Class VarDefinitionRODictionary
        Inherits System.Collections.DictionaryBase

        Friend Sub New()
        End Sub
        Friend Sub fAdd(ByVal voVarDef As VarDefinition, ByVal vsKey As String)
            Dictionary.Add(vsKey, voVarDef)
        End Sub

        <Description("Returns the VarDefinition corresponding to the key provided")> _
            Public Function Item( _
                    <Description("The VarDefinition key")> _
                        ByVal vsKey As String) As VarDefinition
            ' The Hashtable-backed dictionary returns Nothing for an unknown key, so this yields
            ' Nothing rather than raising.
            Return CType(Dictionary.Item(vsKey), VarDefinition)
        End Function
    End Class
End Class
