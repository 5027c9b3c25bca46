' Wraps an XML node describing one input, output or property of a script template, and reads and
' writes its name, description, data type, order, menu placement and configuration through that
' node while raising events as values change. Design-time settings are fetched lazily from the
' parser named by the data type and then cached. Their reference dictionary is watched, so that a
' changed reference key causes the predefined project properties of every library that the
' template's properties reference to be offered for auto-adding to the template's required items.
' MenuPosition wraps a menu node and its optional SUBMENU child as a chain linked back through
' Parent. The cached wrappers for configuration, menu and design settings are dropped by fReload
' when the XML is swapped, and the data type setter clears design settings so they are rebuilt for
' the new parser.
Imports System.Xml
Imports System.ComponentModel

<Description("Provides the Design Time settings for an Input Node, Output Node or Property")> _
Public Class VarDefinition
    ''' <summary>
    ''' Backing XML node. BaseXML and DataXML both return it here, but subclasses may override
    ''' either, so Order is kept on BaseXML and all other data on DataXML.
    ''' </summary>
    Private moBaseXML As XmlNode
    Private moVarDefs As VarDefinitions
    ''' <summary>
    ''' Lazily created wrappers over child nodes of DataXML. They are reset by fReload so they never
    ''' point at a stale node.
    ''' </summary>
    Private moCust As CustomProperty
    Private moMenu As MenuPosition

    ''' <summary>
    ''' Cached result of DesignTimeSettings. The flag below guards against a parser calling back
    ''' into DesignTimeSettings while it is still being built.
    ''' </summary>
    Private moDesignSettings As DesignTimeSettings
    Private mbDTSRecursion As Boolean = False
    ''' <summary>
    ''' Declared WithEvents, so assigning a new dictionary here rewires the RefKeyChanged handler,
    ''' and setting Nothing detaches it.
    ''' </summary>
    Private WithEvents moDesignVarReferences As VarDefinitionReferenceDictionary

    Friend Event VarDefReplaced(ByVal sender As Object, ByVal voNewVarDef As VarDefinition)
    ''' <summary>
    ''' BeforeRename and BeforeDelete pass a ByRef flag that handlers can clear to veto the
    ''' operation.
    ''' </summary>
    Friend Event BeforeRename(ByVal sender As Object, ByVal vsNewName As String, ByRef rbOkToProceed As Boolean)
    Friend Event AfterRename(ByVal sender As Object, ByVal vsNewName As String)
    Friend Event BeforeDelete(ByVal sender As Object, ByRef rbOkToProceed As Boolean)

    <Description("Raised when the .Name property changes")> _
    Public Event NameChanged(ByVal sender As Object, ByVal e As EventArgs)

    <Description("Raised when the .DataType property changes")> _
    Public Event DataTypeChanged(ByVal sender As Object, ByVal e As EventArgs)

    <Description("Raised when the .Description property changes")> _
    Public Event DescriptionChanged(ByVal sender As Object, ByVal e As EventArgs)

    <Description("Raised before a Predefined Project Property is automatically added to the the Required Items")> _
    Public Event BeforeRequiredPropertyAutoAdd(ByVal sender As Object, ByVal e As VarDefArgs)

    Public Class VarDefArgs
        Inherits EventArgs

        Private moVarDef As VarDefinition
        ''' <summary>
        ''' Defaults to True, so an auto-add happens only if some handler explicitly sets Cancel to
        ''' False.
        ''' </summary>
        Public Cancel As Boolean = True

        Public Sub New(ByVal voVarDef As VarDefinition)
            moVarDef = voVarDef
        End Sub

        Public ReadOnly Property VarDef() As VarDefinition
            Get
                VarDef = moVarDef
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Runs when a reference key in this definition's design-time references changes, and
    ''' recomputes which predefined project properties the whole template now needs.
    ''' </summary>
    Private Sub moDesignVarReferences_RefKeyChanged(ByVal sender As Object, ByVal e As VarDefinitionReferenceDictionary.VarDefRefEventArgs) Handles moDesignVarReferences.RefKeyChanged
        Dim cName As Collection
        Dim i As Integer

        Dim VarDefDedEntry As DictionaryEntry
        Dim oReq As RequiredItems
        Dim oTemplate As ScriptTemplate

        Dim oVarDef As VarDefinition
        Dim oDesignSettings As DesignTimeSettings

        Dim RefDictEntry As DictionaryEntry
        Dim oVarDefRef As VarDefinitionReference

        Dim oTemplates As Libraries
        Dim oLib As Library

        Dim oRefLookUp As VarDefinitionReference = moDesignVarReferences.Item(e.Key)

        ' The template that owns this definition's collection supplies both the property list and
        ' the required items.
        oTemplate = VarDefinitions.Template

        oReq = oTemplate.RequiredItems

        ' Used as a set of reference keys, with each key stored as both item and key. A duplicate
        ' Add throws and is swallowed, so each key appears once.
        cName = New Collection

        'Go through the key list, and see if there are any autoadd pp's that can be added to this template
        'All links are required in an external template.
        'We need to do a bit of a dance to get at the design time info.
        'This stuff is cached, so only an issue when someone starts messing
        '    with it

        For Each VarDefDedEntry In oTemplate.Properties

            ' Every property of the template is inspected, not just this one, because any of them
            ' may reference a predefined project property.
            oVarDef = CType(VarDefDedEntry.Value, VarDefinition)
            oDesignSettings = Nothing
            ' DesignTimeSettings throws for non-properties, an unset or unknown data type, or
            ' recursion. Any such failure leaves Nothing, and the property is skipped.
            Try
                oDesignSettings = oVarDef.DesignTimeSettings
            Catch e2 As Exception
                'Bad script, so ignore
            End Try

            If Not oDesignSettings Is Nothing Then
                'Go through the design time list
                For Each RefDictEntry In oDesignSettings.References()
                    oVarDefRef = CType(RefDictEntry.Value, VarDefinitionReference)

                    'Garbage-type collection
                    Try
                        cName.Add(oVarDefRef.ReferenceKey, oVarDefRef.ReferenceKey)
                    Catch e3 As Exception
                        'duplicate key
                    End Try
                Next
            End If
        Next

        'Go through the libraries, and see if the external template
        '  requires any project properties

        oTemplates = oTemplate.Templates.Library.Document.Libraries

        ' Libraries are read by a 1-based index up to Count, and the internal library is checked
        ' separately afterwards.
        For i = 1 To oTemplates.Count()
            oLib = oTemplates.Item(i)

            pCheckLibToAddRequiredPP(oTemplate, cName, oLib)

        Next

        'oTemplates.InternalLibrary() doesn't count as part of .Libraries.Count
        pCheckLibToAddRequiredPP(oTemplate, cName, oTemplates.InternalLibrary)

        oTemplates = Nothing

    End Sub

    ''' <summary>
    ''' Examines one library's predefined project properties. If a property's Key is among the used
    ''' reference keys and the template has no required item under that key,
    ''' BeforeRequiredPropertyAutoAdd is raised. For example, with key K referenced and absent from
    ''' the required items, handlers see Cancel=True, and only if one sets it False is the
    ''' definition added.
    ''' </summary>
    Private Sub pCheckLibToAddRequiredPP(ByVal voForTemplate As ScriptTemplate, ByVal vcolUsedKeys As Collection, ByVal voLib As Library)
        Dim VarDefDedEntry As DictionaryEntry
        Dim oVarDef As VarDefinition
        Dim sName As String

        Dim oRes As VarDefArgs

        For Each VarDefDedEntry In voLib.PreDefinedProjectProperties
            oVarDef = CType(VarDefDedEntry.Value, VarDefinition)

            sName = ""
            ' Collection.Item throws for a missing key, which is caught, leaving sName empty to
            ' mean "not referenced".
            Try
                sName = CStr(vcolUsedKeys.Item(oVarDef.Key))
            Catch e3 As Exception
                'no such key
            End Try

            ' sName holds the key itself, because keys were stored as their own values above.
            If sName <> "" Then
                'Is needed
                If voForTemplate.RequiredItems.PredefinedPropertyItem(sName) Is Nothing Then
                    'Not yet there
                    oRes = New VarDefArgs(oVarDef)
                    RaiseEvent BeforeRequiredPropertyAutoAdd(Me, oRes)
                    If Not oRes.Cancel Then
                        voForTemplate.RequiredItems.PredefinedPropertyAdd(oVarDef)
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' The overridable user check runs first. Only if it allows deletion are BeforeDelete handlers
    ''' asked, and any of them can clear the flag. The result is True only when both agree.
    ''' </summary>
    Friend Function fbOkToDelete() As Boolean
        Dim bRes As Boolean
        bRes = OkToDeleteByUser()
        If bRes Then
            RaiseEvent BeforeDelete(Me, bRes)
        End If
        fbOkToDelete = bRes
    End Function

    <Description("Returns true if the user is allowed to Delete this object")> _
    Protected Overridable Function OkToDeleteByUser() As Boolean
        OkToDeleteByUser = True
    End Function

    <Description("Returns the design-time settings. For Property Definitions only.")> _
    Public Overridable Function DesignTimeSettings() As DesignTimeSettings
        'The following could be invalid xml - even the property might not be fully loaded
        '   at the time

        If moDesignSettings Is Nothing Then
            ' The checks run in order: definition kind, then data type present, then parser found
            ' by the document finder under the data type name, then recursion. Each failure
            ' throws, and nothing is cached.
            If Me.DefType <> enumVarDefType.vdtProperty Then
                Throw New InvalidOperationException("Design Time settings are only valid for Property VarDefinitions")
            End If
            If Me.DataType = "" Then
                Throw New InvalidOperationException("Unable to determine design time settings - Data Type is not yet set")
            End If
            Dim oPar As ParserBaseClass
            oPar = CType(Me.VarDefinitions.Template.Templates.Library.Document.Finder.Item(FindObjectType.fotParser, Me.DataType), ParserBaseClass)

            If oPar Is Nothing Then
                Throw New InvalidOperationException("Unable to determine design time settings - the Data Type is invalid")
            End If

            ' If the parser re-enters this method before moDesignSettings is assigned, the flag is
            ' still set and the re-entry fails instead of looping. Finally clears the flag so a
            ' failed attempt does not block later calls.
            If mbDTSRecursion Then
                Throw New ApplicationException("Recursion detected in attempting to obtain DesignTimeSettings")
            End If
            mbDTSRecursion = True
            Try
                moDesignSettings = oPar.DesignTimeSettings(Me)
                If Not moDesignSettings Is Nothing Then
                    ' Assigning the WithEvents field subscribes RefKeyChanged on the new
                    ' references dictionary.
                    moDesignVarReferences = moDesignSettings.References()
                End If
            Catch e As Exception
                Throw e
            Finally
                mbDTSRecursion = False
            End Try
        End If
        DesignTimeSettings = moDesignSettings
    End Function

    ''' <summary>
    ''' Rebinds to a new node and collection and discards every cached wrapper, so each one is
    ''' rebuilt lazily against the new XML. Clearing the references field also detaches its handler.
    ''' </summary>
    Friend Sub fReload(ByVal voVarDefs As VarDefinitions, ByVal voXML As XmlNode)
        moBaseXML = voXML
        moVarDefs = voVarDefs
        moCust = Nothing
        moMenu = Nothing
        moDesignSettings = Nothing
        moDesignVarReferences = Nothing
    End Sub

    <Description("Internal use only")> _
    Protected Overridable Sub OnVarDefReplaced(ByVal voNewVarDef As VarDefinition)
        RaiseEvent VarDefReplaced(Me, voNewVarDef)
    End Sub

    <Description("Internal use only")> _
    Protected Overridable Sub OnBeforeRename(ByVal vsNewName As String, ByRef rbOkToProceed As Boolean)
        RaiseEvent BeforeRename(Me, vsNewName, rbOkToProceed)
    End Sub

    <Description("Internal use only")> _
    Protected Overridable Sub OnAfterRename(ByVal vsNewName As String)
        RaiseEvent AfterRename(Me, vsNewName)
    End Sub

    ''' <summary>
    ''' Entry point for the collection to signal that this definition has been superseded by
    ''' voNewvardef, routed through the overridable OnVarDefReplaced.
    ''' </summary>
    Friend Sub fVarDefReplaced(ByVal voNewvardef As VarDefinition)
        OnVarDefReplaced(voNewvardef)
    End Sub

    <Description("Gets the collection of VarDefinitions to which this VarDefinition belongs.")> _
    Public Overridable ReadOnly Property VarDefinitions() As VarDefinitions
        Get
            VarDefinitions = moVarDefs
        End Get
    End Property

    <Description("Internal use only")> _
    Protected Overridable Function BaseXML() As XmlNode
        'Subclasses might wish to redefine this
        BaseXML = moBaseXML
    End Function

    <Description("Internal use only")> _
    Protected Overridable Function DataXML() As XmlNode
        'Subclasses might wish to redefine this
        DataXML = moBaseXML
    End Function

    <Description("Internal use only")> _
    Protected Overridable Function BaseVarDefs() As VarDefinitions
        BaseVarDefs = moVarDefs
    End Function

    <Description("Gets or sets the description of the Node")> _
    Public Overridable Property Description() As String
        Get
            'In case there isn't one
            On Error Resume Next
            ' When DESCRIPTION is absent, SelectSingleNode returns Nothing and the member access
            ' errors. On Error Resume Next then leaves the result as Nothing.
            Description = DataXML.SelectSingleNode("DESCRIPTION").InnerText
        End Get
        Set(ByVal Value As String)
            Dim oItem As XmlNode
            oItem = AddSingleNode(DataXML, "DESCRIPTION")

            'Check for changes
            If Value <> oItem.InnerText Then
                oItem.InnerText = Value
                OnDescriptionChanged(System.EventArgs.Empty)
            End If
        End Set
    End Property

    <Description("Raises the DataTypeChanged event")> _
    Protected Overridable Sub OnDataTypeChanged(ByVal e As System.EventArgs)
        ' The internal event is raised before the public one, and the owning collection is told
        ' last so it can react to the type change.
        RaiseEvent DataTypeChangedInt(Me, e)
        RaiseEvent DataTypeChanged(Me, e)
        moVarDefs.fDataTypeChanged(Me)
    End Sub

    <Description("For predefined project properties only, Gets or sets a value that indicates if this project property is automatically loaded when the library is loaded")> _
    Public Overridable Property AutoLoadOnLibraryLoad() As Boolean
        Get
            'In case there isn't one
            On Error Resume Next
            ' Val of "1" gives 1, which is True. A missing PPAUTOLOAD node or attribute errors,
            ' and the error is swallowed, so the result is False.
            AutoLoadOnLibraryLoad = Val(GetAttribute(DataXML.SelectSingleNode("PPAUTOLOAD"), "Value"))
        End Get
        Set(ByVal Value As Boolean)
            Dim oRoot As XmlNode
            If Not Me.IsPredefinedProjectProperty Then
                Throw New ArgumentException("Unable to set this Auto-Load value for non-Prefdefined Project Properties")
            End If

            oRoot = AddSingleNode(DataXML, "PPAUTOLOAD")
            ' After writing the flag, the document resynchronises its root properties, because
            ' auto-loading alters the template when the library starts.
            SetAttribute(oRoot, "Value", CStr(IIf(Value, "1", "0")))

            'This will modify the template on startup of library,
            '  so may have to add the project property definition to
            '  the libraries
            Me.VarDefinitions.Template.Templates.Library.Document.fSyncRootProperties()
        End Set
    End Property

    <Description("Returns true if the current VarDefinition represents a predefined project property")> _
    Public Function IsPredefinedProjectProperty() As Boolean
        ' A definition counts as predefined exactly when its template belongs to an
        ' InternalScriptTemplates collection.
        IsPredefinedProjectProperty = (TypeOf Me.VarDefinitions.Template.Templates Is InternalScriptTemplates)
    End Function

    <Description("Gets the type of current Node (Input, Output or Property)")> _
    Public ReadOnly Property DefType() As enumVarDefType
        Get
            ' The kind belongs to the collection, so all members of one collection share it.
            DefType = moVarDefs.DefType
        End Get
    End Property

    ''' <summary>
    ''' Writes the Name attribute directly, skipping validation, rekeying and rename or change
    ''' events.
    ''' </summary>
    Friend WriteOnly Property fNameNoCheck() As String
        Set(ByVal value As String)
            SetName(value)
        End Set
    End Property

    <Description("Internal use only")> _
    Protected Overridable Sub SetName(ByVal Value As String)
        SetAttribute(DataXML, "Name", Value)
    End Sub

    <Description("Moves this VarDefinition up one position in the current collection")> _
    Public Sub MoveUp()
        Move(True)
    End Sub

    <Description("Moves this VarDefinition down one position in the current collection")> _
    Public Sub MoveDown()
        Move(False)
    End Sub

    <Description("Internal use only")> _
    Protected Overridable Sub Move(ByVal vbUp As Boolean)
        moVarDefs.fReorder(Me, vbUp)
    End Sub

    Friend Property fOrder() As Integer
        Get
            Dim l As Integer
            ' Val of a missing attribute gives 0, which is treated as "no ordering" and raised as
            ' an error, so valid orders start at 1. Index exposes this same value.
            l = Val(GetAttribute(BaseXML, "Order"))
            If l = 0 Then
                Err.Raise(vbObjectError, , "Unable to obtain order - no ordering information found")
            End If
            fOrder = l
        End Get
        Set(ByVal Value As Integer)
            SetAttribute(BaseXML, "Order", Value)
        End Set
    End Property

    <Description("Returns the current position in the collection")> _
    ReadOnly Property Index() As Integer
        Get
            Index = fOrder
        End Get
    End Property

    <Description("Gets or sets the unique programmatic name for this Node")> _
        Public Overridable Property Name() As String
        Get
            'In case there isn't one
            On Error Resume Next
            Name = DataXML.Attributes.GetNamedItem("Name").Value
        End Get
        Set(ByVal Value As String)
            Dim sOldName As String
            ' The old name is captured before anything changes so the collection can rekey from
            ' old to new. fCheckForRename raises on any problem, leaving the collection untouched.
            sOldName = Me.Name
            If Value <> Name Then
                fCheckForRename(Value)
                BaseVarDefs.fRekey(sOldName, Value)
                'Tell the varDefinitions we've renamed Inputs or outputs
                RaiseEvent AfterRename(Me, Value)

                ' Order of effects: validate, rekey, AfterRename for internal listeners, then the
                ' public NameChanged.
                OnNameChanged(System.EventArgs.Empty)
            End If
        End Set
    End Property

    <Description("Raises the NameChanged event")> _
    Protected Overridable Sub OnNameChanged(ByVal e As EventArgs)
        RaiseEvent NameChanged(Me, e)
    End Sub

    <Description("Raises the DescriptionChanged event")> _
            Protected Overridable Sub OnDescriptionChanged(ByVal e As EventArgs)
        RaiseEvent DescriptionChanged(Me, e)
    End Sub

    ''' <summary>
    ''' Internal counterpart of DataTypeChanged, raised just before it.
    ''' </summary>
    Friend Event DataTypeChangedInt(ByVal sender As Object, ByVal e As System.EventArgs)

    Friend Sub fCheckForRename(ByVal vsNewName As String)

        ' Renaming to the current name is a no-op and skips every check.
        If vsNewName = Name Then
            'Everything's fine - already renamed
            Exit Sub
        End If

        'Run through the list to check for illegal characters
        If Utility.bContains(vsNewName, " .") Then
            ' Illegal characters use error number vbObjectError+1. The other rename failures use
            ' vbObjectError.
            Err.Raise(vbObjectError + 1, , "Name contains an illegal character")
        End If

        ' Checks for a clash in this collection, then the collection's wider uniqueness check, and
        ' finally lets BeforeRename handlers veto. A veto is reported as a clash with a linked
        ' property definition.
        If BaseVarDefs.Item(vsNewName) IsNot Nothing Then
            Err.Raise(vbObjectError, , "Item with this name already exists")
        End If

        BaseVarDefs.fCheckUnique(Name, vsNewName)
        Dim bRename As Boolean
        bRename = True
        RaiseEvent BeforeRename(Me, vsNewName, bRename)
        If Not bRename Then
            Err.Raise(vbObjectError, , "Item with this name already exists in a Linked Property Definition")
        End If

    End Sub

    <Description("Gets the GUID that uniquely identifies this VarDefintion within its collection")> _
    Public ReadOnly Property Key() As String
        Get
            'In case there isn't one
            On Error Resume Next
            ' A missing Key attribute is swallowed by On Error Resume Next, so Key returns
            ' Nothing.
            Key = DataXML.Attributes.GetNamedItem("Key").Value
        End Get
    End Property

    ''' <summary>
    ''' Only stores the node and collection, and every wrapper is created on first use.
    ''' </summary>
    Friend Sub New(ByVal voNode As XmlNode, ByVal voVarDefs As VarDefinitions)
        MyBase.New()
        moBaseXML = voNode
        moVarDefs = voVarDefs
    End Sub

    Friend Function foXML() As XmlNode
        foXML = BaseXML()
    End Function

    Friend Function foDataXML() As XmlNode
        foDataXML = DataXML()
    End Function

    <Description("Provides design-time customisable Parser-specific data")> _
    Public Function Configuration() As CustomProperty
        If moCust Is Nothing Then
            ' The CONFIGURATION node is wrapped once and the same instance is returned until
            ' fReload.
            moCust = New CustomProperty(AddSingleNode(DataXML, "CONFIGURATION"))
        End If
        Configuration = moCust
    End Function

    <Description("Gets or sets a boolean value that determines if this item should appear on a menu")> _
        Public Overridable Property OnMenu() As Boolean
        Get
            ' The ONMENU node is obtained through AddSingleNode even on read. A missing or
            ' non-numeric "On" attribute gives Val 0, which is False.
            OnMenu = Val(GetAttribute(AddSingleNode(DataXML, "ONMENU"), "On"))
        End Get
        Set(ByVal Value As Boolean)
            ' The attribute must be written before OnMenuItem is called, because OnMenuItem
            ' returns Nothing unless OnMenu already reads True.
            SetAttribute(AddSingleNode(DataXML, "ONMENU"), "On", IIf(Value, "1", "0"))
            If Not Value Then
                ' Turning the menu off only drops the cached wrapper, and the MENU XML under
                ' ONMENU stays in place.
                moMenu = Nothing
            Else
                OnMenuItem()

                ' A newly enabled item with no menu text is labelled with its Description.
                If moMenu.MenuText = "" Then
                    moMenu.MenuText = Me.Description
                End If
            End If
        End Set
    End Property

    <Description("Returns an object that defines the exact location of this item on a menu, if appearing on a menu")> _
    Public Overridable Function OnMenuItem() As MenuPosition
        ' Returns Nothing when the item is not on a menu.
        If Me.OnMenu Then
            If moMenu Is Nothing Then
                moMenu = New MenuPosition(AddSingleNode(AddSingleNode(DataXML, "ONMENU"), "MENU"))
            End If
            OnMenuItem = moMenu
        End If
    End Function

    <Description("Gets the name of the Data Type for this item. Sets the Data Type for Properties only.")> _
    Public Overridable Property DataType() As String
        Get
            Dim oDefNode As XmlNode
            ' Inputs and outputs get their type from the template by name and kind, and properties
            ' read their own TYPE node. Any other kind raises.
            Select Case Me.DefType
                Case enumVarDefType.vdtInput, enumVarDefType.vdtOutput
                    DataType = moVarDefs.Template.DataType(Me.Name, Me.DefType)

                Case enumVarDefType.vdtProperty
                    'Get back our data type
                    oDefNode = AddSingleNode(DataXML, "TYPE")
                    DataType = oDefNode.InnerText

                Case Else
                    Err.Raise(vbObjectError, , "Data Type not allowed for this type of Variable Definition")
            End Select
        End Get
        Set(ByVal Value As String)
            ' Only properties may have their type set, because input and output types come from
            ' the template.
            If Me.DefType <> enumVarDefType.vdtProperty Then
                Err.Raise(vbObjectError, , "Data Type not allowed for this type of Variable Definition")
            End If

            Dim oItem As XmlNode
            oItem = AddSingleNode(DataXML, "TYPE")

            If oItem.InnerText <> Value Then
                'Change the type and set all other vars to that type
                oItem.InnerText = Value
                ' Clearing the cache makes the next DesignTimeSettings call consult the parser for
                ' the new type. Clearing the references field unhooks the old dictionary's events.
                moDesignSettings = Nothing
                moDesignVarReferences = Nothing
                OnDataTypeChanged(System.EventArgs.Empty)
            End If
        End Set
    End Property
End Class

''' <summary>
''' Each MenuPosition owns one menu node, and a nested SUBMENU child becomes a further MenuPosition
''' whose Parent points back to this one.
''' </summary>
<Description("Describes a position within a menu or submenu.")> _
Public Class MenuPosition
    Private moRoot As XmlNode
    Private moSubMenu As MenuPosition
    Private moParent As MenuPosition

    ''' <summary>
    ''' Set only by SubMenu when it creates a child wrapper, so a top-level position has Parent
    ''' Nothing.
    ''' </summary>
    Friend WriteOnly Property foParent() As MenuPosition
        Set(ByVal Value As MenuPosition)
            moParent = Value
        End Set
    End Property

    <Description("Returns the parent Menu position of the current item.")> _
    Public Function Parent() As MenuPosition
        Parent = moParent
    End Function

    Friend Sub New(ByVal voRoot As XmlNode)
        MyBase.New()
        moRoot = voRoot
    End Sub

    Friend ReadOnly Property foXML() As XmlNode
        Get
            foXML = moRoot
        End Get
    End Property

    ''' <summary>
    ''' Points the wrapper at a new node and drops the cached child so SubMenu rebuilds it from the
    ''' new XML.
    ''' </summary>
    Friend Sub fReload(ByVal voXML As XmlNode)
        moRoot = voXML
        moSubMenu = Nothing
    End Sub

    <Description("Retrieves the child position in the menu hierachy.")> _
    Public Function SubMenu() As MenuPosition
        Dim oSub As XmlNode

        ' The SUBMENU child is wrapped once and cached. If there is no such child, SubMenu returns
        ' Nothing and caches nothing.
        If moSubMenu Is Nothing Then
            oSub = moRoot.SelectSingleNode("SUBMENU")
            If Not oSub Is Nothing Then
                moSubMenu = New MenuPosition(oSub)
                moSubMenu.foParent = Me
            End If
        End If
        SubMenu = moSubMenu
    End Function

    <Description("Adds a Child menu to the current position.")> _
    Public Sub AddSubMenu(ByVal vsNewMenuName As String)
        ' Acts only when no child wrapper is cached. The text is set on the wrapper that SubMenu
        ' builds over the SUBMENU node.
        If moSubMenu Is Nothing Then
            AddSingleNode(moRoot, "SUBMENU")
            moSubMenu = SubMenu()
            moSubMenu.MenuText = vsNewMenuName
        End If
    End Sub

    <Description("Deletes the Child menu below the current position.")> _
    Public Sub DeleteSubMenu()
        ' Loads the submenu wrapper if one exists, then drops the wrapper along with the XML.
        If Not SubMenu() Is Nothing Then
            Dim oSub As XmlNode
            oSub = moRoot.SelectSingleNode("SUBMENU")
            If Not oSub Is Nothing Then
                ' Removes the SUBMENU node from its parent so the XML and the cleared wrapper stay
                ' consistent.
                oSub.ParentNode.RemoveChild(oSub)
            End If
            moSubMenu = Nothing
        End If
    End Sub

    <Description("Gets or sets the menu text for the current position.")> _
    Public Property MenuText() As String
        Get
            ' Menu text is stored as the Text attribute of this position's node.
            MenuText = GetAttribute(moRoot, "Text")
        End Get
        Set(ByVal Value As String)
            SetAttribute(moRoot, "Text", Value)
        End Set
    End Property
End Class
